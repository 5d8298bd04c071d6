Option Strict Off
Option Explicit On
Partial Module Module1
    '
    '                 ПОДГРАФИЧЕСКИЕ ПРОЦЕДУРЫ
    '                  PLT GRAPHIC PROCEDURES
    '                   ORIGIN PC VERSION 2.0
    '                        AUGUST 1995
    '
    'ПРОЦЕДУРЫ ИНИЦИАЛИЗАЦИИ, ОЧИСТКИ ЭКРАНА И ЗАВЕРШЕНИЯ ГРАФИЧЕСКОГО РЕЖИМА
    'IBMGRAPH.PAS - INITIALIZADION, CSREEN CLEANING AND EXIT FROM GRAPHIC MODE
    'PROCEDURES

    'ГЛОБАЛЬНЫЕ ОПРЕДЕЛЕНИЯ ПЕРЕМЕННЫХ
    'PLTGLOBL.PAS - GLOBAL VARIABLES DEFENITION
    '
    '                                        graphic context

    '                                         windows numbers
    '                                        in graphic windows
    '                                    virtual windows numbers
    '                                     in graphic windows
    '                                a numbers of decimal points
    '                       мерации делений в графическом окне
    '                x,y number labels in graphic windows
    '                                three-dimention windows numbers
    '                                           in graphic windows
    '                                   пятой в текстах чисел но-
    '                                  a number of decimal points in
    '                                        z numbers labels
    '
    'ВЕЛИЧИНЫ, ОПРЕДЕЛЯЮЩИЕ МАКСИМАЛЬНЫЕ И МИНИМАЛЬНЫЕ ПРЕДЕЛЫ ГРАФИКОВ  ПО
    'ОСЯМ X,Y В ЕДИНИЦАХ ПЛАНИРУЕМЫХ ВЕЛИЧИН
    ' GRPH_OUT.PAS - VARIABLES OF MAXIMUM AND MINIMUN LIMITES ON X,Y AXES
    '                            (IN UNIT SCALE)
    '
    '
    'ТEКСТОВЫЕ ПЕРЕМЕННЫЕ, СОДЕРЖАЩИЕ НАЗВАНИЯ ФИЗИЧЕСКИХ ВЕЛИЧИН ПО ОСЯМ
    'STRING VARIABLES WITH X AND Y NAMES OF PHISICAL VALUES
    ' GRAPH_OUT.PAS
    '
    'ВЕЛИЧИНЫ, ОПРЕДЕЛЯЮЩИЕ ПОЛОЖЕНИЕ ГРАФИКОВ В ГРАФИЧЕСКОМ ОКНЕ В ПИКСЕЛЯХ
    'VARIABLES OF POSITION OF GRAPHICS INTO GRAPHICS WINDOW (PIXEL UNITS)
    ' GRPH_OUT.PAS
    '                                осей от нулевой точки в пикселях
    ' position of begining of ordinate (P_XS) and abscissa (P_YS)
    '                             from nul point in pixels
    ' length of abscissa P_XL and ordinate P_YL of graphics
    ' position of begining of Z axis
    ' length of Z axis
    '                                    ' a scale of division
    '
    'ВЕЛИЧИНЫ, УКАЗЫВАЮЩИЕ НАЧАЛО ГРАФИЧЕСКИХ ОКОН И ПОЛОЖЕНИЙ ГРАФИКОВ
    '                      В ГРАФИЧЕСКИХ ОКОНАХ
    'VARIABLES OF BEGING WNDOW AND POSITION OF GRAFIC IN WINDOWS
    ' GSTART.PAS
    '                                    оси X ( по длине оси X)
    '                                    оси Y ( по длине оси Y)
    '                                    оси Z ( по длине оси Z)
    '                                      number of virtual divisions
    '                                                on Z axis
    '                                         beging of text-line
    '
    '------------------------------------------------------------------------
    ''' <summary>
    ''' The parameter graph hides the module field of the same name, so every call below passes the
    ''' argument, not the field.
    ''' </summary>
    Public Sub GAXES3D(ByVal graph As Object)
        '
        ' Public procedure AXE PARAMETRES DEFENITION
        '
        'VARIABLES
        ' (nd )                  -  current number of draw unit
        '
        ' CALLED PROCEDURES:
        '                     GRID3D
        '                   PNUMCHK
        '                   DSYMBOL
        '                   HDSYMBOL
        '                   GSYMBOL
        '                   GSYMBOLV
        ''
        Dim DLX As Double, X As Double
        Dim DLY As Double, Y As Double, Z As Double
        Dim DLZ As Double, DLZM As Double, DX As Double, XP As Double, YP As Double
        Dim DY As Double, DL As Double, DLX1 As Double, YMAXPLOTX As Double
        Dim DZM As Double, DLX2 As Double, ZMAXPLOTX As Double, DSCALEZ As Double
        Dim P_NDZ As Integer, LNMX As Integer, LNMY As Integer, LNMZ As Integer
        Dim JND As Integer, ND As Integer
        'VISUALIZATION OF OX, OY AXES
        Call GRID3D(graph)
        'DEFENITION OF LARGEST ABSOLUTE VALUE OF OX, OY
        DLX = Math.Abs(XMINPLOT)
        DLY = Math.Abs(XMAXPLOT)
        DLZ = DLY
        DLZM = XMAXPLOT
        If DLX > DLZ Then
            DLZ = DLX
            DLZM = XMINPLOT
        End If
        'DEFENITION OF OX , OY SCALE PARAMETRES
        P_NCA = 0
        P_NDC = NDXPLOT
        ' A factor is used only outside [0.001, 10000). If both limits are zero, Log returns
        ' negative infinity and the conversion to Integer throws OverflowException.
        If DLZ < 0.001 Or DLZ >= 10000! Then
            P_NCA = 1
            ' Int rounds down, not toward zero, so a quotient of -2.3 gives -3 and magnitudes
            ' below one get a negative exponent.
            P_NDZ = Int(Math.Log(DLZ) / P_LD)
            ' A negative exponent gives a fraction, such as 0.0001 for -4.
            P_DVV = 10 ^ P_NDZ
        End If
        'COORDINATIONS OF OX SCALE
        DX = (XMAXPLOT - XMINPLOT) * NVXPLOT / NXPLOT
        LNMX = 0
        ' X labels stand on the far Y edge (P_YS + P_YL) at the start of Z.
        Y = (P_YS) + P_YL
        Z = P_ZS
        ' This runs P_NXVL + 1 times, so both ends of the axis get a label.
        For ND = 0 To P_NXVL
            P_NUMBER = XMINPLOT + ND * DX
            Call PNUMCHK()
            If P_LNM > LNMX Then
                LNMX = P_LNM
            End If
            ' The pixel step is NVXPLOT division lengths, which keeps each label in line with its
            ' value step DX.
            X = (P_XS) + ND * NVXPLOT * P_XD
            XP = P_XORG + P3D_M11 * X + P3D_M12 * Y + P3D_M13 * Z
            YP = P_YORG + P3D_M21 * X + P3D_M22 * Y + P3D_M23 * Z
            P_XSTR = XP - 1
            P_YSTR = YP - 10
            D_SYMBOL = P_CNM
            Call DSYMBOL(graph)
        Next ND
        'ANALYSYS OF THE SCALE DEXIMAL FACTOR ENOTATION
        If P_NCA <> 0 Then
            X = P_XS + P_XL
            XP = P_XORG + P3D_M11 * X + P3D_M12 * Y + P3D_M13 * Z
            YP = P_YORG + P3D_M21 * X + P3D_M22 * Y + P3D_M23 * Z
            'SYMBOL SEQUENCE 10 (4 SPACES)
            P_XSTR = XP + 30
            P_YSTR = YP - 24
            ' Str puts a leading space before a non-negative number, e.g. Str(4) is " 4". Right
            ' drops that space, and a negative exponent keeps its minus sign.
            P_CNM = Str(P_NDZ)
            P_LNM = Len(P_CNM)
            If P_NDZ > 0 Then
                P_CNM = Right(P_CNM, P_LNM - 1)
            End If
            D_SYMBOL = "x10"
            Call DSYMBOL(graph)
            ' The exponent is drawn after "x10" with HDSYMBOL, 25 units right and 5 units lower in
            ' Y.
            P_XSTR = P_XSTR + 25
            P_YSTR = P_YSTR + 5
            D_SYMBOL = P_CNM
            Call HDSYMBOL(graph)
        End If
        '
        'NAME OF OX axis
        D_SYMBOL = XANAME
        JND = Len(D_SYMBOL)
        X = P_XS + P_XL * 0.5
        XP = P_XORG + P3D_M11 * X + P3D_M12 * Y + P3D_M13 * Z
        YP = P_YORG + P3D_M21 * X + P3D_M22 * Y + P3D_M23 * Z
        ' Moving 3 units left per character roughly centres the title on the axis midpoint. A
        ' 10-character name moves 30 left before the fixed +15.
        P_XSTR = XP - JND * 3 + 15
        P_YSTR = YP - 40
        Call GSYMBOL(graph)
        '====================================================================
        '
        'DEFENITION OF LARGEST ABSOLUTE VALUE OF OY
        DY = Math.Abs(YMINPLOT)
        DL = Math.Abs(YMAXPLOT)
        DLX1 = DL
        YMAXPLOTX = YMAXPLOT
        If DY > DLX1 Then
            DLX1 = DY
            YMAXPLOTX = YMINPLOT
        End If
        ' scale factor defentions and visualization
        P_NCA = 0
        P_NDC = NDYPLOT
        If DLX1 < 0.001 Or DLX1 >= 10000! Then
            P_NCA = 1
            P_NDZ = Int(Math.Log(DLX1) / P_LD)
            P_DVV = 10 ^ P_NDZ
        End If
        DY = (YMAXPLOT - YMINPLOT) * NVYPLOT / NYPLOT
        LNMY = 0
        ' coordinations of OY axis
        X = P_XS + P_XL 'FROM LEFT SIDE
        Z = P_ZS
        For ND = 0 To P_NYVL
            P_NUMBER = YMINPLOT + ND * DY
            Call PNUMCHK()
            If P_LNM > LNMY Then
                LNMY = P_LNM
            End If
            Y = P_YS + ND * NVYPLOT * P_YD
            XP = P_XORG + P3D_M11 * X + P3D_M12 * Y + P3D_M13 * Z
            YP = P_YORG + P3D_M21 * X + P3D_M22 * Y + P3D_M23 * Z
            ' At 7.5 units per character the label ends just left of its tick. A 4-character label
            ' starts 36 units to the left of the tick.
            P_XSTR = XP - 7.5 * P_LNM - 6
            P_YSTR = YP - 13
            D_SYMBOL = P_CNM
            Call DSYMBOL(graph)
        Next ND
        'FOR DECIMAL FACTOR ENOTATION
        If P_NCA <> 0 Then
            'SYMBOL SEQUENCE 10 (4 SPACES)
            Y = P_YS
            XP = P_XORG + P3D_M11 * X + P3D_M12 * Y + P3D_M13 * Z
            YP = P_YORG + P3D_M21 * X + P3D_M22 * Y + P3D_M23 * Z
            P_XSTR = XP - 30
            P_YSTR = YP - 35
            P_CNM = Str(P_NDZ)
            P_LNM = Len(P_CNM)
            If P_NDZ > 0 Then
                P_CNM = Right(P_CNM, P_LNM - 1)
            End If
            D_SYMBOL = "x10"
            Call DSYMBOL(graph)
            P_XSTR = P_XSTR + 25
            P_YSTR = P_YSTR + 5
            D_SYMBOL = P_CNM
            Call HDSYMBOL(graph)
        End If
        'NAME OF OY AXIS
        D_SYMBOL = YANAME
        JND = Len(D_SYMBOL)
        Y = P_YS + P_YL * 0.5
        XP = P_XORG + P3D_M11 * X + P3D_M12 * Y + P3D_M13 * Z
        YP = P_YORG + P3D_M21 * X + P3D_M22 * Y + P3D_M23 * Z
        P_XSTR = XP - JND * 3 - 25
        P_YSTR = YP - 40
        Call GSYMBOL(graph)
        '=================================================================
        'DEFENITION OF LARGESTST ABSOLUTE VALUE OF OZ
        DZM = Math.Abs(ZMINPLOT)
        ' DLX is reused here; its X-axis value is no longer needed.
        DLX = Math.Abs(ZMAXPLOT)
        DLX2 = DLX
        ZMAXPLOTX = ZMAXPLOT
        If DZM > DLX2 Then
            DLX2 = DZM
            ZMAXPLOTX = ZMINPLOT
        End If
        'scale visualization
        '
        P_NCA = 0
        P_NDC = NDZPLOT
        If DLX2 < 0.001 Or DLX2 >= 10000! Then
            P_NCA = 1
            P_NDZ = Int(Math.Log(DLX2) / P_LD)
            P_DVV = 10 ^ P_NDZ
        End If
        'coordinations and arithetic values of Oz axis scale
        '
        DSCALEZ = (ZMAXPLOT - ZMINPLOT) * NVZPLOT / NZPLOT
        LNMZ = 0
        ' X and Y are set again because the Y section left Y at the title midpoint.
        X = P_XS + P_XL  'axis from left side
        Y = P_YS
        For ND = 0 To P_NZVL
            P_NUMBER = ZMINPLOT + ND * DSCALEZ 'number of OZ axis scale
            Call PNUMCHK()
            ' LNMZ, the longest Z label, later moves the Z title clear of the labels.
            If P_LNM > LNMZ Then
                LNMZ = P_LNM
            End If
            Z = P_ZS + ND * NVZPLOT * P_ZD
            XP = P_XORG + P3D_M11 * X + P3D_M12 * Y + P3D_M13 * Z
            YP = P_YORG + P3D_M21 * X + P3D_M22 * Y + P3D_M23 * Z
            P_XSTR = XP - 7.5 * P_LNM - 8
            P_YSTR = YP + 0.5
            D_SYMBOL = P_CNM
            Call DSYMBOL(graph)
        Next ND
        'FOR DECIMAL FACTOR ENOTATION
        If P_NCA <> 0 Then
            'SYMBOL SEQUENCE 10 (4 SPACES)
            Z = P_ZS + P_ZL
            XP = P_XORG + P3D_M11 * X + P3D_M12 * Y + P3D_M13 * Z
            YP = P_YORG + P3D_M21 * X + P3D_M22 * Y + P3D_M23 * Z
            P_XSTR = XP - 19
            P_YSTR = YP + 12
            P_CNM = Str(P_NDZ)
            P_LNM = Len(P_CNM)
            If P_NDZ > 0 Then
                P_CNM = Right(P_CNM, P_LNM - 1)
            End If
            D_SYMBOL = "x10"
            Call DSYMBOL(graph)
            P_XSTR = P_XSTR + 25
            P_YSTR = P_YSTR + 5
            D_SYMBOL = P_CNM
            Call HDSYMBOL(graph)
        End If
        'NAME OF OZ AXIS
        D_SYMBOL = ZANAME
        JND = Len(D_SYMBOL)
        Z = P_ZS + P_ZL * 0.5
        XP = P_XORG + P3D_M11 * X + P3D_M12 * Y + P3D_M13 * Z
        YP = P_YORG + P3D_M21 * X + P3D_M22 * Y + P3D_M23 * Z
        ' The vertical title is pushed left past the widest Z label. It is shifted 3 units per
        ' character in Y so it roughly centres on the axis midpoint.
        P_XSTR = XP - LNMZ * 3 - 45
        P_YSTR = YP - (JND * 3)
        Call GSYMBOLV(graph)
    End Sub
End Module
