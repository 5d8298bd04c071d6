' Draws a plot legend: a white box with a black outline, then one row per entry, each with a text
' label and a sample line or marker. Positions are given in plot units, multiplied by P_SCF, and
' flipped against P_H so that larger Y values sit higher on the surface. The routine borrows the
' shared SYMBOL, PXSYMBOL, PYSYMBOL, NUMPEN and PENTHICK state to drive PSYMBOL and P_PSELECTION
' for each row. It then puts all five back, so later drawing runs as it did before the legend.
Imports System.Drawing.Drawing2D

Partial Module Module1

#Region "PUBLIC"

    ''' <summary>
    ''' graph is late-bound, so whatever is passed must provide the Graphics-style FillRectangle,
    ''' DrawLine, FillEllipse, FillPolygon and related calls used below.
    ''' </summary>
    Public Sub PLEGEND(ByVal graph As Object)
        Dim WSYMBOL As String, WXSYMBOL As Double, WYSYMBOL As Double
        ' The current pen number, thickness and symbol settings are copied here because the loop
        ' overwrites them for every entry.
        Dim WPENTHICK As Integer = PENTHICK
        Dim WNUMPEN As Integer
        Dim PEN1 As New Pen(Color.Black, 1)

        ' LEGEND BOX
        WSYMBOL = SYMBOL : WXSYMBOL = PXSYMBOL : WYSYMBOL = PYSYMBOL
        WNUMPEN = NUMPEN
        Dim PLBX As Integer, PLBY As Integer
        ' Width and height are truncated to whole pixels by Int.
        Dim PLBW As Integer = Int(PLEGENDWIDTH * P_SCF)
        Dim PLBH As Integer = Int(PLEGENDHEIGHT * P_SCF)
        PLBX = Int(PXLEGEND * P_SCF)
        ' The top edge is found by flipping the box's upper plot-unit Y, so with P_H = 600,
        ' PYLEGEND = 1, PLEGENDHEIGHT = 2 and P_SCF = 100, PLBY = 600 - 300 = 300.
        PLBY = Int(P_H - ((PYLEGEND + PLEGENDHEIGHT) * P_SCF))
        graph.FillRectangle(Brushes.White, PLBX, PLBY, PLBW, PLBH)
        graph.DrawRectangle(PEN1, PLBX, PLBY, PLBW, PLBH)
        ' Labels start 1.2 units right of the box edge, clear of the sample area that runs from
        ' 0.15 to 1.15.
        PXSYMBOL = PXLEGEND + 1.2

        ' LEGEND PLOT

        Dim PXLIN1 As Integer = Int((PXLEGEND + 0.15) * P_SCF)
        ' With PXLEGEND = 2 and P_SCF = 100, the sample line runs from pixel 215 to 315, and
        ' markers are centred at PXLINC = 265.
        Dim PXLIN2 As Integer = Int((PXLEGEND + 1.15) * P_SCF)
        Dim PXLINC As Integer = Int((PXLEGEND + 0.65) * P_SCF)
        Dim PYLIN As Integer
        Dim I As Integer
        ' Entries are read from index 1 up to NUMLEGEND, and nothing is drawn in the box when
        ' NUMLEGEND is 0.
        For I = 1 To NUMLEGEND
            SYMBOL = LEGENDSTRING(I)
            ' Rows are 0.55 units apart, and row 1 sits 0.35 units above the box bottom, so later
            ' entries stack upward. PYLIN repeats this Y in pixels.
            PYSYMBOL = PYLEGEND + (I - 1) * 0.55 + 0.35
            PSYMBOL(graph)
            PYLIN = Int(P_H - ((PYLEGEND + (I - 1) * 0.55 + 0.35) * P_SCF))
            ' Each entry's own pen number and thickness are applied through P_PSELECTION before
            ' its sample is drawn with P_PKIND.
            NUMPEN = CInt(NUMPLEGEND(I))
            PENTHICK = CInt(NUMTLEGEND(I))
            P_PSELECTION()
            ' A solid sample spans P_SCF pixels, while the dashed patterns below use fixed pixel
            ' offsets up to +38 whatever the scale.
            If LMTYPE(I) = "SLINE" Then graph.DrawLine(P_PKIND, PXLIN1, PYLIN, PXLIN2, PYLIN)
            ' Three 10-pixel dashes with 4-pixel gaps.
            If LMTYPE(I) = "BLINE" Then
                graph.DrawLine(P_PKIND, PXLIN1, PYLIN, PXLIN1 + 10, PYLIN)
                graph.DrawLine(P_PKIND, PXLIN1 + 14, PYLIN, PXLIN1 + 24, PYLIN)
                graph.DrawLine(P_PKIND, PXLIN1 + 28, PYLIN, PXLIN1 + 38, PYLIN)
            End If
            ' Long dash, short dash, long dash (15, 4, 15 pixels) with 2-pixel gaps.
            If LMTYPE(I) = "CLINE" Then
                graph.DrawLine(P_PKIND, PXLIN1, PYLIN, PXLIN1 + 15, PYLIN)
                graph.DrawLine(P_PKIND, PXLIN1 + 17, PYLIN, PXLIN1 + 21, PYLIN)
                graph.DrawLine(P_PKIND, PXLIN1 + 23, PYLIN, PXLIN1 + 38, PYLIN)
            End If
            ' Two 12-pixel ends around two 2-pixel dots.
            If LMTYPE(I) = "WLINE" Then
                graph.DrawLine(P_PKIND, PXLIN1, PYLIN, PXLIN1 + 12, PYLIN)
                graph.DrawLine(P_PKIND, PXLIN1 + 15, PYLIN, PXLIN1 + 17, PYLIN)
                graph.DrawLine(P_PKIND, PXLIN1 + 21, PYLIN, PXLIN1 + 23, PYLIN)
                graph.DrawLine(P_PKIND, PXLIN1 + 26, PYLIN, PXLIN1 + 38, PYLIN)
            End If
            ' Outlined markers are filled white first so the outline sits on a clean 10-pixel
            ' background.
            If LMTYPE(I) = "CPLOT" Then
                graph.FillEllipse(Brushes.White, PXLINC - 5, PYLIN - 5, 10, 10)
                graph.DrawEllipse(P_PKIND, PXLINC - 5, PYLIN - 5, 10, 10)
            End If
            If LMTYPE(I) = "TPLOT" Then
                Dim TRIANGLE1(2) As Point
                TRIANGLE1(0) = New Point(PXLINC, PYLIN - 6)
                TRIANGLE1(1) = New Point(PXLINC - 5, PYLIN + 4)
                TRIANGLE1(2) = New Point(PXLINC + 5, PYLIN + 4)
                graph.FillPolygon(Brushes.White, TRIANGLE1)
                graph.DrawPolygon(P_PKIND, TRIANGLE1)
            End If
            If LMTYPE(I) = "RPLOT" Then
                graph.FillRectangle(Brushes.White, PXLINC - 5, PYLIN - 5, 10, 10)
                graph.DrawRectangle(P_PKIND, PXLINC - 5, PYLIN - 5, 10, 10)
            End If
            If LMTYPE(I) = "NPLOT" Then
                Dim NABLA1(2) As Point
                NABLA1(0) = New Point(PXLINC - 5, PYLIN - 4)
                NABLA1(1) = New Point(PXLINC + 5, PYLIN - 4)
                NABLA1(2) = New Point(PXLINC, PYLIN + 7)
                graph.FillPolygon(Brushes.White, NABLA1)
                graph.DrawPolygon(P_PKIND, NABLA1)
            End If
            If LMTYPE(I) = "DPLOT" Then
                Dim DIAMOND1(3) As Point
                DIAMOND1(0) = New Point(PXLINC - 5, PYLIN)
                DIAMOND1(1) = New Point(PXLINC, PYLIN + 5)
                DIAMOND1(2) = New Point(PXLINC + 5, PYLIN)
                DIAMOND1(3) = New Point(PXLINC, PYLIN - 5)
                graph.FillPolygon(Brushes.White, DIAMOND1)
                graph.DrawPolygon(P_PKIND, DIAMOND1)
            End If
            If LMTYPE(I) = "PPLOT" Then
                graph.DrawLine(P_PKIND, PXLINC - 5, PYLIN, PXLINC + 5, PYLIN)
                graph.DrawLine(P_PKIND, PXLINC, PYLIN - 5, PXLINC, PYLIN + 5)
            End If
            If LMTYPE(I) = "BPLOT" Then
                graph.DrawLine(P_PKIND, PXLINC - 5, PYLIN - 5, PXLINC + 5, PYLIN + 5)
                graph.DrawLine(P_PKIND, PXLINC - 5, PYLIN + 5, PXLINC + 5, PYLIN - 5)
            End If
            ' The "P" variants are solid shapes filled with P_BCOLOR and have no outline.
            If LMTYPE(I) = "PCPLOT" Then
                graph.FillEllipse(P_BCOLOR, PXLINC - 5, PYLIN - 5, 10, 10)
            End If
            If LMTYPE(I) = "PTPLOT" Then
                Dim TRIANGLE2(2) As Point
                TRIANGLE2(0) = New Point(PXLINC, PYLIN - 7)
                TRIANGLE2(1) = New Point(PXLINC - 6, PYLIN + 4)
                TRIANGLE2(2) = New Point(PXLINC + 6, PYLIN + 4)
                graph.FillPolygon(P_BCOLOR, TRIANGLE2)
            End If
            If LMTYPE(I) = "PRPLOT" Then
                graph.FillRectangle(P_BCOLOR, PXLINC - 5, PYLIN - 5, 10, 10)
            End If
            If LMTYPE(I) = "PNPLOT" Then
                Dim NABLA2(2) As Point
                NABLA2(0) = New Point(PXLINC - 5, PYLIN - 4)
                NABLA2(1) = New Point(PXLINC + 5, PYLIN - 4)
                NABLA2(2) = New Point(PXLINC, PYLIN + 7)
                graph.FillPolygon(P_BCOLOR, NABLA2)
            End If
            If LMTYPE(I) = "PDPLOT" Then
                Dim DIAMOND2(3) As Point
                DIAMOND2(0) = New Point(PXLINC - 5, PYLIN)
                DIAMOND2(1) = New Point(PXLINC, PYLIN + 5)
                DIAMOND2(2) = New Point(PXLINC + 5, PYLIN)
                DIAMOND2(3) = New Point(PXLINC, PYLIN - 5)
                graph.FillPolygon(P_BCOLOR, DIAMOND2)
            End If
            ' An outlined circle with a 4-pixel solid dot at its centre.
            If LMTYPE(I) = "DCPLOT" Then
                graph.FillEllipse(Brushes.White, PXLINC - 5, PYLIN - 5, 10, 10)
                graph.DrawEllipse(P_PKIND, PXLINC - 5, PYLIN - 5, 10, 10)
                graph.FillEllipse(P_BCOLOR, PXLINC - 2, PYLIN - 2, 4, 4)
            End If
        Next I
        ' RESTORE LAST CONDITION
        SYMBOL = WSYMBOL : PXSYMBOL = WXSYMBOL : PYSYMBOL = WYSYMBOL
        ' NUMPEN and PENTHICK are put back before P_PSELECTION, so the pen is again the one found.
        NUMPEN = WNUMPEN : PENTHICK = WPENTHICK : P_PSELECTION()
        ' PEN1 is used only for the box outline, so it is released here.
        PEN1.Dispose()

    End Sub

#End Region

End Module
