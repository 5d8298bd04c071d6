' Draws the global string SYMBOL as vertical text, one character at a time, each turned a quarter
' so the text reads upward from a start point built from PXSYMBOL and PYSYMBOL. A small state
' machine walks the string: "^" enters small superscript text, a second "^" enters full-size
' accent text, "_" enters small subscript text and "@" returns to normal. None of these markers is
' drawn or moves the position. ypoint is the one running position shared by every mode; each drawn
' character moves it up by a step chosen by mode and by whether the character is full-width. graph
' is late-bound and must offer MeasureString, TranslateTransform, RotateTransform and DrawString
' as a Graphics object does.
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text

Partial Module Module1

    ''' <summary>
    ''' P_SCF, P_H, P_HS, PXSYMBOL, PYSYMBOL and SYMBOL must be set before the call, and SYMBOL may
    ''' be rewritten by it.
    ''' </summary>
    Public Sub PSYMBOLV(ByVal graph As Object)

        Dim SUPERSCRIPT As Boolean = False
        Dim SUBSCRIPT As Boolean = False
        Dim ACCENT As Boolean = False
        ' Set by the first "^" and cleared only by "@", so it spans "_" sections too.
        Dim CARETSEEN As Boolean = False
        Dim LASTWIDE As Boolean = False

        Dim symbol1 As String

        Dim ypoint, xpoint, xpoint2, xpoint3, xpoint4 As Double
        Dim ianchor, i, ii As Integer
        Dim ianchor_delta, ianchor2_delta, ianchor3_delta, ianchor4_delta As Integer

        ' The 12-point font is for normal and accent characters, and the 8-point font is for
        ' superscript and subscript.
        Dim S_font As New Font("MSゴシック", 12)
        Dim S_font2 As New Font("MSゴシック", 8)

        Dim S_brush As New SolidBrush(Color.Black)
        Dim S_base1 As Double
        Dim S_base2 As Double
        Dim S_base3 As Double
        Dim S_base4 As Double
        Dim S_base5 As Double

        ' Steps scale with P_SCF. With P_SCF = 100, a normal narrow or full-width character
        ' advances 28.5 or 52, a small one 17 or 34, and the per-letter nudge is 2.
        S_base1 = 0.285 * P_SCF
        S_base2 = 0.02 * P_SCF
        S_base3 = 0.52 * P_SCF
        S_base4 = 0.17 * P_SCF
        S_base5 = 0.34 * P_SCF

        xpoint = PXSYMBOL * P_SCF
        ' Screen y grows downward, so PYSYMBOL is measured up from the bottom. For example, P_H =
        ' 1000, PYSYMBOL = 2, P_SCF = 100 and P_HS = 50 give 750.
        ypoint = P_H - PYSYMBOL * P_SCF - P_HS
        ' After the -90 rotation a glyph's top faces left, so superscript sits 4 left of the base
        ' column and subscript 11 right of it. Accent sits 10 left. All four columns are truncated
        ' to integers once.
        xpoint2 = PXSYMBOL * P_SCF + 11
        xpoint3 = PXSYMBOL * P_SCF - 4
        xpoint4 = PXSYMBOL * P_SCF - 10

        ianchor_delta = Int(xpoint)
        ianchor2_delta = Int(xpoint2)
        ianchor3_delta = Int(xpoint3)
        ianchor4_delta = Int(xpoint4)

        ii = Len(SYMBOL)

        symbol1 = SYMBOL

        ' The global SYMBOL itself is padded, so ".5" becomes " 0.5". The test uses the saved
        ' original, so the two rewrites never both apply.
        If Left(symbol1, 1) = "." Then

            SYMBOL = " 0" & symbol1

        End If

        ' "-.5" becomes "-0.5": Right drops only the sign and keeps ".5".
        If Left(symbol1, 2) = "-." Then

            SYMBOL = "-0" & Right(symbol1, Len(symbol1) - 1)

        End If

        ii = Len(SYMBOL)

        ' The length is taken after the rewrite so that the added characters are also drawn.
        For i = 1 To ii

            symbol1 = Mid(SYMBOL, i, 1)

            If symbol1 <> "^" And symbol1 <> "_" And symbol1 <> "@" Then

                If SUPERSCRIPT = False And SUBSCRIPT = False And ACCENT = False Then

                    If symbol1 = "i" Then
                        ypoint = ypoint - S_base2
                    End If

                    If symbol1 = "j" Then
                        ypoint = ypoint - S_base2
                    End If

                    If symbol1 = "f" Then
                        ypoint = ypoint - S_base2
                    End If

                    If symbol1 = "l" Then
                        ypoint = ypoint - S_base2
                    End If

                    If symbol1 = "t" Then
                        ypoint = ypoint - S_base2
                    End If

                    If symbol1 = "r" Then
                        ypoint = ypoint - S_base2
                    End If

                    If symbol1 = "I" Then
                        ypoint = ypoint - S_base2
                    End If

                    ' The origin moves to the character position plus half its measured width,
                    ' then rotates -90. This makes the text run upward, centred on ianchor. Rotate
                    ' and translate are then undone in reverse order, so each character starts
                    ' from the untouched transform.
                    ianchor = Int(ypoint)
                    '文字サイズ取得
                    Dim Pextent As Object = graph.MeasureString(symbol1, S_font)

                    'Ｘ軸移動
                    graph.TranslateTransform(ianchor_delta, ianchor + Pextent.Width / 2)
                    ' X軸 90度回転
                    graph.RotateTransform(-90)
                    '文字描画（座標はいじる必要なし）
                    graph.DrawString(symbol1, S_font, S_brush, 0, 0)
                    '回転と移動を元に戻す
                    graph.RotateTransform(90)
                    ' Y軸移動
                    graph.TranslateTransform(-ianchor_delta, -ianchor - Pextent.Width / 2)

                    ' A character unchanged by conversion to wide form counts as full-width and
                    ' takes the larger step. LASTWIDE keeps this for the ACCENT step-back.
                    If StrConv(symbol1, VbStrConv.Wide) = symbol1 Then
                        ypoint = ypoint - S_base3
                        LASTWIDE = True
                    Else
                        ' With P_SCF = 100, "a" advances 28.5 and "m" or "w" advances 30.5. "i"
                        ' nets 28.5, because its earlier 2-unit pre-shift is returned below.
                        ypoint = ypoint - S_base1

                        If symbol1 = "m" Then
                            ypoint = ypoint - S_base2
                        End If
                        If symbol1 = "w" Then
                            ypoint = ypoint - S_base2
                        End If

                        If symbol1 = "i" Then
                            ypoint = ypoint + S_base2
                        End If

                        If symbol1 = "j" Then
                            ypoint = ypoint + S_base2
                        End If

                        If symbol1 = "f" Then
                            ypoint = ypoint + S_base2
                        End If

                        If symbol1 = "l" Then
                            ypoint = ypoint + S_base2
                        End If

                        If symbol1 = "t" Then
                            ypoint = ypoint + S_base2
                        End If

                        If symbol1 = "r" Then
                            ypoint = ypoint + S_base2
                        End If

                        If symbol1 = "I" Then
                            ypoint = ypoint + S_base2
                        End If

                        LASTWIDE = False
                    End If

                End If


                If SUPERSCRIPT = True Then


                    ' This uses the normal drawing steps with the 8-point font and the x-4 column.
                    ' It has no letter nudge and takes the smaller S_base5 or S_base4 advance.
                    ianchor = Int(ypoint)

                    Dim Pextent As Object = graph.MeasureString(symbol1, S_font2)

                    graph.TranslateTransform(ianchor3_delta, ianchor + Pextent.Width / 2)

                    graph.RotateTransform(-90)

                    graph.DrawString(symbol1, S_font2, S_brush, 0, 0)

                    graph.RotateTransform(90)

                    graph.TranslateTransform(-ianchor3_delta, -ianchor - Pextent.Width / 2)

                    If StrConv(symbol1, VbStrConv.Wide) = symbol1 Then
                        ypoint = ypoint - S_base5
                        LASTWIDE = True
                    Else
                        ypoint = ypoint - S_base4
                        LASTWIDE = False
                    End If

                End If

                ' This matches superscript except that it uses the x+11 column.
                If SUBSCRIPT = True Then

                    ianchor = Int(ypoint)

                    Dim Pextent As Object = graph.MeasureString(symbol1, S_font2)

                    graph.TranslateTransform(ianchor2_delta, ianchor + Pextent.Width / 2)

                    graph.RotateTransform(-90)

                    graph.DrawString(symbol1, S_font2, S_brush, 0, 0)

                    graph.RotateTransform(90)

                    graph.TranslateTransform(-ianchor2_delta, -ianchor - Pextent.Width / 2)

                    If StrConv(symbol1, VbStrConv.Wide) = symbol1 Then
                        ypoint = ypoint - S_base5
                        LASTWIDE = True
                    Else
                        ypoint = ypoint - S_base4
                        LASTWIDE = False
                    End If

                End If

                ' Each character here first steps back by the previous character's advance, chosen
                ' by LASTWIDE, then forward by its own, so ypoint moves only by the difference. Equal
                ' widths share one position, drawn 10 left of the base column.
                If ACCENT = True Then

                    ' For "a^^~" with P_SCF = 100, "a" advances 28.5. The "^" markers leave
                    ' LASTWIDE alone, so "~" steps back 28.5 onto "a" in the x-10 column and then
                    ' advances 28.5 again.
                    If LASTWIDE = True Then
                        ypoint = ypoint + S_base3
                    Else
                        ypoint = ypoint + S_base1
                    End If

                    ianchor = Int(ypoint)

                    Dim Pextent As Object = graph.MeasureString(symbol1, S_font)

                    graph.TranslateTransform(ianchor4_delta, ianchor + Pextent.Width / 2)
                    graph.RotateTransform(-90)
                    graph.DrawString(symbol1, S_font, S_brush, 0, 0)
                    graph.RotateTransform(90)
                    graph.TranslateTransform(-ianchor4_delta, -ianchor - Pextent.Width / 2)

                    If StrConv(symbol1, VbStrConv.Wide) = symbol1 Then
                        ypoint = ypoint - S_base3
                        LASTWIDE = True
                    Else
                        ypoint = ypoint - S_base1
                        LASTWIDE = False
                    End If
                End If


            End If


            ' The first "^" after the start or an "@" switches to small text at x-4. A second "^"
            ' while CARETSEEN is still set switches to full-size ACCENT text. At most one of
            ' SUPERSCRIPT, SUBSCRIPT and ACCENT is ever true.
            If symbol1 = "^" Then

                If CARETSEEN = True Then

                    ACCENT = True
                    SUPERSCRIPT = False
                    SUBSCRIPT = False

                Else

                    CARETSEEN = True
                    ACCENT = False
                    SUPERSCRIPT = True
                    SUBSCRIPT = False

                End If

            End If

            ' "_" leaves CARETSEEN as it was, so a later "^" may go straight to ACCENT.
            If symbol1 = "_" Then

                ACCENT = False
                SUPERSCRIPT = False
                SUBSCRIPT = True

            End If

            If symbol1 = "@" Then

                If SUPERSCRIPT = True Then
                    ' Leaving superscript with "@" adds an extra 5-unit gap before the next text.
                    ' Leaving subscript or accent adds none.
                    ypoint = ypoint - 5
                End If

                ACCENT = False
                SUPERSCRIPT = False
                SUBSCRIPT = False
                CARETSEEN = False

            End If


        Next i

        ' The fonts and brush are created on every call and released here once the whole string is
        ' drawn.
        S_font.Dispose() : S_font2.Dispose() : S_brush.Dispose()
    End Sub

End Module
