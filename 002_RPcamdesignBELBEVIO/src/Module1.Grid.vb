Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Module Module1

    ''' <summary>
    ''' The untyped parameter hides the module field graph. With Option Strict Off, DrawLine binds
    ''' late at run time.
    ''' </summary>
    Public Sub GRID(ByVal graph)
        '***********************************************************************
        '*  This program draws both horizontal and vertical grid lines on a *
        '*  plot. *
        '***********************************************************************
        GRIDX(graph) 'draw vertical grid lines
        GRIDY(graph) 'draw horizontal grid lines
    End Sub
    Public Sub GRIDX(ByVal graph)
        '***********************************************************************
        '* This program draws vertical grid lines *
        '***********************************************************************
        Dim gpBlackPen As New Pen(Color.Black, 1) 'change black to drawing color
        Dim YS, YD As Integer
        Dim N, XV As Integer
        ' Plot y grows upward but screen y grows downward, so each y is mirrored as P_H minus the
        ' plot value. Int floors, so pixels round toward minus infinity.
        YS = Int(P_H - P_YS)
        YD = Int(P_H - P_YS - P_YL)
        ' This draws NXPLOT + 1 lines, including both edges. A negative NXPLOT draws none.
        For N = 0 To NXPLOT
            XV = Int(P_XS + N * P_XD)
            graph.DrawLine(gpBlackPen, XV, YS, XV, YD)
        Next
        gpBlackPen.Dispose()
    End Sub
    Public Sub GRIDY(ByVal graph)
        '***********************************************************************
        '* This program draws horizontal grid lines *
        '***********************************************************************
        Dim gpBlackPen As New Pen(Color.Black, 1) 'change black to drawing color
        Dim XS, XD As Integer
        Dim N, YV As Integer
        XS = Int(P_XS)
        XD = Int(P_XS + P_XL)
        For N = 0 To NYPLOT
            YV = Int(P_H - P_YS - N * P_YD)
            graph.DrawLine(gpBlackPen, XS, YV, XD, YV)
        Next
        gpBlackPen.Dispose()
    End Sub
    Public Sub GRIDLX(ByVal graph)
        '***********************************************************************
        '*  This program draw vertical grid lines *
        '*  with logarithmic scaling. *
        '***********************************************************************
        Dim gpBlackPen As New Pen(Color.Black, 1) 'change black to drawing color

        Dim N, X1, Y1, Y2 As Integer
        Dim M, MAX, MIN As Integer
        ' The decade width P_XD, measured in P_SCF units, picks the minor lines. At 4 or more
        ' there are nine lines (M = 1..9). Between 2 and 4 there are five (M = 1..5). At 2 or less
        ' the step is 4, so M = 1 and 5.
        If P_XD >= 4 * P_SCF Then
            MAX = 9
        Else
            MAX = 5
        End If
        If P_XD <= 2 * P_SCF Then
            MIN = 4
        Else
            MIN = 1
        End If
        Y1 = Int(P_H - P_YS)
        Y2 = Int(P_H - P_YS - P_YL)
        For N = 0 To NXPLOT - 1
            For M = 1 To MAX Step MIN
                ' Each line is offset Log(M)/P_LD of a decade from decade N. M = 1 gives Log(1) =
                ' 0, the decade start itself.
                X1 = Int(P_XS + (N + Log(M) / P_LD) * P_XD)
                graph.DrawLine(gpBlackPen, X1, Y1, X1, Y2)
            Next M
        Next N
        ' The inner loop never reaches M = 10, so the last decade's end line at P_XS + P_XL is
        ' drawn here.
        X1 = Int(P_XS + P_XL)
        graph.DrawLine(gpBlackPen, X1, Y1, X1, Y2)
        gpBlackPen.Dispose()
    End Sub
    Public Sub GRIDLY(ByVal graph)
        '***********************************************************************
        '*  This program draws horizontal grid lines *
        '*  with logarithmic scaling. *
        '***********************************************************************
        Dim gpBlackPen As New Pen(Color.Black, 1) 'change black to drawing color

        Dim N, X1, X2, YV As Integer
        Dim M, MAX, MIN As Integer
        ' This uses the same density rule as GRIDLX, applied to the decade height P_YD.
        If P_YD >= 4 * P_SCF Then
            MAX = 9
        Else
            MAX = 5
        End If
        If P_YD <= 2 * P_SCF Then
            MIN = 4
        Else
            MIN = 1
        End If
        X1 = Int(P_XS)
        X2 = Int(P_XS + P_XL)
        For N = 0 To NYPLOT - 1
            For M = 1 To MAX Step MIN
                YV = Int(P_H - P_YS - (N + Log(M) / P_LD) * P_YD)
                graph.DrawLine(gpBlackPen, X1, YV, X2, YV)
            Next M
        Next N
        ' This closes the top decade, which the loop stops short of.
        YV = Int(P_H - P_YS - P_YL)
        graph.DrawLine(gpBlackPen, X1, YV, X2, YV)
        gpBlackPen.Dispose()
    End Sub
    Public Sub GRID3D(ByVal graph)
        '***********************************************************************
        '*  This programs draws grid lines using a 3-dimensional coordinate  *
        '*  system. *
        '***********************************************************************
        Dim gpBlackPen As New Pen(Color.Black, 1) 'change black to drawing color

        Dim N, M, L As Integer
        Dim U1, U2, V1, V2, W1 As Double
        Dim XS, YS, XD, YD As Integer
        ' The first family runs parallel to x, one line per (y, z) grid node. That is
        ' (NYPLOT+1)*(NZPLOT+1) lines.
        U1 = P_XS 'X-axes
        U2 = P_XS + P_XL
        For L = 0 To NZPLOT
            W1 = P_ZS + L * P_ZD
            For M = 0 To NYPLOT
                V1 = P_YS + M * P_YD
                ' Screen point = origin + 3x3 matrix rows times (u, v, w). Row 2 is subtracted
                ' from P_H - P_YORG because screen y grows downward.
                XS = Int(P_XORG + P3D_M11 * U1 + P3D_M12 * V1 + P3D_M13 * W1)
                YS = Int(P_H - P_YORG - P3D_M21 * U1 - P3D_M22 * V1 - P3D_M23 * W1)
                XD = Int(P_XORG + P3D_M11 * U2 + P3D_M12 * V1 + P3D_M13 * W1)
                YD = Int(P_H - P_YORG - P3D_M21 * U2 - P3D_M22 * V1 - P3D_M23 * W1)
                graph.DrawLine(gpBlackPen, XS, YS, XD, YD)
            Next M
        Next L
        ' The second family runs parallel to y, one line per (x, z) grid node.
        V1 = P_YS 'Y-axes
        V2 = P_YS + P_YL
        For L = 0 To NZPLOT
            W1 = P_ZS + L * P_ZD
            For N = 0 To NXPLOT
                U1 = P_XS + N * P_XD
                XS = Int(P_XORG + P3D_M11 * U1 + P3D_M12 * V1 + P3D_M13 * W1)
                YS = Int(P_H - P_YORG - P3D_M21 * U1 - P3D_M22 * V1 - P3D_M23 * W1)
                XD = Int(P_XORG + P3D_M11 * U1 + P3D_M12 * V2 + P3D_M13 * W1)
                YD = Int(P_H - P_YORG - P3D_M21 * U1 - P3D_M22 * V2 - P3D_M23 * W1)
                graph.DrawLine(gpBlackPen, XS, YS, XD, YD)
            Next N
        Next L
        ' The third family runs parallel to z, one line per (x, y) grid node.
        W1 = P_ZS 'Z-axes
        Dim W2 As Double = P_ZS + P_ZL
        For M = 0 To NYPLOT
            V1 = P_YS + M * P_YD
            For N = 0 To NXPLOT
                U1 = P_XS + N * P_XD
                XS = Int(P_XORG + P3D_M11 * U1 + P3D_M12 * V1 + P3D_M13 * W1)
                YS = Int(P_H - P_YORG - P3D_M21 * U1 - P3D_M22 * V1 - P3D_M23 * W1)
                XD = Int(P_XORG + P3D_M11 * U1 + P3D_M12 * V1 + P3D_M13 * W2)
                YD = Int(P_H - P_YORG - P3D_M21 * U1 - P3D_M22 * V1 - P3D_M23 * W2)
                graph.DrawLine(gpBlackPen, XS, YS, XD, YD)
            Next N
        Next M
        gpBlackPen.Dispose()
    End Sub

    Public Sub SAAXES(ByVal graph)
        '***********************************************************************
        '* This program draws x, y-axes *
        '***********************************************************************

        AAXISX(graph) 'draw horizontal axis
        AAXISY(graph) 'draw vertical axis
    End Sub

    Public Sub AAXISX(ByVal graph)
        '***********************************************************************
        '* This program draws a horizontal axis *
        '***********************************************************************
        Dim gpBlackPen As New Pen(Color.Black, 1) 'change black to drawing color
        Dim YS, XV, YD, XD As Integer
        Dim N As Integer
        YS = Int(P_H - P_YS)
        ' Ticks rise 0.15*P_SCF above the axis.
        YD = Int(P_H - P_YS - 0.15 * P_SCF)
        'draw x-axes
        For N = 0 To NXPLOT 'draw ticks
            XV = Int(P_XS + N * P_XD)
            graph.DrawLine(gpBlackPen, XV, YS, XV, YD)
        Next
        XV = Int(P_XS)
        ' The axis overshoots the plot by 0.45*P_SCF so the arrowhead clears the last tick. With
        ' P_SCF = 100 that is 45 pixels.
        XD = Int(P_XS + P_XL + 0.45 * P_SCF)
        graph.DrawLine(gpBlackPen, XV, YS, XD, YS)
        'draw arrowhead
        XV = XD
        ' Both barbs run from the tip back to P_XL + 0.1*P_SCF, 12% of P_SCF above and below. With
        ' P_SCF = 100 they are 35 pixels back and 12 pixels either side.
        XD = Int(P_XS + P_XL + 0.1 * P_SCF)
        YD = Int(P_H - P_YS - 0.12 * P_SCF)
        graph.DrawLine(gpBlackPen, XV, YS, XD, YD)
        YD = Int(P_H - P_YS + 0.12 * P_SCF)
        graph.DrawLine(gpBlackPen, XV, YS, XD, YD)
        gpBlackPen.Dispose()
    End Sub

End Module
