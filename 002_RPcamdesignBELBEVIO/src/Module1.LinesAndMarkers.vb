Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Module Module1

    '******************************************************************************************************************************

    Public Sub CLINE(ByVal graph As Object)
        '****************************************** DATA HANDLING ******************************************
AVTYPE:
        ' Called before any drawing, as in every routine here, ahead of P_PKIND being used as the
        ' pen in each DrawLine call below.
        P_PSELECTION()
        '****************************************** INITIALIZING *******************************************
        Dim CVTH As Double
        ' Pattern lengths are in pixels of the converted coordinates: a 20 long dash, a 5 gap, a 5
        ' short dash and a 5 gap, after which the cycle repeats.
        CVTH = 20
        Dim CTTH As Double
        CTTH = 5
        Dim ODTH As Double
        ODTH = 5

        Dim COTH As Double
        COTH = 5

        ' CTOT is the pixel length run up in the current pattern phase.
        Dim CTOT As Double
        CTOT = 0

        Dim DIST As Double
        DIST = 0

        ' RT is the pattern phase: 1 dash, 2 gap, 3 short dash, 4 gap.
        Dim RT As Integer
        RT = 1
        '**** Line start points ****
        Dim VSX As Double
        ' The first segment starts at point 1 itself, so on I = 1 it has zero length. When NDPLOT
        ' is below 1 the loop never runs, although point 1 is still read here. Example:
        ' XPLOT(1)=12, XMINPLOT=2, P_XRA=3, P_SCF=2, P_XS=10 gives 10*3*2+10 = 70.
        VSX = (XPLOT(1) - XMINPLOT) * P_XRA * P_SCF + P_XS
        Dim VSY As Double
        VSY = (YPLOT(1) - YMINPLOT) * P_YRA * P_SCF + P_YS
        '**** Line end points ****
        Dim VEX As Double
        Dim VEY As Double

        Dim SX As Integer
        Dim DX As Integer
        Dim SY As Integer
        Dim DY As Integer
        Dim I As Integer


        '********************************************** SKIP LINES ***********************************************
        For I = 1 To NDPLOT

            VEX = (XPLOT(I) - XMINPLOT) * P_XRA * P_SCF + P_XS
            VEY = (YPLOT(I) - YMINPLOT) * P_YRA * P_SCF + P_YS

            ' The pattern is applied per whole data segment, and a segment is never split, so each
            ' phase can overshoot its threshold by up to one segment.
            DIST = Sqrt((VEX - VSX) ^ 2 + (VEY - VSY) ^ 2)

            CTOT = CTOT + DIST

            SX = Int(VSX)
            ' Subtracting from P_H turns upward plot Y into downward screen Y, and Int floors the
            ' result; for example, P_H=300 and VSY=50 gives SY=250.
            SY = Int(P_H - VSY)
            DX = Int(VEX)
            DY = Int(P_H - VEY)


            ' DRAW ONLY LINE SECTIONS
            If RT = 1 And CTOT < CVTH Then
                ''''''''''''''
                graph.DrawLine(P_PKIND, SX, SY, DX, DY)
                ''''''''''''''

            ElseIf RT = 1 And CTOT >= CVTH Then
                ' Crossing a threshold moves to the next phase and restarts the count with this
                ' segment's length, so the crossing segment counts toward the new phase and, being
                ' in a gap, is not drawn. With 8 px segments, totals of 8 and 16 draw, 24 reaches
                ' 20, phase 2 starts at 8, and the next segment brings it to 16, past 5, into
                ' phase 3.
                RT = 2
                CTOT = DIST

            ElseIf RT = 2 And CTOT < CTTH Then

            ElseIf RT = 2 And CTOT >= CTTH Then
                ' Entering a drawn phase draws the crossing segment at once, so it becomes the
                ' first piece of the new dash.
                RT = 3
                CTOT = DIST

                ''''''''''''''
                graph.DrawLine(P_PKIND, SX, SY, DX, DY)
                ''''''''''''''
            ElseIf RT = 3 And CTOT < ODTH Then
                ''''''''''''''
                graph.DrawLine(P_PKIND, SX, SY, DX, DY)
                ''''''''''''''

            ElseIf RT = 3 And CTOT >= ODTH Then
                ' Short dash done; the crossing segment opens the second gap undrawn.
                RT = 4
                CTOT = DIST

            ElseIf RT = 4 And CTOT < COTH Then

            ElseIf RT = 4 And CTOT >= COTH Then
                ' Phase 4 wraps back to 1, restarting the long dash with this segment drawn.
                RT = 1
                CTOT = DIST

                ''''''''''''''
                graph.DrawLine(P_PKIND, SX, SY, DX, DY)
                ''''''''''''''

            End If


            ' The current end becomes the next start, so consecutive points form a connected
            ' polyline.
            VSX = VEX
            VSY = VEY

        Next I

    End Sub
    ''' <summary>
    ''' Same draw/skip state machine as CLINE, but with six phases: an 18 px dash followed by a gap,
    ''' a dash, a gap, a dash and a gap of 5 px each, where odd phases draw and even phases skip.
    ''' </summary>
    Public Sub WLINE(ByVal graph As Object)
        '****************************************** DATA HANDLING ******************************************
