' Draws survey points and contours from the active document into an off-screen Graphics buffer and
' supplies the helpers that rendering relies on: world-to-screen mapping, hit testing, segment
' visibility and clipping, dimension text, font styling and patterned lines. Each public routine
' takes an index, looks up the record and its layer in the active document, converts world
' coordinates through RealToScreenX/RealToScreenY and then paints. The mapping depends on
' class-level values FattScreen, MinX, MinY, MgSx, MgSy and FinY, so those must be set before any
' drawing call. Text splitting goes through estrai, whose pieces are read from the shared StrEstr
' array straight after the call.
Imports System.Math
Imports CubeADriver
Imports AppShared
Imports CubeDoc
Imports CubeDoc.Types
Imports System.Data.SQLite
Imports System.Drawing.Drawing2D

Partial Public Class GrafPianta
#Region "Funzioni Pubbliche"
    ''' <summary>
    ''' Paints one survey point in one of two modes: PtModoRil False gives the normal plan view with
    ''' symbol and multi-line label, while PtModoRil True gives a compact survey marker with a boxed
    ''' label. Every GDI object created here is disposed at the end.
    ''' </summary>
    Public Sub UpgradeBufferPuntoTopo2D(ByVal BufferGraphic As Graphics, ByVal idxP As Integer, ByVal Sfondo As Color, ByVal PtDimEtic As Int16, ByVal PtModoRil As Boolean)
        Dim DocAttivo As CubeDocument = getActiveDocument()
        Dim LstLayer As CubeLayers = DocAttivo.GetLayers
        Dim LstPuntiTopo As CubePuntiTopo = DocAttivo.GetPuntiTopo
        Dim ind As Int16
        Dim GP1() As Point
        Dim PunnaAttributiPt As Pen
        Dim FontNomi As Font
        Dim FontDim0 As Single
        Dim PennelloFondino As New SolidBrush(Sfondo)
        Dim BrushTesti As SolidBrush
        Dim TxtNome As String
        Dim RC As Int16
        Dim StrDim As SizeF
        Dim pt As CubeDoc.CubePuntoTopo
        Dim lay As Layer
        ' The pen starts from colour table entry 6 but is set to DarkBlue below; only the survey
        ' branch keeps DarkBlue, for the label outline.
        PunnaAttributiPt = New Pen(GlobalColorTable.ColorTable(6))
        BrushTesti = New SolidBrush(GlobalColorTable.ColorTable(6))
        PunnaAttributiPt.Width = 1
        FontNomi = New Font("Arial", PtDimEtic, FontStyle.Regular)
        PunnaAttributiPt.Color = System.Drawing.Color.DarkBlue

        ' A single-element array serves as the moving text anchor, and its Y grows as each label
        ' line is drawn.
        ReDim GP1(0)

        pt = LstPuntiTopo.PointByIndex(idxP)

        lay = LstLayer.LayerByIndex(pt.Layer)
        If PtModoRil = False Then
            ' A colour index of -1 means the point takes its layer colour; any other value indexes
            ' the global colour table directly.
            If pt.ColoreTxt = -1 Then
                BrushTesti.Color = GlobalColorTable.ColorTable(lay.colore)
            Else
                BrushTesti.Color = GlobalColorTable.ColorTable(pt.ColoreTxt)
            End If
            If pt.ColoreSimb = -1 Then
                PunnaAttributiPt.Color = GlobalColorTable.ColorTable(lay.colore)
            Else
                PunnaAttributiPt.Color = GlobalColorTable.ColorTable(pt.ColoreSimb)
            End If
            ' Symbol and name visibility follow the point's own layer, as in survey mode.
            If lay.SimbOFF = False Then
                DisegnaSimboloPuntoTopo(idxP, PunnaAttributiPt, pt.Pos.x, pt.Pos.y, BufferGraphic)
            End If

            If lay.NomiOFF = False Then
                ' The label anchor is the point position shifted by the point's own offset, in
                ' world units, before conversion to pixels.
                GP1(0).X = RealToScreenX(pt.Pos.x + pt.OffsetX)
                GP1(0).Y = RealToScreenY(pt.Pos.y + pt.OffsetY)
                ' HFont is in thousandths of a world unit, scaled to pixels. For example, HFont
                ' 2500, CharFact 1 and FattScreen 2 give 2.5 * 1 * 2 = 5.
                FontDim0 = pt.HFont / 1000 * CharFact * FattScreen
                ' Labels that would be 2 pixels or smaller are skipped entirely, with no
                ' background and no text.
                If FontDim0 > 2 Then
                    ' The previous Font is disposed before it is replaced so that its GDI handle
                    ' is released.
                    FontNomi.Dispose()
                    FontNomi = New Font(pt.NomeFont, FontDim0, FontStyle.Regular)
                    ' Each placeholder is replaced wherever it appears; a token not in this list
                    ' stays in the label as literal text.
                    TxtNome = pt.Etichetta.Replace("[nome]", pt.Nome) _
                                        .Replace("[descrizione]", pt.Descrizione) _
                                        .Replace("[codice]", pt.Code) _
                                        .Replace("[coordx]", MyOutFormat(pt.Pos.x, dec_coord)) _
                                        .Replace("[coordy]", MyOutFormat(pt.Pos.y, dec_coord)) _
                                        .Replace("[quota]", MyOutFormat(pt.Pos.z, dec_coord)) _
                                        .Replace("[layer]", lay.Nome) _
                                        .Replace("[sqmx]", MyOutFormat(pt.sqmX, dec_scarti)) _
                                        .Replace("[sqmy]", MyOutFormat(pt.sqmY, dec_scarti)) _
                                        .Replace("[sqmz]", MyOutFormat(pt.sqmZ, dec_scarti))

                    ' The size is measured with the full-size font, so the background box covers
                    ' the whole multi-line text, even though later lines use a slightly smaller
                    ' font.
                    StrDim = BufferGraphic.MeasureString(TxtNome, FontNomi)
                    BufferGraphic.FillRectangle(PennelloFondino, GP1(0).X, GP1(0).Y, StrDim.Width, StrDim.Height)
                    ' StrEstr is shared state filled by estrai, and RC is used as the number of
                    ' pieces, so the pieces must be read before any other estrai call.
                    RC = estrai(vbNewLine, TxtNome)
                    If RC >= 1 Then
                        If Not StrEstr(0).Trim = "" Then
                            BufferGraphic.DrawString(StrEstr(0), FontNomi, BrushTesti, GP1(0))
                            ' Each drawn line moves the anchor down by 1.3 times the font size.
                            ' Blank lines are skipped and do not advance the anchor.
                            GP1(0).Y = GP1(0).Y + FontDim0 * 1.3
                        End If
                    End If
                    If RC > 1 Then
                        ' Lines after the first are one thousandth smaller. When HFont is 1 or
                        ' less, that size would be zero or negative, which Font does not accept,
                        ' so the full size is used instead.
                        FontDim0 = (pt.HFont - 1) / 1000 * CharFact * FattScreen
                        If FontDim0 <= 0 Then
                            FontDim0 = pt.HFont / 1000 * CharFact * FattScreen
                        End If
                        FontNomi.Dispose()
                        FontNomi = New Font(pt.NomeFont, FontDim0, FontStyle.Regular)
                        ' k runs from 2 to RC, so StrEstr(1) through StrEstr(RC-1) are drawn with
                        ' the smaller font.
                        For k = 2 To RC
                            If Not StrEstr(k - 1).Trim = "" Then
                                BufferGraphic.DrawString(StrEstr(k - 1), FontNomi, BrushTesti, GP1(0))
                                GP1(0).Y = GP1(0).Y + FontDim0 * 1.3
                            End If
                        Next
                    End If
                End If
            End If
        Else 'If PtModoRil = True Then
            ' The survey branch ignores OffsetX/OffsetY and the layer's SimbOFF flag. It measures
            ' the text with the initial Arial font of size PtDimEtic.
            TxtNome = pt.Etichetta.Replace("[nome]", pt.Nome) _
                                        .Replace("[descrizione]", pt.Descrizione) _
                                        .Replace("[codice]", pt.Code) _
                                        .Replace("[coordx]", MyOutFormat(pt.Pos.x, dec_coord)) _
                                        .Replace("[coordy]", MyOutFormat(pt.Pos.y, dec_coord)) _
                                        .Replace("[quota]", MyOutFormat(pt.Pos.z, dec_coord)) _
                                        .Replace("[layer]", lay.Nome) _
                                        .Replace("[sqmx]", MyOutFormat(pt.sqmX, dec_scarti)) _
                                        .Replace("[sqmy]", MyOutFormat(pt.sqmY, dec_scarti)) _
                                        .Replace("[sqmz]", MyOutFormat(pt.sqmZ, dec_scarti))
            StrDim = BufferGraphic.MeasureString(TxtNome, FontNomi)
            GP1(0).X = RealToScreenX(pt.Pos.x)
            GP1(0).Y = RealToScreenY(pt.Pos.y)
            ' The label box uses the layer colour at alpha 160 of 255, so the geometry underneath
            ' stays partly visible.
            BrushTesti.Color = Color.FromArgb(160, GlobalColorTable.ColorTable(lay.colore).R, GlobalColorTable.ColorTable(lay.colore).G, GlobalColorTable.ColorTable(lay.colore).B)
            ' The red 6x6 square is centred on the point: it starts 3 pixels up and left of the
            ' point and is 6 pixels wide.
            BufferGraphic.FillRectangle(Brushes.Red, GP1(0).X - 3, GP1(0).Y - 3, 6, 6)
            If lay.NomiOFF = False Then
                ' The box and text start 3 pixels right and below the point, just past the
                ' marker's corner.
                BufferGraphic.FillRectangle(BrushTesti, GP1(0).X + 3, GP1(0).Y + 3, StrDim.Width, StrDim.Height)
                BufferGraphic.DrawRectangle(PunnaAttributiPt, GP1(0).X + 3, GP1(0).Y + 3, StrDim.Width, StrDim.Height)
                BufferGraphic.DrawString(TxtNome, FontNomi, Brushes.Black, GP1(0).X + 3, GP1(0).Y + 3)
            End If
        End If


        ' Brushes.Red and Brushes.Black are shared system brushes and are not disposed; only the
        ' four objects created in this method are.
        FontNomi.Dispose()
        PunnaAttributiPt.Dispose()
        BrushTesti.Dispose()
        PennelloFondino.Dispose()

    End Sub
    ''' <summary>
    ''' Draws one contour as a polyline whose vertices are numbered from 1. Each segment gets its
    ''' own style from ColTl, and contours of Tipo 3 to 6 are also filled. For example, NumV = 4
    ''' draws segments 1-2, 2-3 and 3-4, with squares at vertices 1, 2 and 3.
    ''' </summary>
    Public Sub UpgradeBufferContorno2D(ByVal BufferGraphic As Graphics, ByVal idxC As Integer)

        Dim LstContorni As CubeContorni = getActiveDocument.GetContorni
        Dim PennaContorni As Pen
        Dim Cont As Int16
        Dim GP1() As Point

        ' The initial white colour is replaced before any fill, so only the alpha-128 colours
        ' chosen below are used.
        Dim PennelloInterno As New SolidBrush(Color.FromArgb(64, Color.White))


        PennaContorni = New Pen(GlobalColorTable.ColorTable(6))
        PennaContorni.Width = 1
        Dim Cntr As Contorno = LstContorni.ContornoByIndex(idxC)
        For Cont = 1 To Cntr.NumV - 1
            ' The code picks a colour (table entry 7, red, lime, blue or magenta) and a dash: 1-3
            ' are solid, 4-6 are dashed 8/8, 7-9 are dotted 3/8, 10 and 11 are solid, and any
            ' other code falls back to solid table entry 7.
            Select Case Cntr.ColTl(Cont)
                Case 1
                    PennaContorni.Color = GlobalColorTable.ColorTable(7)
                    ' The pen is reused across segments, so DashStyle is reset on every branch;
                    ' otherwise a dash from an earlier segment would carry over.
                    PennaContorni.DashStyle = DashStyle.Solid
                Case 2
                    PennaContorni.Color = Color.Red
                    PennaContorni.DashStyle = DashStyle.Solid
                Case 3
                    PennaContorni.Color = Color.Lime
                    PennaContorni.DashStyle = DashStyle.Solid
                Case 4
                    PennaContorni.Color = GlobalColorTable.ColorTable(7)
                    PennaContorni.DashStyle = DashStyle.Custom
                    ' DashPattern values are multiples of the pen width, so at width 1 this is 8
                    ' pixels drawn and 8 pixels blank.
                    PennaContorni.DashPattern = New Single() {8, 8}
                Case 5
                    PennaContorni.Color = Color.Red
                    PennaContorni.DashStyle = DashStyle.Custom
                    PennaContorni.DashPattern = New Single() {8, 8}
                Case 6
                    PennaContorni.Color = Color.Lime
                    PennaContorni.DashStyle = DashStyle.Custom
                    PennaContorni.DashPattern = New Single() {8, 8}
                Case 7
                    PennaContorni.Color = GlobalColorTable.ColorTable(7)
                    PennaContorni.DashStyle = DashStyle.Custom
                    PennaContorni.DashPattern = New Single() {3, 8}
                Case 8
                    PennaContorni.Color = Color.Red
                    PennaContorni.DashStyle = DashStyle.Custom
                    PennaContorni.DashPattern = New Single() {3, 8}
                Case 9
                    PennaContorni.Color = Color.Lime
                    PennaContorni.DashStyle = DashStyle.Custom
                    PennaContorni.DashPattern = New Single() {3, 8}
                Case 10
                    PennaContorni.Color = Color.Blue
                    PennaContorni.DashStyle = DashStyle.Solid
                Case 11
                    PennaContorni.Color = Color.Magenta
                    PennaContorni.DashStyle = DashStyle.Solid
                Case Else
                    PennaContorni.Color = GlobalColorTable.ColorTable(7)
                    PennaContorni.DashStyle = DashStyle.Solid
            End Select
            BufferGraphic.DrawLine(PennaContorni, RealToScreenX(Cntr.vertex(Cont).x), RealToScreenY(Cntr.vertex(Cont).y), RealToScreenX(Cntr.vertex(Cont + 1).x), RealToScreenY(Cntr.vertex(Cont + 1).y))
            ' A 6x6 square marks the start vertex of each segment; the last vertex gets no square.
            BufferGraphic.DrawRectangle(PennaContorni, RealToScreenX(Cntr.vertex(Cont).x) - 3, RealToScreenY(Cntr.vertex(Cont).y) - 3, 6, 6)
        Next

        ' Tipo 3, 4, 5 and 6 fill the whole polygon at alpha 128 in orange, white, gray and cyan.
        ' The fill is painted after the outlines, so it lies over them; other Tipo values are left
        ' unfilled.
        If Cntr.Tipo = 3 Then
            ' The vertices are numbered from 1 but GP1 is zero-based, so vertex Cont goes to slot
            ' Cont-1. FillPolygon closes the shape without a repeated first point.
            ReDim GP1(Cntr.NumV - 1)
            For Cont = 1 To Cntr.NumV
                GP1(Cont - 1).X = RealToScreenX(Cntr.vertex(Cont).x)
                GP1(Cont - 1).Y = RealToScreenY(Cntr.vertex(Cont).y)
            Next
            PennelloInterno.Color = Color.FromArgb(128, Color.Orange)
            BufferGraphic.FillPolygon(PennelloInterno, GP1)
        End If

        If Cntr.Tipo = 4 Then
            ReDim GP1(Cntr.NumV - 1)
            For Cont = 1 To Cntr.NumV
                GP1(Cont - 1).X = RealToScreenX(Cntr.vertex(Cont).x)
                GP1(Cont - 1).Y = RealToScreenY(Cntr.vertex(Cont).y)
            Next
            PennelloInterno.Color = Color.FromArgb(128, Color.White)
            BufferGraphic.FillPolygon(PennelloInterno, GP1)
        End If


        If Cntr.Tipo = 5 Then
            ReDim GP1(Cntr.NumV - 1)
            For Cont = 1 To Cntr.NumV
                GP1(Cont - 1).X = RealToScreenX(Cntr.vertex(Cont).x)
                GP1(Cont - 1).Y = RealToScreenY(Cntr.vertex(Cont).y)
            Next
            PennelloInterno.Color = Color.FromArgb(128, Color.Gray)
            BufferGraphic.FillPolygon(PennelloInterno, GP1)
        End If

        If Cntr.Tipo = 6 Then
            ReDim GP1(Cntr.NumV - 1)
            For Cont = 1 To Cntr.NumV
                GP1(Cont - 1).X = RealToScreenX(Cntr.vertex(Cont).x)
                GP1(Cont - 1).Y = RealToScreenY(Cntr.vertex(Cont).y)
            Next
            PennelloInterno.Color = Color.FromArgb(128, Color.Cyan)
            BufferGraphic.FillPolygon(PennelloInterno, GP1)
        End If


        PennaContorni.Dispose()
        PennelloInterno.Dispose()

    End Sub


