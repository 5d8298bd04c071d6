' Projects the points held in XPLOT, YPLOT and ZPLOT (indices 1 to NDPLOT) onto a 2D drawing
' surface, then draws them as a patterned polyline or as marker shapes. Every routine calls
' P_PSELECTION first and then maps each point the same way. Each coordinate has its plot minimum
' subtracted, is scaled by its axis ratio and by P_SCF, and is shifted by its axis offset. The
' point is then projected by the P3D_M coefficients and offset by P_XORG and P_YORG. Y is flipped
' against P_H because screen Y grows downward. The graph argument is late-bound, so it must
' provide the DrawLine, Fill and Draw methods called here.
Partial Module Module1
    'PLOT3D

    'VARIABLES DECLARATION
    'ASSOCIATED TO PLOT SUBROUTINE

    'Plot subroutines, each corresponding to different kind of plot method
    Public Sub CLINE3D(ByVal graph As Object)
        ' Runs before any drawing, because every routine here draws with P_PKIND.
        P_PSELECTION()
        ' DEL values are drawn lengths and SPA values are gap lengths, both measured along the
        ' projected path in screen units. This gives a long dash, a gap, a short dash and a gap.
        Dim DEL1 As Double = 20
        Dim SPA1 As Double = 5
        Dim DEL2 As Double = 5
        Dim SPA2 As Double = 5
        Dim DLTACC As Double = 0
        Dim DLTPRE As Double = 0
        Dim Ival As Integer = 1
        Dim I As Integer, J As Integer
        Dim XORIG, YORIG, ZORIG, X2D, Y2D As Double
        Dim XPRE, YPRE As Double
        Dim N As Integer, L As Integer, M As Integer
        ' Projects point 1 first so there is a previous position to measure from. When the loop
        ' starts at N = 1 it measures point 1 against itself, which adds a zero-length segment.
        XORIG = (XPLOT(1) - XMINPLOT) * P_XRA * P_SCF + P_XS
        YORIG = (YPLOT(1) - YMINPLOT) * P_YRA * P_SCF + P_YS
        ZORIG = (ZPLOT(1) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
        XPRE = P_XORG + P3D_M11 * XORIG + P3D_M12 * YORIG + P3D_M13 * ZORIG
        YPRE = P_YORG + P3D_M21 * XORIG + P3D_M22 * YORIG + P3D_M23 * ZORIG

        I = Int(XPRE)
        ' Int floors the value, and the result becomes the pixel row after Y is flipped against
        ' P_H.
        J = Int(P_H - YPRE)
        For N = 1 To NDPLOT
            XORIG = (XPLOT(N) - XMINPLOT) * P_XRA * P_SCF + P_XS
            YORIG = (YPLOT(N) - YMINPLOT) * P_YRA * P_SCF + P_YS
            ZORIG = (ZPLOT(N) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            X2D = P_XORG + P3D_M11 * XORIG + P3D_M12 * YORIG + P3D_M13 * ZORIG
            Y2D = P_YORG + P3D_M21 * XORIG + P3D_M22 * YORIG + P3D_M23 * ZORIG

            ' Screen-space length of the segment from the previous projected point to this one. It
            ' is measured on the unrounded coordinates, so rounding does not build up in the
            ' pattern.
            DLTPRE = Math.Sqrt(Math.Pow(X2D - XPRE, 2) + Math.Pow(Y2D - YPRE, 2))
            DLTACC = DLTACC + DLTPRE
            L = Int(X2D)
            M = Int(P_H - Y2D)
            ' The pattern state machine. Ival 1 and 3 draw, and Ival 2 and 4 skip. The segment
            ' that reaches a threshold switches the state, and DLTACC restarts at that segment's
            ' length. With 4-unit segments the totals run 0, 4, 8, 12 and 16, all drawn. The total
            ' 20 reaches DEL1, so that segment is skipped and Ival becomes 2 with DLTACC at 4. The
            ' next total, 8, reaches SPA1, so that segment is drawn as the start of the short
            ' dash.
            If Ival = 1 And DLTACC < DEL1 Then
                graph.DrawLine(P_PKIND, I, J, L, M)
            ElseIf Ival = 1 And DLTACC >= DEL1 Then
                Ival = 2
                DLTACC = DLTPRE
            ElseIf Ival = 2 And DLTACC < SPA1 Then
            ElseIf Ival = 2 And DLTACC >= SPA1 Then
                ' A gap has just ended, so the segment that closes it is drawn as the start of the
                ' next dash.
                Ival = 3
                DLTACC = DLTPRE
                graph.DrawLine(P_PKIND, I, J, L, M)
            ElseIf Ival = 3 And DLTACC < DEL2 Then
                graph.DrawLine(P_PKIND, I, J, L, M)
            ElseIf Ival = 3 And DLTACC >= DEL2 Then
                Ival = 4
                DLTACC = DLTPRE
            ElseIf Ival = 4 And DLTACC < SPA2 Then
            ElseIf Ival = 4 And DLTACC >= SPA2 Then
                ' Wraps back to the long dash, so the pattern repeats along the whole polyline.
                Ival = 1
                DLTACC = DLTPRE
                graph.DrawLine(P_PKIND, I, J, L, M)
            End If
            ' The current point becomes the start of the next segment, in both exact and pixel
            ' form.
            XPRE = X2D
            YPRE = Y2D
            I = L
            J = M
        Next N
    End Sub

    ''' <summary>
    ''' Draws the same projected polyline with six states: a long dash of 18, then two short dashes
    ''' of 5, each followed by a gap of 5. It uses the same threshold rule as CLINE3D.
    ''' </summary>
    Public Sub WLINE3D(ByVal graph As Object)
        P_PSELECTION()
        Dim DEL1 As Double = 18
        Dim SPA1 As Double = 5
        Dim DEL2 As Double = 5
        Dim SPA2 As Double = 5
        Dim DEL3 As Double = 5
        Dim SPA3 As Double = 5
        Dim DLTACC As Double = 0
        Dim DLTPRE As Double = 0
        Dim Ival As Integer = 1
        Dim N As Integer, XORIG, YORIG, ZORIG, X2D, Y2D As Double
        Dim XPRE, YPRE As Double
        Dim L As Integer, M As Integer, XM, YM As Integer
        XORIG = (XPLOT(1) - XMINPLOT) * P_XRA * P_SCF + P_XS
        YORIG = (YPLOT(1) - YMINPLOT) * P_YRA * P_SCF + P_YS
        ZORIG = (ZPLOT(1) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
        XPRE = P_XORG + P3D_M11 * XORIG + P3D_M12 * YORIG + P3D_M13 * ZORIG
        YPRE = P_YORG + P3D_M21 * XORIG + P3D_M22 * YORIG + P3D_M23 * ZORIG

        L = Int(XPRE)
        M = Int(P_H - YPRE)
        For N = 1 To NDPLOT
            XORIG = (XPLOT(N) - XMINPLOT) * P_XRA * P_SCF + P_XS
            YORIG = (YPLOT(N) - YMINPLOT) * P_YRA * P_SCF + P_YS
            ZORIG = (ZPLOT(N) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            X2D = P_XORG + P3D_M11 * XORIG + P3D_M12 * YORIG + P3D_M13 * ZORIG
            Y2D = P_YORG + P3D_M21 * XORIG + P3D_M22 * YORIG + P3D_M23 * ZORIG

            DLTPRE = Math.Sqrt(Math.Pow(X2D - XPRE, 2) + Math.Pow(Y2D - YPRE, 2))
            DLTACC = DLTACC + DLTPRE
            XM = Int(X2D)
            YM = Int(P_H - Y2D)
            ' Odd states (1, 3 and 5) draw and even states skip. A segment that reaches a
            ' threshold moves to the next state and restarts DLTACC with its own length.
            If Ival = 1 And DLTACC < DEL1 Then
                graph.DrawLine(P_PKIND, L, M, XM, YM)
            ElseIf Ival = 1 And DLTACC >= DEL1 Then
                Ival = 2
                DLTACC = DLTPRE
            ElseIf Ival = 2 And DLTACC < SPA1 Then
            ElseIf Ival = 2 And DLTACC >= SPA1 Then
                Ival = 3
                DLTACC = DLTPRE
                graph.DrawLine(P_PKIND, L, M, XM, YM)
            ElseIf Ival = 3 And DLTACC < DEL2 Then
                graph.DrawLine(P_PKIND, L, M, XM, YM)
            ElseIf Ival = 3 And DLTACC >= DEL2 Then
                Ival = 4
                DLTACC = DLTPRE
            ElseIf Ival = 4 And DLTACC < SPA2 Then
            ElseIf Ival = 4 And DLTACC >= SPA2 Then
                Ival = 5
                DLTACC = DLTPRE
                graph.DrawLine(P_PKIND, L, M, XM, YM)
            ElseIf Ival = 5 And DLTACC < DEL3 Then
                graph.DrawLine(P_PKIND, L, M, XM, YM)
            ElseIf Ival = 5 And DLTACC >= DEL3 Then
                Ival = 6
                DLTACC = DLTPRE
            ElseIf Ival = 6 And DLTACC < SPA3 Then
            ElseIf Ival = 6 And DLTACC >= SPA3 Then
                ' The last gap wraps back to the long dash.
                Ival = 1
                DLTACC = DLTPRE
                graph.DrawLine(P_PKIND, L, M, XM, YM)
            End If
            XPRE = X2D
            YPRE = Y2D
            L = XM
            M = YM
        Next N
    End Sub

    'Point plot
    Public Sub CPLOT3D(ByVal graph As Object)
        Dim N As Integer, XORIG, YORIG, ZORIG, X2D, Y2D As Double
        Dim L As Integer, M As Integer
        P_PSELECTION()
        For N = 1 To NDPLOT
            XORIG = (XPLOT(N) - XMINPLOT) * P_XRA * P_SCF + P_XS
            YORIG = (YPLOT(N) - YMINPLOT) * P_YRA * P_SCF + P_YS
            ZORIG = (ZPLOT(N) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            X2D = P_XORG + P3D_M11 * XORIG + P3D_M12 * YORIG + P3D_M13 * ZORIG
            Y2D = P_YORG + P3D_M21 * XORIG + P3D_M22 * YORIG + P3D_M23 * ZORIG

            L = Int(X2D)
            M = Int(P_H - Y2D)
            ' Fills the marker white before outlining it, so earlier lines under the marker are
            ' hidden. The 10 by 10 box starts at L - 5 and M - 5, which centers the circle on the
            ' point.
            graph.FillEllipse(Brushes.White, L - 5, M - 5, 10, 10)
            graph.DrawEllipse(P_PKIND, L - 5, M - 5, 10, 10)
        Next N
    End Sub

    'Point plot SMALLER
    Public Sub CPLOT3DSMALL(ByVal graph As Object)
        Dim N As Integer, XORIG, YORIG, ZORIG, X2D, Y2D As Double
        Dim L As Integer, M As Integer
        P_PSELECTION()
        For N = 1 To NDPLOT
            XORIG = (XPLOT(N) - XMINPLOT) * P_XRA * P_SCF + P_XS
            YORIG = (YPLOT(N) - YMINPLOT) * P_YRA * P_SCF + P_YS
            ZORIG = (ZPLOT(N) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            X2D = P_XORG + P3D_M11 * XORIG + P3D_M12 * YORIG + P3D_M13 * ZORIG
            Y2D = P_YORG + P3D_M21 * XORIG + P3D_M22 * YORIG + P3D_M23 * ZORIG

            L = Int(X2D)
            M = Int(P_H - Y2D)
            ' Same as CPLOT3D but with a 2 by 2 box offset by 1, giving a near-dot marker.
            graph.FillEllipse(Brushes.White, L - 1, M - 1, 2, 2)
            graph.DrawEllipse(P_PKIND, L - 1, M - 1, 2, 2)
        Next N
    End Sub

    'TRIANGLE PLOT
    Public Sub TPLOT3D(ByVal graph As Object)
        Dim N As Integer, XORIG, YORIG, ZORIG, X2D, Y2D As Double
        Dim L As Integer, M As Integer
        P_PSELECTION()
        For N = 1 To NDPLOT
            XORIG = (XPLOT(N) - XMINPLOT) * P_XRA * P_SCF + P_XS
            YORIG = (YPLOT(N) - YMINPLOT) * P_YRA * P_SCF + P_YS
            ZORIG = (ZPLOT(N) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            X2D = P_XORG + P3D_M11 * XORIG + P3D_M12 * YORIG + P3D_M13 * ZORIG
            Y2D = P_YORG + P3D_M21 * XORIG + P3D_M22 * YORIG + P3D_M23 * ZORIG
            L = Int(X2D)
            M = Int(P_H - Y2D)
            ' A new array is built for each point. The apex sits 6 pixels above the point and the
            ' 10-pixel base sits 4 below it, because screen Y grows downward.
            Dim TPP(2) As Point
            TPP(0) = New Point(L, M - 6)
            TPP(1) = New Point(L - 5, M + 4)
            TPP(2) = New Point(L + 5, M + 4)
            graph.FillPolygon(Brushes.White, TPP)
            graph.DrawPolygon(P_PKIND, TPP)
        Next N
    End Sub

    'RECTANGLE PLOT
    Public Sub RPLOT3D(ByVal graph As Object)
        Dim N As Integer, XORIG, YORIG, ZORIG, X2D, Y2D As Double
        Dim L As Integer, M As Integer
        P_PSELECTION()
        For N = 1 To NDPLOT
            XORIG = (XPLOT(N) - XMINPLOT) * P_XRA * P_SCF + P_XS
            YORIG = (YPLOT(N) - YMINPLOT) * P_YRA * P_SCF + P_YS
            ZORIG = (ZPLOT(N) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            X2D = P_XORG + P3D_M11 * XORIG + P3D_M12 * YORIG + P3D_M13 * ZORIG
            Y2D = P_YORG + P3D_M21 * XORIG + P3D_M22 * YORIG + P3D_M23 * ZORIG

            L = Int(X2D)
            M = Int(P_H - Y2D)
            ' A 10 by 10 square centered on the point, filled white and then outlined.
            graph.FillRectangle(Brushes.White, L - 5, M - 5, 10, 10)
            graph.DrawRectangle(P_PKIND, L - 5, M - 5, 10, 10)
        Next N
    End Sub

    'INVERSE TRIANGLE PLOT
    Public Sub NPLOT3D(ByVal graph As Object)
        Dim N As Integer, XORIG, YORIG, ZORIG, X2D, Y2D As Double
        Dim L As Integer, M As Integer
        P_PSELECTION()
        For N = 1 To NDPLOT
            XORIG = (XPLOT(N) - XMINPLOT) * P_XRA * P_SCF + P_XS
            YORIG = (YPLOT(N) - YMINPLOT) * P_YRA * P_SCF + P_YS
            ZORIG = (ZPLOT(N) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            X2D = P_XORG + P3D_M11 * XORIG + P3D_M12 * YORIG + P3D_M13 * ZORIG
            Y2D = P_YORG + P3D_M21 * XORIG + P3D_M22 * YORIG + P3D_M23 * ZORIG

            L = Int(X2D)
            M = Int(P_H - Y2D)
            Dim NPP(2) As Point
            ' The mirror of the TPLOT3D marker: the base is 4 pixels above the point and the apex
            ' is 7 pixels below it.
            NPP(0) = New Point(L - 5, M - 4)
            NPP(1) = New Point(L + 5, M - 4)
            NPP(2) = New Point(L, M + 7)
            graph.FillPolygon(Brushes.White, NPP)
            graph.DrawPolygon(P_PKIND, NPP)
        Next N
    End Sub

End Module
