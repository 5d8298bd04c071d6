' Draws the axes, tick marks, numeric tick labels, power-of-ten captions and axis titles of a
' plot, and then the data curve as a solid or dashed polyline, onto the graphics object passed in.
' Every routine reads shared module state: origin offsets P_XS/P_YS, height P_H, scale P_SCF, tick
' spacings P_XD/P_YD, axis lengths P_XL/P_YL and the plot ranges. Y positions are computed upward
' from the bottom and turned into screen rows with P_H minus y. Labels go out by setting P_XSTR,
' P_YSTR and D_SYMBOL and calling DSYMBOL, HDSYMBOL, GSYMBOL or GSYMBOLV. Numeric labels set
' P_NCA, P_NDC and P_DVV first, then for each value set P_NUMBER, call PNUMCHK, and read back
' P_CNM and P_LNM.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Microsoft.Win32

Partial Module Module1

    ''' <summary>
    ''' Draws the left axis line with NYPLOT+1 ticks, extending it 0.45*P_SCF past the top tick so
    ''' that an arrowhead fits above the last tick.
    ''' </summary>
    Public Sub AAXISY(ByVal graph) 'Y-AXIS CASE
        Dim PX As New Pen(Color.Black, 1!)
        Dim I As Integer
        Dim iX1 As Integer, iX2 As Integer, iY As Integer, iY1 As Integer, iY2 As Integer, iW As Integer
        Dim iZ As Integer
        iX1 = Int(P_XS)
        ' Ticks run 0.15*P_SCF to the right of the axis, into the plot area.
        iX2 = Int(P_XS + 0.15 * P_SCF)
        For I = 0 To NYPLOT
            iY = Int(P_H - P_YS - I * P_YD)
            graph.DrawLine(PX, iX1, iY, iX2, iY)
        Next
        iY1 = Int(P_H - P_YS)
        iY2 = Int(P_H - P_YS - P_YL - 0.45 * P_SCF)
        graph.DrawLine(PX, iX1, iY1, iX1, iY2)
        ' The two slanted strokes start 0.12*P_SCF on either side of the axis and meet at the axis
        ' tip iZ, forming the arrowhead.
        iX2 = iX1
        iX1 = Int(P_XS + 0.12 * P_SCF)
        iW = Int(P_H - P_YS - P_YL - 0.1 * P_SCF)
        iZ = Int(P_H - P_YS - P_YL - 0.45 * P_SCF)
        graph.DrawLine(PX, iX1, iW, iX2, iZ)
        iX1 = Int(P_XS - 0.12 * P_SCF)
        graph.DrawLine(PX, iX1, iW, iX2, iZ)
        PX.Dispose()
    End Sub

    Public Sub AXISNX(ByVal graph)
        Dim LX As Double, LN As Double, LM As Integer
        Dim A, B As Double
        ' Takes the end of the range with the larger magnitude, so it decides whether every label
        ' needs a shared power of ten.
        A = Abs(XMINPLOT)
        B = Abs(XMAXPLOT)
        LX = B
        LN = XMAXPLOT
        If A > LX Then
            LX = A
            LN = XMINPLOT
        End If
        P_NCA = 0
        P_NDC = NDXPLOT
        ' Outside 0.001 to 10000, labels are scaled by P_DVV. Int floors the quotient, so a
        ' quotient of 4.4 gives LM = 4 and P_DVV = 10000.
        If LX < 1.0E-03 Or LX >= 1.0E+04 Then
            P_NCA = 1
            LM = Int(Log(LX) / P_LD)
            P_DVV = Math.Pow(10, LM)
        End If
        Dim P_A As Double
        Dim DV As Double
        Dim YX As Double, XX As Double
        Dim ILX As Integer, I As Integer
        P_A = P_YS - 15
        ' Gives the value step between labelled ticks, with a label on every NVXPLOT-th tick. For
        ' example, a range of 0 to 100 with NXPLOT = 10 and NVXPLOT = 2 gives DV = 20, so labels
        ' read 0, 20, 40 and so on at I*2*P_XD.
        DV = (XMAXPLOT - XMINPLOT) * NVXPLOT / NXPLOT
        For I = 0 To P_NXVL
            P_NUMBER = XMINPLOT + I * DV:
            PNUMCHK()
            XX = P_XS + I * NVXPLOT * P_XD
            ' Shifts the text left by 4.5 units per character so that the label roughly centres
            ' under its tick.
            YX = XX - 4.5 * P_LNM
            P_XSTR = YX:
            P_YSTR = P_A:
            D_SYMBOL = P_CNM
            DSYMBOL(graph)
        Next
        ' Without scaling there is no exponent caption, so the code jumps straight to the axis
        ' title.
        If P_NCA = 0 Then GoTo J20
        ' These steps leave the caption 15 units left of the axis end and 35 units below the axis.
        YX = P_XS + P_XL + 15
        P_A = P_YS - 5
        YX = YX - 30
        P_A = P_A - 30
        P_XSTR = YX:
        P_YSTR = P_A
        ' Str puts a leading space before non-negative numbers, so Str(4) gives " 4" with length 2
        ' and Right keeps "4". A negative exponent keeps its minus sign.
        P_CNM = Str(LM)
        P_LNM = Len(P_CNM)
        If LM > 0 Then P_CNM = Right(P_CNM, P_LNM - 1)
        D_SYMBOL = "x10":
        DSYMBOL(graph)
        YX = YX + 25
        P_A = P_A + 5
        P_XSTR = YX:
        P_YSTR = P_A
        D_SYMBOL = P_CNM
        ' The exponent is drawn 25 units right of and 5 units above the "x10" text, so it reads as
        ' a superscript.
        HDSYMBOL(graph)
