' Draws a labelled 3D coordinate frame onto the given graphics surface, using the module's shared
' 2x3 projection coefficients (P3D_M11..P3D_M23), origin (P_XORG, P_YORG) and plot height P_H to
' turn each 3D point into a screen point. For each axis in turn it draws the axis line with an
' arrowhead, draws short grid ticks, then prints value labels and, when needed, an exponent and
' the axis name. The labels pass through shared module state: each value goes into P_NUMBER,
' PNUMCHK is called, and the text it leaves in P_CNM and P_LNM is handed to DSYMBOL through
' D_SYMBOL. P_NCA, P_NDC and P_DVV are set for each axis before its label loop, so the X, Y and Z
' sections must keep their order of steps.
Partial Module Module1
    Public Sub AXES3D(graph)
        Dim BPEN As New Pen(Color.Black, 1)
        Dim XP As Double
        Dim XPM As Double
        Dim YP As Double
        Dim YPM As Double
        Dim ZP As Double
        Dim ZPM As Double
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim [IS] As Integer
        Dim XU1 As Integer
        Dim YU1 As Integer
        Dim XU2 As Integer
        Dim YU2 As Integer
        Dim XV As Double
        Dim YV As Double
        Dim XS As Double
        Dim YS As Double
        Dim XL As Double
        Dim YL As Double
        Dim ZS As Double
        Dim ZL As Double
        Dim YVFS As Double
        Dim YVFL As Double
        Dim ZVFS As Double
        Dim ZVFL As Double
        Dim XXL As Double
        Dim VYL As Double
        Dim VZL As Double
        Dim XPO As Double
        Dim YPO As Double
        Dim IMNX As Integer
        Dim IMNY As Integer
        Dim IMNZ As Integer
        Dim NLET As Integer

        ' The X axis runs 0.45*P_SCF past the data range so the arrowhead clears the last tick.
        ' Each endpoint is projected as origin plus matrix times (XP, YP, ZP), with Y subtracted
        ' from P_H so that screen Y grows downward.
        XPM = P_XS + P_XL + 0.45 * P_SCF
        XP = P_XS
        YP = P_YS
        ZP = P_ZS

        XU1 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP)
        YU1 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YP - P3D_M23 * ZP)
        XU2 = Int(P_XORG + P3D_M11 * XPM + P3D_M12 * YP + P3D_M13 * ZP)
        YU2 = Int(P_H - P_YORG - P3D_M21 * XPM - P3D_M22 * YP - P3D_M23 * ZP)
        graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
        ' The arrowhead starts at the tip: two barbs go back 0.35*P_SCF along X and out ±0.2*P_SCF
        ' along Y. XU1/YU1 stay at the tip for both barbs.
        XP = XPM
        XPM = XP - 0.35 * P_SCF
        YPM = YP - 0.2 * P_SCF
        XU1 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP)
        YU1 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YP - P3D_M23 * ZP)
        XU2 = Int(P_XORG + P3D_M11 * XPM + P3D_M12 * YPM + P3D_M13 * ZP)
        YU2 = Int(P_H - P_YORG - P3D_M21 * XPM - P3D_M22 * YPM - P3D_M23 * ZP)
        graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
        YPM = YP + 0.2 * P_SCF
        XU2 = Int(P_XORG + P3D_M11 * XPM + P3D_M12 * YPM + P3D_M13 * ZP)
        YU2 = Int(P_H - P_YORG - P3D_M21 * XPM - P3D_M22 * YPM - P3D_M23 * ZP)
        graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
        ' Each tick is 0.25*P_SCF long and is drawn in both the Y and Z directions from each of
        ' the NXPLOT+1 grid points P_XS + I*P_XD.
        YPM = YP + 0.25 * P_SCF
        ZPM = ZP + 0.25 * P_SCF
        For I = 0 To NXPLOT
            XP = P_XS + I * P_XD
            XU1 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP)
            YU1 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YP - P3D_M23 * ZP)
            XU2 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YPM + P3D_M13 * ZP)
            YU2 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YPM - P3D_M23 * ZP)
            graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
            XU2 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZPM)
            YU2 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YP - P3D_M23 * ZPM)
            graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
        Next I
        YP = P_YS
        YPM = P_YS + P_YL + 0.45 * P_SCF
        XP = P_XS
        ZP = P_ZS
        XU1 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP)
        YU1 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YP - P3D_M23 * ZP)
        XU2 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YPM + P3D_M13 * ZP)
        YU2 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YPM - P3D_M23 * ZP)
        graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
        ' Same arrowhead as on X, with the axes swapped: the barbs go back along Y and out
        ' ±0.2*P_SCF along X.
        YP = YPM
        YPM = YP - 0.35 * P_SCF
        XPM = XP - 0.2 * P_SCF
        XU1 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP)
        YU1 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YP - P3D_M23 * ZP)
        XU2 = Int(P_XORG + P3D_M11 * XPM + P3D_M12 * YPM + P3D_M13 * ZP)
        YU2 = Int(P_H - P_YORG - P3D_M21 * XPM - P3D_M22 * YPM - P3D_M23 * ZP)
        graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
        XPM = XP + 0.2 * P_SCF
        XU2 = Int(P_XORG + P3D_M11 * XPM + P3D_M12 * YPM + P3D_M13 * ZP)
        YU2 = Int(P_H - P_YORG - P3D_M21 * XPM - P3D_M22 * YPM - P3D_M23 * ZP)
        graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
        XPM = XP + 0.25 * P_SCF
        ZPM = ZP + 0.25 * P_SCF
        For J = 0 To NYPLOT
            YP = P_YS + J * P_YD
            XU1 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP)
            YU1 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YP - P3D_M23 * ZP)
            XU2 = Int(P_XORG + P3D_M11 * XPM + P3D_M12 * YP + P3D_M13 * ZP)
            YU2 = Int(P_H - P_YORG - P3D_M21 * XPM - P3D_M22 * YP - P3D_M23 * ZP)
            graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
            XU2 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZPM)
            YU2 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YP - P3D_M23 * ZPM)
            graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
        Next J
        ZP = P_ZS
        ZPM = P_ZS + P_ZL + 0.45 * P_SCF
        XP = P_XS
        YP = P_YS
        XU1 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP)
        YU1 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YP - P3D_M23 * ZP)
        XU2 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZPM)
        YU2 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YP - P3D_M23 * ZPM)
        graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
        ' The Z arrowhead is drawn in fixed screen pixels from the projected tip: 6 px to each
        ' side and 17 px down, so its size does not change with P_SCF or the view.
        XU1 = XU2
        YU1 = YU2
        XU2 = XU1 - 6
        YU2 = YU1 + 17
        graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
        XU2 = XU1 + 6
        graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
        ' The Z ticks point along X and Y from each grid level P_ZS + K*P_ZD. XP and YP still hold
        ' P_XS and P_YS from the Z axis line.
        XPM = P_XS + 0.25 * P_SCF
        YPM = P_YS + 0.25 * P_SCF
        For K = 0 To NZPLOT
            ZP = P_ZS + K * P_ZD
            XU1 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP)
            YU1 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YP - P3D_M23 * ZP)
            XU2 = Int(P_XORG + P3D_M11 * XPM + P3D_M12 * YP + P3D_M13 * ZP)
            YU2 = Int(P_H - P_YORG - P3D_M21 * XPM - P3D_M22 * YP - P3D_M23 * ZP)
            graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
            XU2 = Int(P_XORG + P3D_M11 * XP + P3D_M12 * YPM + P3D_M13 * ZP)
            YU2 = Int(P_H - P_YORG - P3D_M21 * XP - P3D_M22 * YPM - P3D_M23 * ZP)
            graph.DrawLine(BPEN, XU1, YU1, XU2, YU2)
        Next K
        ' START X AXIS
        XS = Math.Abs(XMINPLOT)
        XL = Math.Abs(XMAXPLOT)
        XV = XL
        YV = XMAXPLOT
        If XS > XV Then
            XV = XS
            YV = XMINPLOT
        End If
        ' CHECK IF NUMBER NEEDS SCIENTIFIC NOTATION
        P_NCA = 0
        P_NDC = NDXPLOT
        If XV < 0.001 Or XV >= 10000 Then
            P_NCA = 1
            ' Int rounds down, so the exponent is the floor of Log(XV)/P_LD. The exponent is kept
            ' in [IS] for the "x10" caption drawn after the labels.
            [IS] = Int(Math.Log(XV) / P_LD)
            P_DVV = 10 ^ [IS]
        End If
        ' The labels step every NVXPLOT grid intervals. For example, with a range of 0 to 10,
        ' NXPLOT = 10 and NVXPLOT = 2, XXL = 2, so the labels read 0, 2, 4, … at XP = P_XS +
        ' 2*I*P_XD.
        XXL = (XMAXPLOT - XMINPLOT) * NVXPLOT / NXPLOT
        IMNX = 0
        YP = P_YS
        ZP = P_ZS
        For I = 0 To P_NXVL
            P_NUMBER = XMINPLOT + (I * XXL)
            Call PNUMCHK()
            ' IMNX keeps the longest label length that PNUMCHK reports in P_LNM.
            If P_LNM > IMNX Then
                IMNX = P_LNM
            End If
            XP = P_XS + (I * NVXPLOT) * P_XD
            ' Label anchors use P_YORG plus the projection, not P_H minus it as the line endpoints
            ' do. The fixed pixel offsets below are applied in this frame.
            XPO = P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP
            YPO = P_YORG + P3D_M21 * XP + P3D_M22 * YP + P3D_M23 * ZP
            P_XSTR = XPO - 28
            P_YSTR = YPO + 12
            ' The first X label is moved a further 10 left and 15 down in this frame, where the Y
            ' and Z axes also start.
            If I = 0 Then
                P_XSTR = P_XSTR - 10
                P_YSTR = P_YSTR - 15
            End If
            D_SYMBOL = P_CNM
            Call DSYMBOL(graph)
        Next I
        ' EXPONENT NOTATION
        If P_NCA <> 0 Then
            XP = P_XS + P_XL
            XPO = P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP
            YPO = P_YORG + P3D_M21 * XP + P3D_M22 * YP + P3D_M23 * ZP
            P_XSTR = XPO - 15
            P_YSTR = YPO + 30
            ' Str puts a leading space before a non-negative number. For a positive exponent,
            ' Right drops that space: 5 gives " 5", which becomes "5". A negative exponent such as
            ' -4 keeps its minus sign as "-4".
            P_CNM = Str([IS])
            P_LNM = Len(P_CNM)
            If [IS] > 0 Then
                P_CNM = Right(P_CNM, P_LNM - 1)
            End If
            D_SYMBOL = "x10"
            Call DSYMBOL(graph)
            ' The exponent is drawn with HDSYMBOL, 25 across and 5 up from "x10", next to the
            ' base.
            P_XSTR = P_XSTR + 25
            P_YSTR = P_YSTR + 5
            D_SYMBOL = P_CNM
            Call HDSYMBOL(graph)
        End If
        ' AXIS NAME
        D_SYMBOL = XANAME
        NLET = Len(D_SYMBOL)
        XP = P_XS + P_XL * 0.5
        XPO = P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP
        YPO = P_YORG + P3D_M21 * XP + P3D_M22 * YP + P3D_M23 * ZP
        ' The name is centred under the middle of the X axis, moved left by 3 units per character
        ' plus a fixed 35.
        P_XSTR = XPO - NLET * 3 - 35
        P_YSTR = YPO + 35
        Call GSYMBOL(graph)
        ' END X AXIS
        ' START Y AXIS
        YS = Math.Abs(YMINPLOT)
        YL = Math.Abs(YMAXPLOT)
        YVFS = YL
        YVFL = YMAXPLOT
        If YS > YVFS Then
            YVFS = YS
            YVFL = YMINPLOT
        End If
        ' CHECK IF NUMBER NEEDS SCIENTIFIC NOTATION
        P_NCA = 0
        P_NDC = NDYPLOT
        If YVFS < 0.001 Or YVFS >= 10000 Then
            P_NCA = 1
            [IS] = Int(Math.Log(YVFS) / P_LD)
            P_DVV = 10 ^ [IS]
        End If
        VYL = (YMAXPLOT - YMINPLOT) * NVYPLOT / NYPLOT
        IMNY = 0
        XP = P_XS
        ZP = P_ZS
        For I = 0 To P_NYVL
            P_NUMBER = YMINPLOT + (I * VYL)
            Call PNUMCHK()
            If P_LNM > IMNY Then
                IMNY = P_LNM
            End If
            YP = P_YS + (I * NVYPLOT) * P_YD
            XPO = P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP
            YPO = P_YORG + P3D_M21 * XP + P3D_M22 * YP + P3D_M23 * ZP
            ' The shift of 7.5 per character right-aligns Y labels of different lengths against
            ' the same anchor.
            P_XSTR = XPO - 7.5 * P_LNM + 25
            P_YSTR = YPO + 8
            D_SYMBOL = P_CNM
            Call DSYMBOL(graph)
        Next I
        ' EXPONENT NOTATION
        If P_NCA <> 0 Then
            YP = P_YS + P_YL
            XPO = P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP
            YPO = P_YORG + P3D_M21 * XP + P3D_M22 * YP + P3D_M23 * ZP
            P_XSTR = XPO - 10
            P_YSTR = YPO + 35
            P_CNM = Str([IS])
            P_LNM = Len(P_CNM)
            If [IS] > 0 Then
                P_CNM = Right(P_CNM, P_LNM - 1)
            End If
            D_SYMBOL = "x10"
            Call DSYMBOL(graph)
            P_XSTR = P_XSTR + 25
            P_YSTR = P_YSTR + 5
            D_SYMBOL = P_CNM
            Call HDSYMBOL(graph)
        End If
        ' AXIS NAME
        D_SYMBOL = YANAME
        NLET = Len(D_SYMBOL)
        YP = P_YS + P_YL * 0.5
        XPO = P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP
        YPO = P_YORG + P3D_M21 * XP + P3D_M22 * YP + P3D_M23 * ZP
        ' The Y axis name sits at the axis midpoint, moved right by 35 rather than left as on X.
        P_XSTR = XPO - NLET * 3 + 35
        P_YSTR = YPO + 40
        Call GSYMBOL(graph)
        ' END Y AXIS
        ' START Z AXIS
        ZS = Math.Abs(ZMINPLOT)
        ZL = Math.Abs(ZMAXPLOT)
        ZVFS = ZL
        ZVFL = ZMAXPLOT
        If ZS > ZVFS Then
            ZVFS = ZS
            ZVFL = ZMINPLOT
        End If
        ' CHECK IF NUMBER NEEDS SCIENTIFIC NOTATION
        P_NCA = 0
        P_NDC = NDZPLOT
        If ZVFS < 0.001 Or ZVFS >= 10000 Then
            P_NCA = 1
            [IS] = Int(Math.Log(ZVFS) / P_LD)
            P_DVV = 10 ^ [IS]
        End If
        ' The Z labels use the same stepping rule as X and Y: NVZPLOT grid steps per label, giving
        ' P_NZVL+1 labels starting at ZMINPLOT.
        VZL = (ZMAXPLOT - ZMINPLOT) * NVZPLOT / NZPLOT
        IMNZ = 0
        XP = P_XS
        YP = P_YS
        For K = 0 To P_NZVL
            P_NUMBER = ZMINPLOT + (K * VZL)
            Call PNUMCHK()
            If P_LNM > IMNZ Then
                IMNZ = P_LNM
            End If
            ZP = P_ZS + (K * NVZPLOT) * P_ZD
            XPO = P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP
            YPO = P_YORG + P3D_M21 * XP + P3D_M22 * YP + P3D_M23 * ZP
            ' The Z labels are right-aligned 7 units left of the axis, with 7.5 units per
            ' character.
            P_XSTR = XPO - 7.5 * P_LNM - 7
            P_YSTR = YPO + 10.5
            D_SYMBOL = P_CNM
            Call DSYMBOL(graph)
        Next K
        ' EXPONENT NOTATION
        If P_NCA <> 0 Then
            ZP = P_ZS + P_ZL
            XPO = P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP
            YPO = P_YORG + P3D_M21 * XP + P3D_M22 * YP + P3D_M23 * ZP
            P_XSTR = XPO - 35
            P_YSTR = YPO + 28
            P_CNM = Str([IS])
            P_LNM = Len(P_CNM)
            If [IS] > 0 Then
                P_CNM = Right(P_CNM, P_LNM - 1)
            End If
            D_SYMBOL = "x10"
            Call DSYMBOL(graph)
            P_XSTR = P_XSTR + 25
            P_YSTR = P_YSTR + 5
            D_SYMBOL = P_CNM
            Call HDSYMBOL(graph)
        End If
        ' AXIS NAME
        D_SYMBOL = ZANAME
        NLET = Len(D_SYMBOL)
        ZP = P_ZS + P_ZL * 0.5
        XPO = P_XORG + P3D_M11 * XP + P3D_M12 * YP + P3D_M13 * ZP
        YPO = P_YORG + P3D_M21 * XP + P3D_M22 * YP + P3D_M23 * ZP
        ' The vertical Z name is pushed left by the widest Z label (IMNZ*3 + 50) so that it clears
        ' the numbers. It is pushed down by half its letter count times 6 to centre it on the axis
        ' midpoint.
        P_XSTR = XPO - IMNZ * 3 - 50
        P_YSTR = YPO - NLET * 3
        Call GSYMBOLV(graph)
        ' END Z AXIS
        BPEN.Dispose()
        Return
    End Sub
End Module
