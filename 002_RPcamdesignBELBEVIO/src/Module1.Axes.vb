' Draws plot axes onto a graphics object passed in late bound, which Option Strict Off allows.
' ORGAXES places tick marks, axis lines with arrowheads, numeric labels and axis names using
' module-level layout values (P_XS, P_YS, P_X0, P_Y0, P_H, P_SCF) and the plot range. Screen Y is
' always derived as P_H minus an offset, so upward plot values become smaller pixel rows. Text is
' drawn by first setting the shared fields P_XSTR, P_YSTR and D_SYMBOL, then calling a symbol
' routine. The other three subs draw both grids before any axis numbers.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Module Module1

    Public Sub ORGAXES(ByVal graph)

        Dim X(2) As Integer, Y1 As Integer, Y2 As Integer
        Dim XV As Double, YV As Double
        Dim I As Integer, J As Integer, K As Integer, NL As Integer
        Dim X0 As Double, Y0 As Double
        Dim PV1 As Double, YC As Double, X1 As Double, YY1 As Double
        Dim PV2 As Double, PAXV As Double

        'X axis tick marks
        Dim pen As Pen = New Pen(Color.Black, 1)

        ' When the Y range crosses zero, X ticks straddle the axis by 0.07*P_SCF each way;
        ' otherwise a 0.15*P_SCF tick sits on the side where the data lies.
        If (YMINPLOT < 0 And YMAXPLOT > 0) Then
            Y1 = Int(P_H - P_Y0 + 0.07 * P_SCF)
            Y2 = Int(P_H - P_Y0 - 0.07 * P_SCF)
        Else
            If (YMAXPLOT > 0) Then
                Y1 = Int(P_H - P_Y0 - 0.15 * P_SCF)
                Y2 = Int(P_H - P_Y0)
            Else
                Y1 = Int(P_H - P_Y0)
                Y2 = Int(P_H - P_Y0 + 0.15 * P_SCF)
            End If
        End If

        For I = 0 To NXPLOT
            X(0) = Int(P_XS + I * P_XD)
            graph.DrawLine(pen, X(0), Y1, X(0), Y2)
        Next I

        'X axis at Y=0 (zero)
        Y1 = Int(P_H - P_Y0)
        X(0) = Int(P_XS)
        ' The axis is extended left past P_XS only when both ranges go negative.
        If (YMINPLOT < 0 And XMINPLOT < 0) Then X(0) = Int(P_XS - 0.45 * P_SCF)

        X(1) = Int(P_XS + P_XL + 0.45 * P_SCF)
        graph.DrawLine(pen, X(0), Y1, X(1), Y1)
        ' The arrowhead starts at the axis tip, and two strokes run back to points 0.12*P_SCF
        ' above and below.
        X(0) = X(1)

        'X axis end tick
        X(1) = Int(P_XS + P_XL + 0.1 * P_SCF)
        Y2 = Int(P_H - P_Y0 - 0.12 * P_SCF)
        graph.DrawLine(pen, X(0), Y1, X(1), Y2)

        Y2 = Int(P_H - P_Y0 + 0.12 * P_SCF)
        graph.DrawLine(pen, X(0), Y1, X(1), Y2)

        If (XMINPLOT < 0 And XMAXPLOT > 0) Then
            X(0) = Int(P_X0 + 0.07 * P_SCF)
            X(1) = Int(P_X0 - 0.07 * P_SCF)
        Else
            If (XMAXPLOT > 0) Then
                X(0) = Int(P_X0)
                X(1) = Int(P_X0 + 0.15 * P_SCF)
            Else
                X(0) = Int(P_X0 - 0.15 * P_SCF)
                X(1) = Int(P_X0)
            End If
        End If

        For I = 0 To NYPLOT
            Y1 = Int(P_H - P_YS - I * P_YD)
            graph.DrawLine(pen, X(0), Y1, X(1), Y1)
        Next I

        'Y axis at X=0 (zero)
        X(0) = Int(P_X0)
        Y1 = Int(P_H - P_YS)
        ' The Y axis starts below P_YS only when X goes negative.
        If (XMINPLOT < 0) Then Y1 = Int(P_H - P_YS + 0.45 * P_SCF)
        Y2 = Int(P_H - P_YS - P_YL - 0.45 * P_SCF)
        graph.DrawLine(pen, X(0), Y1, X(0), Y2)
        Y1 = Y2

        'Y axis end tick
        X(0) = Int(P_X0)
        X(1) = Int(P_X0 - 0.12 * P_SCF)
        Y2 = Int(P_H - P_YS - P_YL - 0.05 * P_SCF)
        graph.DrawLine(pen, X(0), Y1, X(1), Y2)
        X(1) = Int(P_X0 + 0.12 * P_SCF)
        graph.DrawLine(pen, X(0), Y1, X(1), Y2)

        'X Axis Number
        PV1 = Abs(XMINPLOT)
        PV2 = Abs(XMAXPLOT)
        PAXV = PV2
        X0 = XMAXPLOT
        ' The larger magnitude end of the range decides whether labels use scientific notation.
        If PV1 > PV2 Then
            PAXV = PV1
            X0 = XMINPLOT
        End If
        P_NCA = 0   'No scientific notation
        P_NDC = NDXPLOT
        If (PAXV < 0.001 Or PAXV >= 10000.0) Then 'Scientific notation
            P_NCA = 1
            ' Exponent J comes from the log of that magnitude divided by P_LD, and J is kept for
            ' the exponent label below.
            J = Int(Log(PAXV) / P_LD)
            P_DVV = 10 ^ J
        End If

        If (YMINPLOT < 0 And YMAXPLOT > 0) Then
            ' The label row offset depends on whether the axis is mid-plot, at the bottom or at
            ' the top.
            YC = P_Y0 - 17
        Else
            If (YMAXPLOT > 0) Then
                YC = P_Y0 - 15
            Else
                YC = P_Y0 - 10
            End If
        End If

        ' Label step in data units: e.g. range 0 to 10, NXPLOT=10, NVXPLOT=2 gives 2, so a label
        ' lands on every second tick.
        X1 = (XMAXPLOT - XMINPLOT) * NVXPLOT / NXPLOT

        For I = 0 To P_NXVL
            P_NUMBER = XMINPLOT + I * X1
            ' PNUMCHK is called after P_NUMBER is set, and the loop then draws P_CNM and shifts it
            ' by P_LNM.
            PNUMCHK()
            XV = P_XS + I * NVXPLOT * P_XD
            YV = XV - 4.5 * P_LNM
            ' A zero label that would fall left of the Y axis is moved just right of it, so it
            ' does not overlap the axis when Y goes negative.
            If (YV < P_X0 And Abs(P_NUMBER) < 10 ^ -5 And YMINPLOT < 0) Then YV = P_X0 + 3
            P_XSTR = YV
            P_YSTR = YC
            D_SYMBOL = P_CNM
            DSYMBOL(graph)
        Next I

        ' The x10 exponent label is drawn only in scientific mode.
        If (P_NCA = 0) Then GoTo l5
        YV = P_XS + P_XL + 15
        If (YMINPLOT < 0 And YMAXPLOT > 0) Then
            YC = P_Y0 - 18
        Else
            If (YMAXPLOT > 0) Then
                YC = P_Y0 - 11
            Else
                YC = P_Y0 - 6
            End If
        End If
        YV = YV - 30
        YC = YC - 30
        P_XSTR = YV
        P_YSTR = YC
        ' Str gives a positive number a leading space, so the space is trimmed before the exponent
        ' is drawn raised through HDSYMBOL.
        P_CNM = Str(J)
        P_LNM = Len(P_CNM)
        If J > 0 Then
            P_CNM = Right$(P_CNM, P_LNM - 1)
        End If
        D_SYMBOL = "x10"
        DSYMBOL(graph)
        YV = YV + 25
        YC = YC + 5
        P_XSTR = YV
        P_YSTR = YC
        D_SYMBOL = P_CNM
        HDSYMBOL(graph)

        'X Axis Name
