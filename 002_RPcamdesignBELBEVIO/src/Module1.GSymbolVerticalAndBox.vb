' Draws a symbol string vertically, one rotated character at a time, and provides small helpers
' that stamp the current date and time and draw a white box of stacked text lines. GSYMBOLV reads
' D_SYMBOL and treats "^", "_" and "@" as mode switches that pick the font size and column for the
' characters that follow, while Y moves up the surface after each character. PBOXSTR borrows the
' shared SYMBOL, PXSYMBOL and PYSYMBOL values to drive PSYMBOL once per line, then puts them back.
Option Strict Off
Option Explicit On
Partial Module Module1
    'BOXSTRING

    Public Sub GSYMBOLV(ByVal graph)
        ' The three mode flags are only ever set one at a time, so each ordinary character goes
        ' through exactly one of the four drawing groups below.
        Dim SUPERSCRIPT As Boolean, ACCENT As Boolean, SUBSCRIPT As Boolean, LASTWIDE As Boolean, CARETSEEN As Boolean
        Dim WORD As String, X As Double, Y As Double
        Dim DEFX As Double, RSTX As Double, LCTX As Double
        Dim DEFY As Double, RST As Double, SDEFY As Double, LCT As Double, IEL As Double
        Dim COUNT As Integer, ICOUNT As Integer, IX As Integer, IY As Integer
        Dim IDEFX As Integer, IRST As Integer, ILCT As Integer
        ' Groups 1 and 4 use the 12-point font and groups 2 and 3 the 8-point one, so raised and
        ' lowered text comes out smaller.
        Dim FNT As New System.Drawing.Font("MSゴシック 太字", 12)
        Dim FNTS As New System.Drawing.Font("MSゴシック 太字", 8)
        Dim BRS As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        ' Advances scale with P_SCF; with P_SCF = 100 a normal character moves Y by 28.5, a
        ' full-width one by 52, and a small one by 17 or 34.
        DEFY = 0.285 * P_SCF
        IEL = 0.02 * P_SCF
        RST = 0.52 * P_SCF
        SDEFY = 0.17 * P_SCF
        LCT = 0.34 * P_SCF
        X = P_XSTR
        ' Y is P_H minus the offsets, and each character subtracts its advance, so the text climbs
        ' the surface.
        Y = P_H - P_YSTR - P_HS
        ' Columns are fixed per mode: subscript 11 to the right of P_XSTR, superscript 4 to the
        ' left, and the large left column 15 to the left.
        DEFX = P_XSTR + 11
        RSTX = P_XSTR - 4
        LCTX = P_XSTR - 15
        IX = Int(X)
        IDEFX = Int(DEFX)
        IRST = Int(RSTX)
        ILCT = Int(LCTX)
        ICOUNT = Len(D_SYMBOL)
        WORD = D_SYMBOL
        For COUNT = 1 To ICOUNT
            WORD = Mid(D_SYMBOL, COUNT, 1)
            If WORD <> "^" And WORD <> "_" And WORD <> "@" Then
                'グループ1
                If Not SUPERSCRIPT And Not SUBSCRIPT And Not ACCENT Then
                    ' These narrow letters get IEL removed both before and after drawing, so with
                    ' P_SCF = 100 an "i" advances 28.5 + 2 + 2 = 32.5 instead of 28.5.
                    If WORD = "i" Then Y = Y - IEL
                    If WORD = "j" Then Y = Y - IEL
                    If WORD = "f" Then Y = Y - IEL
                    If WORD = "l" Then Y = Y - IEL
                    If WORD = "t" Then Y = Y - IEL
                    If WORD = "r" Then Y = Y - IEL
                    If WORD = "I" Then Y = Y - IEL
                    IY = Int(Y)
                    With graph.MeasureString(WORD, FNT)
                        ' Shifting by half the measured width centres the rotated string on IY.
                        ' The rotation and shift are then undone in reverse order, which returns
                        ' the transform to its earlier state for the next character.
                        graph.TranslateTransform(IX, IY + .Width / 2)
                        graph.RotateTransform(-90)
                        graph.DrawString(WORD, FNT, BRS, 0, 0)
                        graph.RotateTransform(90)
                        graph.TranslateTransform(-IX, -IY - .Width / 2)
                        ' A character that StrConv leaves unchanged when widened counts as
                        ' full-width and takes the larger advance. LASTWIDE keeps this choice so a
                        ' following second "^" can step back by the same amount.
                        If StrConv(WORD, VbStrConv.Wide) = WORD Then
                            Y = Y - RST
                            LASTWIDE = True
                        Else
                            Y = Y - DEFY
                            If WORD = "i" Then Y = Y - IEL
                            If WORD = "j" Then Y = Y - IEL
                            If WORD = "f" Then Y = Y - IEL
                            If WORD = "l" Then Y = Y - IEL
                            If WORD = "t" Then Y = Y - IEL
                            If WORD = "r" Then Y = Y - IEL
                            If WORD = "I" Then Y = Y - IEL
                            LASTWIDE = False
                        End If
                    End With
                End If
                'グループ2
                If SUPERSCRIPT Then
                    IY = Int(Y)
                    With graph.MeasureString(WORD, FNTS)
                        graph.TranslateTransform(IRST, IY + .Width / 2)
                        graph.RotateTransform(-90)
                        graph.DrawString(WORD, FNTS, BRS, 0, 0)
                        graph.RotateTransform(90)
                        graph.TranslateTransform(-IRST, -IY - .Width / 2)
                        If StrConv(WORD, VbStrConv.Wide) = WORD Then
                            Y = Y - LCT
                            LASTWIDE = True
                        Else
                            Y = Y - SDEFY
                            LASTWIDE = False
                        End If
                    End With
                End If
                'グループ3
                If SUBSCRIPT Then
                    IY = Int(Y)
                    With graph.MeasureString(WORD, FNTS)
                        graph.TranslateTransform(IDEFX, IY + .Width / 2)
                        graph.RotateTransform(-90)
                        graph.DrawString(WORD, FNTS, BRS, 0, 0)
                        graph.RotateTransform(90)
                        graph.TranslateTransform(-IDEFX, -IY - .Width / 2)
                        If StrConv(WORD, VbStrConv.Wide) = WORD Then
                            Y = Y - LCT
                            LASTWIDE = True
                        Else
                            Y = Y - SDEFY
                            LASTWIDE = False
                        End If
                    End With
                End If
                'グループ4
                If ACCENT Then
                    ' Stepping back by the last large advance puts this character level with the
                    ' one before it, but in the left column.
                    If LASTWIDE Then
                        Y = Y + RST
                    Else
                        Y = Y + DEFY
                    End If
                    IY = Int(Y)
                    With graph.MeasureString(WORD, FNT)
                        graph.TranslateTransform(ILCT, IY + .Width / 2)
                        graph.RotateTransform(-90)
                        graph.DrawString(WORD, FNT, BRS, 0, 0)
                        graph.RotateTransform(90)
                        graph.TranslateTransform(-ILCT, -IY - .Width / 2)
                        If StrConv(WORD, VbStrConv.Wide) = WORD Then
                            Y = Y - RST
                            LASTWIDE = True
                        Else
                            Y = Y - DEFY
                            LASTWIDE = False
                        End If
                    End With
                End If
            End If
            If WORD = "^" Then
                ' A "^" while CARETSEEN is set switches to the large left column. Otherwise "^"
                ' starts raised small text and sets CARETSEEN.
                If CARETSEEN Then ACCENT = True : SUPERSCRIPT = False : SUBSCRIPT = False : GoTo NXTCHR
                ' There is no jump here because the "_" and "@" tests below fail for "^", so
                ' control reaches the loop end anyway.
                CARETSEEN = True : ACCENT = False : SUPERSCRIPT = True : SUBSCRIPT = False
            End If
            If WORD = "_" Then
                ' The jump skips the "@" test, which would otherwise be pointless for this
                ' character.
                ACCENT = False : SUPERSCRIPT = False : SUBSCRIPT = True : GoTo NXTCHR
            End If
            If WORD = "@" Then
                ' Leaving raised text moves Y up 5 more, adding a gap before normal text resumes.
                If SUPERSCRIPT Then Y = Y - 5
                ' Clearing CARETSEEN means the next "^" starts raised text again instead of the
                ' left column.
                ACCENT = False : SUPERSCRIPT = False : SUBSCRIPT = False : CARETSEEN = False
                GoTo NXTCHR
            End If