' The title is centred by allowing about 3 units per character around the middle of the axis.
J20:    D_SYMBOL = XANAME
        ILX = Len(D_SYMBOL)
        YX = P_XS + P_XL * 0.5 - ILX * 3.0
        P_A = P_YS - 35
        P_XSTR = YX:
        P_YSTR = P_A
        GSYMBOL(graph)
    End Sub

    ''' <summary>
    ''' Same scheme as AXISNX, but for the vertical axis labels and title.
    ''' </summary>
    Public Sub AXISNY(ByVal graph)
        Dim LX As Double, LN As Double, LM As Integer, I As Integer
        Dim A, B As Double, DV As Double
        Dim P_A As Double, YX As Double, XX As Double
        Dim ILX As Integer, LTX As Integer
        A = Abs(YMINPLOT)
        B = Abs(YMAXPLOT)
        LX = B
        LN = YMAXPLOT
        If A > LX Then
            LX = A
            LN = YMINPLOT
        End If
        P_NCA = 0
        P_NDC = NDYPLOT
        If LX < 1.0E-03 Or LX >= 1.0E+04 Then
            P_NCA = 1
            LM = Int(Log(LX) / P_LD)
            P_DVV = Math.Pow(10, LM)
        End If
        DV = ((YMAXPLOT - YMINPLOT) * NVYPLOT) / NYPLOT
        LTX = 0

        YX = P_XS - 10 'left vertical axis position for vertical axis labels
        For I = 0 To P_NYVL
            P_NUMBER = YMINPLOT + I * DV:
            PNUMCHK()
            ' LTX records the widest label so that the rotated title at the end can sit clear of
            ' the numbers.
            If P_LNM > LTX Then LTX = P_LNM
            ' Labels are pushed left by 7.5 units per character from P_XS-10, so longer numbers
            ' end near the same spot.
            XX = YX - 7.5 * P_LNM 'position for vertical axis labels
            P_A = P_YS + I * NVYPLOT * P_YD - 3
            P_XSTR = XX:
            P_YSTR = P_A:
            D_SYMBOL = P_CNM
            DSYMBOL(graph)
        Next
        If P_NCA = 0 Then GoTo J20
        XX = P_XS - 19.0
        P_A = P_YS + P_YL + 12.0
        P_XSTR = XX:
        P_YSTR = P_A
        P_CNM = Str(LM)
        P_LNM = Len(P_CNM)
        If LM > 0 Then P_CNM = Right(P_CNM, P_LNM - 1)
        D_SYMBOL = "x10":
        DSYMBOL(graph)
        XX = XX + 25
        P_A = P_A + 5
        P_XSTR = XX:
        P_YSTR = P_A
        D_SYMBOL = P_CNM
        HDSYMBOL(graph)
J20:    D_SYMBOL = YANAME
        ILX = Len(D_SYMBOL)
        P_A = P_YS + P_YL * 0.5 - ILX * 3.5
        XX = P_XS - LTX * 3 - 50
        P_XSTR = XX:
        P_YSTR = P_A
        GSYMBOLV(graph)
    End Sub

    ''' <summary>
    ''' Draws a vertical axis inside the plot at data position X0APLOT. Ticks, numbers and the title
    ''' go to its left when X0APLOT is negative and to its right otherwise.
    ''' </summary>
    Public Sub AYAXIS(ByVal graph) 'Y-AXIS CASE inner grid
        Dim PX As New Pen(Color.Black, 1.0F)
        Dim I As Integer, ILX As Integer, LTX As Integer, LM As Integer, ix1 As Integer, ix2 As Integer, iy1 As Integer, iy2 As Integer
        Dim A, B, DV, AA, BB, LN As Double
        Dim P_A As Double, YX As Double
        P_A = X0APLOT * P_SCF + P_X0
        ix1 = Int(P_A)
        iy1 = Int(P_H - P_YS)
        ' The line runs from the bottom offset P_YS to the top offset P_YF, rather than using P_YL
        ' as AAXISY does.
        iy2 = Int(P_H - P_YF)
        graph.DrawLine(PX, ix1, iy1, ix1, iy2)
        ' When X0APLOT is negative the 5-unit ticks run rightward from the axis; otherwise they
        ' run leftward.
        If X0APLOT < 0 Then
            AA = P_A 'axis location (X1)
            BB = P_A + 5.0 'label location (X2)
        Else
            AA = P_A - 5.0
            BB = P_A 'position for Yaxis y=0
        End If
        For I = 0 To NYPLOT
            YX = P_YS + P_YD * I
            ix1 = Int(BB)
            ix2 = Int(AA)
            iy1 = Int(P_H - YX)
            graph.DrawLine(PX, ix1, iy1, ix2, iy1)
        Next
        A = Abs(YMINPLOT)
        B = Abs(YMAXPLOT)
        DV = B
        LN = YMAXPLOT
        If A > DV Then
            DV = A
            LN = YMINPLOT
        End If
        P_NCA = 0
        P_NDC = NDYPLOT
        If DV < 0.001 Or DV >= 10000.0 Then
            P_NCA = 1
            LM = Int(Log(DV) / P_LD)
            P_DVV = Math.Pow(10, LM)
        End If
        DV = ((YMAXPLOT - YMINPLOT) * NVYPLOT) / NYPLOT
        LTX = 0
        ' ix2 is the label anchor: 2 units left of the axis for left-hand labels, or 7 units right
        ' of it for right-hand labels.
        If X0APLOT < 0 Then
            ix2 = Int(P_A - 2.0)
        Else
            ix2 = Int(P_A + 7.0)
        End If
        For I = 0 To P_NYVL
            P_NUMBER = YMINPLOT + I * DV:
            PNUMCHK()
            If P_LNM > LTX Then LTX = P_LNM
            If X0APLOT < 0 Then
                ix1 = Int(ix2 - 7.5 * P_LNM - 10.0) 'numbers on left
            Else
                ix1 = ix2
            End If
            ' Assigning to an Integer rounds to nearest while Int floors, so nearby positions here
            ' can differ by one pixel from those in AXISNY.
            iy2 = P_YS + I * NVYPLOT * P_YD - 3.0 + 2.0
            P_XSTR = ix1:
            P_YSTR = iy2:
            D_SYMBOL = P_CNM
            DSYMBOL(graph)
        Next
        If P_NCA = 0 Then GoTo J20
        ix1 = P_A
        ' The exponent caption goes above the axis top when YFPLOT exceeds 1, and otherwise 40
        ' units below the bottom.
        If YFPLOT > 1.0 Then
            iy2 = P_YS + P_YL + 12.0
        Else
            iy2 = P_YS - 40.0
        End If
        P_XSTR = ix1:
        P_YSTR = iy2
        D_SYMBOL = "x10":
        DSYMBOL(graph)
        P_CNM = Str(LM)
        P_LNM = Len(P_CNM)
        If LM > 0 Then P_CNM = Right(P_CNM, P_LNM - 1)
        ix1 = ix1 + 25.0
        iy2 = iy2 + 5.0
        P_XSTR = ix1:
        P_YSTR = iy2
        D_SYMBOL = P_CNM
        HDSYMBOL(graph)
J20:    D_SYMBOL = YANAME
        ILX = Len(D_SYMBOL)
        iy2 = P_YS + P_YL * 0.5 - ILX * 3.0
        If X0APLOT < 0 Then
            ' The title is placed beyond the widest label, using the LTX character count, on
            ' whichever side the numbers are on.
            ix1 = ix2 - LTX * 3.0 - 50.0
        Else
            ix1 = ix2 + LTX * 7.0 + 15.0 'label x coordinates
        End If
        P_XSTR = ix1:
        P_YSTR = iy2
        GSYMBOLV(graph)
        PX.Dispose()
    End Sub

    ''' <summary>
    ''' Labels a logarithmic horizontal axis. Each tick is one decade above XMINPLOT and is shown as
    ''' 1 or as 10 with a raised exponent.
    ''' </summary>
    Public Sub LAXISNX(ByVal graph)
        Dim I As Integer, YY As Integer, ILX As Integer
        Dim P_A As Double, XX As Double
        P_A = P_YS - 15
        For I = 0 To P_NXVL
            P_NUMBER = XMINPLOT + I
            ' Adding 0.1 before Int keeps a value such as 2.9999 from flooring to 2.
            YY = Int(P_NUMBER + 0.1)
            XX = P_XS + I * P_XD
            P_XSTR = XX - 10:
            P_YSTR = P_A - 1
            ' For XMINPLOT = -2, the label at I = 0 is "10" with "-2" raised, and I = 2 gives "
            ' 1". Positive exponents keep the leading space from Str.
            If YY = 0 Then
                D_SYMBOL = " 1":
                DSYMBOL(graph)
            Else
                D_SYMBOL = "10":
                DSYMBOL(graph)
                P_XSTR = P_XSTR + 15:
                P_YSTR = P_YSTR + 5
                D_SYMBOL = Str(YY)
                HDSYMBOL(graph)
            End If
        Next
        D_SYMBOL = XANAME
        ILX = Len(D_SYMBOL)
        XX = P_XS + P_XL * 0.5 - ILX * 3.0
        P_A = P_YS - 30
        P_XSTR = XX:
        P_YSTR = P_A
        GSYMBOL(graph)
    End Sub

    ''' <summary>
    ''' Vertical version of LAXISNX, placing decade labels at P_YS+I*P_YD and a rotated title 50
    ''' units left of the axis.
    ''' </summary>
    Public Sub LAXISNY(ByVal graph)
        Dim I As Integer, YY As Integer, ILX As Integer
        Dim P_A As Double, XX As Double
        XX = P_XS - 15
        For I = 0 To P_NYVL
            P_NUMBER = YMINPLOT + I
            YY = Int(P_NUMBER + 0.1)
            P_A = P_YS + I * P_YD
            P_XSTR = XX - 15:
            P_YSTR = P_A - 2
            If YY = 0 Then
                D_SYMBOL = " 1":
                DSYMBOL(graph)
            Else
                D_SYMBOL = "10":
                DSYMBOL(graph)
                P_XSTR = P_XSTR + 15:
                P_YSTR = P_YSTR + 5
                D_SYMBOL = Str(YY)
                HDSYMBOL(graph)
            End If
        Next
        D_SYMBOL = YANAME
        ILX = Len(D_SYMBOL)
        P_A = P_YS + P_YL * 0.5 - ILX * 3.5
        XX = P_XS - 50.0
        P_XSTR = XX:
        P_YSTR = P_A
        GSYMBOLV(graph)
    End Sub

    ''' <summary>
    ''' Connects the NDPLOT points, indexed from 1, with straight segments drawn in the pen
    ''' P_PSELECTION prepares. Data maps to pixels as (value - minimum)*ratio*P_SCF + offset.
    ''' Because the loop starts at 1, its first segment has zero length.
    ''' </summary>
    Public Sub SLINE(ByVal graph)
        'solid line
        P_PSELECTION()
        Dim I As Integer
        Dim iX1 As Integer, iY1 As Integer, iX2 As Integer, iY2 As Integer
        iX1 = Int((XPLOT(1) - XMINPLOT) * P_XRA * P_SCF + P_XS)
        iY1 = Int(P_H - (YPLOT(1) - YMINPLOT) * P_YRA * P_SCF - P_YS)
        For I = 1 To NDPLOT
            iX2 = Int((XPLOT(I) - XMINPLOT) * P_XRA * P_SCF + P_XS)
            iY2 = Int(P_H - (YPLOT(I) - YMINPLOT) * P_YRA * P_SCF - P_YS)
            graph.DrawLine(P_PKIND, iX1, iY1, iX2, iY2)
            iX1 = iX2
            iY1 = iY2
        Next
    End Sub

    ''' <summary>
    ''' Draws a dashed polyline by adding up the path length in LL. Each data segment is either
    ''' drawn whole or skipped whole, so dash edges fall on data points.
    ''' </summary>
    Public Sub BLINE(ByVal graph)
        ' broken line
        P_PSELECTION()
        Dim I As Integer, iX1 As Integer, iY1 As Integer, iX2 As Integer, iY2 As Integer
        Dim XP1, YP1, XP2, YP2, L2, LL, LB1, LB2 As Double, iB1 As Integer
        'Initial variables LB1: broken length, LB2: Blank length
        LB1 = 12.0 : LB2 = 5.0 : LL = 0.0 : L2 = 0.0 : iB1 = 1
        XP2 = (XPLOT(1) - XMINPLOT) * P_XRA * P_SCF + P_XS
        YP2 = (YPLOT(1) - YMINPLOT) * P_YRA * P_SCF + P_YS
        For I = 1 To NDPLOT
            XP1 = (XPLOT(I) - XMINPLOT) * P_XRA * P_SCF + P_XS
            YP1 = (YPLOT(I) - YMINPLOT) * P_YRA * P_SCF + P_YS
            ' Lengths are measured before the P_H flip, which does not change them.
            L2 = Math.Sqrt((XP1 - XP2) ^ 2 + (YP1 - YP2) ^ 2)
            LL = LL + L2
            iX1 = Int(XP2)
            iY1 = Int(P_H - YP2)
            iX2 = Int(XP1)
            iY2 = Int(P_H - YP1)
            ' With segments of 4 units each, LL reaches 4 and then 8 while drawing. At 12 the
            ' state switches to blank, that segment is skipped and LL restarts at 4. At 8, which
            ' is at least LB2, drawing resumes with that segment.
            If iB1 = 1 And LL < LB1 Then 'case draw
                graph.DrawLine(P_PKIND, iX1, iY1, iX2, iY2)
            ElseIf iB1 = 1 And LL >= LB1 Then 'change case to blank case 2
                iB1 = 2 'Initial FOR CASE 2 LL value
                LL = L2
            ElseIf iB1 = 2 And LL < LB2 Then 'case blank
            ElseIf iB1 = 2 And LL >= LB2 Then 'change case to draw case 1
                iB1 = 1
                LL = L2 'Initial FOR CASE 1 LL value
                graph.DrawLine(P_PKIND, iX1, iY1, iX2, iY2)
            End If
            XP2 = XP1
            YP2 = YP1
        Next
    End Sub
End Module
