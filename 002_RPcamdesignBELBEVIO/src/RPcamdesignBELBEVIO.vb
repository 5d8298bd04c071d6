' Reads a cam design data file once and then draws one of eight pages of plots on a bitmap shown
' in PictureBox1, chosen by P_page. Run always starts at page 1, which is the only page that loads
' the file into the class arrays; pages 2 to 8 plot whatever those arrays already hold. Each page
' sets the shared plot globals (origin, frame size, axis ranges, XPLOT/YPLOT and NDPLOT) and then
' calls the plotting routines in order. The button handlers bracket each page between P_INITIALIZE
' and P_RELEASE, and graphIsCreated keeps a second page from starting while one is being drawn.
Option Strict Off
Option Explicit On

Imports System.Threading
Public Class RPcamdesignBELBEVIO
    ''' <summary>
    ''' Upper page number for NextP; it must match the highest Case in Exe, because a page past the
    ''' last Case draws nothing but a blank bitmap.
    ''' </summary>
    Public Pagemax As Integer = 8

    Private STUDENT_NAME As String
    Private PROGRAM_NAME As String
    Private PSD(370) As Double
    ''' <summary>
    ''' Arrays are sized 370 but only indices 1 to 361 are filled and plotted; index 0 is never
    ''' used.
    ''' </summary>
    Private RC(370) As Double, XC(370) As Double, YC(370) As Double, ALP(370) As Double
    ''' <summary>
    ''' After loading, all four values have been multiplied by 1000. XP, YP is the fixed point that
    ''' each roller centre is joined to, and RF sets the radius that ROLLERPLOT draws.
    ''' </summary>
    Private XP As Double, YP As Double, RF As Double, QLF As Double
    Private THD(370) As Double, PSIC(370) As Double, PHI(370) As Double
    ''' <summary>
    ''' XB, YB hold roller centre positions for each row of the first data block, scaled by 1000
    ''' like the profile.
    ''' </summary>
    Private XB(370) As Double, YB(370) As Double
    ''' <summary>
    ''' Holds NDPLOT while page 4 borrows it for a two-point line.
    ''' </summary>
    Private NDPLOTB As Integer

    ''' <summary>
    ''' Draws the page in P_page. Every page but 6 ends with one finished plot; page 6 redraws the
    ''' whole bitmap once per animation frame. The Finally block always runs P_RELEASE, so
    ''' graphIsCreated is set back to True even when Input throws or P_page matches no Case.
    ''' </summary>
    Private Sub Exe()
        Dim W As Double, CW As Double, SW As Double
        Try
        Select Case P_page
            Case 1
                ' The relative path is resolved against the working directory, so the file must
                ' sit three folders above it. Values are read in the order the Input calls appear,
                ' with no field names.
                FileOpen(1, "../../../PCAMDESIGNORF.DAT", OpenMode.Input)
                Input(1, STUDENT_NAME)
                Input(1, PROGRAM_NAME)
                Input(1, XP)
                Input(1, YP)
                Input(1, RF)
                Input(1, QLF)
                ' Lengths are scaled by 1000 so that they match the axes labelled in mm on pages 2
                ' to 7. The angle columns THD, PHI, PSIC and ALP are left unscaled.
                XP = XP * 1000
                YP = YP * 1000
                RF = RF * 1000
                QLF = QLF * 1000
                ' First block: 361 records of four values each (THD, PHI, XB, YB).
                For I = 1 To 361
                    Input(1, THD(I))
                    Input(1, PHI(I))
                    Input(1, XB(I))
                    Input(1, YB(I))
                    XB(I) = XB(I) * 1000
                    YB(I) = YB(I) * 1000
                Next I
                ' Second block: 361 records of six values each. The THD values read here replace
                ' those read in the first block.
                For I = 1 To 361
                    Input(1, THD(I))
                    Input(1, RC(I))
                    Input(1, PSIC(I))
                    Input(1, XC(I))
                    Input(1, YC(I))
                    Input(1, ALP(I))
                    XC(I) = XC(I) * 1000
                    YC(I) = YC(I) * 1000
                    RC(I) = RC(I) * 1000
                Next I
                ' Only page 1 fills the arrays. A later page shown without a successful page 1
                ' plots zeros or stale values.
                FileClose(1)
                '
                '-----  PLOT FOLLOWER CENTER  -----
                '
                PLOTS(graph)
                ' Phead is called after PLOTS on every page, so the date, time, name and program
                ' title appear in the same place.
                Phead()
                PXSYMBOL = 1 : PYSYMBOL = 16.4
                SYMBOL = "フォロワ出力角変位"
                PSYMBOL(graph)
                '
                X0PLOT = 2.0 : Y0PLOT = 5.0
                ' The frame settings must all be assigned before PSCALE, which scales from them.
                ' Here the x range 0 to 360 is split into 4 divisions and the y range 120 to 160
                ' into 4.
                XSPLOT = 0.0 : YSPLOT = 0.0
                XFPLOT = 12.0 : YFPLOT = 10.0
                NXPLOT = 4 : NYPLOT = 4
                NVXPLOT = 1 : NVYPLOT = 1
                NDXPLOT = 0 : NDYPLOT = 0
                XMINPLOT = 0.0 : YMINPLOT = 120.0
                XMAXPLOT = 360.0 : YMAXPLOT = 160.0
                XANAME = "θ°"
                YANAME = "φ°"
                PSCALE()
                NDPLOT = 361
                For I = 1 To NDPLOT
                    XPLOT(I) = THD(I)
                    YPLOT(I) = PHI(I)
                Next I
                ' GAXES comes after the data is loaded but before SLINE, so the curve is drawn
                ' over the axes.
                GAXES(graph) : NUMPEN = 1
                SLINE(graph)

            Case 2
                '
                '-----  CAM PROFILE  -----
                '
                PLOTS(graph)
                Phead()
                PXSYMBOL = 1 : PYSYMBOL = 16.4
                SYMBOL = "カム輪郭"
                PSYMBOL(graph)
                '
                X0PLOT = 2.0 : Y0PLOT = 2.0
                XSPLOT = 0.0 : YSPLOT = 0.0
                XFPLOT = 12.0 : YFPLOT = 12.0
                NXPLOT = 24 : NYPLOT = 24
                NVXPLOT = 2 : NVYPLOT = 2
                NDXPLOT = 0 : NDYPLOT = 0
                XMINPLOT = -120.0 : YMINPLOT = -120.0
                XMAXPLOT = 120.0 : YMAXPLOT = 120.0
                XANAME = "x mm"
                YANAME = "y mm"
                PSCALE()
                NDPLOT = 361
                For I = 1 To NDPLOT
                    XPLOT(I) = XC(I)
                    YPLOT(I) = YC(I)
                Next I
                GAXES(graph)
                NUMPEN = 1
                SLINE(graph)
                ' With NDPLOT set to 1, CPLOT marks only the origin (0, 0) over the profile.
                NDPLOT = 1
                XPLOT(1) = 0.0
                YPLOT(1) = 0.0
                CPLOT(graph)

            Case 3
                '
                '-----  CAM PROFILE  -----
                '        変数の軸にはθではなくψ
                '
                PLOTS(graph)
                Phead()
                PXSYMBOL = 1 : PYSYMBOL = 16.4
                SYMBOL = "カム輪郭の座標"
                PSYMBOL(graph)

                X0PLOT = 2.0 : Y0PLOT = -3.0
                XSPLOT = 0.0 : YSPLOT = 0.0
                XFPLOT = 10.0 : YFPLOT = 5.0
                NXPLOT = 4 : NYPLOT = 5
                NVXPLOT = 1 : NVYPLOT = 1
                NDXPLOT = 0 : NDYPLOT = 0
                XMINPLOT = -200.0 : YMINPLOT = -150.0
                XMAXPLOT = 200.0 : YMAXPLOT = 100.0
                XANAME = "ψ °"
                YANAME = "x mm"
                ' NDPLOT is set once here and kept for all three stacked plots on this page.
                NDPLOT = 361
                PSCALE()
                For I = 1 To NDPLOT
                    XPLOT(I) = PSIC(I)
                    YPLOT(I) = XC(I)
                Next I
                GAXES(graph)
                NUMPEN = 1
                SLINE(graph)
                '
                X0PLOT = 2.0 : Y0PLOT = 3.5
                XSPLOT = 0.0 : YSPLOT = 0.0
                XFPLOT = 10.0 : YFPLOT = 5.0
                NXPLOT = 4 : NYPLOT = 5
                NVXPLOT = 1 : NVYPLOT = 1
                NDXPLOT = 0 : NDYPLOT = 0
                XMINPLOT = -200.0 : YMINPLOT = -100.0
                XMAXPLOT = 200.0 : YMAXPLOT = 150.0
                XANAME = "ψ°"
                YANAME = "y mm"
                PSCALE()
                ' Only YPLOT is rewritten here. The second plot reuses the PSIC values left in
                ' XPLOT by the first loop, so the first loop must run before this one.
                For I = 1 To NDPLOT
                    YPLOT(I) = YC(I)
                Next I
                GAXES(graph)
                NUMPEN = 1
                SLINE(graph)
                '
                X0PLOT = 2.0 : Y0PLOT = 10.0
                XSPLOT = 0.0 : YSPLOT = 0.0
                XFPLOT = 10.0 : YFPLOT = 5.0
                NXPLOT = 4 : NYPLOT = 4
                NVXPLOT = 1 : NVYPLOT = 1
                NDXPLOT = 0 : NDYPLOT = 0
                XMINPLOT = -200.0 : YMINPLOT = 0.0
                XMAXPLOT = 200.0 : YMAXPLOT = 80.0
                XANAME = "ψ°"
                YANAME = "r mm"
                PSCALE()
                For I = 1 To NDPLOT
                    XPLOT(I) = PSIC(I)
                    YPLOT(I) = RC(I)
                Next I
                GAXES(graph)
                NUMPEN = 1
                SLINE(graph)

            Case 4
                '
                '-----  CAM PROFILE  -----
                '
                PLOTS(graph)
                Phead()
                PXSYMBOL = 1 : PYSYMBOL = 16.4
                SYMBOL = "カムとフォロワ"
                PSYMBOL(graph)

                X0PLOT = 2.0 : Y0PLOT = 0.0
                XSPLOT = 0.0 : YSPLOT = 0.0
                XFPLOT = 15.0 : YFPLOT = 15.0
                NXPLOT = 6 : NYPLOT = 6
                NVXPLOT = 1 : NVYPLOT = 1
                NDXPLOT = 0 : NDYPLOT = 0
                XMINPLOT = -150.0 : YMINPLOT = -150.0
                XMAXPLOT = 150.0 : YMAXPLOT = 150.0
                XANAME = "x mm"
                YANAME = "y mm"
                PSCALE()
                NDPLOT = 361
                For I = 1 To NDPLOT
                    XPLOT(I) = XC(I)
                    YPLOT(I) = YC(I)
                Next I
                GAXES(graph) : NUMPEN = 1
                SLINE(graph)
                '-----
                NDPLOTB = NDPLOT
                NDPLOT = 2
                XPLOT(1) = XB(1) : YPLOT(1) = YB(1)
                XPLOT(2) = XP : YPLOT(2) = YP
                NUMPEN = 2
                SLINE(graph)
                CPLOT(graph)
                NUMPEN = 2
                NDPLOT = NDPLOTB
                ' J runs 1, 11, 21 and so on up to 361, giving 37 overlaid positions of the cam.
                For J = 1 To 361 Step 10
                    NDPLOT = 361
                    ' W is (J - 1) times DR. For J = 11, W = 10 * DR.
                    W = (J - 1) * DR
                    CW = Math.Cos(W)
                    SW = Math.Sin(W)
                    For I = 1 To NDPLOT
                        ' Each profile point is rotated about the origin by W: x' = x cos W − y
                        ' sin W and y' = x sin W + y cos W. At W = 0 the profile is drawn
                        ' unchanged.
                        XPLOT(I) = CW * XC(I) - SW * YC(I)
                        YPLOT(I) = SW * XC(I) + CW * YC(I)
                    Next I
                    SLINE(graph)
                    NDPLOT = 1
                    ' For this position the roller at row J is drawn, and then a line from XP, YP
                    ' to its centre.
                    XPLOT(1) = XB(J)
                    YPLOT(1) = YB(J)
                    ROLLERPLOT()
                    NDPLOT = 2
                    XPLOT(2) = XB(J)
                    YPLOT(2) = YB(J)
                    XPLOT(1) = XP
                    YPLOT(1) = YP
                    NUMPEN = 2
                    SLINE(graph)
                    NDPLOT = 1
                    CPLOT(graph)
                Next J
                ' After the loop the unrotated profile, the roller at row 1 and its line are drawn
                ' again with pen 1, so they sit on top of the 37 lighter positions.
                NDPLOT = 361
                For I = 1 To NDPLOT
                    XPLOT(I) = XC(I)
                    YPLOT(I) = YC(I)
                Next I
                NUMPEN = 1
                SLINE(graph)
                NDPLOT = 1
                XPLOT(1) = XB(1) : YPLOT(1) = YB(1)
                ROLLERPLOT()
                NDPLOT = 2
                XPLOT(2) = XB(1) : YPLOT(2) = YB(1)
                XPLOT(1) = XP : YPLOT(1) = YP
                NUMPEN = 1
                SLINE(graph)
                NDPLOT = 1
                CPLOT(graph)

            Case 5
                '
                '-----  MOTION STUDY (TRANSLATION)  -----
                '
                PLOTS(graph)
                Phead()
                PXSYMBOL = 1 : PYSYMBOL = 16.4
                SYMBOL = "カム座標系から"
                PSYMBOL(graph)

                X0PLOT = 2.0 : Y0PLOT = 0.0
                XSPLOT = 0.0 : YSPLOT = 0.0
                XFPLOT = 15.0 : YFPLOT = 15.0
                NXPLOT = 6 : NYPLOT = 6
                NVXPLOT = 1 : NVYPLOT = 1
                NDXPLOT = 0 : NDYPLOT = 0
                XMINPLOT = -150.0 : YMINPLOT = -150.0
                XMAXPLOT = 150.0 : YMAXPLOT = 150.0
                XANAME = "x mm"
                YANAME = "y mm"
                PSCALE()
                NDPLOT = 361
                For I = 1 To NDPLOT
                    XPLOT(I) = XC(I)
                    YPLOT(I) = YC(I)
                Next I
                NUMPEN = 1
                SLINE(graph)
                NDPLOT = 1
                XPLOT(1) = 0.0
                YPLOT(1) = 0.0
                CPLOT(graph)
                NUMPEN = 2
                PENTHICK = 1
                ' This page does the opposite of page 4. The cam profile stays fixed and each
                ' roller centre and the point XP, YP are rotated by −W, which shows the roller
                ' path as seen from the cam.
                For J = 1 To 361 Step 10
                    NDPLOT = 1
                    W = (J - 1) * DR
                    ' Rotating by −W undoes the rotation that page 4 applies to the cam. At J = 1,
                    ' W = 0, so the roller stays at XB(1), YB(1).
                    CW = Math.Cos(-W)
                    SW = Math.Sin(-W)
                    XPLOT(1) = CW * XB(J) - SW * YB(J)
                    YPLOT(1) = SW * XB(J) + CW * YB(J)
                    ROLLERPLOT()

                    ' XPLOT(1) still holds the rotated roller centre from just above, so with
                    ' NDPLOT = 2 the line runs from the roller to the rotated XP, YP.
                    XPLOT(2) = CW * XP - SW * YP
                    YPLOT(2) = SW * XP + CW * YP
                    NDPLOT = 2
                    SLINE(graph)
                    CPLOT(graph)
                Next J

            Case 6
                '''     DOTS --- STOP MOTION 
                For K = 1 To 3
                    ' Each frame draws the cam rotated by W and the roller at row J, the same
                    ' combination as one step of page 4.
                    For J = 1 To 361 Step 2
                        W = (J - 1) * DR
                        CW = Math.Cos(W)
                        SW = Math.Sin(W)
                        ' The whole page is drawn again for every frame, so nothing from the
                        ' previous frame is left on the bitmap.
                        PLOTS(graph)
                        Phead()
                        PXSYMBOL = 1 : PYSYMBOL = 16.4
                        SYMBOL = "アニメーション"
                        PSYMBOL(graph)

                        X0PLOT = 2.0 : Y0PLOT = 0.0
                        XSPLOT = 0.0 : YSPLOT = 0.0
                        XFPLOT = 15.0 : YFPLOT = 15.0
                        NXPLOT = 6 : NYPLOT = 6
                        NVXPLOT = 1 : NVYPLOT = 1
                        NDXPLOT = 0 : NDYPLOT = 0
                        XMINPLOT = -150.0 : YMINPLOT = -150.0
                        XMAXPLOT = 150.0 : YMAXPLOT = 150.0
                        XANAME = "x mm"
                        YANAME = "y mm"
                        PSCALE()
                        GAXES(graph) : NUMPEN = 2
                        NDPLOT = 1
                        XPLOT(1) = 0.0
                        YPLOT(1) = 0.0
                        CPLOT(graph)
                        NDPLOT = 361
                        For I = 1 To NDPLOT
                            XPLOT(I) = CW * XC(I) - SW * YC(I)
                            YPLOT(I) = SW * XC(I) + CW * YC(I)
                        Next I
                        SLINE(graph)

                        NDPLOT = 1
                        XPLOT(1) = XB(J)
                        YPLOT(1) = YB(J)
                        ROLLERPLOT()

                        NDPLOT = 2
                        XPLOT(2) = XB(J)
                        YPLOT(2) = YB(J)
                        XPLOT(1) = XP
                        YPLOT(1) = YP
                        NUMPEN = 2
                        SLINE(graph)
                        CPLOT(graph)
                        ' Refresh shows the frame, and Sleep paces the frames. DoEvents lets the
                        ' window repaint during the loop, but button clicks are ignored because
                        ' graphIsCreated stays False until the Finally block runs.
                        PictureBox1.Refresh()
                        Thread.Sleep(10)
                        Application.DoEvents()

                    Next J
                Next K

            Case 7
                '
                '-----  CAM PROFILE  -----
                '
                PLOTS(graph)
                Phead()
                PXSYMBOL = 1 : PYSYMBOL = 16.4
                SYMBOL = "カム輪郭"
                PSYMBOL(graph)

                X0PLOT = 0.0 : Y0PLOT = -6.0
                XSPLOT = 0.0 : YSPLOT = 0.0
                XFPLOT = 20.0 : YFPLOT = 20.0
                NXPLOT = 4 : NYPLOT = 4
                NVXPLOT = 1 : NVYPLOT = 1
                NDXPLOT = 0 : NDYPLOT = 0
                XMINPLOT = -100.0 : YMINPLOT = -100.0
                XMAXPLOT = 100.0 : YMAXPLOT = 100.0
                XANAME = "x mm"
                YANAME = "y mm"
                PSCALE()
                NDPLOT = 361
                For I = 1 To NDPLOT
                    XPLOT(I) = XC(I)
                    YPLOT(I) = YC(I)
                Next I
                NUMPEN = 7
                SLINE(graph)
                NDPLOT = 2
                XPLOT(1) = 0.0 : YPLOT(1) = 0.0
                ' J runs 0 to 355 in steps of 5, giving 72 lines of length 100 from the origin
                ' drawn over the profile.
                For J = 0 To 355 Step 5
                    W = J * DR
                    XPLOT(2) = 100.0 * Math.Cos(W)
                    YPLOT(2) = 100.0 * Math.Sin(W)
                    NUMPEN = 1
                    ' PENTHICK alternates between J values that are multiples of 10 and those that
                    ' are not. For example, J = 10 gets 1 and J = 15 gets 2.
                    If J Mod 10 = 0 Then
                        PENTHICK = 1
                    Else
                        PENTHICK = 2
                    End If
                    ' The four lines at 0, 90, 180 and 270 switch to pen 2, set after the pen 1
                    ' default of this pass.
                    If J = 0 Then NUMPEN = 2
                    If J = 90 Then NUMPEN = 2
                    If J = 180 Then NUMPEN = 2
                    If J = 270 Then NUMPEN = 2
                    SLINE(graph)
                Next J

            Case 8
                '
                '-----  PLOT PRESSURE-ANGLE  -----
                '
                PLOTS(graph)
                Phead()
                PXSYMBOL = 1 : PYSYMBOL = 16.4
                SYMBOL = "圧力角"
                PSYMBOL(graph)

                X0PLOT = 2.0 : Y0PLOT = 5.0
                XSPLOT = 0.0 : YSPLOT = 0.0
                XFPLOT = 12.0 : YFPLOT = 10.0
                NXPLOT = 4 : NYPLOT = 9
                NVXPLOT = 1 : NVYPLOT = 1
                NDXPLOT = 0 : NDYPLOT = 0
                XMINPLOT = 0.0 : YMINPLOT = 0.0
                XMAXPLOT = 360.0 : YMAXPLOT = 90.0
                XANAME = "θ°"
                YANAME = "α°"
                PSCALE()
                ' This plots ALP against THD over 361 points. The y axis runs 0 to 90 in 9
                ' divisions.
                NDPLOT = 361
                For I = 1 To NDPLOT
                    XPLOT(I) = THD(I)
                    YPLOT(I) = ALP(I)
                Next I
                GAXES(graph) : NUMPEN = 1
                SLINE(graph)
        End Select
        Finally
            ' A data file that ends early or holds a bad value makes Input throw. File 1 is closed
            ' and the page released all the same, so the buttons and a new Run still work.
            FileClose(1)
            P_RELEASE()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the date, the time, STUDENT_NAME as read from the file, and a fixed title line near
    ''' the top of the page.
    ''' </summary>
    Private Sub Phead()
        PLOTDATE(graph)
        PLOTTIME(graph)
        PXSYMBOL = 10 : PYSYMBOL = 17.5
        SYMBOL = STUDENT_NAME
        PSYMBOL(graph)
        PXSYMBOL = 1 : PYSYMBOL = 17.0
        SYMBOL = "ローラ端揺動従節板カムの輪郭計算　by　PCAMDESIGNORF.BAS"
        PSYMBOL(graph)
    End Sub

    ''' <summary>
    ''' Draws a circle of radius RF at each of the NDPLOT points in XPLOT/YPLOT, using the scale
    ''' that PSCALE set up.
    ''' </summary>
    Private Sub ROLLERPLOT()
        Dim X As Integer, Y As Integer
        Dim R As Integer, D As Integer
        ' The radius is converted to pixels with the x scale only. For example, with RF = 10 and
        ' P_XRA * P_SCF = 2, R = 20 and D = 40, so the circle box starts 20 pixels left of and
        ' above the centre.
        R = Int(RF * P_XRA * P_SCF)
        D = R * 2
        P_PSELECTION()
        For I = 1 To NDPLOT
            ' The y pixel is taken from P_H, so larger plot values appear higher on the bitmap.
            X = Int((XPLOT(I) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            Y = Int(P_H - (YPLOT(I) - YMINPLOT) * P_YRA * P_SCF - P_YS)
            ' The white fill covers any lines already drawn under the roller, and then the outline
            ' is drawn with the selected pen.
            graph.FillEllipse(Brushes.White, X - R, Y - R, D, D)
            graph.DrawEllipse(P_PKIND, X - R, Y - R, D, D)
        Next I
    End Sub

    ''' <summary>
    ''' Gives each page a fresh bitmap the size of the PictureBox client area and a Graphics object
    ''' for it, which Exe draws into.
    ''' </summary>
    Private Sub P_INITIALIZE()
        ' A new bitmap is made for each page, so nothing from the previous page remains. The
        ' previous one is disposed once the new one is shown, so the bitmaps do not pile up.
        Dim OLDIMAGE As Image = PictureBox1.Image
        PictureBox1.Image = New Bitmap(PictureBox1.ClientRectangle.Width, PictureBox1.ClientRectangle.Height)
        If OLDIMAGE IsNot Nothing Then OLDIMAGE.Dispose()
        graph = Graphics.FromImage(PictureBox1.Image)
        ' While a page is being drawn graphIsCreated is False. Run, NextP, PrevP, SaveG and
        ' PrintG act only when it is True.
        graphIsCreated = False
    End Sub
    ''' <summary>
    ''' Ends a page. Disposing graph is needed because P_INITIALIZE makes a new one for every page.
    ''' </summary>
    Private Sub P_RELEASE()
        graph.Dispose()
        graphIsCreated = True
    End Sub
    ''' <summary>
    ''' Restarts at page 1, so the data file is read again on every Run.
    ''' </summary>
    Private Sub Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Run.Click
        If graphIsCreated Then
            P_INITIALIZE()
            P_page = 1
            Exe()
        End If
    End Sub

    ''' <summary>
    ''' Moves to the next page and redraws it. Page 2 onward relies on the arrays loaded by page 1.
    ''' </summary>
    Private Sub NextP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextP.Click
        If graphIsCreated Then
            P_INITIALIZE()
            P_page += 1
            ' The page is clamped at Pagemax. On page 8, Next stays on 8 and draws it again.
            If P_page > Pagemax Then P_page = Pagemax
            Exe()
        End If
    End Sub
    ''' <summary>
    ''' Moves back one page, but never below 1. Going back to page 1 reads the data file again.
    ''' </summary>
    Private Sub PrevP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrevP.Click
        If graphIsCreated Then
            P_INITIALIZE()
            P_page -= 1 : If P_page <= 0 Then P_page = 1
            Exe()
        End If
    End Sub
    ''' <summary>
    ''' Saves the current page bitmap. Cancelling the dialog leaves without saving.
    ''' </summary>
    Private Sub SaveG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveG.Click
        If graphIsCreated Then
            Dim filename As String
            With SaveFileDialog1
                If (.ShowDialog() = DialogResult.OK) Then
                    filename = .FileName
                Else
                    Exit Sub
                End If
            End With
            ' The bitmap is always written in BMP format, whatever extension the chosen file name
            ' has.
            PictureBox1.Image.Save(filename, System.Drawing.Imaging.ImageFormat.Bmp)
            MessageBox.Show("Saved in " & filename)
        End If
    End Sub
    ''' <summary>
    ''' Prints the bitmap shown in PictureBox1 as a single page, only after the print dialog is
    ''' confirmed.
    ''' </summary>
    Private Sub PrintG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintG.Click
        If graphIsCreated Then
            Dim pd As New System.Drawing.Printing.PrintDocument
            ' The handler is attached to a new PrintDocument on each click, so each print job has
            ' exactly one PrintPage handler.
            AddHandler pd.PrintPage, New Printing.PrintPageEventHandler(AddressOf pd_PrintPage)
            With New PrintDialog
                .Document = pd
                If (.ShowDialog() = DialogResult.OK) Then
                    pd.Print()
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Draws the bitmap at the top-left of the page, at its own size, without scaling it to fit.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        e.Graphics.DrawImage(PictureBox1.Image, 0, 0)
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

    End Sub

End Class
