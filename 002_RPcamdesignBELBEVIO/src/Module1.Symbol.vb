' Draws text onto a drawing surface passed in late-bound as Object, and formats numbers into
' strings with a fixed number of decimals. Y positions are flipped by subtracting from P_H and
' P_HS, so upward layout coordinates become downward screen rows. PNUMCHK leaves its result in the
' shared P_CNM and P_LNM instead of returning it. PSYMBOL reads the module-level SYMBOL, treats
' inline ^, _ and @ as style markers, and may rewrite SYMBOL to add a leading zero.
Option Strict Off
Option Explicit On
Partial Module Module1

    Public Sub HDSYMBOL(ByVal graph As Object)

        Dim XSB As Integer
        Dim YSB As Integer
        Dim HAF As New Font("MSゴシック", 7)
        Dim BRUSH As New SolidBrush(Color.Black)

        XSB = Int(P_XSTR)
        ' Screen Y grows downward, so the layout height is subtracted from P_H and shifted by
        ' P_HS; Int floors both coordinates to whole pixels.
        YSB = Int(P_H - P_YSTR - P_HS)
        graph.DrawString(D_SYMBOL, HAF, BRUSH, XSB, YSB)

        HAF.Dispose() : BRUSH.Dispose()
    End Sub
    ''' <summary>
    ''' Formats P_NUMBER into P_CNM with P_NDC decimal places and leaves its length in P_LNM. With
    ''' P_NCA = 1 it first divides P_NUMBER itself by P_DVV, so the scaled value remains after the
    ''' call.
    ''' </summary>
    Public Sub PNUMCHK()

        Dim VALUE As Double
        Dim J As Integer
        Dim I As Integer
        Dim K As Integer
        Dim N As Integer
        If P_NCA = 1 Then
            P_NUMBER = P_NUMBER / P_DVV
        End If
        VALUE = Math.Abs(P_NUMBER)
        ' Magnitudes below 1E-08 are forced to zero, P_NUMBER included, so the final sign test
        ' cannot put a minus in front of such a value.
        If VALUE < 1.0E-08 Then
            VALUE = 0
            P_NUMBER = 0
        End If
        P_CNM = Str(VALUE)
        ' Adding a tenth of the last kept decimal lifts values such as 0.29999999 to 0.30099999
        ' when P_NDC is 2, before the later cut truncates to 0.30.
        VALUE = VALUE + 10 ^ (-P_NDC - 1)
        P_CNM = Str(VALUE)
        ' Str puts a leading space before a non-negative number, and VALUE is never negative here,
        ' so dropping the first character removes that space.
        P_LNM = Len(P_CNM) - 1
        P_CNM = Right(P_CNM, P_LNM)
        If VALUE < 0.00001 Then
            J = 0
            GoTo 540
        End If
        ' Str writes fractions without a leading zero, as ".5", so one is added.
        If VALUE < 0.9999999 And Left(P_CNM, 1) = "." Then
            P_CNM = "0" & P_CNM
        End If
        ' J is kept at 0 or more and is used below as the number of integer digits minus one when
        ' locating the decimal point.
        J = Int(Math.Log(VALUE) / P_LD)
        If J < 0 Then
            J = 0
        End If
540:    P_LNM = Len(P_CNM)
        ' Text shorter than J + 1 digits, a point and one decimal gets ".0" appended, so that a
        ' point exists for the cut below.
        If P_LNM >= J + 3 Then GoTo 545
        P_LNM = P_LNM + 2
        P_CNM = P_CNM & ".0"
545:    I = P_LNM - J - 2 - P_NDC
        If I < 0 Then
            K = Math.Abs(I)
            For N = 1 To K Step 1
                P_CNM = P_CNM & "0"
            Next N
        ElseIf I > 0 Then
            P_CNM = Left(P_CNM, P_LNM - I)
        End If
        ' The sign comes back from P_NUMBER because all the digit work above used the absolute
        ' value.
        If P_NUMBER < 0 Then
            P_CNM = "-" & P_CNM
        End If
        P_LNM = Len(P_CNM)
        ' When no decimals are wanted, the cut leaves the text ending in its point, and that point
        ' is dropped here.
        If P_NDC <> 0 Then GoTo 570
        P_LNM = P_LNM - 1
        P_CNM = Left(P_CNM, P_LNM)
570:    Return

    End Sub
    ''' <summary>
    ''' Draws SYMBOL one character at a time, moving a pen position XS by widths scaled by P_SCF.
    ''' The row offsets for subscript, superscript and accent are fixed pixel amounts.
    ''' </summary>
    Public Sub PSYMBOL(ByVal graph As Object)

        Dim XS As Double
        Dim YS1 As Double
        Dim YS2 As Double
        Dim YS3 As Double
        Dim YS4 As Double
        Dim GOSYM As Integer
        Dim GYSYM1 As Integer
        Dim GYSYM2 As Integer
        Dim GYSYM3 As Integer
        Dim GYSYM4 As Integer
        Dim SYM As String
        Dim I As Integer
        Dim SL As Integer
        Dim SUPERSCRIPT As Boolean
        Dim SUBSCRIPT As Boolean
        Dim ACCENT As Boolean
        Dim CARETSEEN As Boolean
        Dim LASTWIDE As Boolean
        Dim DX1 As Double
        Dim DX0 As Double
        Dim DX2 As Double
        Dim DXH1 As Double
        Dim DXH2 As Double
        Dim HAF1 As New Font("MSゴシック", 12)
        Dim HAF2 As New Font("MSゴシック", 8)
        Dim BRUSH As New SolidBrush(Color.Black)
        SUPERSCRIPT = False
        SUBSCRIPT = False
        ACCENT = False
        CARETSEEN = False
        LASTWIDE = False
        DX0 = 0.3 * P_SCF
        DX1 = 0.06 * P_SCF
        DX2 = 0.52 * P_SCF
        DXH1 = 0.17 * P_SCF
        DXH2 = 0.34 * P_SCF
        XS = PXSYMBOL * P_SCF
        ' Each row is the flipped base row plus a fixed offset: subscripts sit 11 pixels lower,
        ' superscripts 4 higher and accents 10 higher.
        YS1 = P_H - PYSYMBOL * P_SCF - P_HS
        YS2 = P_H - PYSYMBOL * P_SCF - P_HS + 11
        YS3 = P_H - PYSYMBOL * P_SCF - P_HS - 4
        YS4 = P_H - PYSYMBOL * P_SCF - P_HS - 10
        GYSYM1 = Int(YS1)
        GYSYM2 = Int(YS2)
        GYSYM3 = Int(YS3)
        GYSYM4 = Int(YS4)
        SYM = SYMBOL
        ' A leading "." becomes " 0." and a leading "-." becomes "-0.", so "-.5" turns into
        ' "-0.5". The change is written back to the shared SYMBOL.
        If Left(SYM, 1) = "." Then
            SYMBOL = " 0" & SYM
        End If
        If Left(SYM, 2) = "-." Then
            SYMBOL = "-0" & Right(SYM, Len(SYM) - 1)
        End If
        SL = Len(SYMBOL)
        For I = 1 To SL Step 1
            SYM = Mid(SYMBOL, I, 1)
            ' Marker characters are never drawn. Each one only switches the mode for the
            ' characters after it, and that mode lasts until the next marker.
            If SYM = "^" Or SYM = "_" Or SYM = "@" Then GoTo 500
            ' Normal drawing is skipped in the other modes, so each character is drawn in one
            ' style only.
            If SUPERSCRIPT = True Or SUBSCRIPT = True Or ACCENT = True Then GoTo 340
            ' Narrow letters are drawn DX1 further right and then advance DX1 less, so their net
            ' step stays DX0 while the glyph shifts right within its cell.
            If SYM = "i" Then
                XS = XS + DX1
            End If
            If SYM = "j" Then
                XS = XS + DX1
            End If
            If SYM = "f" Then
                XS = XS + DX1
            End If
            If SYM = "l" Then
                XS = XS + DX1
            End If
            If SYM = "t" Then
                XS = XS + DX1
            End If
            If SYM = "r" Then
                XS = XS + DX1
            End If
            If SYM = "I" Then
                XS = XS + DX1
            End If
            GOSYM = Int(XS)
            graph.DrawString(SYM, HAF1, BRUSH, GOSYM, GYSYM1)
            ' A character that StrConv leaves unchanged in wide form counts as full-width and
            ' takes the larger DX2 step. Other characters take DX0, and m and w get DX1 more.
            If StrConv(SYM, vbWide) = SYM Then
                XS = XS + DX2
                LASTWIDE = True
            Else
                XS = XS + DX0
                If SYM = "m" Then
                    XS = XS + DX1
                End If
                If SYM = "w" Then
                    XS = XS + DX1
                End If
                If SYM = "i" Then
                    XS = XS - DX1
                End If
                If SYM = "j" Then
                    XS = XS - DX1
                End If
                If SYM = "f" Then
                    XS = XS - DX1
                End If
                If SYM = "l" Then
                    XS = XS - DX1
                End If
                If SYM = "t" Then
                    XS = XS - DX1
                End If
                If SYM = "r" Then
                    XS = XS - DX1
                End If
                If SYM = "I" Then
                    XS = XS - DX1
                End If
                LASTWIDE = False
            End If
340:        If SUPERSCRIPT = True Then
                GOSYM = Int(XS)
                graph.DrawString(SYM, HAF2, BRUSH, GOSYM, GYSYM3)
                If StrConv(SYM, vbWide) = SYM Then
                    XS = XS + DXH2
                    LASTWIDE = True
                Else
                    XS = XS + DXH1
                    LASTWIDE = False
                End If
            End If
            If SUBSCRIPT = True Then
                GOSYM = Int(XS)
                graph.DrawString(SYM, HAF2, BRUSH, GOSYM, GYSYM2)
                If StrConv(SYM, vbWide) = SYM Then
                    XS = XS + DXH2
                    LASTWIDE = True
                Else
                    XS = XS + DXH1
                    LASTWIDE = False
                End If
            End If
            If ACCENT = True Then
                ' LASTWIDE records whether the last drawn character was full-width, so the back-up
                ' step matches its cell.
                If LASTWIDE = True Then
                    XS = XS - DX2
                Else
                    XS = XS - DX0
                End If
                ' Backing up one cell puts the accent over the previous character. For example,
                ' "a^^~" draws "~" 10 pixels above "a" and then steps forward again.
                GOSYM = Int(XS)
                graph.DrawString(SYM, HAF1, BRUSH, GOSYM, GYSYM4)
                If StrConv(SYM, vbWide) = SYM Then
                    XS = XS + DX2
                    LASTWIDE = True
                Else
                    XS = XS + DX0
                    LASTWIDE = False
                End If
            End If
500:        If SYM = "^" Then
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
            If SYM = "_" Then
                ACCENT = False
                SUPERSCRIPT = False
                SUBSCRIPT = True
            End If
            ' "@" returns to normal text and clears any earlier caret.
            If SYM = "@" Then
                ACCENT = False
                SUPERSCRIPT = False
                SUBSCRIPT = False
                CARETSEEN = False
            End If
        Next I

        HAF1.Dispose() : HAF2.Dispose() : BRUSH.Dispose()
    End Sub
End Module