l5:     D_SYMBOL = XANAME
        NL = Len(D_SYMBOL)
        XV = P_XS + 0.5 * P_XL - NL * 3
        ' The name is pushed right of the Y axis when centring would put it left of that axis.
        If XV < P_X0 Then XV = P_X0 + 40
        If (YMINPLOT < 0 And YMAXPLOT > 0) Then
            YC = P_Y0 - 42
        Else
            If (YMAXPLOT > 0) Then
                YC = P_Y0 - 35
            Else
                YC = P_Y0 - 30
            End If
        End If

        P_XSTR = XV
        P_YSTR = YC
        GSYMBOL(graph)

        'Y Axis Number
        PV1 = Abs(YMINPLOT)
        PV2 = Abs(YMAXPLOT)
        PAXV = PV2
        Y0 = YMAXPLOT
        If PV1 > PV2 Then
            PAXV = PV1
            Y0 = YMINPLOT
        End If
        P_NCA = 0   'No scientific notation
        P_NDC = NDYPLOT
        If (PAXV < 0.001 Or PAXV >= 10000.0) Then 'Scientific notation
            P_NCA = 1
            J = Int(Log(PAXV) / P_LD)
            P_DVV = 10 ^ J
        End If

        YY1 = (YMAXPLOT - YMINPLOT) * NVYPLOT / NYPLOT

        K = 0

        YV = P_X0 - 10

        For I = 0 To P_NYVL
            P_NUMBER = YMINPLOT + I * YY1
            PNUMCHK()
            ' K records the widest Y label, and the Y axis name is later offset left by it.
            If P_LNM > K Then K = P_LNM
            XV = YV - 7.5 * P_LNM
            YC = P_YS + I * NVYPLOT * P_YD - 3
            ' Same zero-label nudge as on X, here moving it above the X axis.
            If (YC < P_Y0 And Abs(P_NUMBER) < 10 ^ -5 And XMINPLOT < 0) Then YC = P_Y0 + 10
            P_XSTR = XV
            P_YSTR = YC
            D_SYMBOL = P_CNM
            DSYMBOL(graph)
        Next I

        If (P_NCA = 0) Then GoTo l10
        XV = P_X0 - 19
        YC = P_YS + P_YL + 12
        P_XSTR = XV
        P_YSTR = YC
        P_CNM = Str(J)
        P_LNM = Len(P_CNM)
        If J > 0 Then
            P_CNM = Right$(P_CNM, P_LNM - 1)
        End If
        D_SYMBOL = "x10"
        DSYMBOL(graph)
        XV = XV + 25
        YC = YC + 5
        P_XSTR = XV
        P_YSTR = YC
        D_SYMBOL = P_CNM
        HDSYMBOL(graph)

l10:
        'Y Axis Name
        D_SYMBOL = YANAME
        NL = Len(D_SYMBOL)
        YC = P_YS + 0.5 * P_YL - NL * 5
        XV = P_X0 - K * 3 - 40
        ' When both ranges go negative, the name moves to a fixed height above the origin.
        If (XMINPLOT < 0 And YMINPLOT < 0) Then YC = P_Y0 + 40
        P_XSTR = XV
        P_YSTR = YC
        GSYMBOLV(graph)
        pen.Dispose()

    End Sub
    Public Sub LNAXES(ByVal graph)

        GRIDLX(graph)
        GRIDY(graph)
        LAXISNX(graph)
        AXISNY(graph)

    End Sub
    Public Sub NLAXES(ByVal graph)

        GRIDX(graph)
        GRIDLY(graph)
        AXISNX(graph)
        LAXISNY(graph)

    End Sub
    Public Sub LLAXES(ByVal graph)

        GRIDLX(graph)
        GRIDLY(graph)
        LAXISNX(graph)
        LAXISNY(graph)
    End Sub

End Module