AVTYPE:
        P_PSELECTION()
        '****************************************** INITIALIZING *******************************************
        Dim WLTH As Double
        WLTH = 18
        Dim OSTH As Double
        OSTH = 5
        Dim WSTH As Double
        WSTH = 5
        Dim CTTH As Double
        CTTH = 5
        Dim ODTH As Double
        ODTH = 5
        Dim COTH As Double
        COTH = 5

        Dim CTOT As Double
        CTOT = 0

        Dim DIST As Double
        DIST = 0

        Dim RT As Integer
        RT = 1
        '**** Line start points ****
        Dim VSX As Double
        VSX = (XPLOT(1) - XMINPLOT) * P_XRA * P_SCF + P_XS
        Dim VSY As Double
        VSY = (YPLOT(1) - YMINPLOT) * P_YRA * P_SCF + P_YS
        '**** Line end points ****
        Dim VEX As Double
        Dim VEY As Double
        Dim I As Integer

        Dim SX As Integer
        Dim DX As Integer
        Dim SY As Integer
        Dim DY As Integer

        '********************************************** SKIP LINES ***********************************************
        For I = 1 To NDPLOT

            VEX = (XPLOT(I) - XMINPLOT) * P_XRA * P_SCF + P_XS
            VEY = (YPLOT(I) - YMINPLOT) * P_YRA * P_SCF + P_YS

            DIST = Sqrt((VEX - VSX) ^ 2 + (VEY - VSY) ^ 2)

            ' CTOT carries the length of the segment that opened the current phase, plus each
            ' segment since.
            CTOT = CTOT + DIST

            SX = Int(VSX)
            SY = Int(P_H - VSY)
            DX = Int(VEX)
            DY = Int(P_H - VEY)

            ' DRAW ONLY LINE SECTIONS
            If RT = 1 And CTOT < WLTH Then
                ''''''''''''''
                graph.DrawLine(P_PKIND, SX, SY, DX, DY)
                ''''''''''''''
            ElseIf RT = 1 And CTOT >= WLTH Then
                ' As in CLINE, each phase change restarts CTOT at the crossing segment's length,
                ' and that segment is drawn only when the new phase is odd.
                RT = 2
                CTOT = DIST
                'SKIP SECTIONS
            ElseIf RT = 2 And CTOT < OSTH Then
            ElseIf RT = 2 And CTOT >= OSTH Then
                RT = 3
                CTOT = DIST
                ''''''''''''''
                graph.DrawLine(P_PKIND, SX, SY, DX, DY)
                ''''''''''''''
            ElseIf RT = 3 And CTOT < WSTH Then
                ''''''''''''''
                graph.DrawLine(P_PKIND, SX, SY, DX, DY)
                ''''''''''''''
            ElseIf RT = 3 And CTOT >= WSTH Then
                RT = 4
                CTOT = DIST
                'SKIP SECTIONS
            ElseIf RT = 4 And CTOT < CTTH Then
            ElseIf RT = 4 And CTOT >= CTTH Then
                RT = 5
                CTOT = DIST
                ''''''''''''''
                graph.DrawLine(P_PKIND, SX, SY, DX, DY)
                ''''''''''''''
            ElseIf RT = 5 And CTOT < ODTH Then
                ''''''''''''''
                graph.DrawLine(P_PKIND, SX, SY, DX, DY)
                ''''''''''''''
            ElseIf RT = 5 And CTOT >= ODTH Then
                RT = 6
                CTOT = DIST
                'SKIP SECTIONS
            ElseIf RT = 6 And CTOT < COTH Then
            ElseIf RT = 6 And CTOT >= COTH Then
                ' Phase 6 wraps back to 1, restarting the long dash with this segment drawn.
                RT = 1
                CTOT = DIST
                ''''''''''''''
                graph.DrawLine(P_PKIND, SX, SY, DX, DY)
                ''''''''''''''
            End If

            ' Advances the segment start to this point for the next pass.
            VSX = VEX
            VSY = VEY
        Next I

    End Sub

    ''' <summary>
    ''' Draws a 10 px circle marker centred on each point, with no connecting lines.
    ''' </summary>
    Public Sub CPLOT(ByVal graph As Object)
        Dim PX As Integer, PY As Integer

        '****************************************** INITIALIZING *******************************************

        Dim I As Integer
        P_PSELECTION()
        '****************************************** PLOT CIRCLE ******************************************
        For I = 1 To NDPLOT
            PX = Int((XPLOT(I) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            ' Same mapping as the line routines, written as one expression: P_H minus the scaled Y
            ' minus P_YS equals P_H minus VSY there, so markers land on line vertices.
            PY = Int(P_H - ((YPLOT(I) - YMINPLOT) * P_YRA * P_SCF) - P_YS)

            ' The white fill goes first and the outline second, so the marker hides any line drawn
            ' beneath it earlier; the bounding box starts at the centre minus the radius.
            graph.FillEllipse(Brushes.White, PX - 5, PY - 5, 10, 10)
            graph.DrawEllipse(P_PKIND, PX - 5, PY - 5, 10, 10)
        Next I


    End Sub
    ''' <summary>
    ''' Same as CPLOT, but with a 2 px circle.
    ''' </summary>
    Public Sub CPLOTSMALL(ByVal graph As Object)
        Dim PX As Integer, PY As Integer

        '****************************************** INITIALIZING *******************************************

        Dim I As Integer
        P_PSELECTION()
        '****************************************** PLOT CIRCLE ******************************************
        For I = 1 To NDPLOT
            PX = Int((XPLOT(I) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            PY = Int(P_H - (YPLOT(I) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            graph.FillEllipse(Brushes.White, PX - 1, PY - 1, 2, 2)
            graph.DrawEllipse(P_PKIND, PX - 1, PY - 1, 2, 2)
        Next I

    End Sub

    ''' <summary>
    ''' Same as CPLOT, but with a 20 px circle.
    ''' </summary>
    Public Sub CPLOTLARGE(ByVal graph As Object)
        Dim PX As Integer, PY As Integer

        '****************************************** INITIALIZING *******************************************

        Dim I As Integer
        P_PSELECTION()
        '****************************************** PLOT CIRCLE ******************************************
        For I = 1 To NDPLOT
            PX = Int((XPLOT(I) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            PY = Int(P_H - ((YPLOT(I) - YMINPLOT) * P_YRA * P_SCF) - P_YS)

            graph.FillEllipse(Brushes.White, PX - 10, PY - 10, 20, 20)
            graph.DrawEllipse(P_PKIND, PX - 10, PY - 10, 20, 20)
        Next I

    End Sub

    Public Sub TPLOT(ByVal graph As Object)
        Dim PX As Integer, PY As Integer

        '****************************************** INITIALIZING *******************************************

        Dim I As Integer
        P_PSELECTION()
        '****************************************** PLOT TRIANGLE ******************************************
        For I = 1 To NDPLOT
            PX = Int((XPLOT(I) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            PY = Int(P_H - (YPLOT(I) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            ' Screen Y grows downward, so PY - 6 is an apex above the centre and the base sits 4
            ' px below, giving an upward-pointing triangle.
            Dim TV() As Point = {New Point(PX, PY - 6), New Point(PX - 5, PY + 4), New Point(PX + 5, PY + 4)}

            graph.FillPolygon(Brushes.White, TV)
            graph.DrawPolygon(P_PKIND, TV)
        Next I
    End Sub

    ''' <summary>
    ''' Draws a square marker 10 px wide, centred on the point, with the same fill-then-outline
    ''' order.
    ''' </summary>
    Public Sub RPLOT(ByVal graph As Object)
        Dim PX As Integer, PY As Integer

        '****************************************** INITIALIZING *******************************************

        Dim I As Integer
        P_PSELECTION()
        '****************************************** PLOT RECTANGLE ******************************************
        For I = 1 To NDPLOT
            PX = Int((XPLOT(I) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            PY = Int(P_H - ((YPLOT(I) - YMINPLOT) * P_YRA * P_SCF) - P_YS)

            graph.FillRectangle(Brushes.White, PX - 5, PY - 5, 10, 10)
            graph.DrawRectangle(P_PKIND, PX - 5, PY - 5, 10, 10)
        Next I
    End Sub

    Public Sub NPLOT(ByVal graph As Object)
        Dim PX As Integer, PY As Integer

        '****************************************** INITIALIZING *******************************************

        Dim I As Integer
        P_PSELECTION()
        '****************************************** PLOT TRIANGLE ******************************************
        For I = 1 To NDPLOT
            PX = Int((XPLOT(I) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            PY = Int(P_H - (YPLOT(I) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            ' Mirror of TPLOT: the flat edge sits 4 px above the centre and the apex 7 px below,
            ' so the triangle points down.
            Dim TV() As Point = {New Point(PX - 5, PY - 4), New Point(PX + 5, PY - 4), New Point(PX, PY + 7)}

            graph.FillPolygon(Brushes.White, TV)
            graph.DrawPolygon(P_PKIND, TV)
        Next I
    End Sub

    Public Sub DPLOT(ByVal graph As Object)
        Dim PX As Integer, PY As Integer

        '****************************************** INITIALIZING *******************************************

        Dim I As Integer
        P_PSELECTION()
        '******************************************* PLOT DIAMOND ******************************************
        For I = 1 To NDPLOT
            PX = Int((XPLOT(I) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            PY = Int(P_H - (YPLOT(I) - YMINPLOT) * P_YRA * P_SCF - P_YS)

            ' The four vertices lie 5 px left of, below, right of and above the centre, in that
            ' order, giving a diamond with 10 px diagonals.
            Dim TV() As Point = {New Point(PX - 5, PY), New Point(PX, PY + 5), New Point(PX + 5, PY), New Point(PX, PY - 5)}

            graph.FillPolygon(Brushes.White, TV)
            graph.DrawPolygon(P_PKIND, TV)
        Next I

    End Sub
End Module
