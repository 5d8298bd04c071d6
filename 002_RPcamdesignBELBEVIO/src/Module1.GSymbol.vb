' Draws the module-level string D_SYMBOL character by character onto the late-bound graph surface,
' with "^", "_" and "@" acting as undrawn markers that switch among normal, superscript, subscript
' and overline-height placement. A running x position starts at P_XSTR and grows after each drawn
' character by an advance scaled from P_SCF, larger for full-width characters. Each mode has its
' own fixed baseline derived from P_H, P_YSTR and P_HS. Mode flags carry over from one character
' to the next until another marker changes them.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic

Partial Module Module1

    Public Sub GSYMBOL(ByVal graph)
        Dim SUPERSCRIPT, SUBSCRIPT, ACCENT As Boolean
        Dim LASTWIDE, CARETSEEN As Boolean
        Dim P1 As String
        Dim Y, YY, X1, YHAN, YYY, LINETOP As Double
        Dim SNG2, YHAN2, YHAN3 As Double
        Dim L1, I, F1, F2, F3, F4 As Integer
        Dim LINE As Integer
        Dim SNG As Double
        Dim font1 As Font
        Dim font2 As Font
        Dim brush As SolidBrush

        font1 = New Font("MSゴシック", 12)   '文字列のフォント
        font2 = New Font("MSゴシック", 8)   '文字列のフォント
        brush = New SolidBrush(Color.Black)

        ' All advances scale with P_SCF; with P_SCF = 100 a normal character advances 30, a
        ' full-width one 52, small ones 17 or 34, and YHAN gives a 6-unit nudge.
        SNG = 0.3 * P_SCF
        YHAN = 0.06 * P_SCF
        SNG2 = 0.52 * P_SCF
        YHAN2 = 0.17 * P_SCF
        YHAN3 = 0.34 * P_SCF

        X1 = P_XSTR
        Y = P_H - P_YSTR - P_HS
        ' Because y grows downward in DrawString, subscript sits 11 below the main baseline,
        ' superscript 4 above it and overline-height text 15 above it.
        YY = P_H - P_YSTR - P_HS + 11
        YYY = P_H - P_YSTR - P_HS - 4
        LINETOP = P_H - P_YSTR - P_HS - 15


        ' Int rounds down, so every baseline and x position is drawn on a whole pixel.
        F1 = Int(Y)
        F2 = Int(YY)
        F3 = Int(YYY)
        F4 = Int(LINETOP)
        L1 = Len(D_SYMBOL)

        P1 = D_SYMBOL

        For I = 1 To L1
            P1 = Mid(D_SYMBOL, I, 1)
            If P1 <> "^" And P1 <> "_" And P1 <> "@" Then
                ' Every marker sets exactly one mode flag or none, so at most one of the three
                ' branches below runs per character.
                If SUPERSCRIPT = False And SUBSCRIPT = False And ACCENT = False Then
                    ' Narrow letters are drawn YHAN to the right and then have YHAN taken back
                    ' from their advance, so the next character still starts SNG later; with P_SCF
                    ' = 100, "i" is drawn at X1+6 and the next character starts at X1+30.
                    If P1 = "i" Then X1 = X1 + YHAN
                    If P1 = "j" Then X1 = X1 + YHAN
                    If P1 = "f" Then X1 = X1 + YHAN
                    If P1 = "l" Then X1 = X1 + YHAN
                    If P1 = "t" Then X1 = X1 + YHAN
                    If P1 = "r" Then X1 = X1 + YHAN
                    If P1 = "I" Then X1 = X1 + YHAN

                    LINE = Int(X1)
                    graph.DrawString(P1, font1, brush, LINE, F1)
                    ' A character that widening leaves unchanged counts as full-width and gets the
                    ' larger advance.
                    If StrConv(P1, vbWide) = P1 Then
                        X1 = X1 + SNG2
                        LASTWIDE = True
                    Else
                        X1 = X1 + SNG
                        ' "m" and "w" get a longer advance, SNG+YHAN, or 36 when P_SCF = 100.
                        If P1 = "m" Then X1 = X1 + YHAN
                        If P1 = "w" Then X1 = X1 + YHAN
                        If P1 = "i" Then X1 = X1 - YHAN
                        If P1 = "j" Then X1 = X1 - YHAN
                        If P1 = "f" Then X1 = X1 - YHAN
                        If P1 = "l" Then X1 = X1 - YHAN
                        If P1 = "t" Then X1 = X1 - YHAN
                        If P1 = "r" Then X1 = X1 - YHAN
                        If P1 = "I" Then X1 = X1 - YHAN
                        LASTWIDE = False
                    End If
                End If
                ' Superscript uses the 8-point font with no narrow-letter nudges.
                If SUPERSCRIPT = True Then
                    LINE = Int(X1)
                    graph.DrawString(P1, font2, brush, LINE, F3)
                    If StrConv(P1, vbWide) = P1 Then
                        X1 = X1 + YHAN3
                        LASTWIDE = True
                    Else
                        X1 = X1 + YHAN2
                        LASTWIDE = False
                    End If
                End If
                If SUBSCRIPT = True Then
                    LINE = Int(X1)
                    graph.DrawString(P1, font2, brush, LINE, F2)
                    If StrConv(P1, vbWide) = P1 Then
                        X1 = X1 + YHAN3
                        LASTWIDE = True
                    Else
                        X1 = X1 + YHAN2
                        LASTWIDE = False
                    End If

                End If
                If ACCENT = True Then
                    ' Overline-height mode first steps back by the previous character's advance,
                    ' wide or normal per LASTWIDE, so the character is drawn above that one.
                    If LASTWIDE = True Then
                        X1 = X1 - SNG2
                    Else
                        X1 = X1 - SNG
                    End If
                    LINE = Int(X1)
                    graph.DrawString(P1, font1, brush, LINE, F4)
                    If StrConv(P1, vbWide) = P1 Then
                        X1 = X1 + SNG2
                        LASTWIDE = True
                    Else
                        X1 = X1 + SNG
                        LASTWIDE = False
                    End If

                End If
            End If
            ' The first "^" starts superscript; a second "^" before any "@" switches to
            ' overline-height mode instead. Only "@" clears CARETSEEN, so "_" between two "^"
            ' markers does not reset this.
            If P1 = "^" Then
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

            ' Subscript stays on for every following character until a "^" or "@" arrives.
            If P1 = "_" Then
                ACCENT = False
                SUPERSCRIPT = False
                SUBSCRIPT = True

            End If
            ' "@" returns to normal size and re-arms "^", so "x^2@y" draws 2 as a superscript and
            ' y on the main baseline.
            If P1 = "@" Then
                ACCENT = False
                SUPERSCRIPT = False
                SUBSCRIPT = False
                CARETSEEN = False
            End If
        Next
        ' The fonts and brush are created on every call, so they are released here at the end of
        ' each call.
        font1.Dispose() : font2.Dispose() : brush.Dispose()
    End Sub


End Module