#End Region

#Region " Funzioni Private"

    ''' <summary>
    ''' Returns True when the point, mapped to screen, falls in a square of half-side dim_sa pixels
    ''' around (ScreenX, ScreenY), edges included. For example, a point at pixel (100,50), a click
    ''' at (103,48) and dim_sa 5 gives True.
    ''' </summary>
    Private Function SiPuntoSel(ByVal RealX As Double, ByVal RealY As Double, ByVal ScreenX As Single, ByVal ScreenY As Single, ByVal dim_sa As Short) As Boolean
        If RealToScreenX(RealX) >= (ScreenX - dim_sa) And RealToScreenX(RealX) <= (ScreenX + dim_sa) And RealToScreenY(RealY) >= (ScreenY - dim_sa) And RealToScreenY(RealY) <= (ScreenY + dim_sa) Then
            SiPuntoSel = True
        Else
            SiPuntoSel = False
        End If
    End Function

    Private Sub MemPunto3D(ByRef p1X As Double, ByRef p1Y As Double, ByRef p1Z As Double, ByVal p3D As co3d)
        p1X = p3D.x
        p1Y = p3D.y
        p1Z = p3D.z
    End Sub
    ''' <summary>
    ''' Averages vertices 1..Num on each axis. If Num is 0, every result is 0/0, which is NaN for
    ''' Double.
    ''' </summary>
    Private Sub BaricPoliline(ByVal EntCad As Disegno, ByRef BaricX As Double, ByRef BaricY As Double, Optional ByRef BaricZ As Double = 0)
        Dim KV As Int32
        BaricX = 0
        BaricY = 0
        BaricZ = 0
        For KV = 1 To EntCad.Num
            BaricX = BaricX + EntCad.Vertex(KV).x
            BaricY = BaricY + EntCad.Vertex(KV).y
            BaricZ = BaricZ + EntCad.Vertex(KV).z
        Next
        BaricX = BaricX / EntCad.Num
        BaricY = BaricY / EntCad.Num
        BaricZ = BaricZ / EntCad.Num
    End Sub


    ''' <summary>
    ''' Equivalent to (CoordX - MinX) * FattScreen + MgSx. For example, MinX 1000, FattScreen 0.5,
    ''' MgSx 20 and CoordX 1100 give 70.
    ''' </summary>
    Private Function RealToScreenX(ByVal CoordX As Double) As Single
        RealToScreenX = (CoordX * FattScreen) - (MinX * FattScreen - MgSx)
    End Function
    ''' <summary>
    ''' Screen Y grows downward, so the scaled world height above MinY, plus margin MgSy, is
    ''' subtracted from FinY. For example, FinY 600, MinY 0, FattScreen 1, MgSy 10 and CoordY 90
    ''' give 500.
    ''' </summary>
    Private Function RealToScreenY(ByVal CoordY As Double) As Single
        RealToScreenY = FinY - ((CoordY * FattScreen) - (MinY * FattScreen - MgSy))
    End Function

    ''' <summary>
    ''' Stri is split on the middle dot. Three pieces means the third is used as fixed text.
    ''' Otherwise Vertex(10).z is formatted with the decimals code in Vertex(10).y, and with two
    ''' pieces it is wrapped as piece 0 + value + piece 1; for example "L=·m" yields "L=" + value +
    ''' "m".
    ''' </summary>
    Private Function StringaQuotatura(ByVal EntCAD As Disegno) As String
        Dim N_strE As Int16
        N_strE = estrai("·", EntCAD.Stri)
        If N_strE = 3 Then
            StringaQuotatura = StrEstr(2)
        Else
            StringaQuotatura = MyOutFormat(EntCAD.Vertex(10).z, PrecQuotatura(Convert.ToInt16(EntCAD.Vertex(10).y)))
            If N_strE = 2 Then StringaQuotatura = StrEstr(0) & StringaQuotatura & StrEstr(1)
        End If
    End Function
    ''' <summary>
    ''' Spessore selects Bold, TipoLin selects Underline and Flag selects Italic, each as 0 or 1,
    ''' and all eight combinations are listed. Any other value, such as 2, matches no branch and
    ''' leaves FontGen as it was.
    ''' </summary>
    Private Sub ImpostaFont(ByRef FontGen As Font, ByVal EntCAD As Disegno, ByVal FontDim As Single)
        If EntCAD.Spessore = 0 And EntCAD.TipoLin = 0 And EntCAD.Flag = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Regular)
        ElseIf EntCAD.Spessore = 1 And EntCAD.TipoLin = 1 And EntCAD.Flag = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline)
        ElseIf EntCAD.Spessore = 0 And EntCAD.TipoLin = 1 And EntCAD.Flag = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Italic Or FontStyle.Underline)
        ElseIf EntCAD.Spessore = 1 And EntCAD.TipoLin = 0 And EntCAD.Flag = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold Or FontStyle.Italic)
        ElseIf EntCAD.Spessore = 1 And EntCAD.TipoLin = 1 And EntCAD.Flag = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold Or FontStyle.Underline)
        ElseIf EntCAD.Spessore = 0 And EntCAD.TipoLin = 0 And EntCAD.Flag = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Italic)
        ElseIf EntCAD.Spessore = 1 And EntCAD.TipoLin = 0 And EntCAD.Flag = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold)
        ElseIf EntCAD.Spessore = 0 And EntCAD.TipoLin = 1 And EntCAD.Flag = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Underline)
        End If
    End Sub


    ''' <summary>
    ''' Maps a count of 0 to 8 decimals to a numeric format string; any other count falls back to
    ''' two decimals.
    ''' </summary>
    Private Function PrecQuotatura(ByVal nd As Int16) As String
        Select Case nd
            Case 0 : PrecQuotatura = "0"
            Case 1 : PrecQuotatura = "0.0"
            Case 2 : PrecQuotatura = "0.00"
            Case 3 : PrecQuotatura = "0.000"
            Case 4 : PrecQuotatura = "0.0000"
            Case 5 : PrecQuotatura = "0.00000"
            Case 6 : PrecQuotatura = "0.000000"
            Case 7 : PrecQuotatura = "0.0000000"
            Case 8 : PrecQuotatura = "0.00000000"
            Case Else : PrecQuotatura = "0.00"
        End Select
    End Function


    ''' <summary>
    ''' Tests whether segment p1-p2 meets segment p3-p4, endpoints included. t is the position along
    ''' p1-p2 and s the position along p3-p4, and both must be in 0..1. Parallel or collinear
    ''' segments give a zero denominator and return False. For example, (0,0)-(2,2) against
    ''' (0,2)-(2,0) gives s = t = 0.5.
    ''' </summary>
    Private Function ScreenIntersection(ByVal xp1 As Single, ByVal yp1 As Single, ByVal xp2 As Single, ByVal yp2 As Single, ByVal xp3 As Single, ByVal yp3 As Single, ByVal xp4 As Single, ByVal yp4 As Single) As Boolean
        Dim denominatore As Single
        Dim x21, y21, x43, y43 As Single
        Dim s, t As Double

        x21 = xp2 - xp1
        y21 = yp2 - yp1
        x43 = xp4 - xp3
        y43 = yp4 - yp3

        denominatore = x43 * y21 - y43 * x21
        If denominatore = 0 Then
            ScreenIntersection = False
            Exit Function
        End If

        s = (x21 * (yp3 - yp1) + y21 * (xp1 - xp3)) / denominatore
        t = (x43 * (yp1 - yp3) + y43 * (xp3 - xp1)) / (y43 * x21 - x43 * y21)

        If s >= 0 And s <= 1 And t >= 0 And t <= 1 Then
            ScreenIntersection = True
        Else
            ScreenIntersection = False
        End If
    End Function
    Private Function OutOfScreen(ByRef Xpar As Single, ByRef Ypar As Single, ByRef Xfin As Single, ByRef Yfin As Single, ByVal Clip As Boolean) As Boolean
        ' And binds tighter than Or, so this is True when both endpoints lie past the same screen
        ' edge. The next test catches a segment with an endpoint outside that still crosses none
        ' of the four edges of the 0..FinX by 0..FinY rectangle, such as one passing beside a
        ' corner.
        If Xpar < 0 And Xfin < 0 Or Ypar < 0 And Yfin < 0 Or Xpar > FinX And Xfin > FinX Or Ypar > FinY And Yfin > FinY Then
            OutOfScreen = True
        ElseIf (Xpar < 0 Or Xpar > FinX Or Xfin < 0 Or Xfin > FinX Or Ypar < 0 Or Ypar > FinY Or Yfin < 0 Or Yfin > FinY) _
        AndAlso (Not ScreenIntersection(Xpar, Ypar, Xfin, Yfin, 0, 0, FinX, 0) _
        And Not ScreenIntersection(Xpar, Ypar, Xfin, Yfin, FinX, 0, FinX, FinY) _
        And Not ScreenIntersection(Xpar, Ypar, Xfin, Yfin, FinX, FinY, 0, FinY) _
        And Not ScreenIntersection(Xpar, Ypar, Xfin, Yfin, 0, FinY, 0, 0)) Then
            OutOfScreen = True
        Else
            ' The coordinates are ByRef, so clipping changes the caller's variables only for
            ' segments judged visible and only when Clip is True.
            If Clip Then ClipLine(Xpar, Ypar, Xfin, Yfin)
            OutOfScreen = False
        End If
    End Function

    ''' <summary>
    ''' Pulls each endpoint beyond ±10000 pixels back to that limit by sliding along the original
    ''' line. alfa is the slope and tgAlfa its inverse, both taken from the starting point. For
    ''' example, (0,0)-(20000,10000) has alfa 0.5 and ends at (10000,5000).
    ''' </summary>
    Private Sub ClipLine(ByRef Xpar As Single, ByRef Ypar As Single, ByRef Xfin As Single, ByRef Yfin As Single)
        Dim X0, Y0 As Single
        ' 9e30 stands in for an infinite slope: alfa keeps it for vertical lines, and tgAlfa keeps
        ' it when alfa is 0 (horizontal lines).
        Dim alfa As Double = 9000000000000000000000000000000.0
        Dim tgAlfa As Double = 9000000000000000000000000000000.0
        X0 = Xpar
        Y0 = Ypar
        If Xfin - Xpar <> 0 Then alfa = (Yfin - Ypar) / (Xfin - Xpar)
        If alfa <> 0 Then tgAlfa = 1 / alfa
        If Xpar > 10000 Or Xpar < -10000 Then
            Xpar = 10000 * Sign(Xpar)
            Ypar = (Xpar - X0) * alfa + Y0
        End If
        ' The Y limit is checked after the X step, so it works on the already adjusted X/Y pair.
        If Ypar > 10000 Or Ypar < -10000 Then
            Ypar = 10000 * Sign(Ypar)
            Xpar = (Ypar - Y0) * tgAlfa + X0
        End If
        If Xfin > 10000 Or Xfin < -10000 Then
            Xfin = 10000 * Sign(Xfin)
            Yfin = (Xfin - X0) * alfa + Y0
        End If
        If Yfin > 10000 Or Yfin < -10000 Then
            Yfin = 10000 * Sign(Yfin)
            Xfin = (Yfin - Y0) * tgAlfa + X0
        End If

    End Sub
    ''' <summary>
    ''' Draws one copy of a line-type motif. Pattern holds groups of four numbers (x1, y1, x2, y2),
    ''' so its length must be a multiple of four. Each group is scaled by ScalaTL and rotated so the
    ''' second coordinate runs along direction (sin az, cos az), the same direction used by
    ''' DisegnaLineeConMotivo; it is then placed at ptoLin.
    ''' </summary>
    Private Sub DisegnaMotivoLinea(ByVal ptoLin As co2d, ByVal idLine As Int16, ByVal ScalaTL As Single, ByVal az As Double, ByVal gr As Graphics, ByVal Penna As Pen)
        Dim LstLineTable As CubeLineTable = getActiveDocument.GetLineTable
        Dim indTL As Int16
        Dim X1 As Single, Y1 As Single, X2 As Single, Y2 As Single
        Dim GP As New GraphicsPath
        Dim ThCAD As New ThpCAD
        ThCAD.AzimutToDirez(az)
        Dim rLinea As TipoLinea = LstLineTable.LineTypeByIndex(idLine)
        For indTL = 0 To rLinea.Pattern.GetUpperBound(0) Step 4
            X1 = RealToScreenX(ptoLin.x + (rLinea.Pattern(indTL) * Cos(az) * ScalaTL) + (rLinea.Pattern(indTL + 1) * Sin(az) * ScalaTL))
            Y1 = RealToScreenY(ptoLin.y - (rLinea.Pattern(indTL) * Sin(az) * ScalaTL) + (rLinea.Pattern(indTL + 1) * Cos(az) * ScalaTL))
            X2 = RealToScreenX(ptoLin.x + (rLinea.Pattern(indTL + 2) * Cos(az) * ScalaTL) + (rLinea.Pattern(indTL + 3) * Sin(az) * ScalaTL))
            Y2 = RealToScreenY(ptoLin.y - (rLinea.Pattern(indTL + 2) * Sin(az) * ScalaTL) + (rLinea.Pattern(indTL + 3) * Cos(az) * ScalaTL))
            GP.AddLine(X1, Y1, X2, Y2)
            ' Each pattern stroke is closed as its own figure, so the strokes are not joined to
            ' each other when the whole path is drawn in one call.
            GP.CloseFigure()
        Next
        gr.DrawPath(Penna, GP)
        GP.Dispose()
    End Sub

    ''' <summary>
    ''' Repeats the line-type motif along each polyline segment, every LineTypeScale world units,
    ''' where the scale comes from the entity's layer and must be positive for the step to advance.
    ''' TipoRacc then handles the leftover part of the segment.
    ''' </summary>
    Private Sub DisegnaLineeConMotivo(ByVal BufferGraphic As Graphics, ByVal EntCad As Disegno, ByVal Penna As Pen, ByVal idLine As Int16)
        Dim DocAttivo As CubeDocument = getActiveDocument()
        Dim LstLayer As CubeLayers = DocAttivo.GetLayers
        Dim LstLineTable As CubeLineTable = DocAttivo.GetLineTable
        Dim Kf As Integer
        Dim DeltaX As Double
        Dim DeltaY As Double
        Dim Az As Double
        Dim LungSeg As Double
        Dim Po As Double
        Dim ptPas As New co2d
        Dim ThCAD As New ThpCAD
        For Kf = 1 To EntCad.Num - 1
            DeltaX = EntCad.Vertex(Kf + 1).x - EntCad.Vertex(Kf).x
            DeltaY = EntCad.Vertex(Kf + 1).y - EntCad.Vertex(Kf).y
            ThCAD.Azimut(DeltaX, DeltaY, Az)
            LungSeg = Sqrt(DeltaX * DeltaX + DeltaY * DeltaY)
            Dim LL As Layer = LstLayer.LayerByIndex(EntCad.Layer)
            ' When the loop ends, Po holds the first offset past the limit. For example, LungSeg
            ' 10 and scale 3 draw motifs at 0, 3 and 6 and exit with Po = 9, leaving 1 unit.
            For Po = 0 To LungSeg - LL.LineTypeScale Step LL.LineTypeScale
                ptPas.x = EntCad.Vertex(Kf).x + Po * Sin(Az)
                ptPas.y = EntCad.Vertex(Kf).y + Po * Cos(Az)
                DisegnaMotivoLinea(ptPas, idLine, LL.LineTypeScale, Az, BufferGraphic, Penna)
            Next
            ' If the leftover exceeds Teta: case 1 adds a motif ending flush at the segment end,
            ' case 2 draws a plain line from Po to the end, and case 3 starts one more motif at
            ' the end vertex. Other values add nothing.
            Select Case LstLineTable.LineTypeByIndex(idLine).TipoRacc
                Case 1
                    If LungSeg - Po > Teta Then
                        ptPas.x = EntCad.Vertex(Kf).x + (LungSeg - LL.LineTypeScale) * Sin(Az)
                        ptPas.y = EntCad.Vertex(Kf).y + (LungSeg - LL.LineTypeScale) * Cos(Az)
                        DisegnaMotivoLinea(ptPas, idLine, LL.LineTypeScale, Az, BufferGraphic, Penna)
                    End If
                Case 2
                    If LungSeg - Po > Teta Then
                        BufferGraphic.DrawLine(Penna, RealToScreenX(EntCad.Vertex(Kf).x + Po * Sin(Az)), RealToScreenY(EntCad.Vertex(Kf).y + Po * Cos(Az)), RealToScreenX(EntCad.Vertex(Kf).x + LungSeg * Sin(Az)), RealToScreenY(EntCad.Vertex(Kf).y + LungSeg * Cos(Az)))
                    End If
                Case 3
                    If LungSeg - Po > Teta Then
                        ptPas.x = EntCad.Vertex(Kf).x + LungSeg * Sin(Az)
                        ptPas.y = EntCad.Vertex(Kf).y + LungSeg * Cos(Az)
                        DisegnaMotivoLinea(ptPas, idLine, LL.LineTypeScale, Az, BufferGraphic, Penna)
                    End If
            End Select
        Next
    End Sub

#End Region


End Class
