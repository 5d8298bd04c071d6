''' <summary>
''' The plotting rules of Module1 that every page of both programs rests on: the axis scale, the
''' pen, and the number format of the axis labels.
''' </summary>
Public Class ModuleTests

    <Fact>
    Public Sub PscaleMapsTheDataRangeOntoTheAxis()
        ' A 10 by 10 bitmap suffices, since PLOTS is called here only to set up the drawing state
        ' that PSCALE reads.
        Using page As New Bitmap(10, 10), g = Graphics.FromImage(page)
            PLOTS(g)
        End Using
        X0PLOT = 2 : XSPLOT = 0 : XFPLOT = 12 : XMINPLOT = 0 : XMAXPLOT = 360 : NXPLOT = 4 : NVXPLOT = 2
        Y0PLOT = 5 : YSPLOT = 0 : YFPLOT = 10 : YMINPLOT = 120 : YMAXPLOT = 160 : NYPLOT = 4 : NVYPLOT = 0
        PSCALE()
        ' 76 is 2 × 38 and 456 is 12 × 38, so X0PLOT and XFPLOT are turned into pixels at 38 per
        ' axis unit; 114 is 456 split into NXPLOT 4 divisions.
        Assert.Equal(76.0, P_XS, 9)
        Assert.Equal(456.0, P_XL, 9)
        Assert.Equal(114.0, P_XD, 9)
        ' The scale is axis units per data unit: XFPLOT 12 over the range 360 − 0.
        Assert.Equal(12.0 / 360, P_XRA, 12)
        ' 4 divisions with a label every NVXPLOT 2 divisions gives 2.
        Assert.Equal(2, P_NXVL)
        ' No label count: labels only at the two ends.
        Assert.Equal(NYPLOT, NVYPLOT)
        ' NVYPLOT 0 was raised to NYPLOT 4, so there is one label step spanning all 4 divisions.
        Assert.Equal(1, P_NYVL)
        ' A range given from high to low keeps a positive scale.
        YMINPLOT = 160 : YMAXPLOT = 120
        PSCALE()
        ' 10 / |120 − 160| = 0.25.
        Assert.Equal(0.25, P_YRA, 12)
    End Sub

    <Fact>
    Public Sub PenSelectionMapsNumpenToColourAndPenthickToWidth()
        NUMPEN = 2 : PENTHICK = 1
        ' NUMPEN 2 must give red and PENTHICK 1 a width of 2.
        P_PSELECTION()
        Assert.Equal(Color.Red.ToArgb(), P_PKIND.Color.ToArgb())
        Assert.Equal(2.0F, P_PKIND.Width)
        NUMPEN = 0 : PENTHICK = 2
        P_PSELECTION()
        Assert.Equal(Color.White.ToArgb(), P_PKIND.Color.ToArgb())
        Assert.Equal(1.0F, P_PKIND.Width)
        ' Numbers outside the table keep the pen before.
        Dim before = P_PKIND
        NUMPEN = 9 : PENTHICK = 9
        P_PSELECTION()
        Assert.Same(before, P_PKIND)
        ' P_THICK also stays at 1 after the out-of-table numbers.
        Assert.Equal(1, P_THICK)
    End Sub

    <Fact>
    Public Sub AxisNumbersGetTheirDecimalsSignAndScale()
        Dim format = Function(value As Double, decimals As Integer, divisor As Integer) As String
                         ' PNUMCHK reads these globals: P_NCA is 0 when there is no divisor and 1
                         ' otherwise, and the text comes back in P_CNM.
                         P_NCA = If(divisor = 1, 0, 1)
                         P_DVV = divisor
                         P_NDC = decimals
                         P_NUMBER = value
                         PNUMCHK()
                         Return P_CNM
                     End Function
        Assert.Equal("0.30", format(0.3, 2, 1))
        Assert.Equal("90", format(90, 0, 1))
        Assert.Equal("-0.50", format(-0.5, 2, 1))
        ' A negative value that rounds to zero is written without a minus sign.
        Assert.Equal("0.0", format(-0.000000001, 1, 1))
        ' 25000 / 10000 gives 2.5, shown with one decimal.
        Assert.Equal("2.5", format(25000, 1, 10000))
    End Sub

    <Fact>
    Public Sub LegendPutsBackTheSymbolAndPenItFound()
        Using page As New Bitmap(800, 700), g = Graphics.FromImage(page)
            PLOTS(g)
            SYMBOL = "title" : PXSYMBOL = 1 : PYSYMBOL = 2
            NUMPEN = 1 : PENTHICK = 3
            PXLEGEND = 1 : PYLEGEND = 1 : PLEGENDWIDTH = 4 : PLEGENDHEIGHT = 1
            NUMLEGEND = 1 : LEGENDSTRING(1) = "curve" : LMTYPE(1) = "SLINE" : NUMPLEGEND(1) = "2" : NUMTLEGEND(1) = "1"
            ' The entry is drawn with its own pen and thickness (NUMPLEGEND "2", NUMTLEGEND "1"),
            ' but the asserts below require the earlier values back afterwards.
            PLEGEND(g)
        End Using
        Assert.Equal("title", SYMBOL)
        Assert.Equal(3, PENTHICK)
        ' NUMPEN 1 must map to blue and PENTHICK 3 to a width of 5.
        Assert.Equal(Color.Blue.ToArgb(), P_PKIND.Color.ToArgb())
        Assert.Equal(5.0F, P_PKIND.Width)
    End Sub

    <Fact>
    Public Sub AxesOfRangesBelowAThousandthAreLabelledWithANegativePowerOfTen()
        Using page As New Bitmap(800, 700), g = Graphics.FromImage(page)
            PLOTS(g)
            X0PLOT = 0 : XSPLOT = 0 : XFPLOT = 5 : XMINPLOT = 0 : XMAXPLOT = 0.0005 : NXPLOT = 5 : NVXPLOT = 1 : NDXPLOT = 1
            Y0PLOT = 0 : YSPLOT = 0 : YFPLOT = 5 : YMINPLOT = 0 : YMAXPLOT = 0.0005 : NYPLOT = 5 : NVYPLOT = 1 : NDYPLOT = 1
            Z0PLOT = 0 : ZSPLOT = 0 : ZFPLOT = 5 : ZMINPLOT = 0 : ZMAXPLOT = 0.0005 : NZPLOT = 5 : NVZPLOT = 1 : NDZPLOT = 1
            XORG3D = 10 : YORG3D = 5
            ' A range of 0.0005 split into 5 divisions with a label on each gives a step of
            ' 0.0001.
            PSCALE3D()
            GAXES3D(g)
        End Using
        ' Labels 0 to 5 with the factor x10^-4 beside each axis.
        Assert.Equal(0.0001, P_DVV, 12)
        ' P_CNM keeps the last text formatted, which is the exponent of the factor.
        Assert.Equal("-4", P_CNM)
    End Sub

End Class
