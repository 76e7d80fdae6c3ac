' Plan-view drawing and snapping helpers. They read entities, layers, DEM grids and rasters from
' the active document and convert real coordinates to screen pixels with
' RealToScreenX/RealToScreenY, the zoom factor FattScreen and the screen extent FinX/FinY.
' OsnapInterPendenza finds a point on a polyline entity that a given slope reaches from a 3D
' point, keeping the candidate nearest the mouse. The drawing methods paint on a caller-supplied
' Graphics buffer: a length label for a two-vertex line, DEM cells coloured by elevation, raster
' bitmaps with optional layer tint, and coordinate-grid crosses and labels. Every translate or
' rotate on the buffer is followed by ResetTransform, so later drawing and any transform the
' caller set are cleared.
Option Explicit On
Imports CubeDoc.Types
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports ProviderDB

Partial Public Class GrafPianta

    ''' <summary>
    ''' Returns True and fills pTrX/pTrY/pTrZ with a snap point on entity idxP, or returns False and
    ''' leaves them untouched. Pend acts as a slope in percent, and each segment is tested against a
    ''' circle around (pPx, pPy) whose radius depends on its start vertex height. Only entity types
    ''' 1, 6, 8, 11, 13 and 15 are searched.
    ''' </summary>
    Public Function OsnapInterPendenza(ByVal idxP As Integer, ByVal Pend As Single, ByVal pPx As Double, ByVal pPy As Double, ByVal pPz As Double, ByVal PosMouseX As Double, ByVal PosMouseY As Double, _
    ByRef pTrX As Double, ByRef pTrY As Double, ByRef pTrZ As Double) As Boolean

        Dim CubeEnt As CubeDoc.CubeEntDisPianta = getActiveDocument.GetEntDisPianta
        Dim Esito As Boolean
        Dim _cad As New ThpCAD
        Dim vTrx1 As Double
        Dim vTry1 As Double
        Dim vTrx2 As Double
        Dim vTry2 As Double

        Dim Raggio As Single
        Dim I As Short
        Dim ponts As co3d
        Dim ponts1 As co3d
        ' (0,0) is the "no point yet" marker for both candidates, so a real intersection at
        ' exactly the origin is treated as no hit.
        ponts.x = 0
        ponts.y = 0
        ponts.z = 0

        ponts1.x = 0
        ponts1.y = 0
        ponts1.z = 0

        With CubeEnt.EntDisPiantaByIndex(idxP)
            Select Case .Tipo
                'elimino entita doppie o non punti
                Case 1, 6, 8, 11, 13, 15
                    For I = 1 To CShort(.Num - 1)
                        ' Horizontal distance over which slope Pend percent covers the height gap.
                        ' Example: start vertex z 105, pPz 100, Pend 10 gives |5|*100/10 = 50
                        ' units.
                        Raggio = Math.Abs(((.Vertex(I).z) - (pPz)) * 100 / Pend)
                        ' The same intersection call is evaluated up to three times with identical
                        ' arguments, and its return code picks which output point is used. 1 takes
                        ' the first point, 2 the second, and 3 takes both.
                        If _cad.RealIntersectionLineCircle(.Vertex(I).x, .Vertex(I).y, .Vertex(I + 1).x, .Vertex(I + 1).y, pPx, pPy, Raggio, vTrx1, vTry1, vTrx2, vTry2) = 1 Then
                            ' The first hit found fills ponts; every later single hit overwrites
                            ' ponts1, so the two candidates are the first and the most recent
                            ' hits.
                            If ponts.x = 0 And ponts.y = 0 Then
                                ponts.x = vTrx1
                                ponts.y = vTry1
                                ' Height is taken from the segment's start vertex, not
                                ' interpolated along the segment.
                                ponts.z = .Vertex(I).z
                            Else
                                ponts1.x = vTrx1
                                ponts1.y = vTry1
                                ponts1.z = .Vertex(I).z
                            End If
                        ElseIf _cad.RealIntersectionLineCircle(.Vertex(I).x, .Vertex(I).y, .Vertex(I + 1).x, .Vertex(I + 1).y, pPx, pPy, Raggio, vTrx1, vTry1, vTrx2, vTry2) = 2 Then
                            If ponts.x = 0 And ponts.y = 0 Then
                                ponts.x = vTrx2
                                ponts.y = vTry2
                                ponts.z = .Vertex(I).z
                            Else
                                ponts1.x = vTrx2
                                ponts1.y = vTry2
                                ponts1.z = .Vertex(I).z
                            End If
                        ElseIf _cad.RealIntersectionLineCircle(.Vertex(I).x, .Vertex(I).y, .Vertex(I + 1).x, .Vertex(I + 1).y, pPx, pPy, Raggio, vTrx1, vTry1, vTrx2, vTry2) = 3 Then
                            ' A code-3 result replaces both candidates, discarding any earlier
                            ' hits.
                            ponts.x = vTrx1
                            ponts.y = vTry1
                            ponts.z = .Vertex(I).z
                            ponts1.x = vTrx2
                            ponts1.y = vTry2
                            ponts1.z = .Vertex(I).z
                        End If
                    Next I
                ' Other entity types leave both candidates at (0,0), so the checks below also end
                ' in False.
                Case Else
                    Esito = False
            End Select
            _cad = Nothing
            'verifico se l'entita ha un punto di intersezione
            If (ponts.x <> 0 Or ponts.y <> 0) And (ponts1.x <> 0 Or ponts1.y <> 0) Then
                'verifico la vicinanza al click del mouse
                If Math.Sqrt((ponts.x - PosMouseX) ^ 2 + (ponts.y - PosMouseY) ^ 2) <= Math.Sqrt((ponts1.x - PosMouseX) ^ 2 + (ponts1.y - PosMouseY) ^ 2) Then
                    pTrX = ponts.x
                    pTrY = ponts.y
                    pTrZ = ponts.z
                    Esito = True
                Else
                    pTrX = ponts1.x
                    pTrY = ponts1.y
                    pTrZ = ponts1.z
                    Esito = True
                End If
            ElseIf (ponts.x <> 0 Or ponts.y <> 0) And ponts1.x = 0 And ponts1.y = 0 Then
                pTrX = ponts.x
                pTrY = ponts.y
                pTrZ = ponts.z
                Esito = True
            ElseIf (ponts1.x <> 0 Or ponts1.y <> 0) And ponts.x = 0 And ponts.y = 0 Then
                pTrX = ponts1.x
                pTrY = ponts1.y
                pTrZ = ponts1.z
                Esito = True
            Else
                Esito = False
            End If
        End With

        Return Esito

    End Function


    ''' <summary>
    ''' stampa a video la lunghezza delle linee georef
    ''' </summary>
    Public Sub LunghezzaLineeGeoref(ByVal idEnt As Integer, ByVal fCAD As ThpCAD, ByVal DimFontTB As Single, ByVal BufferGr As Graphics)

        ' Vertex(1) and Vertex(2) are the line endpoints. Vertex(0) carries the label data: its z
        ' is printed as the length and its y as the text drawn at the first endpoint.
        Dim ents As Disegno
        Dim DimAr, DimOt, Ang, Risultato As Double
        Dim rifX, rifY As Double

        Dim CubeEnt As CubeDoc.CubeEntDisPianta = getActiveDocument.GetEntDisPianta
        ents = CubeEnt.EntDisPiantaByIndex(idEnt)

        Dim MyFont As New Font("Arial", DimFontTB, FontStyle.Regular)

        ' Real-unit deltas of the segment, used both for the direction and to find the midpoint.
        DimAr = ents.Vertex(2).x - ents.Vertex(1).x
        DimOt = ents.Vertex(2).y - ents.Vertex(1).y

        'al metodo passo degli angoli in senso trigonometrico
        fCAD.Azimut(DimAr, DimOt, Risultato)
        ' After this call Risultato is used below as an angle in radians for the text rotation.
        fCAD.AzimutToDirez(Risultato)

        'punti di riferimento rispetto all'origine UCS
        rifX = ents.Vertex(1).x + (DimAr / 2)
        ' Midpoint of the segment, where the length label is anchored.
        rifY = ents.Vertex(1).y + (DimOt / 2)

        ' Moving the origin to the midpoint lets the label be drawn at (0, 3) and rotated about
        ' that point.
        BufferGr.TranslateTransform(RealToScreenX(rifX), RealToScreenY(rifY))
        ' Directions between 90° and 270° are turned by 180° so the text never reads upside down.
        ' Example: Risultato = 200° gives a rotation of 20°, while 45° stays 45°.
        If Risultato >= Math.PI / 2 And Risultato <= 3 * Math.PI / 2 Then
            BufferGr.RotateTransform((Risultato - Math.PI) * 180 / Math.PI)
        Else
            BufferGr.RotateTransform(Risultato * 180 / Math.PI)
        End If
        ' Drawn 3 pixels below the segment in the rotated frame.
        BufferGr.DrawString("L=" & MyOutFormat(ents.Vertex(0).z, dec_mis, 0), MyFont, Brushes.Red, 0.0!, 3.0!)
        ' The second string must be drawn in plain screen coordinates, so the rotation is cleared
        ' first.
        BufferGr.ResetTransform()
        BufferGr.DrawString(ents.Vertex(0).y.ToString.Trim, MyFont, Brushes.Red, RealToScreenX(ents.Vertex(1).x), RealToScreenY(ents.Vertex(1).y))

        MyFont.Dispose()

    End Sub

    ''' <summary>
    ''' Paints every loaded DEM on a visible layer as filled cells whose colour follows elevation.
    ''' In Fast mode only every idxColor-th column and row is painted to cut the work on large
    ''' grids. An OverflowException stops drawing silently; any other exception stops it and shows a
    ''' message.
    ''' </summary>
    Public Sub DisegnaDEM(ByVal BufferGraphic As Graphics, ByVal BrushGen As SolidBrush, ByVal Fast As Boolean)

        Dim CubeLayers As CubeDoc.CubeLayers = getActiveDocument.GetLayers
        Dim mpTer As New MappeTerr
        Dim clTmp() As Color
        Dim Difer As Single
        Dim px, py, px2, py2 As Single
        Dim myex As Exception
        Dim idxColor As Short
        Dim col As Short

        Try
            ' Entry 0 of ThpDEM is never drawn; DEMs are numbered from 1.
            For j As Short = 1 To ThpDEM.GetUpperBound(0)
                ' The colour table is rebuilt for each DEM because it depends on that DEM's
                ' transparency; only entries 256 to 1279 are read below.
                clTmp = mpTer.TabellaColori(1280, ThpDEM(j).Trasp)
                'verifico che il layer e visibile e il caricamento completo
                If CubeLayers.LayerByIndex(ThpDEM(j).Layer).visibile And ThpDEM(j).Caricato Then
                    If Fast Then
                        ' The stride doubles each time the cell count doubles. Example: 500 x 500
                        ' = 250000 cells gives idxColor 4, so one cell in every 4 columns and 4
                        ' rows is painted. Each painted rectangle still spans a single cell.
                        If (ThpDEM(j).NRighe * ThpDEM(j).NColonne <= 100000) Then
                            idxColor = 1
                        ElseIf (ThpDEM(j).NRighe * ThpDEM(j).NColonne > 100000 And ThpDEM(j).NRighe * ThpDEM(j).NColonne <= 200000) Then
                            idxColor = 2
                        ElseIf (ThpDEM(j).NRighe * ThpDEM(j).NColonne > 200000 And ThpDEM(j).NRighe * ThpDEM(j).NColonne <= 400000) Then
                            idxColor = 4
                        ElseIf (ThpDEM(j).NRighe * ThpDEM(j).NColonne > 400000 And ThpDEM(j).NRighe * ThpDEM(j).NColonne <= 800000) Then
                            idxColor = 8
                        ElseIf (ThpDEM(j).NRighe * ThpDEM(j).NColonne > 800000 And ThpDEM(j).NRighe * ThpDEM(j).NColonne <= 1600000) Then
                            idxColor = 16
                        ElseIf (ThpDEM(j).NRighe * ThpDEM(j).NColonne > 1600000 And ThpDEM(j).NRighe * ThpDEM(j).NColonne <= 3200000) Then
                            idxColor = 32
                        ElseIf (ThpDEM(j).NRighe * ThpDEM(j).NColonne > 3200000 And ThpDEM(j).NRighe * ThpDEM(j).NColonne <= 6400000) Then
                            idxColor = 64
                        ElseIf (ThpDEM(j).NRighe * ThpDEM(j).NColonne > 6400000) Then
                            idxColor = 128
                        End If
                    Else
                        idxColor = 1

                    End If
                    ' A flat DEM (QuotaMax = QuotaMin) is skipped entirely, which also avoids
                    ' dividing by zero in the colour index.
                    Difer = ThpDEM(j).QuotaMax - ThpDEM(j).QuotaMin
                    If Difer <> 0 Then
                        For k As Integer = 1 To ThpDEM(j).NColonne Step idxColor
                            For w As Integer = 1 To ThpDEM(j).NRighe Step idxColor
                                ' Cell (k, w) spans from the origin plus (k-1, w-1) cells to the
                                ' origin plus (k, w) cells, with k along X and w along Y, both
                                ' from 1.
                                px = RealToScreenX(ThpDEM(j).Origine.x + (k - 1) * ThpDEM(j).MagliaX)
                                py = RealToScreenY(ThpDEM(j).Origine.y + (w - 1) * ThpDEM(j).MagliaY)
                                px2 = RealToScreenX(ThpDEM(j).Origine.x + (k) * ThpDEM(j).MagliaX)
                                py2 = RealToScreenY(ThpDEM(j).Origine.y + (w) * ThpDEM(j).MagliaY)
                                'test visibilita
                                If px > (-ThpDEM(j).MagliaX * FattScreen) And px < FinX + (ThpDEM(j).MagliaX * FattScreen) And py > (-ThpDEM(j).MagliaY * FattScreen) And py < FinY + (ThpDEM(j).MagliaY * FattScreen) Then
                                    ' Elevation is mapped linearly onto 256..1279. Example: min
                                    ' 100, max 200, value 150 gives 1023*0.5 = 511.5, which CShort
                                    ' rounds to 512, so index 768.
                                    col = CShort(1023 * (ThpDEM(j).QuotaM(k, w) - ThpDEM(j).QuotaMin) / Difer) + 256

                                    BrushGen.Color = clTmp(col)
                                    ' py2 is used as the top and py - py2 as the height, which
                                    ' assumes RealToScreenY decreases as real Y grows.
                                    BufferGraphic.FillRectangle(BrushGen, px, py2, (px2 - px), (py - py2))
                                End If
                            Next
                        Next
                    End If
                End If
            Next j
            mpTer = Nothing
        Catch exOve As OverflowException
            myex = exOve
            mpTer = Nothing
        Catch ex As Exception
            myex = ex
            MessageBox.Show(myex.Message & vbCrLf & MsgLoader.GetMsg(471), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            mpTer = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Draws each raster entity whose layer index is positive and whose layer is visible, scaled
    ''' from pixels to real units by FattScalaX/FattScalaY. In Fast mode without ZoomRasON only its
    ''' outline is drawn. With PaletteByLayer the bitmap is tinted by the layer colour. With
    ''' RasterBordo a gray border is always added.
    ''' </summary>
    Public Sub DisegnaRaster(ByVal BufferGraphic As Graphics, ByVal Fast As Boolean, ByVal ZoomRasON As Boolean, ByVal RasterBordo As Boolean)

        Dim CubeAll As CubeDoc.CubeDocument = getActiveDocument()
        Dim CubeLayers As CubeDoc.CubeLayers = CubeAll.GetLayers()
        Dim CubeEntRaster As CubeDoc.CubeEntRaster = CubeAll.GetEntRaster()
        Dim DestRect As Rectangle
        Dim layerInfo As Layer

        Dim PenForRect As New Pen(Brushes.Gray)

        Dim redFix As Single
        Dim GreenFix As Single
        Dim blueFix As Single

        '***************************************************************************
        'matrice dei colori come matrice triangolare unitaria 5x5 (come in matematica) *********
        Dim colorMatrix As ColorMatrix
        '***************************************************************************

        'image attributes object -- will contain the ColorMatrix *******
        Dim imageAttribs As New ImageAttributes

        'Disegno l'elemento grafico

        For I As Integer = 1 To CubeEntRaster.GetCount()
            With CubeEntRaster.EntRasterByIndex(I)
                If .Layer > 0 Then
                    layerInfo = CubeLayers.LayerByIndex(.Layer)
                    If layerInfo.visibile Then
                        Try
                            ' The screen rectangle's top comes from the raster's upper real edge,
                            ' origin Y plus height times Y scale, since screen Y runs downward.
                            DestRect.X = RealToScreenX(.Origine.x)
                            DestRect.Y = RealToScreenY((.Origine.y + .Bmp.Height * .FattScalaY))
                            DestRect.Width = (.Bmp.Width * .FattScalaX) * FattScreen
                            DestRect.Height = (.Bmp.Height * .FattScalaY) * FattScreen

                            ' The bitmap is drawn in every case except Fast = True with ZoomRasON
                            ' = False.
                            If Fast = False Or (Fast = True And ZoomRasON = True) Then
                                If .PaletteByLayer = True Then
                                    ' Layer colour components are scaled to 0..1 for use as
                                    ' ColorMatrix offsets.
                                    redFix = CSng(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(layerInfo.colore).R / 255)
                                    GreenFix = CSng(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(layerInfo.colore).G / 255)
                                    blueFix = CSng(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(layerInfo.colore).B / 255)
                                    '----------------------------------------------------------
                                    '-------------------ColorMatrix--------------------------
                                    colorMatrix = New ColorMatrix(New Single()() _
                                                                        {New Single() {1, 0, 0, 0, 0}, _
                                                                         New Single() {0, 1, 0, 0, 0}, _
                                                                         New Single() {0, 0, 1, 0, 0}, _
                                                                          New Single() {0, 0, 0, 1, 0}, _
                                                                         New Single() {redFix, GreenFix, blueFix, 0, 1}})

                                    '----------------------------------------------------------
                                    imageAttribs.SetColorMatrix(colorMatrix)
                                    ' The identity matrix with a fifth row of offsets adds the
                                    ' layer colour to each pixel's R, G and B, clamped at full
                                    ' intensity, so black pixels take the layer colour and lighter
                                    ' ones move toward white.
                                    BufferGraphic.DrawImage(.Bmp, DestRect, 0, 0, .Bmp.Width, .Bmp.Height, GraphicsUnit.Pixel, imageAttribs)
                                Else
                                    BufferGraphic.DrawImage(.Bmp, DestRect, 0, 0, .Bmp.Width, .Bmp.Height, GraphicsUnit.Pixel)
                                End If
                                '----------------------------------------------------------
                            Else
                                'disegno rettangolo
                                BufferGraphic.DrawRectangle(PenForRect, DestRect)
                            End If

                            ' The border is drawn over the image or outline, so in the
                            ' outline-only case the rectangle is drawn twice.
                            If RasterBordo = True Then
                                BufferGraphic.DrawRectangle(PenForRect, DestRect)
                            End If

                        Catch ex As OutOfMemoryException
                            ' A memory failure on one raster shows a warning and the loop goes on
                            ' to the next raster; other exceptions are ignored the same way.
                            MessageBox.Show(MsgLoader.GetMsg(489), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End With
        Next

        ' One ImageAttributes and one pen serve all rasters; the matrix is replaced for each
        ' tinted raster, and both are released only after the loop.
        imageAttribs.Dispose()
        PenForRect.Dispose()

    End Sub
    ''' <summary>
    ''' Draws the coordinate grid chosen by Parametratura over the bounds ParamMinX..ParamMaxX,
    ''' ParamMinY..ParamMaxY, with steps ParamPassoX/ParamPassoY. Mode 1 puts crosses and labels at
    ''' every node, mode 2 puts crosses everywhere and labels only on border nodes, and mode 3 puts
    ''' both only on border nodes. Mode 4 labels grid lines along the frame and draws the frame, and
    ''' mode 5 adds crosses at every node inside the bounds.
    ''' </summary>
    Public Sub DisegnaParametratura(ByVal gr As Graphics)

        Dim CubeLayer As CubeDoc.CubeLayers = getActiveDocument.GetLayers

        Dim maxx, mix, maxy, miny As Double
        Dim i, j As Double
        Dim scrittay As String
        Dim scrittax As String
        Dim colOr As Short
        Dim aX, aY, bX, bY As Single
        Dim SF As SizeF = New SizeF
        'creo il percorso
        Dim myPath As New GraphicsPath()
        'colore per parametratura
        colOr = CubeLayer.LayerByIndex(ParamLayer).colore
        'Assegno font
        Dim DimFont As Single = ParamDmFont / 1000 * CharFact * FattScreen / UniMisDist
        Dim ParamFont As New Font(ParamNomeFont, DimFont, FontStyle.Regular)
        'Creo i pennelli dei caratteri
        Dim ParamBrush As New SolidBrush(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(colOr))
        'Creo il pennello delle croci
        Dim ParamPenna As New Pen(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(colOr))

        'determinazione primo punto in basso e verso ovest su cui scrivere la stringa
        If ParamMinX >= ParamMaxX Or ParamMinY >= ParamMaxY Then Exit Sub
        ' Empty or inverted bounds draw nothing. Modes 4 and 5 widen the range by one step on each
        ' side and then filter back to the bounds. Modes 1 to 3 round the bounds to the nearest
        ' step, so an end line can fall inside or outside them. Example: min Y 1260 with step 100
        ' gives 1200 in modes 4-5 and 1300 in modes 1-3.
        If Parametratura = 4 Or Parametratura = 5 Then
            miny = (CInt(ParamMinY / ParamPassoY) - 1) * ParamPassoY
            maxy = (CInt(ParamMaxY / ParamPassoY) + 1) * ParamPassoY
            mix = (CInt(ParamMinX / ParamPassoX) - 1) * ParamPassoX
            maxx = (CInt(ParamMaxX / ParamPassoX) + 1) * ParamPassoX
        Else
            miny = (CInt(ParamMinY / ParamPassoY)) * ParamPassoY
            maxy = (CInt(ParamMaxY / ParamPassoY)) * ParamPassoY
            mix = (CInt(ParamMinX / ParamPassoX)) * ParamPassoX
            maxx = (CInt(ParamMaxX / ParamPassoX)) * ParamPassoX
        End If

        If Parametratura = 1 Or Parametratura = 2 Or Parametratura = 3 Then
            For i = mix To maxx Step ParamPassoX
                aX = RealToScreenX(i)
                For j = miny To maxy Step ParamPassoY
                    aY = RealToScreenY(j)
                    ' Nodes are kept within a 100-pixel margin around the screen so crosses and
                    ' labels near the edge are not cut off.
                    If aX >= -100 And aY >= -100 And aX <= FinX + 101 And aY <= FinY + 101 Then
                        If Parametratura = 1 Or Parametratura = 2 Then
                            'ricerco lo schermo la posizione del punto espresso in coordinate reali
                            'membri della croce
                            'entry dei punti
                            myPath.AddLine(Convert.ToSingle(aX - (ParamDmCroce / 2) * FattScreen), aY, Convert.ToSingle(aX + (ParamDmCroce / 2) * FattScreen), aY)
                            myPath.CloseFigure()
                            myPath.AddLine(aX, Convert.ToSingle(aY - (ParamDmCroce / 2) * FattScreen), aX, Convert.ToSingle(aY + (ParamDmCroce / 2) * FattScreen))
                            myPath.CloseFigure()
                        End If

                        If Parametratura = 3 Then
                            ' Border nodes are those on the first or last grid line in either
                            ' direction.
                            If i = mix Or i = maxx Or j = miny Or j = maxy Then
                                'ricerco lo schermo la posizione del punto espresso in coordinate reali
                                'membri della croce
                                'entry dei punti
                                myPath.AddLine(Convert.ToSingle(aX - (ParamDmCroce / 2) * FattScreen), aY, Convert.ToSingle(aX + (ParamDmCroce / 2) * FattScreen), aY)
                                myPath.CloseFigure()
                                myPath.AddLine(aX, Convert.ToSingle(aY - (ParamDmCroce / 2) * FattScreen), aX, Convert.ToSingle(aY + (ParamDmCroce / 2) * FattScreen))
                                myPath.CloseFigure()
                            End If
                        End If
                        'descrizione del grafico
                        If DimFont > 0.8 And DimFont < 3000 Then
                            If Parametratura = 2 Or Parametratura = 3 Then
                                scrittay = MyOutFormat(j, dec_coord, 0)
                                scrittax = MyOutFormat(i, dec_coord, 0)
                                If i = mix Or i = maxx Or j = miny Or j = maxy Then
                                    ' The Y label is drawn horizontally beside the node. The X
                                    ' label uses the same offset after a 270° rotation, so it
                                    ' reads upward.
                                    gr.TranslateTransform(aX, aY)
                                    'disegno la stringa mettendo il punto medio della base della stringa nell'origine della scritta
                                    gr.DrawString(scrittay, ParamFont, ParamBrush, CSng(ParamDmCroce / 1.8 * FattScreen), CSng(-DimFont / 1.2))
                                    gr.RotateTransform(270)
                                    gr.DrawString(scrittax, ParamFont, ParamBrush, CSng(ParamDmCroce / 1.8 * FattScreen), CSng(-DimFont / 1.2))
                                    'resetto il context
                                    gr.ResetTransform()
                                End If
                            End If

                            If Parametratura = 1 Then
                                scrittay = MyOutFormat(j, dec_coord, 0)
                                scrittax = MyOutFormat(i, dec_coord, 0)
                                gr.TranslateTransform(aX, aY)
                                'disegno la stringa mettendo il punto medio della base della stringa nell'origine della scritta
                                gr.DrawString(scrittay, ParamFont, ParamBrush, CSng(ParamDmCroce / 1.8 * FattScreen), CSng(-DimFont / 1.2))
                                gr.RotateTransform(270)
                                gr.DrawString(scrittax, ParamFont, ParamBrush, CSng(ParamDmCroce / 1.8 * FattScreen), CSng(-DimFont / 1.2))
                                'resetto il context
                                gr.ResetTransform()
                            End If
                        End If
                    End If
                Next
            Next
            ' All crosses collected above are stroked in a single call.
            gr.DrawPath(ParamPenna, myPath)
        End If

        If Parametratura = 4 Or Parametratura = 5 Then
            'parametrizzazione griglia
            If DimFont > 0.8 And DimFont < 3000 Then
                For i = mix To maxx Step ParamPassoX
                    ' Only grid lines that fall within the bounds are labelled.
                    If i >= ParamMinX And i <= ParamMaxX Then
                        scrittax = MyOutFormat(i, dec_coord, 0)
                        'bordo superiore
                        aX = RealToScreenX(i)
                        aY = RealToScreenY(ParamMaxY)
                        bX = RealToScreenX(i)
                        bY = RealToScreenY(ParamMaxY + ParamDmCroce / 2)
                        If aX >= -100 And aY >= -100 And aX <= FinX + 101 And aY <= FinY + 101 Then
                            ' Top edge: the rotated text starts just above the frame and runs
                            ' upward, shifted left by about half the font height to sit on the
                            ' line.
                            aX = RealToScreenX(i) - DimFont / 1.2
                            aY = RealToScreenY(ParamMaxY + ParamDmCroce / 1.8)
                            gr.TranslateTransform(aX, aY)
                            gr.RotateTransform(270)
                            gr.DrawString(scrittax, ParamFont, ParamBrush, 0, 0)
                            gr.ResetTransform()
                        End If
                        'bordo inferiore
                        aX = RealToScreenX(i)
                        aY = RealToScreenY(ParamMinY)
                        bX = RealToScreenX(i)
                        bY = RealToScreenY(ParamMinY - ParamDmCroce / 2)
                        If aX >= -100 And aY >= -100 And aX <= FinX + 101 And aY <= FinY + 101 Then
                            ' Bottom edge: the origin is pushed down by the string's measured
                            ' width so the upward-running text ends just below the frame.
                            SF = gr.MeasureString(scrittax, ParamFont)
                            aX = RealToScreenX(i) - DimFont / 1.2
                            aY = RealToScreenY(ParamMinY - ParamDmCroce / 1.8) + SF.Width
                            gr.TranslateTransform(aX, aY)
                            gr.RotateTransform(270)
                            gr.DrawString(scrittax, ParamFont, ParamBrush, 0, 0)
                            gr.ResetTransform()
                        End If
                    End If
                Next
                For j = miny To maxy Step ParamPassoY
                    If j >= ParamMinY And j <= ParamMaxY Then
                        scrittay = MyOutFormat(j, dec_coord, 0)
                        'bordo destro
                        aX = RealToScreenX(ParamMaxX)
                        aY = RealToScreenY(j)
                        bX = RealToScreenX(ParamMaxX + ParamDmCroce / 2)
                        bY = RealToScreenY(j)
                        If aX >= -100 And aY >= -100 And aX <= FinX + 101 And aY <= FinY + 101 Then
                            ' Right edge: horizontal text starts just outside the frame, raised by
                            ' about half the font height.
                            aX = RealToScreenX(ParamMaxX + ParamDmCroce / 1.8)
                            aY = RealToScreenY(j) - DimFont / 1.2
                            gr.TranslateTransform(aX, aY)
                            gr.DrawString(scrittay, ParamFont, ParamBrush, 0, 0)
                            gr.ResetTransform()
                        End If
                        'bordo sinistro
                        aX = RealToScreenX(ParamMinX)
                        aY = RealToScreenY(j)
                        bX = RealToScreenX(ParamMinX - ParamDmCroce / 2)
                        bY = RealToScreenY(j)
                        If aX >= -100 And aY >= -100 And aX <= FinX + 101 And aY <= FinY + 101 Then
                            ' Left edge: the origin is moved left by the measured width so the
                            ' text ends just outside the frame.
                            SF = gr.MeasureString(scrittay, ParamFont)
                            aX = RealToScreenX(ParamMinX - ParamDmCroce / 1.8) - SF.Width
                            aY = RealToScreenY(j) - DimFont / 1.2
                            gr.TranslateTransform(aX, aY)
                            gr.DrawString(scrittay, ParamFont, ParamBrush, 0, 0)
                            gr.ResetTransform()
                        End If
                    End If
                Next
            End If
            'perimetro
            aX = RealToScreenX(ParamMinX)
            aY = RealToScreenY(ParamMinY)
            bX = RealToScreenX(ParamMaxX)
            bY = RealToScreenY(ParamMaxY)
            ' The frame uses the max-Y screen point as its top, relying on screen Y decreasing as
            ' real Y grows.
            gr.DrawRectangle(ParamPenna, aX, bY, (bX - aX), (aY - bY))
        End If
        ' The path still holds no crosses here because modes 1-3 did not run, so only nodes inside
        ' the bounds are stroked.
        If Parametratura = 5 Then
            'parametrizzazione reticolo 
            For i = mix To maxx Step ParamPassoX
                If i >= ParamMinX And i <= ParamMaxX Then
                    aX = RealToScreenX(i)
                    For j = miny To maxy Step ParamPassoY
                        If j >= ParamMinY And j <= ParamMaxY Then
                            aY = RealToScreenY(j)
                            If aX >= -100 And aY >= -100 And aX <= FinX + 101 And aY <= FinY + 101 Then
                                'ricerco lo schermo la posizione del punto espresso in coordinate reali
                                'membri della croce
                                'entry dei punti
                                myPath.AddLine(Convert.ToSingle(aX - (ParamDmCroce / 2) * FattScreen), aY, Convert.ToSingle(aX + (ParamDmCroce / 2) * FattScreen), aY)
                                myPath.CloseFigure()
                                myPath.AddLine(aX, Convert.ToSingle(aY - (ParamDmCroce / 2) * FattScreen), aX, Convert.ToSingle(aY + (ParamDmCroce / 2) * FattScreen))
                                myPath.CloseFigure()
                            End If
                        End If
                    Next
                End If
            Next
            gr.DrawPath(ParamPenna, myPath)
        End If
        ParamFont.Dispose()
        ParamBrush.Dispose()
        ParamPenna.Dispose()

    End Sub

End Class
