' Reads a 201-step time series from two text files, PIKPOLLEG.DAT and PIKPOLLEG.TRJ, which sit
' three folders above the working directory, and draws it as graph pages on a bitmap shown in
' PictureBox1. Run loads both files and draws page 1. NextP and PrevP move among pages 1 to 4,
' which reuse the arrays filled by that load, so Run must come first. Each page sets the shared
' plot fields (frame, ranges, axis names, NDPLOT, XPLOT, YPLOT, NUMPEN) and then calls a helper
' such as PSCALE, GAXES or SLINE with them, so the order of assignments and calls matters.
' P_INITIALIZE and P_RELEASE bracket every page, and the finished bitmap can be saved as BMP or
' printed.
Option Strict On
Imports System
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Drawing.Imaging

''' <summary>
''' Form whose fields hold the loaded series. They keep their values between clicks, so pages 2 to 4
''' draw whatever the last Run read.
''' </summary>
Public Class RPikpolleg



    '------------------------ variables to store on my own ------------------------------

    '-----------【 PIKPOLLEG.DAT 】------------------------------------------------------
    Public Pagemax As Integer = 4
    ''' <summary>
    ''' First field of PIKPOLLEG.DAT; Phead prints it at (10, 17.5) on every page.
    ''' </summary>
    Dim STUDENT_NAME As String
    Dim PROGRAM_NAME As String
    ''' <summary>
    ''' Eight X and Y slots and seven L slots. Exe fills only X(0), Y(0), X(5), Y(5) and L(0) to
    ''' L(5) from the file; the other slots stay 0.
    ''' </summary>
    Dim X(7), Y(7), L(6) As Double
    ''' <summary>
    ''' Last header value of the DAT file. Every time axis on pages 1 and 2 runs from 0 to OPTIME,
    ''' so the plotted time range follows the file.
    ''' </summary>
    Dim OPTIME As Double
    ''' <summary>
    ''' Step count, set to 201 by Exe rather than read. Every series loop and every skeleton loop
    ''' runs from 1 to ND.
    ''' </summary>
    Dim ND As Integer
    ''' <summary>
    ''' Time of each step at indices 1 to 201, with index 0 never filled. The DAT read fills it
    ''' first and the TRJ read then overwrites it, so the TRJ times are the ones plotted.
    ''' </summary>
    Dim TM(210) As Double
    ''' <summary>
    ''' Start and finish values for X_P, Y_P and φ. Phead shows them only as "start→finish" text;
    ''' the curves come from the per-step arrays.
    ''' </summary>
    Dim XPS As Double
    Dim XPF As Double
    Dim YPS As Double
    Dim YPF As Double
    Dim PHIS As Double
    Dim PHIF As Double

    '-----------【 PIKPOLLEG.TRJ 】------------------------------------------------------
    '/* << X_P@, DX_P@, DDX_P@ >> */
    Dim XP(210), DXP(210), DDXP(210) As Double
    '/* << Y_P@, DY_P@, DDY_P@ >> */
    Dim YP(210), DYP(210), DDYP(210) As Double
    '/* << PHI_P@, DPHI_P@, DDPHI_P@ >> */
    Dim PHI(210), DPHI(210), DDPHI(210) As Double
    '/* << THE_i@, DTHE_i@, DDTHE_i@ >> */
    Dim THE(210, 3), DTHE(210, 3), DDTHE(210, 3) As Double
    '/* << X_J@, Y_J@ >> */
    Dim XJ(210, 7), YJ(210, 7) As Double

    ''' <summary>
    ''' Draws the page chosen by P_page into graph, which P_INITIALIZE must have created. Page 1
    ''' also rereads both data files. Pages 1 and 2 each lay out three rows of three curves against
    ''' time. Page 3 overlays all skeleton poses, and page 4 animates them one step at a time.
    ''' </summary>
    Private Sub Exe()

        ' There is no Catch, so an exception from Input or a helper still leaves Exe and reaches
        ' the click handler, but only after the Finally block has run.
        Try
        ' A P_page outside 1 to 4 matches no Case and leaves the new blank bitmap. The buttons
        ' keep it within 1 to Pagemax.
        Select Case P_page
            Case 1

                ' Fields are read in a fixed order: STUDENT_NAME, PROGRAM_NAME, two point pairs,
                ' six L values, six start and finish values, OPTIME, then 19 numbers for each
                ' step. A missing or extra field shifts every value read after it.
                FileOpen(1, "../../../PIKPOLLEG.DAT", OpenMode.Input)

                '/* 1. Title and Control */
                Input(1, STUDENT_NAME)
                Input(1, PROGRAM_NAME)

                '/* 2. Body Control */
                Input(1, X(0))
                Input(1, Y(0))
                Input(1, X(5))
                Input(1, Y(5))

                Input(1, L(0))
                Input(1, L(1))
                Input(1, L(2))
                Input(1, L(3))
                Input(1, L(4))
                Input(1, L(5))

                Input(1, XPS)
                Input(1, XPF)
                Input(1, YPS)
                Input(1, YPF)
                Input(1, PHIS)
                Input(1, PHIF)
                Input(1, OPTIME)


                ' ND is fixed here, not taken from the file. A DAT file with fewer than 201 rows
                ' makes Input throw at end of file, and rows past 201 are never read.
                ND = 201
                ' NDPLOT serves both as the bound of the two read loops and as the point count set
                ' up for the plot helpers.
                NDPLOT = ND

                For i = 1 To NDPLOT

                    ' Each DAT row holds 19 numbers. The first is the time, then value, rate and
                    ' second rate for X_P, Y_P and φ, then the same three for each of THE(i, 0) to
                    ' THE(i, 2); the axis units m, m/s and m/s^2 on page 1 match that order.
                    Input(1, TM(i))
                    Input(1, XP(i))
                    Input(1, DXP(i))
                    Input(1, DDXP(i))
                    Input(1, YP(i))
                    Input(1, DYP(i))
                    Input(1, DDYP(i))
                    Input(1, PHI(i))
                    Input(1, DPHI(i))
                    Input(1, DDPHI(i))

                    Input(1, THE(i, 0))
                    Input(1, DTHE(i, 0))
                    Input(1, DDTHE(i, 0))
                    Input(1, THE(i, 1))
                    Input(1, DTHE(i, 1))
                    Input(1, DDTHE(i, 1))
                    Input(1, THE(i, 2))
                    Input(1, DTHE(i, 2))
                    Input(1, DDTHE(i, 2))

                Next i


                ' Must be closed before the TRJ file is opened, because both files use file number
                ' 1.
                FileClose(1)

                ' Same step count as the DAT file. Each row holds a time and seven x, y pairs
                ' stored at indices 0 to 6 of XJ and YJ.
                FileOpen(1, "../../../PIKPOLLEG.TRJ", OpenMode.Input)


                For i = 1 To NDPLOT

                    ' Replaces the time read from the DAT file for this step.
                    Input(1, TM(i))
                    Input(1, XJ(i, 0))
                    Input(1, YJ(i, 0))
                    Input(1, XJ(i, 1))
                    Input(1, YJ(i, 1))
                    Input(1, XJ(i, 2))
                    Input(1, YJ(i, 2))
                    Input(1, XJ(i, 3))
                    Input(1, YJ(i, 3))
                    Input(1, XJ(i, 4))
                    Input(1, YJ(i, 4))
                    Input(1, XJ(i, 5))
                    Input(1, YJ(i, 5))
                    Input(1, XJ(i, 6))
                    Input(1, YJ(i, 6))

                Next i

                FileClose(1)


                ' Every page begins with PLOTS, then the common header from Phead, then its own
                ' title placed by PSYMBOL at (1.0, 16).
                PLOTS(graph)

                Phead()

                PXSYMBOL = 1.0
                PYSYMBOL = 16
                SYMBOL = "Foot motion"
                PSYMBOL(graph)

                ' First row of page 1 uses a 10 by 6 frame at origin (2.0, 8.5). The rows below
                ' reuse the frame at Y0PLOT 0.8 and -6.9, so rows sit 8.5 - 0.8 = 7.7 units apart.
                X0PLOT = 2.0
                Y0PLOT = 8.5
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 2
                XMINPLOT = 0.0
                YMINPLOT = -1.0
                ' The time axis spans 0 to OPTIME on every graph, so all curves on a page share
                ' one time scale.
                XMAXPLOT = OPTIME
                YMAXPLOT = 1.0
                XANAME = "TIME sec"
                YANAME = "X_P@ m"

                NDPLOT = ND

                ' PSCALE takes no arguments, so the frame, range and count fields above must
                ' already hold this graph's values when it is called.
                PSCALE()

                ' XPLOT is filled with times only on the first graph of each row. The rate and
                ' second-rate graphs that follow replace only YPLOT and reuse these times.
                For i = 1 To NDPLOT
                    XPLOT(i) = TM(i)
                    YPLOT(i) = XP(i)
                Next i

                ' The first graph of each row calls GAXES; the two overlaid graphs call AYAXIS
                ' instead, after setting X0APLOT.
                GAXES(graph)

                ' Pens 1, 2 and 3 tell apart the value, rate and second-rate curves of a row.
                NUMPEN = 1
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = 8.5
                ' Computed before XFPLOT and XSPLOT are reassigned, so it uses the previous
                ' graph's frame: 10.0 - 0.0 = 10.0.
                X0APLOT = XFPLOT - XSPLOT
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 1
                XMINPLOT = 0.0
                YMINPLOT = -2.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 2.0
                XANAME = "TIME sec"
                YANAME = "X^^・@_P@ m/s"

                PSCALE()

                For i = 1 To NDPLOT
                    YPLOT(i) = DXP(i)
                Next i

                AYAXIS(graph)

                NUMPEN = 2
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = 8.5
                ' Same formula plus 2.0, giving 12.0, so this axis stands 2 units beyond the one
                ' at 10.0.
                X0APLOT = XFPLOT - XSPLOT + 2.0
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 1
                XMINPLOT = 0.0
                YMINPLOT = -4.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 4.0
                XANAME = "TIME sec"
                YANAME = "X^^‥@_P@ m/s^2"

                PSCALE()

                For i = 1 To NDPLOT
                    YPLOT(i) = DDXP(i)
                Next i

                AYAXIS(graph)

                NUMPEN = 3
                SLINE(graph)


                ' Second row, for Y_P, at Y0PLOT 0.8. XPLOT is refilled with the same times.
                X0PLOT = 2.0
                Y0PLOT = 0.8
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 2
                XMINPLOT = 0.0
                YMINPLOT = -1.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 1.0
                XANAME = "TIME sec"
                YANAME = "Y_P@ m"


                PSCALE()

                For i = 1 To NDPLOT
                    XPLOT(i) = TM(i)
                    YPLOT(i) = YP(i)
                Next i

                GAXES(graph)

                NUMPEN = 1
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = 0.8
                X0APLOT = XFPLOT - XSPLOT
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 1
                XMINPLOT = 0.0
                YMINPLOT = -2.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 2.0
                XANAME = "TIME sec"
                YANAME = "Y^^・@_P@ m/s"

                PSCALE()

                For i = 1 To NDPLOT
                    YPLOT(i) = DYP(i)
                Next i

                AYAXIS(graph)

                NUMPEN = 2
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = 0.8
                X0APLOT = XFPLOT - XSPLOT + 2.0
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 1
                XMINPLOT = 0.0
                YMINPLOT = -4.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 4.0
                XANAME = "TIME sec"
                YANAME = "Y^^‥@_P@ m/s^2"

                PSCALE()

                For i = 1 To NDPLOT
                    YPLOT(i) = DDYP(i)
                Next i

                AYAXIS(graph)

                NUMPEN = 3
                SLINE(graph)


                ' Third row, for φ in degrees. Its ranges are ±90, ±200 and ±400, where the
                ' position rows use ±1, ±2 and ±4.
                X0PLOT = 2.0
                Y0PLOT = -6.9
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 2
                XMINPLOT = 0.0
                YMINPLOT = -90.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 90.0
                XANAME = "TIME sec"
                YANAME = "φ°"

                PSCALE()

                For i = 1 To NDPLOT
                    XPLOT(i) = TM(i)
                    YPLOT(i) = PHI(i)
                Next i

                GAXES(graph)

                NUMPEN = 1
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = -6.9
                X0APLOT = XFPLOT - XSPLOT
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 1
                XMINPLOT = 0.0
                YMINPLOT = -200.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 200.0
                XANAME = "TIME sec"
                YANAME = "φ^^・@°/s"

                PSCALE()

                For i = 1 To NDPLOT
                    YPLOT(i) = DPHI(i)
                Next i

                AYAXIS(graph)

                NUMPEN = 2
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = -6.9
                X0APLOT = XFPLOT - XSPLOT + 2.0
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 1
                XMINPLOT = 0.0
                YMINPLOT = -400.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 400.0
                XANAME = "TIME sec"
                YANAME = "φ^^‥@°/s^2"

                PSCALE()

                For i = 1 To NDPLOT
                    YPLOT(i) = DDPHI(i)
                Next i

                AYAXIS(graph)

                NUMPEN = 3
                SLINE(graph)


            ' Page 2 uses the same three-row layout for THE(i, 0), THE(i, 1) and THE(i, 2), each
            ' with value, rate and second rate. It reads no file and draws the arrays left by the
            ' last Run.
            Case 2
                PLOTS(graph)

                Phead()

                PXSYMBOL = 1.0
                PYSYMBOL = 16
                SYMBOL = "Input joint angles"
                PSYMBOL(graph)

                X0PLOT = 2.0
                Y0PLOT = 8.5
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                ' NDYPLOT is 0 on every graph of this page, where page 1 uses 2 for the value
                ' graphs and 1 for the others.
                NDYPLOT = 0
                XMINPLOT = 0.0
                ' On all three rows, angle values span ±180 degrees, rates ±100 and second rates
                ' ±200.
                YMINPLOT = -180.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 180.0
                XANAME = "TIME sec"
                YANAME = "θ_0@ °"

                PSCALE()

                For i = 1 To NDPLOT
                    XPLOT(i) = TM(i)
                    YPLOT(i) = THE(i, 0)
                Next i

                GAXES(graph)

                NUMPEN = 1
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = 8.5
                X0APLOT = XFPLOT - XSPLOT
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 0
                XMINPLOT = 0.0
                YMINPLOT = -100.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 100.0
                XANAME = "TIME sec"
                YANAME = "θ^^・@_0@ °/s"

                PSCALE()

                For i = 1 To NDPLOT
                    YPLOT(i) = DTHE(i, 0)
                Next i

                AYAXIS(graph)

                NUMPEN = 2
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = 8.5
                X0APLOT = XFPLOT - XSPLOT + 2.0
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 0
                XMINPLOT = 0.0
                YMINPLOT = -200.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 200.0
                XANAME = "TIME sec"
                YANAME = "θ^^‥@_0@ °/s^2"

                PSCALE()

                For i = 1 To NDPLOT
                    YPLOT(i) = DDTHE(i, 0)
                Next i

                AYAXIS(graph)

                NUMPEN = 3
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = 0.8
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 0
                XMINPLOT = 0.0
                YMINPLOT = -180.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 180.0
                XANAME = "TIME sec"
                YANAME = "θ_1@ °"

                PSCALE()

                For i = 1 To NDPLOT
                    XPLOT(i) = TM(i)
                    YPLOT(i) = THE(i, 1)
                Next i

                GAXES(graph)

                NUMPEN = 1
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = 0.8
                X0APLOT = XFPLOT - XSPLOT
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 0
                XMINPLOT = 0.0
                YMINPLOT = -100.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 100.0
                XANAME = "TIME sec"
                YANAME = "θ^^・@_1@ °/s"

                PSCALE()

                For i = 1 To NDPLOT
                    YPLOT(i) = DTHE(i, 1)
                Next i

                AYAXIS(graph)

                NUMPEN = 2
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = 0.8
                X0APLOT = XFPLOT - XSPLOT + 2.0
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 0
                XMINPLOT = 0.0
                YMINPLOT = -200.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 200.0
                XANAME = "TIME sec"
                YANAME = "θ^^‥@_1@ °/s^2"

                PSCALE()

                For i = 1 To NDPLOT
                    YPLOT(i) = DDTHE(i, 1)
                Next i

                AYAXIS(graph)

                NUMPEN = 3
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = -6.9
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 0
                XMINPLOT = 0.0
                YMINPLOT = -180.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 180.0
                XANAME = "TIME sec"
                YANAME = "θ_2@ °"

                PSCALE()

                For i = 1 To NDPLOT
                    XPLOT(i) = TM(i)
                    YPLOT(i) = THE(i, 2)
                Next i

                GAXES(graph)

                NUMPEN = 1
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = -6.9
                X0APLOT = XFPLOT - XSPLOT
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 0
                XMINPLOT = 0.0
                YMINPLOT = -100.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 100.0
                XANAME = "TIME sec"
                YANAME = "θ^^・@_2@ °/s"

                PSCALE()

                For i = 1 To NDPLOT
                    YPLOT(i) = DTHE(i, 2)
                Next i

                AYAXIS(graph)

                NUMPEN = 2
                SLINE(graph)

                X0PLOT = 2.0
                Y0PLOT = -6.9
                X0APLOT = XFPLOT - XSPLOT + 2.0
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 10.0
                YFPLOT = 6.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 0
                XMINPLOT = 0.0
                YMINPLOT = -200.0
                XMAXPLOT = OPTIME
                YMAXPLOT = 200.0
                XANAME = "TIME sec"
                YANAME = "θ^^‥@_2@ °/s^2"

                PSCALE()

                For i = 1 To NDPLOT
                    YPLOT(i) = DDTHE(i, 2)
                Next i

                AYAXIS(graph)

                NUMPEN = 3
                SLINE(graph)


            ' Page 3 draws every pose into one 14 by 14 frame, with X from -0.5 to 0.5 m and Y
            ' from -1.0 to 0.0 m.
            Case 3
                PLOTS(graph)

                Phead()

                PXSYMBOL = 1.0
                PYSYMBOL = 16
                SYMBOL = "Skeleton diagram"
                PSYMBOL(graph)


                X0PLOT = 2.0
                Y0PLOT = 0.5
                XSPLOT = 0.0
                YSPLOT = 0.0
                XFPLOT = 14.0
                YFPLOT = 14.0
                NXPLOT = 4
                NYPLOT = 4
                NVXPLOT = 1
                NVYPLOT = 1
                NDXPLOT = 2
                NDYPLOT = 2
                XMINPLOT = -0.5
                YMINPLOT = -1.0
                XMAXPLOT = 0.5
                YMAXPLOT = 0.0
                XANAME = "X m"
                YANAME = "Y m"

                NDPLOT = ND
                PSCALE()

                ' The path of index 6 over all 201 steps is drawn first, with pen 2.
                For i = 1 To NDPLOT
                    XPLOT(i) = XJ(i, 6)
                    YPLOT(i) = YJ(i, 6)
                Next i

                GAXES(graph)

                NUMPEN = 2
                SLINE(graph)

                ' Each pass draws step j on top of the earlier ones, so the page ends up showing
                ' all 201 poses at once.
                For j = 1 To ND

                    ' The six points at indices 0 to 5 of step j form one polyline drawn by SLINE
                    ' with pen 1. CPLOT is then called on the same six points with pen 2.
                    NDPLOT = 6
                    XPLOT(1) = XJ(j, 0)
                    YPLOT(1) = YJ(j, 0)
                    XPLOT(2) = XJ(j, 1)
                    YPLOT(2) = YJ(j, 1)
                    XPLOT(3) = XJ(j, 2)
                    YPLOT(3) = YJ(j, 2)
                    XPLOT(4) = XJ(j, 3)
                    YPLOT(4) = YJ(j, 3)
                    XPLOT(5) = XJ(j, 4)
                    YPLOT(5) = YJ(j, 4)
                    XPLOT(6) = XJ(j, 5)
                    YPLOT(6) = YJ(j, 5)

                    NUMPEN = 1
                    SLINE(graph)

                    NUMPEN = 2
                    CPLOT(graph)

                    ' The point (XP(j), YP(j)) comes from the DAT file while the chain comes from
                    ' the TRJ file, so row j of both files has to describe the same step.
                    NDPLOT = 1
                    XPLOT(1) = XP(j)
                    YPLOT(1) = YP(j)
                    NUMPEN = 2
                    PCPLOT(graph)

                    ' Two points, indices 0 and 5, taken at step 1 and not at step j. DCPLOT draws
                    ' this same pair on every pass, using pen 7.
                    NDPLOT = 2
                    NUMPEN = 7
                    XPLOT(1) = XJ(1, 0)
                    YPLOT(1) = YJ(1, 0)
                    XPLOT(2) = XJ(1, 5)
                    YPLOT(2) = YJ(1, 5)
                    DCPLOT(graph)

                Next j

                ' Leaves NDPLOT at ND instead of the 2 set in the last pass.
                NDPLOT = ND

            ' Page 4 animates the motion. For each step j from 1 to 201 it redraws the whole page
            ' with the path of index 6 up to step j and the pose at step j.
            Case 4

                For j = 1 To ND

                    ' PLOTS, Phead and the title are repeated for every frame, all on the same
                    ' bitmap.
                    PLOTS(graph)

                    Phead()

                    PXSYMBOL = 1.0
                    PYSYMBOL = 16
                    SYMBOL = "Skeleton diagram"
                    PSYMBOL(graph)


                    X0PLOT = 2.0
                    Y0PLOT = 0.5
                    XSPLOT = 0.0
                    YSPLOT = 0.0
                    XFPLOT = 14.0
                    YFPLOT = 14.0
                    NXPLOT = 4
                    NYPLOT = 4
                    NVXPLOT = 1
                    NVYPLOT = 1
                    NDXPLOT = 2
                    NDYPLOT = 2
                    XMINPLOT = -0.5
                    YMINPLOT = -1.0
                    XMAXPLOT = 0.5
                    YMAXPLOT = 0.0
                    XANAME = "X m"
                    YANAME = "Y m"

                    ' NDPLOT is ND while PSCALE runs and is cut to j only afterwards. At j = 50,
                    ' for example, the path curve holds the first 50 points of index 6.
                    NDPLOT = ND
                    PSCALE()

                    NDPLOT = j

                    For i = 1 To NDPLOT
                        XPLOT(i) = XJ(i, 6)
                        YPLOT(i) = YJ(i, 6)
                    Next i

                    GAXES(graph)

                    NUMPEN = 2
                    SLINE(graph)

                    NDPLOT = 6
                    XPLOT(1) = XJ(j, 0)
                    YPLOT(1) = YJ(j, 0)
                    XPLOT(2) = XJ(j, 1)
                    YPLOT(2) = YJ(j, 1)
                    XPLOT(3) = XJ(j, 2)
                    YPLOT(3) = YJ(j, 2)
                    XPLOT(4) = XJ(j, 3)
                    YPLOT(4) = YJ(j, 3)
                    XPLOT(5) = XJ(j, 4)
                    YPLOT(5) = YJ(j, 4)
                    XPLOT(6) = XJ(j, 5)
                    YPLOT(6) = YJ(j, 5)

                    NUMPEN = 1
                    SLINE(graph)

                    NUMPEN = 2
                    CPLOT(graph)

                    NDPLOT = 1
                    XPLOT(1) = XP(j)
                    YPLOT(1) = YP(j)
                    NUMPEN = 2
                    PCPLOT(graph)

                    NDPLOT = 2
                    NUMPEN = 7
                    XPLOT(1) = XJ(1, 0)
                    YPLOT(1) = YJ(1, 0)
                    XPLOT(2) = XJ(1, 5)
                    YPLOT(2) = YJ(1, 5)
                    DCPLOT(graph)

                    ' Restored to ND before the frame is shown.
                    NDPLOT = ND

                    ' Refresh shows the frame drawn so far, and Sleep(10) paces the 201 frames to
                    ' about 2 s in total. DoEvents lets the window handle clicks during the loop,
                    ' which is why every button checks graphIsCreated.
                    Me.PictureBox1.Refresh()
                    System.Threading.Thread.Sleep(10)
                    Application.DoEvents()

                Next j
                NDPLOT = ND
        End Select

        Finally
            ' A data file that ends early or holds a bad value makes Input throw. File 1 is closed
            ' and the page released all the same, so the buttons and a new Run still work.
            FileClose(1)
            P_RELEASE()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the header shared by all pages: plot date and time, STUDENT_NAME at (10, 17.5), a
    ''' fixed title, and three lines at X 7.0, stepping down 0.5 from Y 16.0, with start→finish
    ''' values for X_P, Y_P and φ.
    ''' </summary>
    Private Sub Phead()



        '***** SHOW A DATE AND TIME OF PLOTTING *************************

        PLOTDATE(graph)
        PLOTTIME(graph)

        '***** DISPLAY AN OPERATOR'S NAME OR AFFILIATION ***************

        PXSYMBOL = 10.0
        PYSYMBOL = 17.5
        SYMBOL = STUDENT_NAME
        PSYMBOL(graph)

        PXSYMBOL = 1.0
        PYSYMBOL = 17.0
        SYMBOL = "Inverse Kinematics Analysis of Planar One-loop leg mechanism"
        PSYMBOL(graph)

        PXSYMBOL = 3.0
        PYSYMBOL = 16.5
        SYMBOL = "by RPIKPOLLEGR.BAS"
        PSYMBOL(graph)

        PXSYMBOL = 7.0
        PYSYMBOL = 16.0
        ' Str puts a leading space before non-negative numbers and a minus sign before negative
        ' ones. It always uses a period as the decimal separator, so the text does not change with
        ' the system locale.
        SYMBOL = "X_P@:" + Str(XPS) + "→" + Str(XPF)
        PSYMBOL(graph)

        PXSYMBOL = 7.0
        PYSYMBOL = 15.5
        SYMBOL = "Y_P@:" + Str(YPS) + "→" + Str(YPF)
        PSYMBOL(graph)

        PXSYMBOL = 7.0
        PYSYMBOL = 15.0
        SYMBOL = "φ:" + Str(PHIS) + "→" + Str(PHIF)
        PSYMBOL(graph)


    End Sub

    ''' <summary>
    ''' Prepares a blank page. It makes a bitmap the size of PictureBox1's client area, stores a
    ''' Graphics on it in graph for Exe and the helpers, and clears graphIsCreated so the buttons
    ''' stay blocked until P_RELEASE.
    ''' </summary>
    Private Sub P_INITIALIZE()

        Dim OLDIMAGE As Image = Me.PictureBox1.Image
        ' If the client area has zero width or height, the Bitmap constructor throws before
        ' anything is replaced. The old image then stays shown and graphIsCreated stays True.
        Me.PictureBox1.Image = New Bitmap(Me.PictureBox1.ClientRectangle.Width, Me.PictureBox1.ClientRectangle.Height)
        ' The page before is disposed once the new one is shown, so the bitmaps do not pile up.
        If OLDIMAGE IsNot Nothing Then OLDIMAGE.Dispose()
        graph = Graphics.FromImage(Me.PictureBox1.Image)
        graphIsCreated = False

    End Sub

    ''' <summary>
    ''' Disposes only the Graphics. The bitmap stays in PictureBox1.Image, so SaveG and PrintG can
    ''' still use it.
    ''' </summary>
    Private Sub P_RELEASE()

        graph.Dispose()
        graphIsCreated = True

    End Sub

    ''' <summary>
    ''' Always restarts at page 1, the only page that reads the data files.
    ''' </summary>
    Private Sub Run_Click(sender As Object, e As EventArgs) Handles Run.Click

        ' graphIsCreated is True only between pages: P_INITIALIZE clears it and P_RELEASE sets it.
        ' While Exe is still drawing, including the animation loop that calls DoEvents, Run,
        ' NextP, PrevP, SaveG and PrintG clicks are ignored instead of re-entering Exe on a
        ' disposed or half-drawn graph.
        If graphIsCreated Then

            P_INITIALIZE()
            P_page = 1
            Exe()

        End If

    End Sub

    Private Sub NextP_Click(sender As Object, e As EventArgs) Handles NextP.Click

        If graphIsCreated Then

            P_INITIALIZE()
            P_page += 1
            ' Pagemax is 4, so NextP on page 4 redraws page 4 and replays the whole animation.
            If P_page > Pagemax Then P_page = Pagemax
            Exe()

        End If

    End Sub

    Private Sub PrevP_Click(sender As Object, e As EventArgs) Handles PrevP.Click

        If graphIsCreated Then

            P_INITIALIZE()
            P_page = P_page - 1
            ' PrevP on page 1 redraws page 1, which rereads both files.
            If P_page <= 0 Then P_page = 1
            Exe()

        End If

    End Sub

    ''' <summary>
    ''' Saves the bitmap currently shown, but only while no page is being drawn.
    ''' </summary>
    Private Sub SaveG_Click(sender As Object, e As EventArgs) Handles SaveG.Click

        If graphIsCreated Then


            'Save Dialog Box

            Dim fileName As String

            ' Cancelling returns without saving. Otherwise the image is written in BMP format,
            ' whatever extension is typed into the file name.
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                fileName = SaveFileDialog1.FileName

            Else

                Return

            End If

            'Save file

            PictureBox1.Image.Save(fileName, System.Drawing.Imaging.ImageFormat.Bmp)

            MessageBox.Show("Saved in " + fileName)

        End If

    End Sub

    ''' <summary>
    ''' Prints the shown bitmap. The handler is attached before the dialog opens, and Print runs
    ''' only after the user confirms with OK.
    ''' </summary>
    Private Sub PrintG_Click(sender As Object, e As EventArgs) Handles PrintG.Click

        If graphIsCreated Then

            'Print Dialog Box

            Dim pd As New System.Drawing.Printing.PrintDocument()

            AddHandler pd.PrintPage, New PrintPageEventHandler(AddressOf pd_PrintPage)

            Dim pdi As New PrintDialog()

            pdi.Document = pd

            If pdi.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'Print file

                pd.Print()

            End If

        End If

    End Sub


    ''' <summary>
    ''' Called by the PrintDocument for each page it prints. It never sets e.HasMorePages, which
    ''' stays False, so exactly one page comes out with the bitmap drawn at (0, 0).
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, _
      ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        e.Graphics.DrawImage(PictureBox1.Image, 0, 0)
    End Sub

    Private Sub RPikpolleg_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

    End Sub

End Class
