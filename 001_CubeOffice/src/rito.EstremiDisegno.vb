' Computes the bounding rectangle of everything visible in the active drawing and stores it in the
' form's limit fields. With Dove = 1 it works in plan coordinates and fills MinX/MaxX/MinY/MaxY;
' with Dove = 3 it works in the projected 3D view and fills MinX3D/MaxX3D/MinY3D/MaxY3D.
' TrovaMaxMin reads plan entities, topographic points and raster images from the active document,
' and also reads the form-level arrays of point clouds, DEM grids and map polygons. It widens four
' running extremes over every item whose layer is visible. Each pass starts from far-off sentinel
' values, so a sentinel still in place at the end means nothing visible contributed, and a fixed
' fallback window is used instead. The 3D pass reads the view angles, viewing distance and view
' origin fields as they stand, so these must already describe the current view when it runs.
Imports System.Drawing.Imaging
Imports CubeDoc
Imports System.Drawing.Drawing2D
Imports System.Data.SQLite
Imports ICSharpCode.SharpZipLib.Zip


Partial Public Class rito
    Inherits RibbonForm


    ''' <summary>
    ''' Dove selects the pass: 1 recomputes the plan limits and 3 recomputes the 3D-view limits. Any
    ''' other value passes the early-exit test and then changes nothing. Only the selected set of
    ''' fields is written; the other set keeps whatever values it had before.
    ''' </summary>
    Friend Sub TrovaMaxMin(ByVal Dove As Short)
        '######################################################
        '#             Identificazione "all-cad"              #
        '#-----------------------------------------------------
        Dim CubeActiveDoc As CubeDoc.CubeDocument
        Dim Layers As CubeDoc.CubeLayers
        Dim PuntiTopo As CubeDoc.CubePuntiTopo
        Dim Contorni As CubeDoc.CubeContorni
        Dim RasterImages As CubeDoc.CubeEntRaster
        Dim DisegniPianta As CubeDoc.CubeEntDisPianta

        ' The collections are fetched once from the active document and reused by whichever pass
        ' runs. Their items are read by index from 1 up to GetCount.
        CubeActiveDoc = var_global.getActiveDocument()

        Layers = CubeActiveDoc.GetLayers()
        PuntiTopo = CubeActiveDoc.GetPuntiTopo()
        ' Contours are fetched only for the early-exit test; neither pass reads their geometry, so
        ' they never widen the limits.
        Contorni = CubeActiveDoc.GetContorni()
        RasterImages = CubeActiveDoc.GetEntRaster()
        DisegniPianta = CubeActiveDoc.GetEntDisPianta()


        ' The method returns without touching any limit when the document holds no plan entities,
        ' rasters, topographic points or contours, and the cloud, DEM and section arrays have
        ' upper bound 0. Slot 0 of those arrays is never read as an item, since items start at
        ' index 1. In that case the previous view window stays in force. The And operator
        ' evaluates every term, so all of these collections and arrays must exist before the call.
        If DisegniPianta.GetCount = 0 And RasterImages.GetCount = 0 And PuntiTopo.GetCount = 0 And Contorni.GetCount = 0 And Nuvole.GetUpperBound(0) = 0 And ThpDEM.GetUpperBound(0) = 0 And EntProgSez.GetUpperBound(0) = 0 Then Exit Sub

        '############################################################################
        '#                     Calcolo LIMITI del DISEGNO                           #
        '#--------------------------------------------------------------------------#
        If Dove = 1 Then
            ' The sentinels ±9.0E+40 lie far beyond any realistic coordinate, so the first visible
            ' item always replaces them. The checks at the end of this pass look for these exact
            ' values to detect that nothing was found.
            MinX = 9.0E+40
            MinY = 9.0E+40
            MaxX = -9.0E+40
            MaxY = -9.0E+40
            ' The first group of loops walks the plan entities. Each entity's type code decides
            ' which of its vertices are real points and how its extent is read.
            For i As Integer = 1 To (DisegniPianta.GetCount())
                Dim ent As CubeDoc.Types.Disegno = DisegniPianta.EntDisPiantaByIndex(i)

                ' Only entities on a visible layer widen the limits, so hiding a layer shrinks the
                ' computed window on the next call. Here visibility is read from the layer object
                ' returned by LayerByIndex.
                If Layers.LayerByIndex(ent.Layer).visibile Then
                    ' Type codes not listed in any case, such as 2 or any code above 15, fall
                    ' through to Case Else and contribute nothing to the box.
                    Select Case ent.Tipo
                        ' For these types every vertex from 1 to ent.Num is taken as a plan point,
                        ' and its x and y are tested against all four extremes. An entity with Num
                        ' = 0 adds nothing.
                        Case 1, 5, 6, 7, 8, 9, 11, 13, 14, 15
                            For jj As Integer = 1 To ent.Num
                                If ent.Vertex(jj).x < MinX Then MinX = ent.Vertex(jj).x
                                If ent.Vertex(jj).x > MaxX Then MaxX = ent.Vertex(jj).x
                                If ent.Vertex(jj).y < MinY Then MinY = ent.Vertex(jj).y
                                If ent.Vertex(jj).y > MaxY Then MaxY = ent.Vertex(jj).y
                            Next
                        ' Vertex(1) is a centre and Vertex(2).x is a distance applied on both
                        ' axes, so the entity is bounded by a square of half-side Vertex(2).x. For
                        ' example, centre (10, 20) with Vertex(2).x = 5 gives x from 5 to 15 and y
                        ' from 15 to 25. Vertex(2).y and Vertex(2).z are not read for this type.
                        Case 3
                            If ent.Vertex(1).x - ent.Vertex(2).x < MinX Then MinX = ent.Vertex(1).x - ent.Vertex(2).x
                            If ent.Vertex(1).x + ent.Vertex(2).x > MaxX Then MaxX = ent.Vertex(1).x + ent.Vertex(2).x
                            If ent.Vertex(1).y - ent.Vertex(2).x < MinY Then MinY = ent.Vertex(1).y - ent.Vertex(2).x
                            If ent.Vertex(1).y + ent.Vertex(2).x > MaxY Then MaxY = ent.Vertex(1).y + ent.Vertex(2).x
                        ' Two points at distance Vertex(2).x from the centre Vertex(1) are added:
                        ' one at angle Vertex(2).y and one at Vertex(2).y + Vertex(2).z. The
                        ' angles are used directly in radians, with π/2 added, Math.Sin giving the
                        ' x offset and Math.Cos the y offset. For example, centre (10, 20),
                        ' distance 5 and start angle 0 give sin(π/2) = 1 and cos(π/2) = 0, so the
                        ' point (15, 20). The centre itself does not widen the limits.
                        Case 4
                            If ent.Vertex(1).x + ent.Vertex(2).x * Math.Sin(ent.Vertex(2).y + Math.PI / 2) < MinX Then MinX = ent.Vertex(1).x + ent.Vertex(2).x * Math.Sin(ent.Vertex(2).y + Math.PI / 2)
                            If ent.Vertex(1).x + ent.Vertex(2).x * Math.Sin(ent.Vertex(2).y + Math.PI / 2) > MaxX Then MaxX = ent.Vertex(1).x + ent.Vertex(2).x * Math.Sin(ent.Vertex(2).y + Math.PI / 2)
                            If ent.Vertex(1).y + ent.Vertex(2).x * Math.Cos(ent.Vertex(2).y + Math.PI / 2) < MinY Then MinY = ent.Vertex(1).y + ent.Vertex(2).x * Math.Cos(ent.Vertex(2).y + Math.PI / 2)
                            If ent.Vertex(1).y + ent.Vertex(2).x * Math.Cos(ent.Vertex(2).y + Math.PI / 2) > MaxY Then MaxY = ent.Vertex(1).y + ent.Vertex(2).x * Math.Cos(ent.Vertex(2).y + Math.PI / 2)

                            ' The end point uses the start angle plus Vertex(2).z. In the example
                            ' above with Vertex(2).z = π/2, sin(π) = 0 and cos(π) = -1, which
                            ' gives the point (10, 15).
                            If ent.Vertex(1).x + ent.Vertex(2).x * Math.Sin(ent.Vertex(2).y + ent.Vertex(2).z + Math.PI / 2) < MinX Then MinX = ent.Vertex(1).x + ent.Vertex(2).x * Math.Sin(ent.Vertex(2).y + ent.Vertex(2).z + Math.PI / 2)
                            If ent.Vertex(1).x + ent.Vertex(2).x * Math.Sin(ent.Vertex(2).y + ent.Vertex(2).z + Math.PI / 2) > MaxX Then MaxX = ent.Vertex(1).x + ent.Vertex(2).x * Math.Sin(ent.Vertex(2).y + ent.Vertex(2).z + Math.PI / 2)
                            If ent.Vertex(1).y + ent.Vertex(2).x * Math.Cos(ent.Vertex(2).y + ent.Vertex(2).z + Math.PI / 2) < MinY Then MinY = ent.Vertex(1).y + ent.Vertex(2).x * Math.Cos(ent.Vertex(2).y + ent.Vertex(2).z + Math.PI / 2)
                            If ent.Vertex(1).y + ent.Vertex(2).x * Math.Cos(ent.Vertex(2).y + ent.Vertex(2).z + Math.PI / 2) > MaxY Then MaxY = ent.Vertex(1).y + ent.Vertex(2).x * Math.Cos(ent.Vertex(2).y + ent.Vertex(2).z + Math.PI / 2)
                        ' Type 10 contributes only its first vertex, whatever else its vertex
                        ' array holds.
                        Case 10
                            If ent.Vertex(1).x < MinX Then MinX = ent.Vertex(1).x
                            If ent.Vertex(1).x > MaxX Then MaxX = ent.Vertex(1).x
                            If ent.Vertex(1).y < MinY Then MinY = ent.Vertex(1).y
                            If ent.Vertex(1).y > MaxY Then MaxY = ent.Vertex(1).y
                        ' Type 12 always contributes exactly nine vertices, 1 to 9, regardless of
                        ' ent.Num, so its vertex array must hold at least nine entries.
                        Case 12
                            For jj As Integer = 1 To 9
                                If ent.Vertex(jj).x < MinX Then MinX = ent.Vertex(jj).x
                                If ent.Vertex(jj).x > MaxX Then MaxX = ent.Vertex(jj).x
                                If ent.Vertex(jj).y < MinY Then MinY = ent.Vertex(jj).y
                                If ent.Vertex(jj).y > MaxY Then MaxY = ent.Vertex(jj).y
                            Next
                        Case Else
                    End Select
                End If
            Next

            ' Topographic points count only when their layer is visible and their name is not
            ' empty. Unnamed points never move the limits, even on a visible layer.
            For i As Integer = 1 To (PuntiTopo.GetCount())
                Dim ptp As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(i)

                If Layers.IsLayerVisible(ptp.Layer) And Not (ptp.Nome = "") Then
                    If ptp.Pos.x < MinX Then MinX = ptp.Pos.x
                    If ptp.Pos.x > MaxX Then MaxX = ptp.Pos.x
                    If ptp.Pos.y < MinY Then MinY = ptp.Pos.y
                    If ptp.Pos.y > MaxY Then MaxY = ptp.Pos.y
                End If
            Next

            ' For a raster, the layer must be above 0 before visibility is even checked, and
            ' rasters on layer 0 or below are skipped. Bmp is read for every raster that passes,
            ' so its bitmap must be loaded.
            For i As Integer = 1 To RasterImages.GetCount
                Dim rstr As CubeDoc.Types.RasterImage = RasterImages.EntRasterByIndex(i)

                If rstr.Layer > 0 Then
                    If Layers.IsLayerVisible(rstr.Layer) Then
                        ' The image spans from Origine to Origine plus pixel size times scale on
                        ' each axis. Both ends are tested against both extremes, so the range
                        ' comes out right even with a negative scale. For example, Origine.x =
                        ' 100, Bmp.Width = 200 and FattScalaX = 0.5 give x from 100 to 200; with
                        ' FattScalaX = -0.5 it gives 0 to 100.
                        If rstr.Origine.x < MinX Then MinX = rstr.Origine.x
                        If rstr.Origine.x > MaxX Then MaxX = rstr.Origine.x
                        If rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX < MinX Then MinX = rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX
                        If rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX > MaxX Then MaxX = rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX
                        If rstr.Origine.y < MinY Then MinY = rstr.Origine.y
                        If rstr.Origine.y > MaxY Then MaxY = rstr.Origine.y
                        If rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY < MinY Then MinY = rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY
                        If rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY > MaxY Then MaxY = rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY
                    End If
                End If
            Next

            '#################################################################################################################
            '#         controllo che il Limite di Stampa non oltrepassi le coordinate minime/massime del disegno             #
            '#---------------------------------------------------------------------------------------------------------------#
            If ParamOnOff = True Then
                If ParamMinX < MinX Then MinX = ParamMinX
                If ParamMaxX > MaxX Then MaxX = ParamMaxX
                If ParamMinY < MinY Then MinY = ParamMinY
                If ParamMaxY > MaxY Then MaxY = ParamMaxY
            End If

            ' Clouds are read from index 1 to the array's upper bound. A cloud counts only if it
            ' is loaded (Caricata) and on a visible layer, and then every one of its points 1 to
            ' NumP is tested.
            For i As Integer = 1 To (Nuvole.GetUpperBound(0))
                If Layers.IsLayerVisible(Nuvole(i).Layer) And Nuvole(i).Caricata = True Then
                    For j As Integer = 1 To (Nuvole(i).NumP)

                        If Nuvole(i).Pos(j).x < MinX Then MinX = Nuvole(i).Pos(j).x
                        If Nuvole(i).Pos(j).x > MaxX Then MaxX = Nuvole(i).Pos(j).x
                        If Nuvole(i).Pos(j).y < MinY Then MinY = Nuvole(i).Pos(j).y
                        If Nuvole(i).Pos(j).y > MaxY Then MaxY = Nuvole(i).Pos(j).y
                    Next
                End If
            Next

            ' A DEM grid counts only when it is loaded and on a visible layer. Its origin is
            ' tested only against the minima, and its far corner only against the maxima. The far
            ' corner is Origine plus NColonne times magliaX and NRighe times magliaY, so the box
            ' matches the grid when the mesh steps are positive. For example, origin (0, 0) with
            ' 100 columns of 2 and 50 rows of 4 gives x from 0 to 200 and y from 0 to 200.
            For i As Integer = 1 To (ThpDEM.GetUpperBound(0))
                If Layers.IsLayerVisible(ThpDEM(i).Layer) And ThpDEM(i).Caricato = True Then
                    If ThpDEM(i).Origine.x < MinX Then MinX = ThpDEM(i).Origine.x
                    If ThpDEM(i).Origine.y < MinY Then MinY = ThpDEM(i).Origine.y
                    If ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX > MaxX Then MaxX = ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX
                    If ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY > MaxY Then MaxY = ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY
                End If
            Next

            ' All map polygons share the single layer LayerMappa, so one visibility test covers
            ' the whole array. Each polygon then contributes its vertices 1 to NumV.
            If MappaDTM.GetUpperBound(0) > 0 And Layers.IsLayerVisible(LayerMappa) Then
                For i As Integer = 1 To (MappaDTM.GetUpperBound(0))
                    For j As Integer = 1 To (MappaDTM(i).NumV)

                        If MappaDTM(i).Vertex(j).x < MinX Then MinX = MappaDTM(i).Vertex(j).x
                        If MappaDTM(i).Vertex(j).x > MaxX Then MaxX = MappaDTM(i).Vertex(j).x
                        If MappaDTM(i).Vertex(j).y < MinY Then MinY = MappaDTM(i).Vertex(j).y
                        If MappaDTM(i).Vertex(j).y > MaxY Then MaxY = MappaDTM(i).Vertex(j).y
                    Next
                Next
            End If

            ' A sentinel still in place means no visible item set that bound. Replacing it with
            ' ±10 gives a 20 × 20 window around the origin instead of one about 1.8E+41 wide.
            If MinX = 9.0E+40 Then MinX = -10 'Controllo se il disegno è completamente fuori della vista 2D
            If MinY = 9.0E+40 Then MinY = -10
            If MaxX = -9.0E+40 Then MaxX = 10
            If MaxY = -9.0E+40 Then MaxY = 10

            ' A single point, or items lined up on one coordinate, leave zero width or height.
            ' Each degenerate axis is widened by 5 on either side; for example, a lone point at
            ' (3, 7) gives x from -2 to 8 and y from 2 to 12.
            If MinX = MaxX Then
                MinX -= 5
                MaxX += 5
            End If
            If MinY = MaxY Then
                MinY -= 5
                MaxY += 5
            End If


            ' ############################################################################
            '#                     Calcolo LIMITI del DISEGNO 3D                         #
            '#--------------------------------------------------------------------------#
        ElseIf Dove = 3 Then
            ' The 3D pass uses the same sentinel scheme, applied to its own four fields, which are
            ' measured in projected view coordinates rather than plan coordinates.
            MinX3D = 9.0E+40
            MinY3D = 9.0E+40
            MaxX3D = -9.0E+40
            MaxY3D = -9.0E+40

            ' AngOriz and AngVert are converted with π/200, so they are read in gons, 400 to the
            ' full turn. For example, AngOriz = 100 gives π/2, with sine 1 and cosine 0. The four
            ' trig values are computed once here and passed to every projection call below.
            Dim senzioa As Double = Math.Sin(AngOriz * Math.PI / 200)
            Dim cosenzioa As Double = Math.Cos(AngOriz * Math.PI / 200)
            Dim senziob As Double = Math.Sin(AngVert * Math.PI / 200)
            Dim cosenziob As Double = Math.Cos(AngVert * Math.PI / 200)
            ' Every 3D point is first shifted by OrigineVista3D, then mapped through From3Dto2DX
            ' and From3Dto2DY with the viewing distance and the precomputed trig values. Each test
            ' calls the projection twice, once to compare and once to store, so the two argument
            ' lists must stay identical.
            For i As Integer = 1 To (DisegniPianta.GetCount())
                Dim ent As CubeDoc.Types.Disegno = DisegniPianta.EntDisPiantaByIndex(i)

                ' In the 3D pass, entity visibility goes through IsLayerVisible on the entity's
                ' layer.
                If Layers.IsLayerVisible(ent.Layer) Then
                    Select Case ent.Tipo
                        ' These types again contribute every vertex from 1 to ent.Num, now with
                        ' its z taken into the projection.
                        Case 1, 5, 6, 7, 8, 9, 11, 13, 14, 15
                            For jj As Integer = 1 To ent.Num
                                If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z)
                                If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z)
                                If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z)
                                If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z)
                            Next
                        ' For types 3 and 4 only the centre vertex is projected. The distance and
                        ' angles held in Vertex(2) play no part in the 3D limits.
                        Case 3, 4
                            If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z)
                            If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z)
                            If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z)
                            If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z)
                        ' Type 12 again contributes its first nine vertices regardless of ent.Num.
                        Case 12
                            For jj As Integer = 1 To 9
                                If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z)
                                If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z)
                                If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z)
                                If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ent.Vertex(jj).x - OrigineVista3D.x, ent.Vertex(jj).y - OrigineVista3D.y, ent.Vertex(jj).z - OrigineVista3D.z)
                            Next
                        Case Else
                    End Select
                End If
            Next

            ' The same rule as the plan pass applies here: only named points on visible layers
            ' count, projected with their own elevation Pos.z.
            For i As Integer = 1 To (PuntiTopo.GetCount())
                Dim ptp As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(i)

                If Layers.IsLayerVisible(ptp.Layer) And Not (ptp.Nome = "") Then
                    If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ptp.Pos.x - OrigineVista3D.x, ptp.Pos.y - OrigineVista3D.y, ptp.Pos.z - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ptp.Pos.x - OrigineVista3D.x, ptp.Pos.y - OrigineVista3D.y, ptp.Pos.z - OrigineVista3D.z)
                    If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ptp.Pos.x - OrigineVista3D.x, ptp.Pos.y - OrigineVista3D.y, ptp.Pos.z - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ptp.Pos.x - OrigineVista3D.x, ptp.Pos.y - OrigineVista3D.y, ptp.Pos.z - OrigineVista3D.z)
                    If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ptp.Pos.x - OrigineVista3D.x, ptp.Pos.y - OrigineVista3D.y, ptp.Pos.z - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ptp.Pos.x - OrigineVista3D.x, ptp.Pos.y - OrigineVista3D.y, ptp.Pos.z - OrigineVista3D.z)
                    If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ptp.Pos.x - OrigineVista3D.x, ptp.Pos.y - OrigineVista3D.y, ptp.Pos.z - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ptp.Pos.x - OrigineVista3D.x, ptp.Pos.y - OrigineVista3D.y, ptp.Pos.z - OrigineVista3D.z)
                End If
            Next

            ' Loaded clouds on visible layers contribute every point, each projected with its own
            ' z.
            For i As Integer = 1 To (Nuvole.GetUpperBound(0))
                If Layers.IsLayerVisible(Nuvole(i).Layer) And Nuvole(i).Caricata = True Then
                    For j As Integer = 1 To (Nuvole(i).NumP)

                        If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, Nuvole(i).Pos(j).x - OrigineVista3D.x, Nuvole(i).Pos(j).y - OrigineVista3D.y, Nuvole(i).Pos(j).z - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, Nuvole(i).Pos(j).x - OrigineVista3D.x, Nuvole(i).Pos(j).y - OrigineVista3D.y, Nuvole(i).Pos(j).z - OrigineVista3D.z)
                        If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, Nuvole(i).Pos(j).x - OrigineVista3D.x, Nuvole(i).Pos(j).y - OrigineVista3D.y, Nuvole(i).Pos(j).z - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, Nuvole(i).Pos(j).x - OrigineVista3D.x, Nuvole(i).Pos(j).y - OrigineVista3D.y, Nuvole(i).Pos(j).z - OrigineVista3D.z)
                        If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, Nuvole(i).Pos(j).x - OrigineVista3D.x, Nuvole(i).Pos(j).y - OrigineVista3D.y, Nuvole(i).Pos(j).z - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, Nuvole(i).Pos(j).x - OrigineVista3D.x, Nuvole(i).Pos(j).y - OrigineVista3D.y, Nuvole(i).Pos(j).z - OrigineVista3D.z)
                        If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, Nuvole(i).Pos(j).x - OrigineVista3D.x, Nuvole(i).Pos(j).y - OrigineVista3D.y, Nuvole(i).Pos(j).z - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, Nuvole(i).Pos(j).x - OrigineVista3D.x, Nuvole(i).Pos(j).y - OrigineVista3D.y, Nuvole(i).Pos(j).z - OrigineVista3D.z)
                    Next
                End If
            Next

            ' A DEM is projected through its four corner nodes only, each placed at its own grid
            ' elevation from quotaM(column, row). The first corner is the origin with quotaM(1,
            ' 1); interior elevations are not read. quotaM must therefore be dimensioned at least
            ' to (NColonne, NRighe).
            For i As Integer = 1 To (ThpDEM.GetUpperBound(0))
                If Layers.IsLayerVisible(ThpDEM(i).Layer) And ThpDEM(i).Caricato = True Then
                    If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(1, 1) - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(1, 1) - OrigineVista3D.z)
                    If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(1, 1) - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(1, 1) - OrigineVista3D.z)
                    If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(1, 1) - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(1, 1) - OrigineVista3D.z)
                    If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(1, 1) - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(1, 1) - OrigineVista3D.z)

                    ' The second corner lies at the far x edge and origin y, at elevation
                    ' quotaM(NColonne, 1).
                    If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, 1) - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, 1) - OrigineVista3D.z)
                    If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, 1) - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, 1) - OrigineVista3D.z)
                    If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, 1) - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, 1) - OrigineVista3D.z)
                    If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, 1) - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, 1) - OrigineVista3D.z)

                    ' The third corner is the far corner in both axes, at elevation
                    ' quotaM(NColonne, NRighe).
                    If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, ThpDEM(i).NRighe) - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, ThpDEM(i).NRighe) - OrigineVista3D.z)
                    If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, ThpDEM(i).NRighe) - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, ThpDEM(i).NRighe) - OrigineVista3D.z)
                    If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, ThpDEM(i).NRighe) - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, ThpDEM(i).NRighe) - OrigineVista3D.z)
                    If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, ThpDEM(i).NRighe) - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(ThpDEM(i).NColonne, ThpDEM(i).NRighe) - OrigineVista3D.z)

                    ' The fourth corner lies at origin x and far y, at elevation quotaM(1,
                    ' NRighe).
                    If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(1, ThpDEM(i).NRighe) - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(1, ThpDEM(i).NRighe) - OrigineVista3D.z)
                    If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(1, ThpDEM(i).NRighe) - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(1, ThpDEM(i).NRighe) - OrigineVista3D.z)
                    If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(1, ThpDEM(i).NRighe) - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(1, ThpDEM(i).NRighe) - OrigineVista3D.z)
                    If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(1, ThpDEM(i).NRighe) - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, ThpDEM(i).Origine.x - OrigineVista3D.x, ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY - OrigineVista3D.y, ThpDEM(i).quotaM(1, ThpDEM(i).NRighe) - OrigineVista3D.z)


                End If
            Next

            ' Map polygons pass the same single-layer test as in plan, and each vertex is
            ' projected with its own z.
            If MappaDTM.GetUpperBound(0) > 0 And Layers.IsLayerVisible(LayerMappa) Then
                For i As Integer = 1 To (MappaDTM.GetUpperBound(0))
                    For j As Integer = 1 To (MappaDTM(i).NumV)

                        If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, MappaDTM(i).Vertex(j).x - OrigineVista3D.x, MappaDTM(i).Vertex(j).y - OrigineVista3D.y, MappaDTM(i).Vertex(j).z - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, MappaDTM(i).Vertex(j).x - OrigineVista3D.x, MappaDTM(i).Vertex(j).y - OrigineVista3D.y, MappaDTM(i).Vertex(j).z - OrigineVista3D.z)
                        If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, MappaDTM(i).Vertex(j).x - OrigineVista3D.x, MappaDTM(i).Vertex(j).y - OrigineVista3D.y, MappaDTM(i).Vertex(j).z - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, MappaDTM(i).Vertex(j).x - OrigineVista3D.x, MappaDTM(i).Vertex(j).y - OrigineVista3D.y, MappaDTM(i).Vertex(j).z - OrigineVista3D.z)
                        If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, MappaDTM(i).Vertex(j).x - OrigineVista3D.x, MappaDTM(i).Vertex(j).y - OrigineVista3D.y, MappaDTM(i).Vertex(j).z - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, MappaDTM(i).Vertex(j).x - OrigineVista3D.x, MappaDTM(i).Vertex(j).y - OrigineVista3D.y, MappaDTM(i).Vertex(j).z - OrigineVista3D.z)
                        If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, MappaDTM(i).Vertex(j).x - OrigineVista3D.x, MappaDTM(i).Vertex(j).y - OrigineVista3D.y, MappaDTM(i).Vertex(j).z - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, MappaDTM(i).Vertex(j).x - OrigineVista3D.x, MappaDTM(i).Vertex(j).y - OrigineVista3D.y, MappaDTM(i).Vertex(j).z - OrigineVista3D.z)
                    Next
                Next
            End If

            ' Rasters carry no elevation, so each is treated as a flat rectangle at z = 0. Its
            ' four corners are projected in the order: origin, far x, far corner, far y. As in
            ' plan, rasters on layer 0 or below are skipped.
            For i As Integer = 1 To (RasterImages.GetCount)
                Dim rstr As CubeDoc.Types.RasterImage = RasterImages.EntRasterByIndex(i)

                If rstr.Layer > 0 Then
                    If Layers.IsLayerVisible(rstr.Layer) Then

                        ' The first raster corner is the origin. A z of 0 minus OrigineVista3D.z
                        ' places the image at elevation 0 relative to the view origin.
                        If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z)
                        If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z)
                        If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z)
                        If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z)

                        ' The second corner is offset in x by Bmp.Width times FattScalaX.
                        If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z)
                        If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z)
                        If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z)
                        If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y - OrigineVista3D.y, 0 - OrigineVista3D.z)

                        ' The third corner is offset on both axes by the scaled bitmap size.
                        If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z)
                        If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z)
                        If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z)
                        If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x + rstr.Bmp.Width * rstr.FattScalaX - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z)

                        ' The fourth corner is offset in y only. The assignment in the MinY3D test
                        ' passes -OrigineVista3D.z, which is the same value as the 0 -
                        ' OrigineVista3D.z used in its comparison.
                        If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z) < MinX3D Then MinX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z)
                        If From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z) > MaxX3D Then MaxX3D = From3Dto2DX(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z)
                        If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z) < MinY3D Then MinY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, -OrigineVista3D.z)
                        If From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z) > MaxY3D Then MaxY3D = From3Dto2DY(DistPtoVis, senzioa, senziob, cosenzioa, cosenziob, rstr.Origine.x - OrigineVista3D.x, rstr.Origine.y + rstr.Bmp.Height * rstr.FattScalaY - OrigineVista3D.y, 0 - OrigineVista3D.z)

                    End If
                End If
            Next


            ' The fallback mirrors the plan pass: any 3D bound no visible item reached is set to
            ' ±10 in projected units.
            If MinX3D = 9.0E+40 Then MinX3D = -10 'Controllo se il disegno 3D è completamente fuori della vista attiva
            If MinY3D = 9.0E+40 Then MinY3D = -10
            If MaxX3D = -9.0E+40 Then MaxX3D = 10
            If MaxY3D = -9.0E+40 Then MaxY3D = 10
            ' A zero-width or zero-height projected box, for example from one visible point, is
            ' widened by 5 on each side. The print limit fields are not merged into the 3D box.
            If MinX3D = MaxX3D Then
                MinX3D -= 5
                MaxX3D += 5
            End If
            If MinY3D = MaxY3D Then
                MinY3D -= 5
                MaxY3D += 5
            End If
        End If

    End Sub
End Class
