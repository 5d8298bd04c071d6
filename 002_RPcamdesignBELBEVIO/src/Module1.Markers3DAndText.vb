' Draws 3D plot markers, a filled 3D polygon and text labels onto a graphics object that is called
' late-bound, which Option Strict Off permits. Each marker routine first calls the selection
' routine that matches the pen (P_PKIND) or brush (P_BCOLOR) it draws with. It then maps every
' point 1..NDPLOT from data space to the screen and draws one fixed-size shape centred there. The
' polygon routine maps NDPOLYGON vertices the same way, then fills and outlines them in a single
' call each. The text routines place D_SYMBOL using P_XSTR, P_YSTR and P_HS.
Option Strict Off
Option Explicit On

Partial Module Module1
    '
    Public Sub DPLOT3D(ByVal graph As Object)
        Dim PX, XP, PY, YP As Double, KD As Integer
        Dim PX0, PY0 As Integer
        Dim PZ As Double
        '
        Call P_PSELECTION()
        '
        For KD = 1 To NDPLOT
            ' Each axis is shifted by its minimum, scaled by its own ratio times the shared P_SCF,
            ' then offset. For example, XPLOT=12, XMINPLOT=2, P_XRA=1, P_SCF=10 and P_XS=5 give
            ' PX=105.
            PX = (XPLOT(KD) - XMINPLOT) * P_XRA * P_SCF + P_XS
            PY = (YPLOT(KD) - YMINPLOT) * P_YRA * P_SCF + P_YS
            PZ = (ZPLOT(KD) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            ' Screen x and y are linear combinations of all three scaled coordinates plus an
            ' origin. This is a 2x3 projection, so depth contributes only through the M13 and M23
            ' terms.
            XP = P_XORG + P3D_M11 * PX + P3D_M12 * PY + P3D_M13 * PZ
            YP = P_YORG + P3D_M21 * PX + P3D_M22 * PY + P3D_M23 * PZ
            PX0 = Int(XP)
            ' Screen y grows downward, so the projected y is flipped against P_H. For example,
            ' P_H=400 and YP=150 put the marker at row 250. Int rounds toward negative infinity
            ' before the value is stored as an Integer.
            PY0 = Int(P_H - YP)
            ' The diamond has a 5-pixel half-width. It is filled white before the outline is
            ' drawn, so the marker hides whatever lies beneath it instead of showing through.
            Dim points As Point() = New Point(3) {New Point(PX0 - 5, PY0), _
                               New Point(PX0, PY0 + 5), _
                               New Point(PX0 + 5, PY0), _
                               New Point(PX0, PY0 - 5)}
            graph.FillPolygon(Brushes.White, points)
            graph.DrawPolygon(P_PKIND, points)
        Next KD
    End Sub
    '
    Public Sub BPLOT3D(ByVal graph As Object)
        Dim PX, XP, PY, YP As Double, KD As Integer
        Dim PX0, PY0 As Integer
        Dim PZ As Double
        '
        Call P_PSELECTION()
        '
        For KD = 1 To NDPLOT
            PX = (XPLOT(KD) - XMINPLOT) * P_XRA * P_SCF + P_XS
            PY = (YPLOT(KD) - YMINPLOT) * P_YRA * P_SCF + P_YS
            PZ = (ZPLOT(KD) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            XP = P_XORG + P3D_M11 * PX + P3D_M12 * PY + P3D_M13 * PZ
            YP = P_YORG + P3D_M21 * PX + P3D_M22 * PY + P3D_M23 * PZ
            PX0 = Int(XP)
            PY0 = Int(P_H - YP)
            ' Two diagonals inside a 10x10 box cross at the point, forming an X.
            graph.DrawLine(P_PKIND, PX0 - 5, PY0 - 5, PX0 + 5, PY0 + 5)
            graph.DrawLine(P_PKIND, PX0 - 5, PY0 + 5, PX0 + 5, PY0 - 5)
        Next KD
    End Sub
    '
    Public Sub PPLOT3D(ByVal graph As Object)
        Dim PX, XP, PY, YP As Double, KD As Integer
        Dim PX0, PY0 As Integer
        Dim PZ As Double
        '
        Call P_PSELECTION()
        '
        For KD = 1 To NDPLOT
            PX = (XPLOT(KD) - XMINPLOT) * P_XRA * P_SCF + P_XS
            PY = (YPLOT(KD) - YMINPLOT) * P_YRA * P_SCF + P_YS
            PZ = (ZPLOT(KD) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            XP = P_XORG + P3D_M11 * PX + P3D_M12 * PY + P3D_M13 * PZ
            YP = P_YORG + P3D_M21 * PX + P3D_M22 * PY + P3D_M23 * PZ
            PX0 = Int(XP)
            PY0 = Int(P_H - YP)
            ' A horizontal and a vertical 10-pixel stroke form a plus sign centred on the point.
            graph.DrawLine(P_PKIND, PX0 - 5, PY0, PX0 + 5, PY0)
            graph.DrawLine(P_PKIND, PX0, PY0 - 5, PX0, PY0 + 5)
        Next KD
    End Sub
    '
    Public Sub PCPLOT3D(ByVal graph As Object)
        Dim PX, XP, PY, YP As Double, KD As Integer
        Dim PX0, PY0 As Integer
        Dim PZ As Double
        '
        Call P_BSELECTION()
        '
        For KD = 1 To NDPLOT
            PX = (XPLOT(KD) - XMINPLOT) * P_XRA * P_SCF + P_XS
            PY = (YPLOT(KD) - YMINPLOT) * P_YRA * P_SCF + P_YS
            PZ = (ZPLOT(KD) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            XP = P_XORG + P3D_M11 * PX + P3D_M12 * PY + P3D_M13 * PZ
            YP = P_YORG + P3D_M21 * PX + P3D_M22 * PY + P3D_M23 * PZ
            PX0 = Int(XP)
            PY0 = Int(P_H - YP)
            ' The top-left corner is offset by half the 10-pixel diameter, so the disc is centred
            ' on the point.
            graph.FillEllipse(P_BCOLOR, PX0 - 5, PY0 - 5, 10, 10)
        Next KD
    End Sub
    '
    Public Sub PTPLOT3D(ByVal graph As Object)
        Dim PX, XP, PY, YP As Double, KD As Integer
        Dim PX0, PY0 As Integer
        Dim PZ As Double
        '
        Call P_BSELECTION()
        '
        For KD = 1 To NDPLOT
            PX = (XPLOT(KD) - XMINPLOT) * P_XRA * P_SCF + P_XS
            PY = (YPLOT(KD) - YMINPLOT) * P_YRA * P_SCF + P_YS
            PZ = (ZPLOT(KD) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            XP = P_XORG + P3D_M11 * PX + P3D_M12 * PY + P3D_M13 * PZ
            YP = P_YORG + P3D_M21 * PX + P3D_M22 * PY + P3D_M23 * PZ
            PX0 = Int(XP)
            PY0 = Int(P_H - YP)
            ' The triangle points upward, with its apex 6 pixels above the point and its base 4
            ' pixels below. Its centre therefore sits slightly above the point.
            Dim points As Point() = New Point(2) {New Point(PX0, PY0 - 6), _
                                           New Point(PX0 - 5, PY0 + 4), _
                                           New Point(PX0 + 5, PY0 + 4)}
            graph.FillPolygon(P_BCOLOR, points)
        Next KD
    End Sub
    '
    Public Sub PRPLOT3D(ByVal graph As Object)
        Dim PX, XP, PY, YP As Double, KD As Integer
        Dim PX0, PY0 As Integer
        Dim PZ As Double
        '
        Call P_BSELECTION()
        '
        For KD = 1 To NDPLOT
            PX = (XPLOT(KD) - XMINPLOT) * P_XRA * P_SCF + P_XS
            PY = (YPLOT(KD) - YMINPLOT) * P_YRA * P_SCF + P_YS
            PZ = (ZPLOT(KD) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            XP = P_XORG + P3D_M11 * PX + P3D_M12 * PY + P3D_M13 * PZ
            YP = P_YORG + P3D_M21 * PX + P3D_M22 * PY + P3D_M23 * PZ
            PX0 = Int(XP)
            PY0 = Int(P_H - YP)
            graph.FillRectangle(P_BCOLOR, PX0 - 5, PY0 - 5, 10, 10)
        Next KD
    End Sub
    '
    Public Sub PNPLOT3D(ByVal graph As Object)
        Dim PX, XP, PY, YP As Double, KD As Integer
        Dim PX0, PY0 As Integer
        Dim PZ As Double
        '
        Call P_BSELECTION()
        '
        For KD = 1 To NDPLOT
            PX = (XPLOT(KD) - XMINPLOT) * P_XRA * P_SCF + P_XS
            PY = (YPLOT(KD) - YMINPLOT) * P_YRA * P_SCF + P_YS
            PZ = (ZPLOT(KD) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            XP = P_XORG + P3D_M11 * PX + P3D_M12 * PY + P3D_M13 * PZ
            YP = P_YORG + P3D_M21 * PX + P3D_M22 * PY + P3D_M23 * PZ
            PX0 = Int(XP)
            PY0 = Int(P_H - YP)
            ' This is the mirror of the upward triangle: a 12-pixel base 4 pixels above the point
            ' and the tip 7 pixels below.
            Dim points As Point() = New Point(2) {New Point(PX0 - 6, PY0 - 4), _
                                          New Point(PX0 + 6, PY0 - 4), _
                                          New Point(PX0, PY0 + 7)}
            graph.FillPolygon(P_BCOLOR, points)
        Next KD
    End Sub
    '
    Public Sub PDPLOT3D(ByVal graph As Object)
        Dim PX, XP, PY, YP As Double, KD As Integer
        Dim PX0, PY0 As Integer
        Dim PZ As Double
        '
        Call P_BSELECTION()
        '
        For KD = 1 To NDPLOT
            PX = (XPLOT(KD) - XMINPLOT) * P_XRA * P_SCF + P_XS
            PY = (YPLOT(KD) - YMINPLOT) * P_YRA * P_SCF + P_YS
            PZ = (ZPLOT(KD) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            XP = P_XORG + P3D_M11 * PX + P3D_M12 * PY + P3D_M13 * PZ
            YP = P_YORG + P3D_M21 * PX + P3D_M22 * PY + P3D_M23 * PZ
            PX0 = Int(XP)
            PY0 = Int(P_H - YP)
            ' The vertices match the outlined diamond, but this version is filled with the
            ' selected brush and has no outline.
            Dim points As Point() = New Point(3) {New Point(PX0 - 5, PY0), _
                                                    New Point(PX0, PY0 + 5), _
                                                    New Point(PX0 + 5, PY0), _
                                                    New Point(PX0, PY0 - 5)}
            graph.FillPolygon(P_BCOLOR, points)
        Next KD
    End Sub
    '
    Public Sub DCPLOT3D(ByVal graph As Object)
        Dim PX, XP, PY, YP As Double, KD As Integer
        Dim PX0, PY0 As Integer
        Dim PZ As Double
        '
        Call P_PSELECTION()
        ' Both selections are needed because this marker uses the pen for its ring and the brush
        ' for its centre dot.
        Call P_BSELECTION()
        '
        For KD = 1 To NDPLOT
            PX = (XPLOT(KD) - XMINPLOT) * P_XRA * P_SCF + P_XS
            PY = (YPLOT(KD) - YMINPLOT) * P_YRA * P_SCF + P_YS
            PZ = (ZPLOT(KD) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            XP = P_XORG + P3D_M11 * PX + P3D_M12 * PY + P3D_M13 * PZ
            YP = P_YORG + P3D_M21 * PX + P3D_M22 * PY + P3D_M23 * PZ
            PX0 = Int(XP)
            PY0 = Int(P_H - YP)
            ' Drawing order matters here: white disc, then ring, then a 4-pixel centre dot.
            ' Reversing the steps would paint the white disc over the dot.
            graph.FillEllipse(Brushes.White, PX0 - 5, PY0 - 5, 10, 10)
            graph.DrawEllipse(P_PKIND, PX0 - 5, PY0 - 5, 10, 10)
            graph.FillEllipse(P_BCOLOR, PX0 - 2, PY0 - 2, 4, 4)
        Next KD
    End Sub
    '
    Public Sub POLYGONPLOT3D(ByVal graph As Object)
        Dim PX, XP, PY, YP As Double, KD As Integer
        Dim PX0, PY0 As Integer
        Dim PZ As Double
        ' The upper bound NDPOLYGON-1 gives NDPOLYGON slots. The 1-based source vertex KD is
        ' stored at KD-1. Because the array is sized on entry, NDPOLYGON must already hold the
        ' vertex count.
        Dim PA(NDPOLYGON - 1) As Point
        '
        Call P_PSELECTION()
        Call P_BPSELECTION()
        For KD = 1 To NDPOLYGON
            PX = (XPOLYGON(KD) - XMINPLOT) * P_XRA * P_SCF + P_XS
            PY = (YPOLYGON(KD) - YMINPLOT) * P_YRA * P_SCF + P_YS
            PZ = (ZPOLYGON(KD) - ZMINPLOT) * P_ZRA * P_SCF + P_ZS
            XP = P_XORG + P3D_M11 * PX + P3D_M12 * PY + P3D_M13 * PZ
            YP = P_YORG + P3D_M21 * PX + P3D_M22 * PY + P3D_M23 * PZ
            PX0 = Int(XP)
            PY0 = Int(P_H - YP)
            PA(KD - 1) = New Point(PX0, PY0)
        Next KD
        ' The fill is drawn first so the outline stays visible on top. Both calls happen once,
        ' after every vertex has been projected.
        graph.FillPolygon(P_BCOLOR, PA)
        graph.DrawPolygon(P_PKIND, PA)
    End Sub
    '
    Public Sub GSYMBOLS(ByVal graph As Object)
        Dim PX As Integer, PY As Integer
        ' The font and brush are created on every call and disposed at the end of the same call.
        Dim myFont As New Font("MSゴシック 太字", 12)
        Dim currentBrush As SolidBrush = New SolidBrush(Color.Black)
        '
        PX = Int(P_XSTR)
        ' DrawString positions text by its top-left corner. Subtracting P_HS places the top edge
        ' P_HS pixels above the flipped P_YSTR position.
        PY = Int(P_H - P_YSTR - P_HS)
        graph.DrawString(D_SYMBOL, myFont, currentBrush, PX, PY)
        myFont.Dispose() : currentBrush.Dispose()
    End Sub
    '
    Public Sub GSYMBOLVS(ByVal graph As Object)
        Dim PX As Integer, PY As Integer
        Dim myFont As New Font("MSゴシック 太字", 12)
        Dim currentBrush As SolidBrush = New SolidBrush(Color.Black)
        ' The measured text width is later used to centre the rotated text vertically on PY.
        Dim SF = graph.MeasureString(D_SYMBOL, myFont)
        PX = Int(P_XSTR)
        PY = Int(P_H - P_YSTR - P_HS)
        '
        graph.TranslateTransform(PX, PY + SF.Width / 2)
        graph.RotateTransform(-90)
        graph.DrawString(D_SYMBOL, myFont, currentBrush, 0, 0)
        ' The rotation and translation are undone in reverse order to restore the prior transform.
        ' Without this, everything drawn afterward would stay rotated and shifted.
        graph.RotateTransform(90)
        graph.TranslateTransform(-PX, -PY - SF.Width / 2)
        myFont.Dispose() : currentBrush.Dispose()
    End Sub
    '
    Public Sub DSYMBOL(ByVal graph As Object)
        Dim PX As Integer, PY As Integer
        ' Placement is identical to GSYMBOLS; only the font size differs, 11 instead of 12.
        Dim myFont As New Font("MSゴシック 太字", 11)
        Dim currentBrush As SolidBrush = New SolidBrush(Color.Black)
        '
        PX = Int(P_XSTR)
        PY = Int(P_H - P_YSTR - P_HS)
        graph.DrawString(D_SYMBOL, myFont, currentBrush, PX, PY)
        myFont.Dispose() : currentBrush.Dispose()
    End Sub

End Module
