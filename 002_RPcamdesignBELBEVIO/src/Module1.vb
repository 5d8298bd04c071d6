' Holds the shared page, pen, scaling and projection state for a plotting layer that draws on a
' GDI+ Graphics object, plus the routines that reset it and derive pixel values from it. PLOTS
' clears the page and sets the defaults, including P_SCF, which every scaling routine multiplies
' by, so it runs first. The caller then fills the *PLOT globals and calls one scale routine
' (linear, log X, log Y, log-log or 3D), which writes the P_ pixel fields. The log routines also
' rewrite the axis limits and division counts. LNCONV, NLCONV or LLCONV rewrite the data arrays to
' match before the axis and drawing routines read them.
Partial Module Module1

    'COMMON BLOCK

    Public graph As Graphics
    ''' <summary>
    ''' Starts True and PLOTS sets it to False once the page has been cleared and reset.
    ''' </summary>
    Public graphIsCreated As Boolean = True
    ''' <summary>
    ''' Point buffers shared by the plotting routines; the conversion loops read indices 1 to NDPLOT
    ''' and leave index 0 untouched, so NDPLOT can go up to 40000.
    ''' </summary>
    Public XPLOT(40000) As Double
    Public YPLOT(40000) As Double
    Public ZPLOT(40000) As Double
    Public P_page As Integer
    ''' <summary>
    ''' P_PKIND holds a Pen and P_BCOLOR a SolidBrush, both typed as Object, so their Dispose calls
    ''' are late bound.
    ''' </summary>
    Public P_PKIND As Object, P_THICK As Integer, P_BCOLOR As Object
    ''' <summary>
    ''' Page-unit layout: X0PLOT and Y0PLOT place the origin, XSPLOT and XFPLOT give the axis start
    ''' and end as offsets from it, and the MIN and MAX fields give the data range mapped onto that
    ''' length.
    ''' </summary>
    Public X0PLOT, Y0PLOT, XSPLOT, YSPLOT, X0APLOT, XFPLOT, YFPLOT As Double
    Public Z0PLOT, ZSPLOT, ZFPLOT As Double
    Public NXPLOT, NYPLOT, NVXPLOT, NVYPLOT, NDXPLOT, NDYPLOT, NZPLOT, NVZPLOT, NDZPLOT As Integer
    Public XMINPLOT, YMINPLOT, XMAXPLOT, YMAXPLOT, ZMINPLOT, ZMAXPLOT As Double
    Public XANAME, YANAME, ZANAME As String
    Public XORG3D, YORG3D As Double
    Public NUMPEN, NDPLOT As Integer

    Public P_SCF, P_H, P_HS, P_X0, P_Y0, P_XS, P_YS, P_XF, P_YF, P_XL, P_YL As Double
    Public P_Z0, P_ZS, P_ZF, P_ZL As Double
    Public P_XD, P_YD, P_XRA, P_YRA, P_ZD, P_ZRA, P_XORG, P_YORG As Double
    Public P_NXVL, P_NYVL, P_NZVL As Integer
    Public P_XSTR, P_YSTR As Double
    Public P_COLOR As Long
    ''' <summary>
    ''' Natural log of 10, so Math.Log(v) / P_LD is the base-10 log; for example, Math.Log(1000) /
    ''' P_LD is 3.
    ''' </summary>
    Public P_LD As Double = Math.Log(10)
    Public PAI As Double = Math.PI
    Public PAI2 As Double = PAI * 2.0
    ''' <summary>
    ''' DR turns degrees into radians and RD turns them back; for example, 90 * DR equals PAI / 2.
    ''' </summary>
    Public DR As Double = PAI / 180.0
    Public RD As Double = 180.0 / PAI
    Public PXSYMBOL, PYSYMBOL As Double
    Public SYMBOL As String
    Public P_NUMBER As Double
    Public P_DVV As Double
    Public P_NCA As Integer
    Public P_NDC As Integer
    Public P_LNM As Integer
    Public P_LCD As Integer
    Public PENTHICK, NDPOLYGON, NUMPOLYGON As Integer
    Public P_CNM As String
    Public D_SYMBOL As String
    Public Line_style, Line_width As Integer
    Public PLXMAXP, PLXMINP, PLYMAXP, PLYMINP As Integer
    ''' <summary>
    ''' Chooses the coefficient set that PROJECTIONMETHOD loads; PLOTS puts it back to 0 on every
    ''' new page.
    ''' </summary>
    Public P3D_PRJ As Integer = 0
    Public P3D_M11, P3D_M12, P3D_M13 As Double
    Public P3D_M21, P3D_M22, P3D_M23 As Double
    ''' <summary>
    ''' Polygon vertex buffers of 1011 entries each.
    ''' </summary>
    Public XPOLYGON(1010) As Double
    Public YPOLYGON(1010) As Double
    Public ZPOLYGON(1010) As Double

    Public PXBOXSTR, PYBOXSTR, PBOXWIDTH, PBOXHEIGHT As Double
    Public BOXSTRING(20) As String
    Public NUMPBOXSTR As Integer
    Public PXLEGEND, PYLEGEND, PLEGENDWIDTH, PLEGENDHEIGHT As Double
    Public LEGENDSTRING(20) As String
    Public NUMLEGEND As Integer
    Public LMTYPE(20) As String
    Public NUMPLEGEND(20) As String
    Public NUMTLEGEND(20) As String
    Public NUMCLEGEND(20) As String

    Public Sub PLOTS(graph)
        graph.Clear(Color.White)
        ' The pen and brush of the page before are disposed, so they do not pile up.
        If P_PKIND IsNot Nothing Then P_PKIND.Dispose()
        If P_BCOLOR IsNot Nothing Then P_BCOLOR.Dispose()
        P_PKIND = New Pen(Color.Black, 1)
        P_BCOLOR = New SolidBrush(Color.Black)
        ' Pixels per page unit, which every SPSCALE result is multiplied by; P_H becomes 18 * 38 =
        ' 684.
        P_SCF = 38.0
        P_H = 18.0 * P_SCF
        P_HS = 10.0
        P3D_PRJ = 0
        PROJECTIONMETHOD()
        PENTHICK = 1
        NUMPEN = 1
        NUMPOLYGON = 1
        PXSYMBOL = 0.0
        PYSYMBOL = 0.0
        SYMBOL = " "
        graphIsCreated = False
    End Sub



    Public Sub P_PSELECTION()
        Dim OLDPEN As Object = P_PKIND
        ' PENTHICK values 1 to 4 give widths of 2, 1, 5 and 3 pixels; any other value keeps the
        ' last P_THICK.
        If PENTHICK = 1 Then P_THICK = 2
        If PENTHICK = 2 Then P_THICK = 1
        If PENTHICK = 3 Then P_THICK = 5
        If PENTHICK = 4 Then P_THICK = 3
        ' With NUMPEN outside 0 to 7 no pen is made, so P_PKIND remains the old pen and the
        ' identity test below skips its disposal.
        If NUMPEN = 0 Then P_PKIND = New Pen(Color.White, P_THICK)
        If NUMPEN = 1 Then P_PKIND = New Pen(Color.Blue, P_THICK)
        If NUMPEN = 2 Then P_PKIND = New Pen(Color.Red, P_THICK)
        If NUMPEN = 3 Then P_PKIND = New Pen(Color.Magenta, P_THICK)
        If NUMPEN = 4 Then P_PKIND = New Pen(Color.LimeGreen, P_THICK)
        If NUMPEN = 5 Then P_PKIND = New Pen(Color.Yellow, P_THICK)
        If NUMPEN = 6 Then P_PKIND = New Pen(Color.Cyan, P_THICK)
        If NUMPEN = 7 Then P_PKIND = New Pen(Color.Black, P_THICK)
        ' The pen replaced is disposed, so pens do not pile up over a page.
        If OLDPEN IsNot Nothing And OLDPEN IsNot P_PKIND Then OLDPEN.Dispose()
    End Sub

    Public Sub P_BSELECTION()
        Dim OLDBRUSH As Object = P_BCOLOR
        ' Uses the same colour table as P_PSELECTION, giving matching line and fill colours for
        ' one NUMPEN.
        If NUMPEN = 0 Then P_BCOLOR = New SolidBrush(Color.White)
        If NUMPEN = 1 Then P_BCOLOR = New SolidBrush(Color.Blue)
        If NUMPEN = 2 Then P_BCOLOR = New SolidBrush(Color.Red)
        If NUMPEN = 3 Then P_BCOLOR = New SolidBrush(Color.Magenta)
        If NUMPEN = 4 Then P_BCOLOR = New SolidBrush(Color.LimeGreen)
        If NUMPEN = 5 Then P_BCOLOR = New SolidBrush(Color.Yellow)
        If NUMPEN = 6 Then P_BCOLOR = New SolidBrush(Color.Cyan)
        If NUMPEN = 7 Then P_BCOLOR = New SolidBrush(Color.Black)
        If OLDBRUSH IsNot Nothing And OLDBRUSH IsNot P_BCOLOR Then OLDBRUSH.Dispose()
    End Sub

    Public Sub P_BPSELECTION()
        Dim OLDBRUSH As Object = P_BCOLOR
        ' The polygon fill colour follows NUMPOLYGON instead of NUMPEN, so fills can differ from
        ' lines; an out-of-range value keeps the current brush.
        If NUMPOLYGON = 0 Then P_BCOLOR = New SolidBrush(Color.White)
        If NUMPOLYGON = 1 Then P_BCOLOR = New SolidBrush(Color.Blue)
        If NUMPOLYGON = 2 Then P_BCOLOR = New SolidBrush(Color.Red)
        If NUMPOLYGON = 3 Then P_BCOLOR = New SolidBrush(Color.Magenta)
        If NUMPOLYGON = 4 Then P_BCOLOR = New SolidBrush(Color.LimeGreen)
        If NUMPOLYGON = 5 Then P_BCOLOR = New SolidBrush(Color.Yellow)
        If NUMPOLYGON = 6 Then P_BCOLOR = New SolidBrush(Color.Cyan)
        If NUMPOLYGON = 7 Then P_BCOLOR = New SolidBrush(Color.Black)
        If OLDBRUSH IsNot Nothing And OLDBRUSH IsNot P_BCOLOR Then OLDBRUSH.Dispose()
    End Sub

    Public Sub PSCALE()
        SPSCALE()
        ' Pixels per division; for example, XSPLOT 0, XFPLOT 10 and NXPLOT 5 give P_XL 380 and
        ' P_XD 76.
        P_XD = P_XL / NXPLOT
        P_YD = P_YL / NYPLOT
        ' Page units per data unit, not yet multiplied by P_SCF; for example, a 10-unit axis over
        ' a range of 0 to 100 gives 0.1.
        P_XRA = Math.Abs((XFPLOT - XSPLOT) / (XMAXPLOT - XMINPLOT))
        P_YRA = Math.Abs((YFPLOT - YSPLOT) / (YMAXPLOT - YMINPLOT))

        ' A count of zero or less falls back to NXPLOT, so P_NXVL becomes 1; for example, NXPLOT
        ' 10 with NVXPLOT 5 gives 2.
        If NVXPLOT <= 0 Then NVXPLOT = NXPLOT
        If NVYPLOT <= 0 Then NVYPLOT = NYPLOT

        P_NXVL = Int(NXPLOT / NVXPLOT)
        P_NYVL = Int(NYPLOT / NVYPLOT)
    End Sub

    Public Sub SPSCALE()
        ' For example, X0PLOT 2, XSPLOT 1 and XFPLOT 11 give P_X0 76, P_XS 114, P_XF 494 and P_XL
        ' 380.
        P_X0 = X0PLOT * P_SCF
        P_Y0 = Y0PLOT * P_SCF
        P_XS = (X0PLOT + XSPLOT) * P_SCF
        P_YS = (Y0PLOT + YSPLOT) * P_SCF
        P_XF = (X0PLOT + XFPLOT) * P_SCF
        P_YF = (Y0PLOT + YFPLOT) * P_SCF
        P_XL = Math.Abs(XFPLOT - XSPLOT) * P_SCF
        P_YL = Math.Abs(YFPLOT - YSPLOT) * P_SCF

    End Sub

    Public Sub LNPSCALE()
        SPSCALE()
        ' Int floors the decade exponent, and the added 0.1 keeps an exact power such as 1000 at
        ' 3. It also lifts values within about 20% below a power up to it, while 50 still gives 1
        ' and 0.01 gives -2.
        PLXMINP = Int(Math.Log(XMINPLOT) / P_LD + 0.1)
        ' The limit is overwritten with its exponent, so a second call in a row would take the log
        ' of the exponent.
        XMINPLOT = PLXMINP
        PLXMAXP = Int(Math.Log(XMAXPLOT) / P_LD + 0.1)
        XMAXPLOT = PLXMAXP

        P_XRA = Math.Abs((XFPLOT - XSPLOT) / (PLXMAXP - PLXMINP))
        P_YRA = Math.Abs((YFPLOT - YSPLOT) / (YMAXPLOT - YMINPLOT))
        If NVYPLOT <= 0 Then NVYPLOT = NYPLOT

        ' NXPLOT becomes the decade count so each division spans one decade; 0.01 to 1000 gives 5
        ' divisions, and a 10-unit axis gives P_XRA 2.
        P_NXVL = PLXMAXP - PLXMINP
        NXPLOT = P_NXVL
        P_NYVL = Int(NYPLOT / NVYPLOT)

        P_XD = P_XL / NXPLOT
        P_YD = P_YL / NYPLOT

    End Sub

    Public Sub NLPSCALE()
        SPSCALE()
        ' Mirrors LNPSCALE for Y: Y limits become decade exponents and NYPLOT becomes the decade
        ' count, while X stays linear.
        PLYMINP = Int(Math.Log(YMINPLOT) / P_LD + 0.1)
        YMINPLOT = PLYMINP
        PLYMAXP = Int(Math.Log(YMAXPLOT) / P_LD + 0.1)
        YMAXPLOT = PLYMAXP

        P_XRA = Math.Abs((XFPLOT - XSPLOT) / (XMAXPLOT - XMINPLOT))
        P_YRA = Math.Abs((YFPLOT - YSPLOT) / (PLYMAXP - PLYMINP))
        If NVXPLOT <= 0 Then NVXPLOT = NXPLOT
        P_NYVL = PLYMAXP - PLYMINP
        NYPLOT = P_NYVL
        P_NXVL = Int(NXPLOT / NVXPLOT)

        P_XD = P_XL / NXPLOT
        P_YD = P_YL / NYPLOT

    End Sub
    Public Sub LLPSCALE()
        SPSCALE()
        ' Both axes are logarithmic, so NVXPLOT and NVYPLOT are not used and each division is one
        ' decade.
        PLXMINP = Int(Math.Log(XMINPLOT) / P_LD + 0.1)
        XMINPLOT = PLXMINP
        PLXMAXP = Int(Math.Log(XMAXPLOT) / P_LD + 0.1)
        XMAXPLOT = PLXMAXP
        PLYMINP = Int(Math.Log(YMINPLOT) / P_LD + 0.1)
        YMINPLOT = PLYMINP
        PLYMAXP = Int(Math.Log(YMAXPLOT) / P_LD + 0.1)
        YMAXPLOT = PLYMAXP

        P_XRA = Math.Abs((XFPLOT - XSPLOT) / (PLXMAXP - PLXMINP))
        P_YRA = Math.Abs((YFPLOT - YSPLOT) / (PLYMAXP - PLYMINP))
        P_NXVL = PLXMAXP - PLXMINP
        NXPLOT = P_NXVL
        P_NYVL = PLYMAXP - PLYMINP
        NYPLOT = P_NYVL
        P_XD = P_XL / NXPLOT
        P_YD = P_YL / NYPLOT

    End Sub

    Public Sub LNCONV()
        Dim I As Integer
        ' Rewrites the X values in place as base-10 logs, so it runs once per data set; zero gives
        ' -Infinity and negative values give NaN.
        For I = 1 To NDPLOT
            XPLOT(I) = Math.Log(XPLOT(I)) / P_LD
        Next I
    End Sub

    Public Sub NLCONV()
        Dim I As Integer
        For I = 1 To NDPLOT
            YPLOT(I) = Math.Log(YPLOT(I)) / P_LD
        Next I
    End Sub
    Public Sub LLCONV()
        Dim I As Integer
        For I = 1 To NDPLOT
            XPLOT(I) = Math.Log(XPLOT(I)) / P_LD
            YPLOT(I) = Math.Log(YPLOT(I)) / P_LD
        Next I
    End Sub

    Public Sub PSCALE3D()
        SPSCALE3D()
        P_XD = P_XL / NXPLOT
        P_YD = P_YL / NYPLOT
        ' The Z axis gets the same division and range arithmetic as X and Y.
        P_ZD = P_ZL / NZPLOT
        P_XRA = Math.Abs((XFPLOT - XSPLOT) / (XMAXPLOT - XMINPLOT))
        P_YRA = Math.Abs((YFPLOT - YSPLOT) / (YMAXPLOT - YMINPLOT))
        P_ZRA = Math.Abs((ZFPLOT - ZSPLOT) / (ZMAXPLOT - ZMINPLOT))
        If NVXPLOT <= 0 Then NVXPLOT = NXPLOT
        If NVYPLOT <= 0 Then NVYPLOT = NYPLOT
        If NVZPLOT <= 0 Then NVZPLOT = NZPLOT

        P_NXVL = Int(NXPLOT / NVXPLOT)
        P_NYVL = Int(NYPLOT / NVYPLOT)
        P_NZVL = Int(NZPLOT / NVZPLOT)
    End Sub

    Public Sub SPSCALE3D()
        SPSCALE()
        P_Z0 = Z0PLOT * P_SCF
        P_ZS = (Z0PLOT + ZSPLOT) * P_SCF

        P_ZF = (Z0PLOT + ZFPLOT) * P_SCF
        P_ZL = Math.Abs(ZFPLOT - ZSPLOT) * P_SCF

        ' The 3D origin is moved into pixels with the same P_SCF as the axes.
        P_XORG = XORG3D * P_SCF
        P_YORG = YORG3D * P_SCF
    End Sub

    Public Sub PROJECTIONMETHOD()
        '=0:ISOMETRIC, =1 : CAVALIER OBLIQUE, =2 : CABINET OBLIQUE
        If P3D_PRJ = 0 Then
            P3D_M11 = -Math.Sqrt(3.0) * 0.5
            P3D_M12 = Math.Sqrt(3.0) * 0.5
            P3D_M13 = 0.0
            P3D_M21 = -0.5
            P3D_M22 = -0.5
            P3D_M23 = 1.0
        ElseIf P3D_PRJ = 1 Then
            P3D_M11 = -1.0 / Math.Sqrt(2.0)
            P3D_M12 = 1.0
            P3D_M13 = 0.0
            P3D_M21 = -1.0 / Math.Sqrt(2.0)
            P3D_M22 = 0.0
            P3D_M23 = 1.0
        ElseIf P3D_PRJ = 2 Then
            P3D_M11 = -1.0 / (2.0 * Math.Sqrt(2.0))
            P3D_M12 = 1.0
            P3D_M13 = 0.0
            P3D_M21 = -1.0 / (2.0 * Math.Sqrt(2.0))
            P3D_M22 = 0.0
            P3D_M23 = 1.0
        ElseIf P3D_PRJ = 3 Then
            ' Here both the X and Y columns have length 1 and lie 45 degrees either side of the
            ' downward vertical.
            P3D_M11 = -1.0 / Math.Sqrt(2.0)
            P3D_M12 = 1.0 / Math.Sqrt(2.0)
            P3D_M13 = 0.0
            P3D_M21 = -1.0 / Math.Sqrt(2.0)
            P3D_M22 = -1.0 / Math.Sqrt(2.0)
            P3D_M23 = 1.0
        Else

        End If

    End Sub

    Public Sub GAXES(graph)
        ' GAXES and AXES differ only in their first call, GRID or SAAXES, which runs before both
        ' axes are drawn.
        GRID(graph)
        AXISNX(graph)
        AXISNY(graph)
    End Sub

    Public Sub AXES(graph)
        SAAXES(graph)
        AXISNX(graph)
        AXISNY(graph)
    End Sub

End Module
