' Renders a perspective view of the active document into an off-screen Graphics and then copies
' the buffer bitmap onto the PicView control. Layers are painted back to front in a fixed order:
' raster background, terrain grid cells, map cells, drawing entities, depth-sorted shaded 3D
' faces, survey points, contours and finally a translucent rectangle over the MinRiq/MaxRiq
' region. Each 3D point goes through the same chain: subtract the view origin, project with
' From3Dto2DX/From3Dto2DY using precomputed sines and cosines of the two view angles, then map to
' pixels with RealToScreenX/RealToScreenY. ElemVista, counted during full redraws, decides how
' many entities later fast redraws skip, and grid cell counts decide how many cells they skip. Pen
' and brush are rebuilt through MakePenBrush only when colour or line type differs from the values
' tracked for the previous entity.
Imports CubeDoc
Imports CubeDoc.Geometria
Imports CubeDoc.Types
Imports AppShared.GlobalColorTable
Imports CubeDoc.CodiceAutocad
Imports CubeDoc.LibrettoMisure
Imports CubeDoc.Postprocessing
Imports CubeDoc.My.Resources

Partial Public Class frm_vistapanor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws every visible element of entGrafiche plus the document's grid, map, point and contour
    ''' data with the current view settings into BufferGraphic. Fast trades completeness for speed
    ''' by skipping grid cells and entities; nothing is returned, and the result is the updated
    ''' buffer followed by a repaint of PicView.
    ''' </summary>
    Private Sub DisegnaGrafica3D(ByVal entGrafiche As CubeEntDisPianta, ByVal BufferGraphic As Graphics, ByVal Fast As Boolean)
        Dim icc As Integer
        Dim num_livello As Short
        Dim i As Integer
        Dim ic1 As Integer
        Dim ic2 As Integer
        Dim NumElem As Integer
        Dim TypDes As Types.Disegno
        Dim TypLay As Types.Layer
        Dim PuntiF() As System.Drawing.PointF
        Dim punto1 As Types.co2d
        Dim raggio1 As Types.co2d
        Dim angi As Single
        Dim angf As Single
        Dim MyPen As Drawing.Pen
        Dim MyBrush As Drawing.SolidBrush
        Dim NumPiani As Integer
        Dim MyGradientBrush As Drawing.Drawing2D.LinearGradientBrush
        Dim rettangoloPoligono As Rectangle
        Dim Fat As Short
        Dim coloreAutoCAD As Short
        Dim VecchioColoreAutoCAD As Short
        Dim VecchiotipolineaAutoCAD As Short
        Dim nuovotipolineaAutoCAD As Short
        Dim xrsc As Single
        Dim yrsc As Single
        Dim xrsc1 As Single
        Dim yrsc1 As Single
        Dim chiuso As Boolean
        Dim mySin As Single
        Dim myCos As Single
        Dim myBeta As Single
        Dim mySinBeta As Single
        Dim myCosBeta As Single
        Dim mygrafica As Drawing2D.GraphicsPath
        Dim TriPlus As Integer
        Dim TriModel() As Tri3D
        Dim DistTri() As Single
        Dim PuntoPiano As Types.co2d
        Dim NormaleTriangolo As Types.co2d
        Dim Offset As Co3d
        Dim MyColors() As Color
        Dim MyBrushZ As Drawing.SolidBrush
        Dim FillCol As Short
        Dim DimCubo As Integer
        Dim Fat3D As Short
        Dim coloreBordo As Short
        Dim VecchiocoloreBordo As Short
        Dim VecchioRiempimento As Short
        Dim attiva As Boolean
        Dim idDem As Short
        Dim quotamin As Single
        Dim DeltaQuota As Single
        Dim VecchiotipoPattern As Short
        Dim VecchioIDEnte As Short
        Dim MyTabCol As MappeTerr
        Dim ColDirLum As Color()
        Dim ColDirLum45 As Color()
        Dim ColDirLum90 As Color()
        Dim ColDirLum135 As Color()
        Dim ColDirLum180 As Color()
        Dim ColDirLum225 As Color()
        Dim ColDirLumZ As Color()

        ' A zero-sized picture box has nothing to show, so the whole redraw is skipped, including
        ' the final copy of the buffer to the screen.
        If PicView.Size.Width <= 0 Or PicView.Size.Height <= 0 Then Exit Sub

        Dim thisDocument As CubeDocument
        ' The document's collections are fetched once and reused by every pass below; layer
        ' visibility decides what each pass draws.
        thisDocument = getActiveDocument()

        Dim layers As CubeLayers
        layers = thisDocument.GetLayers()

        Dim vertici As CubePuntiTopo
        vertici = thisDocument.GetPuntiTopo()

        Dim contorni As CubeContorni
        contorni = thisDocument.GetContorni()

        Dim lineTable As CubeLineTable
        lineTable = thisDocument.GetLineTable()

        Dim QuadFace(4) As Co2d

        ' mygrafica is reused for every segmented polyline and reset before each one. MyBrushZ
        ' starts as translucent white (alpha 64) and is recoloured by the shading, elevation and
        ' contour passes.
        mygrafica = New Drawing2D.GraphicsPath
        MyBrushZ = New Drawing.SolidBrush(Color.FromArgb(64, Color.White))
        MyTabCol = New MappeTerr
        ' Each ramp starts with a single slot so the arrays exist even when shading is off; they
        ' are only indexed inside the shading pass, which runs under the same button test.
        ReDim ColDirLum(0)
        ReDim ColDirLum45(0)
        ReDim ColDirLum90(0)
        ReDim ColDirLum135(0)
        ReDim ColDirLum180(0)
        ReDim ColDirLum225(0)
        ReDim ColDirLumZ(0)
        ' With either shading button checked, seven ramps of 257 entries (indices 0 to 256) are
        ' filled by CreateGradateColors; the face pass reads indices 1 to 256 from the ramp chosen
        ' by each face's border colour.
        If rito.btnOmbre3D.Checked Or rito.btnOmbreBordo3D.Checked Then
            ReDim ColDirLum(256)
            ReDim ColDirLum45(256)
            ReDim ColDirLum90(256)
            ReDim ColDirLum135(256)
            ReDim ColDirLum180(256)
            ReDim ColDirLum225(256)
            ReDim ColDirLumZ(256)
            MyTabCol.CreateGradateColors(ColDirLum, 25, 0, 0, 250, 0, 0)
            MyTabCol.CreateGradateColors(ColDirLum45, 25, 25, 0, 250, 250, 0)
            MyTabCol.CreateGradateColors(ColDirLum90, 0, 25, 0, 0, 250, 0)
            MyTabCol.CreateGradateColors(ColDirLum135, 0, 25, 25, 0, 250, 250)
            MyTabCol.CreateGradateColors(ColDirLum180, 0, 0, 25, 0, 0, 250)
            MyTabCol.CreateGradateColors(ColDirLum225, 25, 0, 25, 250, 0, 250)
            MyTabCol.CreateGradateColors(ColDirLumZ, 30, 30, 30, 250, 250, 250)
        End If

        ' Clipping to FinXVP by FinYVP pixels keeps drawing inside the view area, and clearing to
        ' the control's background colour wipes the previous frame before any layer is painted.
        BufferGraphic.Clip = New Region(New Rectangle(0, 0, FinXVP, FinYVP))
        BufferGraphic.Clear(PicView.BackColor)
        ' The index of the last line type is handed to every MakePenBrush call.
        num_livello = lineTable.GetCount - 1
        ' Pen and brush start with colour table entry 6 at one pixel width; the entity pass
        ' replaces them when the first entity is compared with the -2 starting values.
        MyPen = New Drawing.Pen(GlobalColorTable.ColorTable(6))
        MyBrush = New Drawing.SolidBrush(GlobalColorTable.ColorTable(6))
        MyPen.Width = 1
        ' Angles are in gradians, 400 per turn, so multiplying by PI/200 gives radians. For
        ' AngOriz = 100 the factor is PI/2, giving mySin = 1 and myCos = 0. The four values are
        ' computed once and passed to every projection call.
        mySin = Math.Sin(AngOriz * Math.PI / 200)
        myCos = Math.Cos(AngOriz * Math.PI / 200)
        mySinBeta = Math.Sin(AngVert * Math.PI / 200)
        myCosBeta = Math.Cos(AngVert * Math.PI / 200)
        ' punto1 is the viewer position in plan, DistPtoVis away from the view origin. With
        ' DistPtoVis = 50 and AngOriz = 100 it is (50, 0); with AngOriz = 0 it is (0, -50). It
        ' feeds the map sort and the depth sort of shaded faces.
        punto1.x = DistPtoVis * Math.Sin(AngOriz * Math.PI / 200)
        punto1.y = -DistPtoVis * Math.Cos(AngOriz * Math.PI / 200)

        ' Element 0 of both arrays never holds a real triangle, because TriPlus is incremented
        ' before each store, so triangles occupy indices 1 to TriPlus.
        ReDim TriModel(0)
        ReDim DistTri(0)
        Dim MaxZ As Double
        Dim MinZ As Double
        ' Starting values of plus and minus 1e30 ensure that the first shaded face sets both MaxZ
        ' and MinZ.
        MaxZ = -1 * 10 ^ (30)
        MinZ = 1 * 10 ^ (30)
        Offset.x = 0 : Offset.y = 1 : Offset.z = 0 'metto un offset perchè con angoli verticali=50 (alzato 45°) le irradiazioni non si vedevano, il bordo dei triangoli si sovrapponeva a questi e dal punto di vista lo vedevi sparire


        ' The raster is painted first so that grid cells, maps and entities drawn afterwards cover
        ' it.
        DisegnaRaster3D(BufferGraphic, Fast, mySin, mySinBeta, myCos, myCosBeta)

        'disegna celle Modello Digitale del terreno
        If ThpDEM.GetUpperBound(0) > 0 Then
            ' Each grid cell is drawn as a four-corner quadrilateral, reusing this one array.
            ReDim PuntiF(3)
            ' Index 0 of ThpDEM is not drawn; grids occupy indices 1 to the upper bound, and the
            ' pass runs only when at least one exists.
            For icc = 1 To ThpDEM.GetUpperBound(0)
                ' The 1280-colour table follows the grid's transparency setting and is rebuilt for
                ' each grid, even one that is then skipped as hidden.
                MyColors = MyTabCol.TabellaColori(1280, ThpDEM(icc).Trasp)

                ' A grid is drawn only when its layer is visible and its data have been loaded.
                If layers.LayerByIndex(ThpDEM(icc).Layer).visibile And ThpDEM(icc).Caricato Then
                    If Fast Then
                        ' In fast mode the step doubles each time the cell count passes the next
                        ' doubled threshold. Example: 500 rows by 300 columns give 150000 cells,
                        ' in the second band, so Fat3D = 2 and only every second column and row is
                        ' drawn, about a quarter of the cells.
                        If (ThpDEM(icc).NRighe * ThpDEM(icc).NColonne <= 100000) Then 'per ora 100000 poichè ho il PC bloccato con i limiti precedenti
                            Fat3D = 1
                        ElseIf ThpDEM(icc).NRighe * ThpDEM(icc).NColonne > 100000 And ThpDEM(icc).NRighe * ThpDEM(icc).NColonne <= 200000 Then
                            Fat3D = 2
                        ElseIf ThpDEM(icc).NRighe * ThpDEM(icc).NColonne > 200000 And ThpDEM(icc).NRighe * ThpDEM(icc).NColonne <= 400000 Then
                            Fat3D = 4
                        ElseIf ThpDEM(icc).NRighe * ThpDEM(icc).NColonne > 400000 And ThpDEM(icc).NRighe * ThpDEM(icc).NColonne <= 800000 Then
                            Fat3D = 8
                        ElseIf ThpDEM(icc).NRighe * ThpDEM(icc).NColonne > 800000 And ThpDEM(icc).NRighe * ThpDEM(icc).NColonne <= 1600000 Then
                            'Per 16000000 passano anche piccole modifiche al puntatore, mi sa più andare
                            Fat3D = 16
                        ElseIf ThpDEM(icc).NRighe * ThpDEM(icc).NColonne > 1600000 And ThpDEM(icc).NRighe * ThpDEM(icc).NColonne <= 3200000 Then
                            'Per 32000000 passano anche piccole modifiche al puntatore, mi sa più andare
                            Fat3D = 32
                        ElseIf ThpDEM(icc).NRighe * ThpDEM(icc).NColonne > 3200000 And ThpDEM(icc).NRighe * ThpDEM(icc).NColonne <= 6400000 Then
                            'Per 64000000 passano anche piccole modifiche al puntatore, mi sa più andare
                            Fat3D = 64
                        ElseIf ThpDEM(icc).NRighe * ThpDEM(icc).NColonne > 6400000 Then
                            'Per 128000000 passano anche piccole modifiche al puntatore, mi sa più andare, da provare (128000000 falliscono in 3D)
                            Fat3D = 128
                        End If
                    Else
                        ' A full redraw visits every cell.
                        Fat3D = 1
                    End If
                    ' With quotaMAX equal to quotaMIN, DeltaQuota is zero and tint index 256 is used.
                    DeltaQuota = ThpDEM(icc).quotaMAX - ThpDEM(icc).quotaMIN
                    ' The loops stop one short of NColonne and NRighe, so the +1 height indices
                    ' used for the far corners never exceed NColonne and NRighe.
                    For ic1 = 1 To ThpDEM(icc).NColonne - 1 Step Fat3D
                        For ic2 = 1 To ThpDEM(icc).NRighe - 1 Step Fat3D
                            ' The corners are taken in order as plan positions (ic1-1, ic2-1),
                            ' (ic1, ic2-1), (ic1, ic2) and (ic1-1, ic2) in mesh steps of magliaX
                            ' and magliaY from Origine, with heights from quotaM at (ic1, ic2),
                            ' (ic1+1, ic2), (ic1+1, ic2+1) and (ic1, ic2+1).
                            PuntiF(0).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, ThpDEM(icc).Origine.x + (ic1 - 1) * ThpDEM(icc).magliaX - OrigineVista3DX, ThpDEM(icc).Origine.y + (ic2 - 1) * ThpDEM(icc).magliaY - OrigineVista3DY, ThpDEM(icc).quotaM(ic1, ic2) - OrigineVista3DZ))
                            PuntiF(0).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, ThpDEM(icc).Origine.x + (ic1 - 1) * ThpDEM(icc).magliaX - OrigineVista3DX, ThpDEM(icc).Origine.y + (ic2 - 1) * ThpDEM(icc).magliaY - OrigineVista3DY, ThpDEM(icc).quotaM(ic1, ic2) - OrigineVista3DZ))
                            PuntiF(1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, ThpDEM(icc).Origine.x + ic1 * ThpDEM(icc).magliaX - OrigineVista3DX, ThpDEM(icc).Origine.y + (ic2 - 1) * ThpDEM(icc).magliaY - OrigineVista3DY, ThpDEM(icc).quotaM(ic1 + 1, ic2) - OrigineVista3DZ))
                            PuntiF(1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, ThpDEM(icc).Origine.x + ic1 * ThpDEM(icc).magliaX - OrigineVista3DX, ThpDEM(icc).Origine.y + (ic2 - 1) * ThpDEM(icc).magliaY - OrigineVista3DY, ThpDEM(icc).quotaM(ic1 + 1, ic2) - OrigineVista3DZ))
                            PuntiF(2).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, ThpDEM(icc).Origine.x + ic1 * ThpDEM(icc).magliaX - OrigineVista3DX, ThpDEM(icc).Origine.y + ic2 * ThpDEM(icc).magliaY - OrigineVista3DY, ThpDEM(icc).quotaM(ic1 + 1, ic2 + 1) - OrigineVista3DZ))
                            PuntiF(2).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, ThpDEM(icc).Origine.x + ic1 * ThpDEM(icc).magliaX - OrigineVista3DX, ThpDEM(icc).Origine.y + ic2 * ThpDEM(icc).magliaY - OrigineVista3DY, ThpDEM(icc).quotaM(ic1 + 1, ic2 + 1) - OrigineVista3DZ))
                            PuntiF(3).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, ThpDEM(icc).Origine.x + (ic1 - 1) * ThpDEM(icc).magliaX - OrigineVista3DX, ThpDEM(icc).Origine.y + ic2 * ThpDEM(icc).magliaY - OrigineVista3DY, ThpDEM(icc).quotaM(ic1, ic2 + 1) - OrigineVista3DZ))
                            PuntiF(3).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, ThpDEM(icc).Origine.x + (ic1 - 1) * ThpDEM(icc).magliaX - OrigineVista3DX, ThpDEM(icc).Origine.y + ic2 * ThpDEM(icc).magliaY - OrigineVista3DY, ThpDEM(icc).quotaM(ic1, ic2 + 1) - OrigineVista3DZ))
                            'inserisco un tint di colore
                            If DeltaQuota <> 0 Then FillCol = Convert.ToInt16(1023 * (ThpDEM(icc).quotaM(ic1, ic2) - ThpDEM(icc).quotaMIN) / DeltaQuota) + 256 Else FillCol = 256
                            MyBrush.Color = MyColors(FillCol)
                            ' Cells are filled without an outline, so neighbouring cells merge
                            ' into a continuous surface.
                            BufferGraphic.FillPolygon(MyBrush, PuntiF)
                        Next
                    Next
                End If

            Next

        End If

        'disegna celle MAPPE
        If MappaDTM.GetUpperBound(0) > 0 And layers.LayerByIndex(LayerMappa).visibile Then
            ' SortMappa receives the viewer's plan position before any cell is drawn, so drawing
            ' follows whatever order it leaves in MappaDTM.
            SortMappa(punto1)
            For icc = 1 To MappaDTM.GetUpperBound(0)
                attiva = False
                ' And is evaluated before Or. A cell is drawn when it is flagged Sotto and the
                ' vertical angle is from 0 up to but not including 100 gradians, or when it is not
                ' flagged and the angle is from 100 to 200 inclusive. Example: AngVert = 100 draws
                ' only unflagged cells, and an angle outside 0 to 200 draws none.
                If MappaDTM(icc).Sotto And AngVert >= 0 And AngVert < 100 Or Not MappaDTM(icc).Sotto And AngVert >= 100 And AngVert <= 200 Then
                    ' The vertex list is 1-based while the point array is 0-based, hence the i - 1
                    ' index.
                    ReDim PuntiF(MappaDTM(icc).NumV - 1)
                    'cerco un metodo per fare il clip sui triangoli
                    For i = 1 To MappaDTM(icc).NumV
                        PuntiF(i - 1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, MappaDTM(icc).Vertex(i).x - OrigineVista3DX, MappaDTM(icc).Vertex(i).y - OrigineVista3DY, MappaDTM(icc).Vertex(i).z - OrigineVista3DZ))
                        PuntiF(i - 1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, MappaDTM(icc).Vertex(i).x - OrigineVista3DX, MappaDTM(icc).Vertex(i).y - OrigineVista3DY, MappaDTM(icc).Vertex(i).z - OrigineVista3DZ))
                    Next
                    ' Each map cell carries its own fill colour, and no outline is drawn.
                    MyBrush.Color = MappaDTM(icc).Colore
                    BufferGraphic.FillPolygon(MyBrush, PuntiF)
                End If
            Next
        End If
        ' The shading arrays get one slot per entity, the most triangles the loop can add; the
        ' unused slots are trimmed after the loop.
        NumElem = entGrafiche.GetCount
        'imposto i vettori
        If rito.btnOmbre3D.Checked Or rito.btnOmbreBordo3D.Checked Then
            ReDim TriModel(NumElem)
            ReDim DistTri(NumElem)
            TriPlus = 0
        End If

        ' Fast-mode decimation uses ElemVista, the entity count from the last full redraw.
        ' Example: ElemVista = 150000 falls in the 100001 to 200000 band, so Fat = 4 and the loop
        ' visits entities 1, 5, 9 and so on; counts up to 50000 keep every entity.
        If Fast Then
            If ElemVista <= 50000 Then
                Fat = 1
            ElseIf ElemVista > 50000 And ElemVista <= 100000 Then
                Fat = 2
            ElseIf ElemVista > 100000 And ElemVista <= 200000 Then
                Fat = 4
            ElseIf ElemVista > 200000 And ElemVista <= 400000 Then
                Fat = 8
            ElseIf ElemVista > 400000 And ElemVista <= 800000 Then
                Fat = 12
            ElseIf ElemVista > 800000 And ElemVista <= 1200000 Then
                Fat = 20
            ElseIf ElemVista > 1200000 And ElemVista <= 2400000 Then
                Fat = 40
            ElseIf ElemVista > 2400000 Then
                Fat = 60
            End If
        Else
            Fat = 1
        End If

        ' A full redraw recounts from zero, and the drawing cases below increment ElemVista only
        ' outside fast mode, so fast redraws never change the count they depend on.
        If Not Fast Then ElemVista = 0
        ' The -2 starting values make the first comparisons differ for any entity whose resolved
        ' colour, line type and id are not -2, so the first drawn entity rebuilds pen and brush.
        VecchioColoreAutoCAD = -2
        VecchiotipolineaAutoCAD = -2
        VecchiocoloreBordo = -2
        VecchioIDEnte = -2
        ' Step Fat skips entities in fast mode; with Fat = 1 every entity from 1 to NumElem is
        ' visited.
        For icc = 1 To NumElem Step Fat
            TypDes = entGrafiche.EntDisPiantaByIndex(icc)
            TypLay = layers.LayerByIndex(TypDes.Layer)

            ' Entities on hidden layers, and those whose type is zero or less, are skipped and not
            ' counted.
            If TypLay.visibile And TypDes.Tipo > 0 Then
                ' coloreAutoCAD is fixed at 1, so its comparison triggers a rebuild only while the
                ' tracked value differs from 1.
                coloreAutoCAD = 1
                ' On the entity, -1 means the layer's colour or line type applies. The resolved
                ' values are used only to decide whether MakePenBrush must rebuild pen and brush.
                If TypDes.Colore = -1 Then
                    coloreBordo = TypLay.colore
                Else
                    coloreBordo = TypDes.Colore
                End If
                If TypDes.TipoLin = -1 Then
                    nuovotipolineaAutoCAD = TypLay.tipo_linea
                Else
                    nuovotipolineaAutoCAD = TypDes.TipoLin
                End If
                ' An exception from any single entity is caught here, and the loop carries on with
                ' the next one.
                Try
                    Select Case TypDes.Tipo
                        ' Text entities draw nothing in this view, and neither do ATTRIB and
                        ' BUILDING below.
                        Case Tipo_entita.TEXT
                        Case Tipo_entita.LINE
                            ' A line joins vertices 1 and 2, each projected from coordinates
                            ' relative to the view origin.
                            xrsc = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(1).x - OrigineVista3DX, TypDes.Vertex(1).y - OrigineVista3DY, TypDes.Vertex(1).z - OrigineVista3DZ))
                            yrsc = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(1).x - OrigineVista3DX, TypDes.Vertex(1).y - OrigineVista3DY, TypDes.Vertex(1).z - OrigineVista3DZ))
                            xrsc1 = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(2).x - OrigineVista3DX, TypDes.Vertex(2).y - OrigineVista3DY, TypDes.Vertex(2).z - OrigineVista3DZ))
                            yrsc1 = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(2).x - OrigineVista3DX, TypDes.Vertex(2).y - OrigineVista3DY, TypDes.Vertex(2).z - OrigineVista3DZ))
                            If Not Fast Then ElemVista += 1

                            ' Pen and brush are rebuilt only when the colour or line type differs
                            ' from the tracked Vecchio values, which are passed to MakePenBrush
                            ' together with the entity. A run of entities with the same style
                            ' keeps using one pen.
                            If (VecchiocoloreBordo <> coloreBordo) Or (VecchioColoreAutoCAD <> coloreAutoCAD) Or (VecchiotipolineaAutoCAD <> nuovotipolineaAutoCAD) Then
                                'cambio il colore di penna e brush
                                Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                            End If
                            BufferGraphic.DrawLine(MyPen, xrsc, yrsc, xrsc1, yrsc1)
                        Case Tipo_entita.ARC
                            If Not Fast Then ElemVista += 1
                            If (VecchiocoloreBordo <> coloreBordo) Or (VecchioColoreAutoCAD <> coloreAutoCAD) Or (VecchiotipolineaAutoCAD <> nuovotipolineaAutoCAD) Then
                                'cambio il colore di penna e brush
                                Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                            End If

                            ' A multi-cap line type is drawn with a solid dash instead. The
                            ' tracked line type is set to 0, so the next entity with a non-zero
                            ' line type triggers a rebuild.
                            If lineTable.LineTypeByIndex(VecchiotipoPattern).MultiCaps Then
                                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                                VecchiotipolineaAutoCAD = 0
                            End If
                            ' The circle is sampled at 201 points, with i from 0 to 200 at PI/100
                            ' per step, so the angles cover 0 to 2 PI and the last point repeats
                            ' the first. Sine feeds x and cosine feeds y, which puts angle 0 on
                            ' the +y side of the centre Vertex(1); Vertex(2).x is the radius, and
                            ' every point keeps the centre's height.
                            ReDim PuntiF(200)
                            i = 0
                            Do
                                PuntiF(i).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(1).x - OrigineVista3DX + TypDes.Vertex(2).x * Math.Sin(Math.PI / 100 * i), TypDes.Vertex(1).y - OrigineVista3DY + TypDes.Vertex(2).x * Math.Cos(Math.PI / 100 * i), TypDes.Vertex(1).z - OrigineVista3DZ))
                                PuntiF(i).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(1).x - OrigineVista3DX + TypDes.Vertex(2).x * Math.Sin(Math.PI / 100 * i), TypDes.Vertex(1).y - OrigineVista3DY + TypDes.Vertex(2).x * Math.Cos(Math.PI / 100 * i), TypDes.Vertex(1).z - OrigineVista3DZ))
                                i += 1
                            Loop Until i > 200
                            ' The outline is drawn only when its screen radius, the radius times
                            ' FattScreenVP, lies strictly between 1 and 100000 pixels. Example: a
                            ' radius of 0.5 at FattScreenVP 1 gives 0.5 pixels and is skipped.
                            If TypDes.Vertex(2).x * FattScreenVP > 1 And TypDes.Vertex(2).x * FattScreenVP < 100000 Then
                                BufferGraphic.DrawPolygon(MyPen, PuntiF)
                            End If

                        Case Tipo_entita.ELLIPSE
                            If Not Fast Then ElemVista += 1
                            If (VecchiocoloreBordo <> coloreBordo) Or (VecchioColoreAutoCAD <> coloreAutoCAD) Or (VecchiotipolineaAutoCAD <> nuovotipolineaAutoCAD) Then
                                'cambio il colore di penna e brush
                                Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                            End If
                            If lineTable.LineTypeByIndex(VecchiotipoPattern).MultiCaps Then
                                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                                VecchiotipolineaAutoCAD = 0
                            End If
                            ' The 201 samples start at angle Vertex(2).y + PI/2 and sweep through
                            ' Vertex(2).z radians in 200 equal steps, at radius Vertex(2).x about
                            ' Vertex(1). Example: start 0 and sweep PI give a half circle from
                            ' PI/2 to 3 PI/2. The curve is drawn open, with the same screen-size
                            ' limits as the circle.
                            ReDim PuntiF(200)
                            i = 0
                            Do
                                PuntiF(i).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(1).x - OrigineVista3DX + TypDes.Vertex(2).x * Math.Sin(TypDes.Vertex(2).y + TypDes.Vertex(2).z / 200 * i + Math.PI / 2), TypDes.Vertex(1).y - OrigineVista3DY + TypDes.Vertex(2).x * Math.Cos(TypDes.Vertex(2).y + TypDes.Vertex(2).z / 200 * i + Math.PI / 2), TypDes.Vertex(1).z - OrigineVista3DZ))
                                PuntiF(i).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(1).x - OrigineVista3DX + TypDes.Vertex(2).x * Math.Sin(TypDes.Vertex(2).y + TypDes.Vertex(2).z / 200 * i + Math.PI / 2), TypDes.Vertex(1).y - OrigineVista3DY + TypDes.Vertex(2).x * Math.Cos(TypDes.Vertex(2).y + TypDes.Vertex(2).z / 200 * i + Math.PI / 2), TypDes.Vertex(1).z - OrigineVista3DZ))
                                i += 1
                            Loop Until i > 200
                            If TypDes.Vertex(2).x * FattScreenVP > 1 And TypDes.Vertex(2).x * FattScreenVP < 100000 Then
                                BufferGraphic.DrawLines(MyPen, PuntiF)
                            End If
                        Case Tipo_entita.POINTE
                            ' A point is shown as a filled 2 by 2 pixel square whose top-left
                            ' corner is the projected position, drawn with the current brush.
                            xrsc = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(1).x - OrigineVista3DX, TypDes.Vertex(1).y - OrigineVista3DY, TypDes.Vertex(1).z - OrigineVista3DZ))
                            yrsc = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(1).x - OrigineVista3DX, TypDes.Vertex(1).y - OrigineVista3DY, TypDes.Vertex(1).z - OrigineVista3DZ))
                            xrsc1 = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(1).x - OrigineVista3DX, TypDes.Vertex(1).y - OrigineVista3DY, TypDes.Vertex(1).z - OrigineVista3DZ)) + 1
                            yrsc1 = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(1).x - OrigineVista3DX, TypDes.Vertex(1).y - OrigineVista3DY, TypDes.Vertex(1).z - OrigineVista3DZ)) + 1
                            If Not Fast Then ElemVista += 1

                            If (VecchiocoloreBordo <> coloreBordo) Or (VecchioColoreAutoCAD <> coloreAutoCAD) Or (VecchiotipolineaAutoCAD <> nuovotipolineaAutoCAD) Then
                                'cambio il colore di penna e brush
                                Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                            End If
                            ' Forcing a solid style and setting the tracked line type to 0 makes
                            ' the next entity with a non-zero line type rebuild the pen.
                            MyPen.DashStyle = Drawing2D.DashStyle.Solid
                            VecchiotipolineaAutoCAD = 0
                            BufferGraphic.FillRectangle(MyBrush, xrsc, yrsc, 2, 2)
                        Case Tipo_entita.POLYLINE
                            If Not Fast Then ElemVista += 1
                            If (VecchiocoloreBordo <> coloreBordo) Or (VecchioColoreAutoCAD <> coloreAutoCAD) Or (VecchiotipolineaAutoCAD <> nuovotipolineaAutoCAD) Then
                                'cambio il colore di penna e brush
                                Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                            End If

                            ' For polylines TipoLin selects a drawing mode rather than a dash
                            ' pattern: above 0 draws separate segments, 0 a flat fill, -1 a radial
                            ' gradient and -2 a linear gradient.
                            If TypDes.TipoLin > 0 Then
                                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                                VecchiotipolineaAutoCAD = 0
                                ' Segment endpoints are stored in pairs after the first Num
                                ' vertices, and each pair becomes its own figure in the path, so
                                ' the segments are not joined. Example: Num = 4 with upper bound 8
                                ' gives the segments 5-6 and 7-8.
                                NumPiani = TypDes.Vertex.GetUpperBound(0)
                                mygrafica.Reset()
                                For ic2 = TypDes.Num + 1 To NumPiani Step 2
                                    mygrafica.AddLine(RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic2).x - OrigineVista3DX, TypDes.Vertex(ic2).y - OrigineVista3DY, TypDes.Vertex(ic2).z - OrigineVista3DZ)), RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic2).x - OrigineVista3DX, TypDes.Vertex(ic2).y - OrigineVista3DY, TypDes.Vertex(ic2).z - OrigineVista3DZ)), RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic2 + 1).x - OrigineVista3DX, TypDes.Vertex(ic2 + 1).y - OrigineVista3DY, TypDes.Vertex(ic2 + 1).z - OrigineVista3DZ)), RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic2 + 1).x - OrigineVista3DX, TypDes.Vertex(ic2 + 1).y - OrigineVista3DY, TypDes.Vertex(ic2 + 1).z - OrigineVista3DZ)))
                                    mygrafica.CloseFigure()
                                Next
                                ' The whole path is stroked once with the current pen.
                                BufferGraphic.DrawPath(MyPen, mygrafica)
                            ElseIf TypDes.TipoLin = 0 Then
                                ' Fill modes rebuild the brush when the id in Vertex(0).y changes,
                                ' not when the colour changes, so consecutive fills with the same
                                ' id share one brush. The id is stored as a 16-bit integer, so a
                                ' value outside that range raises an exception, which the
                                ' per-entity handler catches.
                                If VecchioIDEnte <> TypDes.Vertex(0).y Then
                                    'cambio il colore del brush che serve per riempire il poligono
                                    Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                                End If
                                VecchioIDEnte = Convert.ToInt16(TypDes.Vertex(0).y)
                                ' The polygon uses vertices 1 to Num, and vertex 0 holds the id
                                ' and colour data read above and below.
                                ReDim PuntiF(TypDes.Num - 1)
                                For i = 1 To TypDes.Num
                                    PuntiF(i - 1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(i).x - OrigineVista3DX, TypDes.Vertex(i).y - OrigineVista3DY, TypDes.Vertex(i).z - OrigineVista3DZ))
                                    PuntiF(i - 1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(i).x - OrigineVista3DX, TypDes.Vertex(i).y - OrigineVista3DY, TypDes.Vertex(i).z - OrigineVista3DZ))
                                Next
                                BufferGraphic.FillPolygon(MyBrush, PuntiF)

                            ElseIf TypDes.TipoLin = -1 Then
                                If VecchioIDEnte <> TypDes.Vertex(0).y Then
                                    'cambio il colore del brush che serve per riempire il poligono
                                    Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                                End If
                                VecchioIDEnte = Convert.ToInt16(TypDes.Vertex(0).y)
                                ReDim PuntiF(TypDes.Num - 1)
                                For i = 1 To TypDes.Num
                                    PuntiF(i - 1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(i).x - OrigineVista3DX, TypDes.Vertex(i).y - OrigineVista3DY, TypDes.Vertex(i).z - OrigineVista3DZ))
                                    PuntiF(i - 1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(i).x - OrigineVista3DX, TypDes.Vertex(i).y - OrigineVista3DY, TypDes.Vertex(i).z - OrigineVista3DZ))
                                Next
                                Try
                                    ' The centre takes the brush colour set by MakePenBrush, and
                                    ' the edge takes colour table entry Vertex(0).z, with indices
                                    ' outside 0 to 255 replaced by 7. Any failure while building
                                    ' or using the gradient skips this fill without a message.
                                    Dim pathGrad As System.Drawing.Drawing2D.PathGradientBrush
                                    pathGrad = New Drawing2D.PathGradientBrush(PuntiF)
                                    i = Convert.ToInt16(TypDes.Vertex(0).z)
                                    If i < 0 Or i > 255 Then i = 7
                                    Dim colori() As Color = {GlobalColorTable.ColorTable(i)}
                                    pathGrad.CenterColor = MyBrush.Color
                                    pathGrad.SurroundColors = colori
                                    'ridisegno
                                    BufferGraphic.FillPolygon(pathGrad, PuntiF)
                                    ' The gradient brush is created for each polygon and disposed
                                    ' right after it is used.
                                    pathGrad.Dispose()
                                Catch ex As Exception
                                End Try
                            ElseIf TypDes.TipoLin = -2 Then
                                If VecchioIDEnte <> TypDes.Vertex(0).y Then
                                    'cambio il colore del brush che serve per riempire il poligono
                                    Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                                End If
                                VecchioIDEnte = Convert.ToInt16(TypDes.Vertex(0).y)
                                ReDim PuntiF(TypDes.Num - 1)
                                For i = 1 To TypDes.Num
                                    PuntiF(i - 1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(i).x - OrigineVista3DX, TypDes.Vertex(i).y - OrigineVista3DY, TypDes.Vertex(i).z - OrigineVista3DZ))
                                    PuntiF(i - 1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(i).x - OrigineVista3DX, TypDes.Vertex(i).y - OrigineVista3DY, TypDes.Vertex(i).z - OrigineVista3DZ))
                                Next
                                ' The end colour comes from Vertex(0).z, with entry 7 for an index
                                ' outside 0 to 255. Vertex(0).x is the gradient angle in degrees
                                ' across the bounding rectangle from RettangoloPoli, passed with
                                ' isAngleScaleable False. Example: an angle of 90 runs the blend
                                ' vertically from the brush colour to the end colour.
                                i = Convert.ToInt16(TypDes.Vertex(0).z)
                                If i < 0 Or i > 255 Then i = 7
                                Dim NewBrush As Color = GlobalColorTable.ColorTable(i)
                                Try
                                    MyGradientBrush = New Drawing.Drawing2D.LinearGradientBrush(RettangoloPoli(PuntiF), MyBrush.Color, NewBrush, Convert.ToSingle(TypDes.Vertex(0).x), False)
                                    BufferGraphic.FillPolygon(MyGradientBrush, PuntiF)
                                    MyGradientBrush.Dispose()
                                Catch ex As Exception
                                End Try
                            End If
                        Case Tipo_entita.SPLINE, Tipo_entita.TEXTURE
                            ' Splines and textures are drawn as straight segments through their
                            ' Num vertices, with no curve fitting in this view.
                            ReDim PuntiF(TypDes.Num - 1)
                            For i = 1 To TypDes.Num
                                PuntiF(i - 1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(i).x - OrigineVista3DX, TypDes.Vertex(i).y - OrigineVista3DY, TypDes.Vertex(i).z - OrigineVista3DZ))
                                PuntiF(i - 1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(i).x - OrigineVista3DX, TypDes.Vertex(i).y - OrigineVista3DY, TypDes.Vertex(i).z - OrigineVista3DZ))
                            Next
                            If Not Fast Then ElemVista += 1
                            If (VecchiocoloreBordo <> coloreBordo) Or (VecchioColoreAutoCAD <> coloreAutoCAD) Or (VecchiotipolineaAutoCAD <> nuovotipolineaAutoCAD) Then
                                'cambio il colore di penna e brush
                                Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                            End If
                            BufferGraphic.DrawLines(MyPen, PuntiF)
                        Case Tipo_entita.FACE3D
                            ' With shading on, a face is only recorded here and drawn after the
                            ' loop in depth order; otherwise its outline is drawn at once.
                            If rito.btnOmbre3D.Checked Or rito.btnOmbreBordo3D.Checked Then
                                If Not Fast Then ElemVista += 1
                                TriPlus += 1     'incremento TriPlus e faccio partire da 1 per farlo coincidere con il num. di DistTri()
                                ' Vertices are stored already relative to the view origin, so the
                                ' later projection calls pass them without subtracting it again.
                                TriModel(TriPlus).v1.x = TypDes.Vertex(1).x - OrigineVista3DX
                                TriModel(TriPlus).v1.y = TypDes.Vertex(1).y - OrigineVista3DY
                                TriModel(TriPlus).v1.z = TypDes.Vertex(1).z - OrigineVista3DZ
                                TriModel(TriPlus).v2.x = TypDes.Vertex(2).x - OrigineVista3DX
                                TriModel(TriPlus).v2.y = TypDes.Vertex(2).y - OrigineVista3DY
                                TriModel(TriPlus).v2.z = TypDes.Vertex(2).z - OrigineVista3DZ
                                TriModel(TriPlus).v3.x = TypDes.Vertex(3).x - OrigineVista3DX
                                TriModel(TriPlus).v3.y = TypDes.Vertex(3).y - OrigineVista3DY
                                TriModel(TriPlus).v3.z = TypDes.Vertex(3).z - OrigineVista3DZ
                                TriModel(TriPlus).idBorderColor = coloreBordo
                                Dim A As Double
                                Dim b As Double
                                Dim c As Double
                                ' Piano3Pti supplies A, b and c for the plane through the three
                                ' vertices, and the normal (A, b, -1) is scaled to unit length.
                                ' Example: A = 0 and b = 1 give WMod = 1/sqrt(2) and the normal
                                ' (0, 0.707, -0.707).
                                Piano3Pti(TriModel(TriPlus).v1, TriModel(TriPlus).v2, TriModel(TriPlus).v3, A, b, c)
                                'calcolo il vettore normale
                                Dim WN As Types.co3d
                                'normalizzo
                                Dim WMod As Double = 1 / Math.Sqrt(A * A + b * b + 1)
                                WN.x = A * WMod : WN.y = b * WMod : WN.z = -1 * WMod
                                'calcolo il dot product tra il vettore normale e quello dell'osservatore
                                Dim ProdScal As Double
                                ' With Offset at (0, 1, 0), a standard dot product reduces to the
                                ' normal's y component, a value from -1 to 1 that does not depend
                                ' on the view angles. It becomes the face's shade value in
                                ' FillColor, and MaxZ and MinZ track its range.
                                ProdScal = DotProduct(WN, Offset)
                                'calcolo il distanza max e min di tutti i piani
                                If ProdScal > MaxZ Then MaxZ = ProdScal
                                If ProdScal < MinZ Then MinZ = ProdScal
                                'assegno al triangolo la distanza dal piano in punto proiettato
                                TriModel(TriPlus).FillColor = ProdScal
                                'calcolo la distanza del baricentro del triangolo dall'osservatore
                                PuntoPiano.x = (TriModel(TriPlus).v1.x + TriModel(TriPlus).v2.x + TriModel(TriPlus).v3.x) / 3
                                PuntoPiano.y = (TriModel(TriPlus).v1.y + TriModel(TriPlus).v2.y + TriModel(TriPlus).v3.y) / 3
                                'equazione della retta tra due punti
                                DistTri(TriPlus) = Math.Sqrt((punto1.x - PuntoPiano.x) * (punto1.x - PuntoPiano.x) + (punto1.y - PuntoPiano.y) * (punto1.y - PuntoPiano.y))
                                ' The selection state travels with the stored triangle.
                                TriModel(TriPlus).Sel = TypDes.Sel
                            Else
                                ' Four points, with the last equal to the first, close the
                                ' triangle's outline when it is drawn with DrawLines.
                                ReDim PuntiF(3)
                                For ic1 = 1 To 3
                                    PuntiF(ic1 - 1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1).x - OrigineVista3DX, TypDes.Vertex(ic1).y - OrigineVista3DY, TypDes.Vertex(ic1).z - OrigineVista3DZ))
                                    PuntiF(ic1 - 1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1).x - OrigineVista3DX, TypDes.Vertex(ic1).y - OrigineVista3DY, TypDes.Vertex(ic1).z - OrigineVista3DZ))
                                Next
                                PuntiF(3) = PuntiF(0)
                                If Not Fast Then ElemVista += 1
                                If (VecchiocoloreBordo <> coloreBordo) Or (VecchioColoreAutoCAD <> coloreAutoCAD) Or (VecchiotipolineaAutoCAD <> nuovotipolineaAutoCAD) Then
                                    'cambio il colore di penna e brush
                                    Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                                End If
                                BufferGraphic.DrawLines(MyPen, PuntiF)
                            End If
                        Case Tipo_entita.ATTRIB
                        Case Tipo_entita.BUILDING
                        Case Tipo_entita.CIRCLE
                            ' Circles are drawn here as the straight segment between vertices 1
                            ' and 2.
                            xrsc = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(1).x - OrigineVista3DX, TypDes.Vertex(1).y - OrigineVista3DY, TypDes.Vertex(1).z - OrigineVista3DZ))
                            yrsc = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(1).x - OrigineVista3DX, TypDes.Vertex(1).y - OrigineVista3DY, TypDes.Vertex(1).z - OrigineVista3DZ))
                            xrsc1 = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(2).x - OrigineVista3DX, TypDes.Vertex(2).y - OrigineVista3DY, TypDes.Vertex(2).z - OrigineVista3DZ))
                            yrsc1 = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(2).x - OrigineVista3DX, TypDes.Vertex(2).y - OrigineVista3DY, TypDes.Vertex(2).z - OrigineVista3DZ))
                            If Not Fast Then ElemVista += 1
                            If (VecchiocoloreBordo <> coloreBordo) Or (VecchioColoreAutoCAD <> coloreAutoCAD) Or (VecchiotipolineaAutoCAD <> nuovotipolineaAutoCAD) Then
                                'cambio il colore di penna e brush
                                Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                            End If
                            BufferGraphic.DrawLine(MyPen, xrsc, yrsc, xrsc1, yrsc1)
                        Case Tipo_entita.HATCH
                            If Not Fast Then ElemVista += 1
                            If (VecchiocoloreBordo <> coloreBordo) Or (VecchioColoreAutoCAD <> coloreAutoCAD) Or (VecchiotipolineaAutoCAD <> nuovotipolineaAutoCAD) Then
                                'cambio il colore di penna e brush
                                Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                            End If
                            ' Hatches draw three separate segments: vertices 1-2, 3-4 and 5-6.
                            chiuso = False
                            For ic1 = 1 To 6 Step 2
                                xrsc = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1).x - OrigineVista3DX, TypDes.Vertex(ic1).y - OrigineVista3DY, TypDes.Vertex(ic1).z - OrigineVista3DZ))
                                yrsc = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1).x - OrigineVista3DX, TypDes.Vertex(ic1).y - OrigineVista3DY, TypDes.Vertex(ic1).z - OrigineVista3DZ))
                                xrsc1 = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1 + 1).x - OrigineVista3DX, TypDes.Vertex(ic1 + 1).y - OrigineVista3DY, TypDes.Vertex(ic1 + 1).z - OrigineVista3DZ))
                                yrsc1 = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1 + 1).x - OrigineVista3DX, TypDes.Vertex(ic1 + 1).y - OrigineVista3DY, TypDes.Vertex(ic1 + 1).z - OrigineVista3DZ))
                                BufferGraphic.DrawLine(MyPen, xrsc, yrsc, xrsc1, yrsc1)
                            Next
                        Case Tipo_entita.WIPEOUT
                            ' Wipeouts are drawn as an open outline through vertices 1 to Num, and
                            ' nothing is filled.
                            ReDim PuntiF(TypDes.Num - 1)
                            chiuso = False
                            For ic1 = 1 To TypDes.Num
                                PuntiF(ic1 - 1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1).x - OrigineVista3DX, TypDes.Vertex(ic1).y - OrigineVista3DY, TypDes.Vertex(ic1).z - OrigineVista3DZ))
                                PuntiF(ic1 - 1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1).x - OrigineVista3DX, TypDes.Vertex(ic1).y - OrigineVista3DY, TypDes.Vertex(ic1).z - OrigineVista3DZ))
                            Next
                            If Not Fast Then ElemVista += 1
                            If (VecchiocoloreBordo <> coloreBordo) Or (VecchioColoreAutoCAD <> coloreAutoCAD) Or (VecchiotipolineaAutoCAD <> nuovotipolineaAutoCAD) Then
                                'cambio il colore di penna e brush
                                Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                            End If
                            BufferGraphic.DrawLines(MyPen, PuntiF)
                        Case Tipo_entita.ELEVATION
                            If Not Fast Then ElemVista += 1
                            ' For elevation marks only a colour change rebuilds the pen, and the
                            ' pen is forced solid afterwards whatever the line type.
                            If (VecchiocoloreBordo <> coloreBordo) Or (VecchioColoreAutoCAD <> coloreAutoCAD) Then
                                'cambio il colore di penna e brush
                                Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                            End If
                            chiuso = False
                            MyPen.DashStyle = Drawing2D.DashStyle.Solid
                            ' Any positive mode first draws the five segments joining vertices 1
                            ' to 6 in sequence; modes 1 to 4 then add one more element based on
                            ' vertex 2.
                            If TypDes.TipoLin > 0 Then
                                For ic1 = 1 To 5
                                    xrsc = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1).x - OrigineVista3DX, TypDes.Vertex(ic1).y - OrigineVista3DY, TypDes.Vertex(ic1).z - OrigineVista3DZ))
                                    yrsc = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1).x - OrigineVista3DX, TypDes.Vertex(ic1).y - OrigineVista3DY, TypDes.Vertex(ic1).z - OrigineVista3DZ))
                                    xrsc1 = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1 + 1).x - OrigineVista3DX, TypDes.Vertex(ic1 + 1).y - OrigineVista3DY, TypDes.Vertex(ic1 + 1).z - OrigineVista3DZ))
                                    yrsc1 = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1 + 1).x - OrigineVista3DX, TypDes.Vertex(ic1 + 1).y - OrigineVista3DY, TypDes.Vertex(ic1 + 1).z - OrigineVista3DZ))
                                    BufferGraphic.DrawLine(MyPen, xrsc, yrsc, xrsc1, yrsc1)
                                Next
                            End If
                            ' Mode 1 adds a line from vertex 2 to vertex 4.
                            If TypDes.TipoLin = 1 Then
                                BufferGraphic.DrawLine(MyPen, RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(2).x - OrigineVista3DX, TypDes.Vertex(2).y - OrigineVista3DY, TypDes.Vertex(2).z - OrigineVista3DZ)), RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(2).x - OrigineVista3DX, TypDes.Vertex(2).y - OrigineVista3DY, TypDes.Vertex(2).z - OrigineVista3DZ)), RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(4).x - OrigineVista3DX, TypDes.Vertex(4).y - OrigineVista3DY, TypDes.Vertex(4).z - OrigineVista3DZ)), RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(4).x - OrigineVista3DX, TypDes.Vertex(4).y - OrigineVista3DY, TypDes.Vertex(4).z - OrigineVista3DZ)))
                            ElseIf TypDes.TipoLin = 2 Then
                                ' Mode 2 fills the triangle of vertices 2, 3 and 4 in the pen
                                ' colour; MyBrushZ keeps this colour until a later pass sets it
                                ' again.
                                MyBrushZ.Color = MyPen.Color
                                ReDim PuntiF(2)
                                PuntiF(0).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(2).x - OrigineVista3DX, TypDes.Vertex(2).y - OrigineVista3DY, TypDes.Vertex(2).z - OrigineVista3DZ))
                                PuntiF(0).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(2).x - OrigineVista3DX, TypDes.Vertex(2).y - OrigineVista3DY, TypDes.Vertex(2).z - OrigineVista3DZ))
                                PuntiF(1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(3).x - OrigineVista3DX, TypDes.Vertex(3).y - OrigineVista3DY, TypDes.Vertex(3).z - OrigineVista3DZ))
                                PuntiF(1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(3).x - OrigineVista3DX, TypDes.Vertex(3).y - OrigineVista3DY, TypDes.Vertex(3).z - OrigineVista3DZ))
                                PuntiF(2).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(4).x - OrigineVista3DX, TypDes.Vertex(4).y - OrigineVista3DY, TypDes.Vertex(4).z - OrigineVista3DZ))
                                PuntiF(2).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(4).x - OrigineVista3DX, TypDes.Vertex(4).y - OrigineVista3DY, TypDes.Vertex(4).z - OrigineVista3DZ))
                                BufferGraphic.FillPolygon(MyBrushZ, PuntiF)
                            ElseIf TypDes.TipoLin = 3 Then
                                ' Modes 3 and 4 draw the same circle of radius Vertex(0).y about
                                ' vertex 2 with 201 samples, and only when it is wider than one
                                ' pixel on screen.
                                ReDim PuntiF(200)
                                i = 0
                                Do
                                    PuntiF(i).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(2).x - OrigineVista3DX + TypDes.Vertex(0).y * Math.Sin(Math.PI / 100 * i), TypDes.Vertex(2).y - OrigineVista3DY + TypDes.Vertex(0).y * Math.Cos(Math.PI / 100 * i), TypDes.Vertex(2).z - OrigineVista3DZ))
                                    PuntiF(i).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(2).x - OrigineVista3DX + TypDes.Vertex(0).y * Math.Sin(Math.PI / 100 * i), TypDes.Vertex(2).y - OrigineVista3DY + TypDes.Vertex(0).y * Math.Cos(Math.PI / 100 * i), TypDes.Vertex(2).z - OrigineVista3DZ))
                                    i += 1
                                Loop Until i > 200
                                If TypDes.Vertex(0).y * FattScreenVP > 1 Then
                                    BufferGraphic.DrawLines(MyPen, PuntiF)
                                End If
                            ElseIf TypDes.TipoLin = 4 Then
                                ReDim PuntiF(200)
                                i = 0
                                Do
                                    PuntiF(i).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(2).x - OrigineVista3DX + TypDes.Vertex(0).y * Math.Sin(Math.PI / 100 * i), TypDes.Vertex(2).y - OrigineVista3DY + TypDes.Vertex(0).y * Math.Cos(Math.PI / 100 * i), TypDes.Vertex(2).z - OrigineVista3DZ))
                                    PuntiF(i).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(2).x - OrigineVista3DX + TypDes.Vertex(0).y * Math.Sin(Math.PI / 100 * i), TypDes.Vertex(2).y - OrigineVista3DY + TypDes.Vertex(0).y * Math.Cos(Math.PI / 100 * i), TypDes.Vertex(2).z - OrigineVista3DZ))
                                    i += 1
                                Loop Until i > 200
                                If TypDes.Vertex(0).y * FattScreenVP > 1 Then
                                    BufferGraphic.DrawLines(MyPen, PuntiF)
                                End If
                            End If
                        Case Tipo_entita.POLYLINE3D
                            ' chiuso is set True just before it is tested, so 3D polylines are
                            ' always drawn, as an open line through their Num vertices.
                            ReDim PuntiF(TypDes.Num - 1)
                            chiuso = True
                            For ic1 = 1 To TypDes.Num
                                PuntiF(ic1 - 1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1).x - OrigineVista3DX, TypDes.Vertex(ic1).y - OrigineVista3DY, TypDes.Vertex(ic1).z - OrigineVista3DZ))
                                PuntiF(ic1 - 1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypDes.Vertex(ic1).x - OrigineVista3DX, TypDes.Vertex(ic1).y - OrigineVista3DY, TypDes.Vertex(ic1).z - OrigineVista3DZ))
                            Next
                            If chiuso Then
                                If Not Fast Then ElemVista += 1
                                If (VecchiocoloreBordo <> coloreBordo) Or (VecchioColoreAutoCAD <> coloreAutoCAD) Or (VecchiotipolineaAutoCAD <> nuovotipolineaAutoCAD) Then
                                    'cambio il colore di penna e brush
                                    Call MakePenBrush(MyPen, MyBrush, TypDes, num_livello, VecchiotipoPattern, VecchioColoreAutoCAD, VecchiocoloreBordo, VecchiotipolineaAutoCAD)
                                End If
                                BufferGraphic.DrawLines(MyPen, PuntiF)
                            End If

                    End Select
                Catch ex As Exception
                    ' A failing entity shows a message box with the exception text and then calls
                    ' TrovaMaxMinVP(ThpFinCAD); each failing entity raises its own box.
                    MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(471), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    TrovaMaxMinVP(ThpFinCAD)
                End Try
            End If

        Next

        'DISEGNO I TRIANGOLI 3D CON BORDERCOLOR ANCHE SE RIEMPITI CON RASTER
        If rito.btnOmbre3D.Checked Or rito.btnOmbreBordo3D.Checked Then
            ' The arrays are trimmed to TriPlus + 1 slots. The sort reorders indices 1 to TriPlus
            ' of TriModel by ascending DistTri and leaves slot 0 alone; with no triangles it is
            ' skipped.
            ReDim Preserve TriModel(TriPlus)
            ReDim Preserve DistTri(TriPlus)
            If TriPlus > 0 Then System.Array.Sort(DistTri, TriModel, 1, TriModel.GetUpperBound(0))
            ReDim PuntiF(3)
            ' Width 0 gives the thinnest line GDI+ can draw. Flat caps and a solid style override
            ' whatever the entity pass left on the pen.
            MyPen.Width = 0
            MyPen.DashStyle = Drawing2D.DashStyle.Solid
            MyPen.EndCap = Drawing2D.LineCap.Flat
            MyPen.StartCap = Drawing2D.LineCap.Flat
            Dim quad1 As Single, quad2 As Single, quad3 As Single, quad4 As Single
            Dim step2 As Double
            ' step2 maps the shade range onto about 255 ramp steps, and the added 0.001 keeps the
            ' divisor positive when all faces share one shade. Example: MinZ -1 and MaxZ 1 give
            ' step2 of about 127.31, so a shade of 0 maps to 128.31, rounded to 128, and MaxZ maps
            ' to 255.6, rounded to 256.
            step2 = 254.745 / ((MaxZ - MinZ) + 0.001)
            Dim maxStep As Short = 50
            ' Walking from the farthest triangle to the nearest paints nearer faces over farther
            ' ones.
            For icc = TriPlus To 1 Step -1 'devo arrivare al num. di triangoli 3D
                ' The outline colour comes directly from the face's border colour index in the
                ' colour table.
                MyPen.Color = GlobalColorTable.ColorTable(TriModel(icc).idBorderColor)
                PuntiF(0).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TriModel(icc).v1.x, TriModel(icc).v1.y, TriModel(icc).v1.z))
                PuntiF(0).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TriModel(icc).v1.x, TriModel(icc).v1.y, TriModel(icc).v1.z))
                PuntiF(1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TriModel(icc).v2.x, TriModel(icc).v2.y, TriModel(icc).v2.z))
                PuntiF(1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TriModel(icc).v2.x, TriModel(icc).v2.y, TriModel(icc).v2.z))
                PuntiF(2).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TriModel(icc).v3.x, TriModel(icc).v3.y, TriModel(icc).v3.z))
                PuntiF(2).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TriModel(icc).v3.x, TriModel(icc).v3.y, TriModel(icc).v3.z))
                PuntiF(3) = PuntiF(0)
                'lo faccio sempre partire da 1
                FillCol = Convert.ToInt16(1.0 + (TriModel(icc).FillColor - MinZ) * step2)
                ' Clamping keeps the index within 1 to 256, inside the ramps' 0 to 256 bounds.
                If FillCol < 1 Then FillCol = 1
                If FillCol > 256 Then FillCol = 256

                ' The border colour index picks which ramp shades the face. 1, 10 to 39 and 240 to
                ' 249 use ColDirLum; 2 and 40 to 79 use ColDirLum45; and so on up to 7 to 9 and
                ' 250 to 255, which use ColDirLumZ. An index of 0 or above 255 matches no case, so
                ' MyBrushZ keeps whatever colour it held before.
                Select Case TriModel(icc).idBorderColor
                    Case 1, 10 To 39, 240 To 249
                        MyBrushZ.Color = ColDirLum(FillCol)
                    Case 2, 40 To 79
                        MyBrushZ.Color = ColDirLum45(FillCol)
                    Case 3, 80 To 119
                        MyBrushZ.Color = ColDirLum90(FillCol)
                    Case 4, 120 To 159
                        MyBrushZ.Color = ColDirLum135(FillCol)
                    Case 5, 160 To 199
                        MyBrushZ.Color = ColDirLum180(FillCol)
                    Case 6, 200 To 239
                        MyBrushZ.Color = ColDirLum225(FillCol)
                    Case 7, 8, 9, 250 To 255
                        MyBrushZ.Color = ColDirLumZ(FillCol)
                End Select
                ' Each face is filled with its ramp colour first and then outlined in its border
                ' colour, so the outline stays visible.
                BufferGraphic.FillPolygon(MyBrushZ, PuntiF)
                BufferGraphic.DrawLines(MyPen, PuntiF)

            Next

            ' The triangle lists and ramps are released once all faces are drawn.
            TriModel = Nothing
            DistTri = Nothing
            ColDirLum = Nothing
            ColDirLum45 = Nothing
            ColDirLum90 = Nothing
            ColDirLum135 = Nothing
            ColDirLum180 = Nothing
            ColDirLum225 = Nothing
            ColDirLumZ = Nothing
        End If

        ' The survey point pass starts with a solid, flat-capped, dark blue pen and fresh -2
        ' tracked values.
        NumElem = vertici.GetCount
        MyPen.DashStyle = Drawing2D.DashStyle.Solid
        MyPen.EndCap = Drawing2D.LineCap.Flat
        MyPen.StartCap = Drawing2D.LineCap.Flat
        ' The shading pass may have left the pen at width 0; it is set back to 1 for the passes
        ' below.
        If MyPen.Width = 0 Then MyPen.Width = 1
        MyPen.Color = Color.DarkBlue
        ReDim PuntiF(0)
        Dim myTypDesc As CubeDoc.CubePuntoTopo
        Dim TyPlayer As Types.Layer
        VecchiotipolineaAutoCAD = -2
        VecchiocoloreBordo = -2
        ' Points are drawn only when their layer is visible and their name is not empty.
        For icc = 1 To NumElem
            myTypDesc = vertici.PointByIndex(icc)
            TyPlayer = layers.LayerByIndex(myTypDesc.Layer)
            If TyPlayer.visibile And myTypDesc.Nome <> "" Then
                ' The text colour, or the layer colour for -1, sets the brush, and the symbol
                ' colour sets the pen; the brush is then set again from the layer colour.
                If myTypDesc.ColoreTxt = -1 Then
                    coloreBordo = TyPlayer.colore
                Else
                    coloreBordo = myTypDesc.ColoreTxt
                End If
                If VecchiocoloreBordo <> coloreBordo Then
                    'cambio il colore di penna e brush
                    MyBrush.Color = GlobalColorTable.ColorTable(coloreBordo)
                Else
                    VecchiocoloreBordo = coloreBordo
                End If
                If myTypDesc.ColoreSimb = -1 Then
                    nuovotipolineaAutoCAD = TyPlayer.colore
                Else
                    nuovotipolineaAutoCAD = myTypDesc.ColoreSimb
                End If
                If VecchiotipolineaAutoCAD <> nuovotipolineaAutoCAD Then
                    'cambio il colore di penna e brush
                    MyPen.Color = GlobalColorTable.ColorTable(nuovotipolineaAutoCAD)
                Else
                    VecchiotipolineaAutoCAD = nuovotipolineaAutoCAD
                End If
                coloreBordo = TyPlayer.colore
                If VecchiocoloreBordo <> coloreBordo Then
                    MyBrush.Color = GlobalColorTable.ColorTable(coloreBordo)
                Else
                    VecchiocoloreBordo = coloreBordo
                End If

                PuntiF(0).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, myTypDesc.Pos.x - OrigineVista3DX, myTypDesc.Pos.y - OrigineVista3DY, myTypDesc.Pos.z - OrigineVista3DZ))
                PuntiF(0).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, myTypDesc.Pos.x - OrigineVista3DX, myTypDesc.Pos.y - OrigineVista3DY, myTypDesc.Pos.z - OrigineVista3DZ))
                'disegno cerchietto
                BufferGraphic.FillRectangle(Drawing.Brushes.Red, PuntiF(0).X - 3, PuntiF(0).Y - 3, 6, 6)
            End If
        Next
        ' Contours are drawn after the points, segment by segment, each with its own style.
        NumElem = contorni.GetCount

        For icc = 1 To NumElem

            Dim TypCont As CubeDoc.Contorno = contorni.ContornoByIndex(icc)
            ' A contour needs a visible layer, a positive type and a vertex array.
            If layers.LayerByIndex(TypCont.layer).visibile And TypCont.Tipo > 0 And Not IsNothing(TypCont.vertex) Then
                ' Each segment from vertex ic2 to ic2+1 is styled by ColTl(ic2). Codes 1 to 3 are
                ' solid, 4 to 6 are dashed 8 on and 8 off, and 7 to 9 are dotted 3 on and 8 off,
                ' each trio cycling through table colour 7, red and lime. Code 10 is solid blue,
                ' 11 is solid magenta, and anything else is solid table colour 7. Dash lengths are
                ' multiples of the pen width.
                For ic2 = 1 To TypCont.NumV - 1
                    Select Case TypCont.ColTl(ic2)
                        Case 1
                            MyPen.Color = GlobalColorTable.ColorTable(7)
                            MyPen.DashStyle = Drawing2D.DashStyle.Solid
                        Case 2
                            MyPen.Color = Color.Red
                            MyPen.DashStyle = Drawing2D.DashStyle.Solid
                        Case 3
                            MyPen.Color = Color.Lime
                            MyPen.DashStyle = Drawing2D.DashStyle.Solid
                        Case 4
                            MyPen.Color = GlobalColorTable.ColorTable(7)
                            MyPen.DashStyle = Drawing2D.DashStyle.Custom
                            MyPen.DashPattern = {8, 8}
                        Case 5
                            MyPen.Color = Color.Red
                            MyPen.DashStyle = Drawing2D.DashStyle.Custom
                            MyPen.DashPattern = {8, 8}
                        Case 6
                            MyPen.Color = Color.Lime
                            MyPen.DashStyle = Drawing2D.DashStyle.Custom
                            MyPen.DashPattern = {8, 8}
                        Case 7
                            MyPen.Color = GlobalColorTable.ColorTable(7)
                            MyPen.DashStyle = Drawing2D.DashStyle.Custom
                            MyPen.DashPattern = {3, 8}
                        Case 8
                            MyPen.Color = Color.Red
                            MyPen.DashStyle = Drawing2D.DashStyle.Custom
                            MyPen.DashPattern = {3, 8}
                        Case 9
                            MyPen.Color = Color.Lime
                            MyPen.DashStyle = Drawing2D.DashStyle.Custom
                            MyPen.DashPattern = {3, 8}
                        Case 10
                            MyPen.Color = Color.Blue
                            MyPen.DashStyle = Drawing2D.DashStyle.Solid
                        Case 11 ' porosità media
                            MyPen.Color = Color.Magenta
                            MyPen.DashStyle = Drawing2D.DashStyle.Solid
                        Case Else
                            MyPen.Color = GlobalColorTable.ColorTable(7)
                            MyPen.DashStyle = Drawing2D.DashStyle.Solid
                    End Select
                    xrsc = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2).x - OrigineVista3DX, TypCont.vertex(ic2).y - OrigineVista3DY, TypCont.vertex(ic2).z - OrigineVista3DZ))
                    yrsc = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2).x - OrigineVista3DX, TypCont.vertex(ic2).y - OrigineVista3DY, TypCont.vertex(ic2).z - OrigineVista3DZ))
                    xrsc1 = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2 + 1).x - OrigineVista3DX, TypCont.vertex(ic2 + 1).y - OrigineVista3DY, TypCont.vertex(ic2 + 1).z - OrigineVista3DZ))
                    yrsc1 = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2 + 1).x - OrigineVista3DX, TypCont.vertex(ic2 + 1).y - OrigineVista3DY, TypCont.vertex(ic2 + 1).z - OrigineVista3DZ))
                    BufferGraphic.DrawLine(MyPen, xrsc, yrsc, xrsc1, yrsc1)
                    'quadratino
                    BufferGraphic.DrawRectangle(MyPen, RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2).x - OrigineVista3DX, TypCont.vertex(ic2).y - OrigineVista3DY, TypCont.vertex(ic2).z - OrigineVista3DZ)) - 3, RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2).x - OrigineVista3DX, TypCont.vertex(ic2).y - OrigineVista3DY, TypCont.vertex(ic2).z - OrigineVista3DZ)) - 3, 6, 6)
                Next
                ' Types 3 to 6 add a half-transparent fill (alpha 128) over the whole contour,
                ' orange, white, gray and cyan respectively, drawn after the outline so it tints
                ' it.
                If TypCont.Tipo = 3 Then
                    ReDim PuntiF(TypCont.NumV - 1)
                    For ic2 = 1 To TypCont.NumV
                        PuntiF(ic2 - 1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2).x - OrigineVista3DX, TypCont.vertex(ic2).y - OrigineVista3DY, TypCont.vertex(ic2).z - OrigineVista3DZ))
                        PuntiF(ic2 - 1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2).x - OrigineVista3DX, TypCont.vertex(ic2).y - OrigineVista3DY, TypCont.vertex(ic2).z - OrigineVista3DZ))
                    Next
                    MyBrushZ.Color = Color.FromArgb(128, Color.Orange)
                    BufferGraphic.FillPolygon(MyBrushZ, PuntiF)
                End If
                If TypCont.Tipo = 4 Then
                    ReDim PuntiF(TypCont.NumV - 1)
                    For ic2 = 1 To TypCont.NumV
                        PuntiF(ic2 - 1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2).x - OrigineVista3DX, TypCont.vertex(ic2).y - OrigineVista3DY, TypCont.vertex(ic2).z - OrigineVista3DZ))
                        PuntiF(ic2 - 1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2).x - OrigineVista3DX, TypCont.vertex(ic2).y - OrigineVista3DY, TypCont.vertex(ic2).z - OrigineVista3DZ))
                    Next
                    MyBrushZ.Color = Color.FromArgb(128, Color.White)
                    BufferGraphic.FillPolygon(MyBrushZ, PuntiF)
                End If
                If TypCont.Tipo = 5 Then
                    ReDim PuntiF(TypCont.NumV - 1)
                    For ic2 = 1 To TypCont.NumV
                        PuntiF(ic2 - 1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2).x - OrigineVista3DX, TypCont.vertex(ic2).y - OrigineVista3DY, TypCont.vertex(ic2).z - OrigineVista3DZ))
                        PuntiF(ic2 - 1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2).x - OrigineVista3DX, TypCont.vertex(ic2).y - OrigineVista3DY, TypCont.vertex(ic2).z - OrigineVista3DZ))
                    Next
                    MyBrushZ.Color = Color.FromArgb(128, Color.Gray)
                    BufferGraphic.FillPolygon(MyBrushZ, PuntiF)
                End If
                If TypCont.Tipo = 6 Then
                    ReDim PuntiF(TypCont.NumV - 1)
                    For ic2 = 1 To TypCont.NumV
                        PuntiF(ic2 - 1).X = RealToScreenX(From3Dto2DX(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2).x - OrigineVista3DX, TypCont.vertex(ic2).y - OrigineVista3DY, TypCont.vertex(ic2).z - OrigineVista3DZ))
                        PuntiF(ic2 - 1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, mySin, mySinBeta, myCos, myCosBeta, TypCont.vertex(ic2).x - OrigineVista3DX, TypCont.vertex(ic2).y - OrigineVista3DY, TypCont.vertex(ic2).z - OrigineVista3DZ))
                    Next
                    MyBrushZ.Color = Color.FromArgb(128, Color.Cyan)
                    BufferGraphic.FillPolygon(MyBrushZ, PuntiF)
                End If
            End If
        Next
        ' A translucent blue rectangle (alpha 192) is mapped straight to the screen with
        ' RealToScreenX/RealToScreenY and FattScreenVP, without the 3D projection, with its corner
        ' at MinRiqX and MaxRiqY. Example: a 10 by 5 region at FattScreenVP 4 covers 40 by 20
        ' pixels.
        MyBrush.Color = Color.FromArgb(192, 64, 64, 255)
        BufferGraphic.FillRectangle(MyBrush, RealToScreenX(MinRiqX), RealToScreenY(MaxRiqY), Convert.ToSingle((MaxRiqX - MinRiqX) * FattScreenVP), Convert.ToSingle((MaxRiqY - MinRiqY) * FattScreenVP))
        'disegnarettangolo da disegnare quando seleziono


        MyPen.Dispose() : MyBrush.Dispose() : mygrafica.Dispose() : MyBrushZ.Dispose()
        ' Pen, brushes and path are disposed on the line above, and the colour map object is
        ' dropped here.
        MyTabCol = Nothing

        ' The buffer bitmap is copied to the control at its origin through a temporary Graphics
        ' that the Using block disposes; with no bitmap the control keeps its last image.
        If BufferBitmapVP IsNot Nothing Then
            Using viewGraphics As Graphics = PicView.CreateGraphics
                viewGraphics.DrawImage(BufferBitmapVP, 0, 0)
            End Using
        End If


    End Sub
End Class
