Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.ControlChars
Imports VB = Microsoft.VisualBasic
Partial Module Module1

    Public Sub PPLOT(ByVal graph)

        'OPEN PEN SELECTION WINDOW

        P_PSELECTION()

        'DEFINE PLOTTING POSITONS (REVERSE VERTICAL DIRECTION)

        Dim i, L, m As Integer
        For i = 1 To NDPLOT
            ' EXAMPLE: X=15, XMIN=10, P_XRA=2, P_SCF=3, P_XS=20 GIVES 5*2*3+20 = 50. INT ROUNDS
            ' DOWN, SO -0.5 BECOMES -1.
            L = Int((XPLOT(i) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            ' EXAMPLE: P_H=400 AND THE SAME FACTORS GIVE 400-30-20 = 350, SO LARGER Y VALUES PLOT
            ' HIGHER ON SCREEN.
            m = Int(P_H - (YPLOT(i) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            'PLOT NODE POINT

            graph.DrawLine(P_PKIND, L - 5, m, L + 5, m)
            ' MARKER SIZES ARE FIXED PIXEL OFFSETS, SO THEY DO NOT CHANGE WITH P_SCF.
            graph.DrawLine(P_PKIND, L, m - 5, L, m + 5)

        Next i

    End Sub

    Public Sub BPLOT(ByVal graph)

        'OPEN PEN SELECTION WINDOW

        P_PSELECTION()

        'DEFINE PLOTTING POSITONS (REVERSE VERTICAL DIRECTION)

        Dim i, L, m As Integer

        For i = 1 To NDPLOT
            L = Int((XPLOT(i) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            m = Int(P_H - (YPLOT(i) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            'PLOT NODE POINT

            graph.DrawLine(P_PKIND, L - 5, m - 5, L + 5, m + 5)
            graph.DrawLine(P_PKIND, L - 5, m + 5, L + 5, m - 5)

        Next i

    End Sub

    Public Sub PCPLOT(ByVal graph)

        'OPEN BRUSH SELECTION WINDOW

        P_BSELECTION()

        'DEFINE PLOTTING POSITONS (REVERSE VERTICAL DIRECTION)

        Dim i, L, m As Integer

        For i = 1 To NDPLOT
            L = Int((XPLOT(i) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            m = Int(P_H - (YPLOT(i) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            'PLOT NODE POINT

            graph.FillEllipse(P_BCOLOR, L - 5, m - 5, 10, 10)

        Next i

    End Sub

    Public Sub PCPLOTSMALL(ByVal graph)

        'OPEN BRUSH SELECTION WINDOW

        P_BSELECTION()

        'DEFINE PLOTTING POSITONS (REVERSE VERTICAL DIRECTION)

        Dim i, L, m As Integer

        For i = 1 To NDPLOT
            L = Int((XPLOT(i) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            m = Int(P_H - (YPLOT(i) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            'PLOT NODE POINT

            graph.FillEllipse(P_BCOLOR, L - 1, m - 1, 2, 2)

        Next i

    End Sub

    Public Sub PCPLOTLARGE(ByVal graph)

        'OPEN BRUSH SELECTION WINDOW

        P_BSELECTION()

        'DEFINE PLOTTING POSITONS (REVERSE VERTICAL DIRECTION)

        Dim i, L, m As Integer

        For i = 1 To NDPLOT
            L = Int((XPLOT(i) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            m = Int(P_H - (YPLOT(i) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            'PLOT NODE POINT

            graph.FillEllipse(P_BCOLOR, L - 10, m - 10, 20, 20)

        Next i

    End Sub

    Public Sub PTPLOT(ByVal graph)

        'OPEN BRUSH SELECTION WINDOW

        P_BSELECTION()

        'DEFINE PLOTTING POSITONS (REVERSE VERTICAL DIRECTION)

        Dim i, L, m As Integer

        For i = 1 To NDPLOT
            L = Int((XPLOT(i) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            m = Int(P_H - (YPLOT(i) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            'PLOT NODE POINT

            Dim pts() As Point = {New Point(L, m - 7), New Point(L - 6, m + 4), New Point(L + 6, m + 4)}
            graph.FillPolygon(P_BCOLOR, pts)

        Next i

    End Sub

    Public Sub PRPLOT(ByVal graph)

        'OPEN BRUSH SELECTION WINDOW

        P_BSELECTION()

        'DEFINE PLOTTING POSITONS (REVERSE VERTICAL DIRECTION)

        Dim i, L, m As Integer

        For i = 1 To NDPLOT
            L = Int((XPLOT(i) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            m = Int(P_H - (YPLOT(i) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            'PLOT NODE POINT

            graph.FillRectangle(P_BCOLOR, L - 5, m - 5, 10, 10)

        Next i

    End Sub

    Public Sub PNPLOT(ByVal graph)

        'OPEN BRUSH SELECTION WINDOW

        P_BSELECTION()

        'DEFINE PLOTTING POSITONS (REVERSE VERTICAL DIRECTION)

        Dim i, L, m As Integer

        For i = 1 To NDPLOT
            L = Int((XPLOT(i) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            m = Int(P_H - (YPLOT(i) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            'PLOT NODE POINT

            Dim pts() As Point = {New Point(L - 6, m - 4), New Point(L + 6, m - 4), New Point(L, m + 7)}
            graph.FillPolygon(P_BCOLOR, pts)

        Next i

    End Sub

    Public Sub PDPLOT(ByVal graph)

        'OPEN BRUSH SELECTION WINDOW

        P_BSELECTION()

        'DEFINE PLOTTING POSITONS (REVERSE VERTICAL DIRECTION)

        Dim i, L, m As Integer

        For i = 1 To NDPLOT
            L = Int((XPLOT(i) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            m = Int(P_H - (YPLOT(i) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            'PLOT NODE POINT

            Dim pts() As Point = {New Point(L - 5, m), New Point(L, m + 5), New Point(L + 5, m), New Point(L, m - 5)}
            graph.FillPolygon(P_BCOLOR, pts)

        Next i

    End Sub

    Public Sub DCPLOT(ByVal graph)

        P_PSELECTION()
        P_BSELECTION()


        'DEFINE PLOTTING POSITONS (REVERSE VERTICAL DIRECTION)

        Dim i, L, m As Integer

        For i = 1 To NDPLOT
            L = Int((XPLOT(i) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            m = Int(P_H - (YPLOT(i) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            'PLOT NODE POINT

            graph.FillEllipse(Brushes.White, L - 5, m - 5, 10, 10)
            graph.DrawEllipse(P_PKIND, L - 5, m - 5, 10, 10)
            graph.FillEllipse(P_BCOLOR, L - 2, m - 2, 4, 4)

        Next i

    End Sub

    Public Sub POLYGONPLOT(ByVal graph)

        Dim i, L, m As Integer

        ' THE ARRAY IS ZERO-BASED WHILE XPOLYGON IS READ FROM 1, HENCE THE I-1 BELOW.
        Dim pts(NDPOLYGON - 1) As Point

        'OPEN PEN AND BRUSH SELECTION WINDOWS

        P_PSELECTION()
        P_BPSELECTION()

        'DEFINE PLOTTING POSITONS (REVERSE VERTICAL DIRECTION)


        For i = 1 To NDPOLYGON
            L = Int((XPOLYGON(i) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            m = Int(P_H - (YPOLYGON(i) - YMINPLOT) * P_YRA * P_SCF - P_YS)
            pts(i - 1) = New Point(L, m)

        Next i

        ' THE FILL GOES FIRST SO THE OUTLINE IS DRAWN ON TOP OF IT.
        graph.FillPolygon(P_BCOLOR, pts)
        graph.DrawPolygon(P_PKIND, pts)

    End Sub

    Public Sub SLINE3D(ByVal graph)

        'OPEN LINE SELECTION WINDOW

        P_PSELECTION()

        'DEFINE PLOTTING POSITIONS (REVERSE VERTICAL DIRECTION)

        Dim i As Integer

        Dim XPT, YPT, ZPT As Double

        ' INDEX 1 IS READ BEFORE THE LOOP, SO XPLOT, YPLOT AND ZPLOT NEED THAT ELEMENT EVEN WHEN
        ' NDPLOT IS 0. ELEMENT 0 IS NEVER USED.
        XPT = (XPLOT(1) - XMINPLOT) * P_XRA * P_SCF + P_XS
        YPT = (YPLOT(1) - YMINPLOT) * P_YRA * P_SCF + P_YS
        ZPT = (ZPLOT(1) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS

        Dim L, m As Integer
        ' SCREEN X COMES FROM THE FIRST MATRIX ROW PLUS P_XORG. SCREEN Y COMES FROM THE SECOND ROW
        ' AND IS MEASURED UP FROM P_H.
        L = Int(P_XORG + P3D_M11 * XPT + P3D_M12 * YPT + P3D_M13 * ZPT)
        m = Int(P_H - P_YORG - P3D_M21 * XPT - P3D_M22 * YPT - P3D_M23 * ZPT)

        Dim xptmove, yptmove As Integer

        For i = 1 To NDPLOT

            XPT = (XPLOT(i) - XMINPLOT) * P_XRA * P_SCF + P_XS
            YPT = (YPLOT(i) - YMINPLOT) * P_YRA * P_SCF + P_YS
            ZPT = (ZPLOT(i) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS

            xptmove = Int(P_XORG + P3D_M11 * XPT + P3D_M12 * YPT + P3D_M13 * ZPT)
            yptmove = Int(P_H - P_YORG - P3D_M21 * XPT - P3D_M22 * YPT - P3D_M23 * ZPT)

            ' THE FIRST PASS DRAWS A ZERO-LENGTH LINE FROM POINT 1 TO ITSELF.
            graph.DrawLine(P_PKIND, L, m, xptmove, yptmove)

            'CHANGE COORDINATE VALUES OF THE PREVIOUS NODE POINT

            L = xptmove
            m = yptmove

        Next i

    End Sub

    Public Sub BLINE3D(ByVal graph)


        'OPEN LINE SELECTION WINDOW

        P_PSELECTION()

        'DEFINE PLOTTING POSITIONS (REVERSE VERTICAL DIRECTION)


        Dim PRD, DASH, lenSEG, TOTLEN As Double
        Dim BSEGMENT As Integer

        ' PRD IS THE DRAWN LENGTH AND DASH THE GAP LENGTH, BOTH IN PROJECTED SCREEN UNITS.
        ' BSEGMENT 1 MEANS DRAWING, 2 MEANS SKIPPING.
        PRD = 12 : DASH = 5 : lenSEG = 0 : TOTLEN = 0 : BSEGMENT = 1

        Dim XPTnode, YPTnode, ZPTnode As Double
        Dim xStartP, yStartP, xEndP, yEndP As Double

        XPTnode = (XPLOT(1) - XMINPLOT) * P_XRA * P_SCF + P_XS
        YPTnode = (YPLOT(1) - YMINPLOT) * P_YRA * P_SCF + P_YS
        ZPTnode = (ZPLOT(1) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS

        xStartP = P_XORG + P3D_M11 * XPTnode + P3D_M12 * YPTnode + P3D_M13 * ZPTnode
        ' Y IS KEPT UNFLIPPED HERE SO SEGMENT LENGTHS ARE MEASURED IN THE PROJECTED PLANE. THE
        ' FLIP FROM P_H IS APPLIED ONLY TO THE PIXEL VALUES L, M AND YPTMOVE.
        yStartP = P_YORG + P3D_M21 * XPTnode + P3D_M22 * YPTnode + P3D_M23 * ZPTnode

        Dim i As Integer
        Dim L, m As Integer

        L = Int(xStartP)
        m = Int(P_H - yStartP)

        Dim xptmove, yptmove As Integer

        ' THE FIRST PASS USES POINT 1 AS BOTH ENDS, SO LENSEG IS 0 AND TOTLEN STARTS FROM THE
        ' SECOND POINT.
        For i = 1 To NDPLOT


            XPTnode = (XPLOT(i) - XMINPLOT) * P_XRA * P_SCF + P_XS
            YPTnode = (YPLOT(i) - YMINPLOT) * P_YRA * P_SCF + P_YS
            ZPTnode = (ZPLOT(i) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS

            xEndP = P_XORG + P3D_M11 * XPTnode + P3D_M12 * YPTnode + P3D_M13 * ZPTnode
            yEndP = P_YORG + P3D_M21 * XPTnode + P3D_M22 * YPTnode + P3D_M23 * ZPTnode


            lenSEG = Math.Sqrt((xEndP - xStartP) ^ 2 + (yEndP - yStartP) ^ 2)
            TOTLEN = TOTLEN + lenSEG

            xptmove = Int(xEndP)
            yptmove = Int(P_H - yEndP)

            ' THE PHASE CHANGES AT WHOLE NODES ONLY, NEVER IN THE MIDDLE OF A SEGMENT. WITH 4-UNIT
            ' SEGMENTS: TOTLEN 4 AND 8 ARE DRAWN, AT 12 THE SEGMENT IS SKIPPED AND THE GAP BEGINS,
            ' AT 8 THE GAP ENDS AND THAT SEGMENT IS DRAWN.
            If (BSEGMENT = 1) And (TOTLEN < PRD) Then

                graph.DrawLine(P_PKIND, L, m, xptmove, yptmove)

            ElseIf (BSEGMENT = 1) And (TOTLEN >= PRD) Then

                BSEGMENT = 2
                ' THE RESET IS TO THE CURRENT SEGMENT'S LENGTH, NOT ZERO, BECAUSE THIS UNDRAWN
                ' SEGMENT COUNTS AS THE START OF THE GAP.
                TOTLEN = lenSEG

            ElseIf (BSEGMENT = 2) And (TOTLEN < DASH) Then


            ElseIf (BSEGMENT = 2) And (TOTLEN >= DASH) Then


                BSEGMENT = 1
                ' THE SEGMENT THAT ENDS THE GAP IS DRAWN AND ITS LENGTH STARTS THE NEXT DASH.
                TOTLEN = lenSEG

                graph.DrawLine(P_PKIND, L, m, xptmove, yptmove)

            End If

            'CHANGE VALUES OF THE PREVIOUS NODE POINT

            xStartP = xEndP
            yStartP = yEndP
            L = xptmove
            m = yptmove

        Next i

    End Sub

End Module