NXTCHR:
        Next COUNT
        FNT.Dispose() : FNTS.Dispose() : BRS.Dispose()
    End Sub

    Sub PLOTDATE(ByVal graph)
        Dim FNT As New System.Drawing.Font("MSゴシック", 12)
        Dim BRS As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim NOWTIME As Date = Date.Now
        ' The parts are joined without padding, so a single-digit month or day appears as one
        ' digit.
        Dim RDT As String = NOWTIME.Year.ToString & "/" & NOWTIME.Month.ToString & "/" & NOWTIME.Day.ToString
        graph.DrawString(RDT, FNT, BRS, 38, 10)
        FNT.Dispose() : BRS.Dispose()
    End Sub

    Sub PLOTTIME(ByVal graph)
        Dim FNT As New System.Drawing.Font("MSゴシック", 12)
        Dim BRS As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim NOWTIME As Date = Date.Now
        ' As with the date, single-digit hours, minutes and seconds are written without a leading
        ' zero.
        Dim RTM As String = NOWTIME.Hour.ToString & ":" & NOWTIME.Minute.ToString & ":" & NOWTIME.Second.ToString
        graph.DrawString(RTM, FNT, BRS, 127, 10)
        FNT.Dispose() : BRS.Dispose()
    End Sub

    Public Sub PBOXSTR(ByVal graph)
        Dim PEN As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
        Dim SSYMBOL As String, SPXSYMBOL As Double, SPYSYMBOL As Double
        ' PSYMBOL is driven through these shared values, so they are saved here and restored after
        ' the loop.
        SSYMBOL = SYMBOL
        SPXSYMBOL = PXSYMBOL
        SPYSYMBOL = PYSYMBOL
        Dim IPBOXWIDTH As Integer = Int(PBOXWIDTH * P_SCF)
        Dim IPBOXHEIGHT As Integer = Int(PBOXHEIGHT * P_SCF)
        Dim IPXBOXSTR As Integer = Int(PXBOXSTR * P_SCF)
        ' DrawRectangle needs the top edge. It comes from the scaled bottom plus height subtracted
        ' from P_H; for example P_H = 600, PYBOXSTR = 1, PBOXHEIGHT = 2 and P_SCF = 100 give 300.
        Dim IPYBOXSTR As Integer = Int(P_H - (PYBOXSTR + PBOXHEIGHT) * P_SCF)
        Dim COUNT As Integer
        ' The fill blanks whatever lies under the box before the border and text are drawn.
        graph.FillRectangle(Brushes.White, IPXBOXSTR, IPYBOXSTR, IPBOXWIDTH, IPBOXHEIGHT)
        graph.DrawRectangle(PEN, IPXBOXSTR, IPYBOXSTR, IPBOXWIDTH, IPBOXHEIGHT)
        PXSYMBOL = PXBOXSTR + 0.15
        ' When NUMPBOXSTR is zero or less, the loop does not run and only the empty framed box is
        ' drawn.
        For COUNT = 1 To NUMPBOXSTR
            SYMBOL = BOXSTRING(COUNT)
            PYSYMBOL = PYBOXSTR + (COUNT - 1) * 0.55 + 0.35
            PSYMBOL(graph)
        Next COUNT
        SYMBOL = SSYMBOL
        PXSYMBOL = SPXSYMBOL
        PYSYMBOL = SPYSYMBOL
        PEN.Dispose()
    End Sub
End Module
