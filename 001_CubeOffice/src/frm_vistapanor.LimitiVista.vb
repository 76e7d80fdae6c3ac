' Computes the current drawing's bounding box and stores it in MinXVP, MinYVP, MaxXVP and MaxYVP,
' which live outside this method, for one of three views picked by the Dove argument. Dove 1 takes
' plain X/Y extents from visible plan entities, topographic points, rasters, point clouds, DEM
' grids, the DTM map and an optional parameter box. Dove 2 takes a section profile from the
' distance/elevation arrays and the active section's entities. Dove 3 passes 3D coordinates
' through From3Dto2DX/From3Dto2DY using the view origin and angles, so the box is in projected
' screen units. Every branch starts from sentinels, widens them point by point, then replaces
' untouched sentinels and gives zero-width axes a width.
Imports CubeDoc.Types
Imports CubeDoc

Partial Public Class frm_vistapanor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any Dove value other than 1, 2 or 3 changes nothing, so the previous box stays in force. The
    ''' early exit below also leaves the old box untouched, because the sentinel reset happens only
    ''' inside each branch.
    ''' </summary>
    Private Sub TrovaMaxMinVP(ByVal Dove As Short)
        ' The collections are read once from the active document. Each loop then indexes them from
        ' 1 to GetCount, so they are 1-based here.
        Dim td As CubeDocument = getActiveDocument()
        Dim lu As CubeLayers = td.GetLayers
        Dim cpt As CubePuntiTopo = td.GetPuntiTopo
        Dim contorni As CubeContorni = td.GetContorni
        Dim telista As CubeEntRaster = td.GetEntRaster
        Dim tedis As CubeEntDisPianta = td.GetEntDisPianta()

        ' Returns only when every listed source is empty. For the module-level arrays an upper
        ' bound of 0 means only the unused slot 0 exists, since every loop below starts at 1. The
        ' contour collection is never read again; it only takes part in this check. Because VB And
        ' does not short-circuit, every count is evaluated.
        If tedis.GetCount = 0 And telista.GetCount = 0 And cpt.GetCount = 0 And contorni.GetCount = 0 And Nuvole.GetUpperBound(0) = 0 And ThpDEM.GetUpperBound(0) = 0 And EntProgSez.GetUpperBound(0) = 0 Then Exit Sub
        Dim terast As RasterImage
        Dim conto2 As Integer
        Dim disp As Disegno
        Dim telid As Integer
        Dim conto As Integer
        Dim j As Integer

        Dim PuntoT3 As CubeDoc.CubePuntoTopo
        ' Plan view: coordinates are used as stored, with no projection.
        If Dove = 1 Then
            ' The sentinels are far beyond any real coordinate, so the first point compared
            ' replaces both min and max on each axis. After all sources are scanned, a value still
            ' equal to its sentinel means nothing contributed to that axis.
            MinXVP = 9.0E+40
            MinYVP = 9.0E+40
            MaxXVP = -9.0E+40
            MaxYVP = -9.0E+40

            ' Only entities on a visible layer count. The Tipo value picks how the vertices map to
            ' an extent, and Tipo values not listed in the Select, such as 2, add nothing.
            Dim NumTelid As Integer = tedis.GetCount
            For telid = 1 To NumTelid
                disp = tedis.EntDisPiantaByIndex(telid)
                If lu.LayerByIndex(disp.Layer).visibile Then
                    Select Case disp.Tipo
                        ' For these types every vertex from 1 to disp.Num is a real point, so the
                        ' box is the plain min/max over them.
                        Case 1, 5, 6, 7, 8, 9, 11, 13, 14, 15
                            For j = 1 To disp.Num
                                If disp.Vertex(j).x < MinXVP Then MinXVP = disp.Vertex(j).x
                                If disp.Vertex(j).x > MaxXVP Then MaxXVP = disp.Vertex(j).x
                                If disp.Vertex(j).y < MinYVP Then MinYVP = disp.Vertex(j).y
                                If disp.Vertex(j).y > MaxYVP Then MaxYVP = disp.Vertex(j).y
                            Next
                        ' Vertex(1) is the centre and Vertex(2).x is used as a half-size on both
                        ' axes, giving a square. Example: centre (10,20) with Vertex(2).x = 3
                        ' gives x 7..13 and y 17..23.
                        Case 3
                            If disp.Vertex(1).x - disp.Vertex(2).x < MinXVP Then MinXVP = disp.Vertex(1).x - disp.Vertex(2).x
                            If disp.Vertex(1).x + disp.Vertex(2).x > MaxXVP Then MaxXVP = disp.Vertex(1).x + disp.Vertex(2).x
                            If disp.Vertex(1).y - disp.Vertex(2).x < MinYVP Then MinYVP = disp.Vertex(1).y - disp.Vertex(2).x
                            If disp.Vertex(1).y + disp.Vertex(2).x > MaxYVP Then MaxYVP = disp.Vertex(1).y + disp.Vertex(2).x
                        ' Two points are placed at distance Vertex(2).x from Vertex(1). This first
                        ' pair uses angle Vertex(2).y + π/2, with Sin feeding X and Cos feeding Y.
                        ' Example: centre (10,20), distance 5, angle 0 gives the point (15,20).
                        Case 4
                            If disp.Vertex(1).x + disp.Vertex(2).x * Math.Sin(disp.Vertex(2).y + Math.PI / 2) < MinXVP Then MinXVP = disp.Vertex(1).x + disp.Vertex(2).x * Math.Sin(disp.Vertex(2).y + Math.PI / 2)
                            If disp.Vertex(1).x + disp.Vertex(2).x * Math.Sin(disp.Vertex(2).y + Math.PI / 2) > MaxXVP Then MaxXVP = disp.Vertex(1).x + disp.Vertex(2).x * Math.Sin(disp.Vertex(2).y + Math.PI / 2)
                            If disp.Vertex(1).y + disp.Vertex(2).x * Math.Cos(disp.Vertex(2).y + Math.PI / 2) < MinYVP Then MinYVP = disp.Vertex(1).y + disp.Vertex(2).x * Math.Cos(disp.Vertex(2).y + Math.PI / 2)
                            If disp.Vertex(1).y + disp.Vertex(2).x * Math.Cos(disp.Vertex(2).y + Math.PI / 2) > MaxYVP Then MaxYVP = disp.Vertex(1).y + disp.Vertex(2).x * Math.Cos(disp.Vertex(2).y + Math.PI / 2)

                            ' The second point uses angle Vertex(2).y + Vertex(2).z + π/2.
                            ' Continuing the example with Vertex(2).z = π/2, the angle is π, so
                            ' the point is (10,15). Only these two points enter the box; nothing
                            ' between them is sampled.
                            If disp.Vertex(1).x + disp.Vertex(2).x * Math.Sin(disp.Vertex(2).y + disp.Vertex(2).z + Math.PI / 2) < MinXVP Then MinXVP = disp.Vertex(1).x + disp.Vertex(2).x * Math.Sin(disp.Vertex(2).y + disp.Vertex(2).z + Math.PI / 2)
                            If disp.Vertex(1).x + disp.Vertex(2).x * Math.Sin(disp.Vertex(2).y + disp.Vertex(2).z + Math.PI / 2) > MaxXVP Then MaxXVP = disp.Vertex(1).x + disp.Vertex(2).x * Math.Sin(disp.Vertex(2).y + disp.Vertex(2).z + Math.PI / 2)
                            If disp.Vertex(1).y + disp.Vertex(2).x * Math.Cos(disp.Vertex(2).y + disp.Vertex(2).z + Math.PI / 2) < MinYVP Then MinYVP = disp.Vertex(1).y + disp.Vertex(2).x * Math.Cos(disp.Vertex(2).y + disp.Vertex(2).z + Math.PI / 2)
                            If disp.Vertex(1).y + disp.Vertex(2).x * Math.Cos(disp.Vertex(2).y + disp.Vertex(2).z + Math.PI / 2) > MaxYVP Then MaxYVP = disp.Vertex(1).y + disp.Vertex(2).x * Math.Cos(disp.Vertex(2).y + disp.Vertex(2).z + Math.PI / 2)
                        ' Only the first vertex is used as the anchor for this type, so its size
                        ' does not enlarge the box.
                        Case 10
                            If disp.Vertex(1).x < MinXVP Then MinXVP = disp.Vertex(1).x
                            If disp.Vertex(1).x > MaxXVP Then MaxXVP = disp.Vertex(1).x
                            If disp.Vertex(1).y < MinYVP Then MinYVP = disp.Vertex(1).y
                            If disp.Vertex(1).y > MaxYVP Then MaxYVP = disp.Vertex(1).y
                        ' This type always has exactly nine vertices, whatever disp.Num says.
                        Case 12
                            For j = 1 To 9
                                If disp.Vertex(j).x < MinXVP Then MinXVP = disp.Vertex(j).x
                                If disp.Vertex(j).x > MaxXVP Then MaxXVP = disp.Vertex(j).x
                                If disp.Vertex(j).y < MinYVP Then MinYVP = disp.Vertex(j).y
                                If disp.Vertex(j).y > MaxYVP Then MaxYVP = disp.Vertex(j).y
                            Next
                    End Select
                End If
            Next

            ' Topographic points count only when their layer is visible and they have a non-empty
            ' name. Unnamed points are skipped even if visible.
            Dim NumPuntiT As Integer = cpt.GetCount
            For conto = 1 To NumPuntiT
                PuntoT3 = cpt.PointByIndex(conto)
                ' Layer lookup happens for every point before the name test, because VB And
                ' evaluates both sides. A point whose Layer index LayerByIndex cannot resolve
                ' would fail here even if it has no name.
                If lu.LayerByIndex(PuntoT3.Layer).visibile And PuntoT3.Nome <> "" Then
                    If PuntoT3.Pos.x < MinXVP Then MinXVP = PuntoT3.Pos.x
                    If PuntoT3.Pos.x > MaxXVP Then MaxXVP = PuntoT3.Pos.x
                    If PuntoT3.Pos.y < MinYVP Then MinYVP = PuntoT3.Pos.y
                    If PuntoT3.Pos.y > MaxYVP Then MaxYVP = PuntoT3.Pos.y
                End If
            Next

            ' Each raster is bounded by its origin and by the far corner, origin plus pixel size
            ' times scale.
            Dim NumTelista As Integer = telista.GetCount
            For conto = 1 To NumTelista
                terast = telista.EntRasterByIndex(conto)
                ' Rasters with Layer 0 or below are skipped before any layer lookup, so they never
                ' affect the box and never reach LayerByIndex.
                If terast.Layer > 0 Then
                    If lu.LayerByIndex(terast.Layer).visibile Then
                        If terast.Origine.x < MinXVP Then MinXVP = terast.Origine.x
                        If terast.Origine.x > MaxXVP Then MaxXVP = terast.Origine.x
                        ' Both the origin and the far edge are tested against both min and max, so
                        ' a negative scale still gives the right span. Example: origin x 100,
                        ' width 200 px, scale 0.5 gives 100..200; scale −0.5 gives 0..100.
                        If terast.Origine.x + (terast.Bmp.Width * terast.FattScalaX) < MinXVP Then MinXVP = terast.Origine.x + (terast.Bmp.Width * terast.FattScalaX)
                        If terast.Origine.x + (terast.Bmp.Width * terast.FattScalaX) > MaxXVP Then MaxXVP = terast.Origine.x + (terast.Bmp.Width * terast.FattScalaX)

                        If terast.Origine.y < MinYVP Then MinYVP = terast.Origine.y
                        If terast.Origine.y > MaxYVP Then MaxYVP = terast.Origine.y
                        If terast.Origine.y + terast.Bmp.Height * terast.FattScalaY < MinYVP Then MinYVP = terast.Origine.y + terast.Bmp.Height * terast.FattScalaY
                        If terast.Origine.y + terast.Bmp.Height * terast.FattScalaY > MaxYVP Then MaxYVP = terast.Origine.y + terast.Bmp.Height * terast.FattScalaY
                    End If
                End If
            Next

            ' When the parameter box is switched on it can only widen the extent. A parameter
            ' range smaller than the content is ignored.
            If ParamOnOff Then
                If ParamMinX < MinXVP Then MinXVP = ParamMinX
                If ParamMaxX > MaxXVP Then MaxXVP = ParamMaxX
                If ParamMinY < MinYVP Then MinYVP = ParamMinY
                If ParamMaxY > MaxYVP Then MaxYVP = ParamMaxY
            End If

            ' Only loaded clouds on visible layers count.
            For conto = 1 To Nuvole.GetUpperBound(0)
                If lu.LayerByIndex(Nuvole(conto).Layer).visibile And Nuvole(conto).Caricata Then
                    ' Step 2 samples positions 1, 3, 5 and so on, so only half the points are
                    ' checked. An extreme that lies only on an even index is not in the box.
                    For conto2 = 1 To Nuvole(conto).NumP Step 2
                        If Nuvole(conto).Pos(conto2).x < MinXVP Then MinXVP = Nuvole(conto).Pos(conto2).x
                        If Nuvole(conto).Pos(conto2).x > MaxXVP Then MaxXVP = Nuvole(conto).Pos(conto2).x
                        If Nuvole(conto).Pos(conto2).y < MinYVP Then MinYVP = Nuvole(conto).Pos(conto2).y
                        If Nuvole(conto).Pos(conto2).y > MaxYVP Then MaxYVP = Nuvole(conto).Pos(conto2).y
                    Next
                End If
            Next

            ' Only loaded DEM grids on visible layers count.
            For conto = 1 To ThpDEM.GetUpperBound(0)
                If lu.LayerByIndex(ThpDEM(conto).Layer).visibile And ThpDEM(conto).Caricato Then
                    If ThpDEM(conto).Origine.x < MinXVP Then MinXVP = ThpDEM(conto).Origine.x
                    If ThpDEM(conto).Origine.y < MinYVP Then MinYVP = ThpDEM(conto).Origine.y
                    ' The minimum comes only from Origine and the maximum only from Origine plus
                    ' cells times spacing, so the grid counts as running in +X and +Y from its
                    ' origin. Example: origin x 0, 50 columns of 2 gives a max x of 100.
                    If ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) > MaxXVP Then MaxXVP = ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX)
                    If ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) > MaxYVP Then MaxYVP = ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY)
                End If
            Next

            ' The whole DTM map shares one layer, LayerMappa, so that layer's visibility switches
            ' all of its polygons on or off at once. The upper bound test skips the map when only
            ' slot 0 exists.
            If MappaDTM.GetUpperBound(0) > 0 And lu.LayerByIndex(LayerMappa).visibile Then
                For conto = 1 To MappaDTM.GetUpperBound(0)
                    For j = 1 To MappaDTM(conto).NumV
                        If MappaDTM(conto).Vertex(j).x < MinXVP Then MinXVP = MappaDTM(conto).Vertex(j).x
                        If MappaDTM(conto).Vertex(j).x > MaxXVP Then MaxXVP = MappaDTM(conto).Vertex(j).x
                        If MappaDTM(conto).Vertex(j).y < MinYVP Then MinYVP = MappaDTM(conto).Vertex(j).y
                        If MappaDTM(conto).Vertex(j).y > MaxYVP Then MaxYVP = MappaDTM(conto).Vertex(j).y
                    Next
                Next
            End If

            ' An axis whose sentinel was never replaced had no contributing point, so it gets the
            ' default range −10..10, a 20-unit window.
            If MinXVP = 9.0E+40 Then MinXVP = -10
            If MinYVP = 9.0E+40 Then MinYVP = -10
            If MaxXVP = -9.0E+40 Then MaxXVP = 10
            If MaxYVP = -9.0E+40 Then MaxYVP = 10

            ' A zero-width axis, for example from one topographic point at x = 3, is widened by 5
            ' on each side to −2..8. This gives the view a span greater than zero.
            If MinXVP = MaxXVP Then
                MinXVP = MinXVP - 5
                MaxXVP = MaxXVP + 5
            End If
            If MinYVP = MaxYVP Then
                MinYVP = MinYVP - 5
                MaxYVP = MaxYVP + 5
            End If

        ElseIf Dove = 2 Then
            ' Section profile: X is the progressive distance and Y is the elevation, reset from
            ' the same sentinels.
            MinXVP = 9.0E+40
            MinYVP = 9.0E+40
            MaxXVP = -9.0E+40
            MaxYVP = -9.0E+40
            ' DistProgSez and QtSez are read with the same index, so QtSez must have at least as
            ' many entries as DistProgSez. These samples are used whatever the layer visibility.
            For conto = 1 To DistProgSez.GetUpperBound(0)
                If DistProgSez(conto) < MinXVP Then MinXVP = DistProgSez(conto)
                If DistProgSez(conto) > MaxXVP Then MaxXVP = DistProgSez(conto)
                ' Each elevation is paired with its distance at the same index, but the two axes
                ' are still reduced on their own.
                If QtSez(conto) < MinYVP Then MinYVP = QtSez(conto)
                If QtSez(conto) > MaxYVP Then MaxYVP = QtSez(conto)
            Next
            ' Profile entities add their 2D vertices only when on a visible layer, belonging to
            ' the active section (idSezAttiva) and having TipoProg above 0.
            For conto = 1 To EntProgSez.GetUpperBound(0)
                ' All three conditions are evaluated because And does not short-circuit, so the
                ' layer lookup runs even for entities of other sections.
                If lu.LayerByIndex(EntProgSez(conto).Layer).visibile And EntProgSez(conto).idSez = idSezAttiva And EntProgSez(conto).TipoProg > 0 Then
                    For conto2 = 1 To EntProgSez(conto).Num
                        If EntProgSez(conto).Vertex2D(conto2).x < MinXVP Then MinXVP = EntProgSez(conto).Vertex2D(conto2).x
                        If EntProgSez(conto).Vertex2D(conto2).x > MaxXVP Then MaxXVP = EntProgSez(conto).Vertex2D(conto2).x
                        If EntProgSez(conto).Vertex2D(conto2).y < MinYVP Then MinYVP = EntProgSez(conto).Vertex2D(conto2).y
                        If EntProgSez(conto).Vertex2D(conto2).y > MaxYVP Then MaxYVP = EntProgSez(conto).Vertex2D(conto2).y
                    Next
                End If
            Next

            ' Same fallback as the plan view: an empty axis becomes −10..10.
            If MinXVP = 9.0E+40 Then MinXVP = -10
            If MinYVP = 9.0E+40 Then MinYVP = -10
            If MaxXVP = -9.0E+40 Then MaxXVP = 10
            If MaxYVP = -9.0E+40 Then MaxYVP = 10

            ' A flat profile, for example all elevations equal at 50, is widened to 45..55 on that
            ' axis.
            If MinXVP = MaxXVP Then
                MinXVP = MinXVP - 5
                MaxXVP = MaxXVP + 5
            End If
            If MinYVP = MaxYVP Then
                MinYVP = MinYVP - 5
                MaxYVP = MaxYVP + 5
            End If

        ElseIf Dove = 3 Then
            ' Projected view: the box is built from projected 2D coordinates, not from world
            ' coordinates. The parameter box and the profile arrays play no part here.
            MinXVP = 9.0E+40
            MinYVP = 9.0E+40
            MaxXVP = -9.0E+40
            MaxYVP = -9.0E+40


            ' AngOriz and AngVert are multiplied by π/200, which treats them as gon (200 gon = π
            ' radians). Example: 100 gon gives π/2, so Sa = 1 and Ca ≈ 0. The values are stored as
            ' Single.
            Dim Sa As Single = Math.Sin(AngOriz * Math.PI / 200)
            Dim Ca As Single = Math.Cos(AngOriz * Math.PI / 200)
            Dim Sv As Single = Math.Sin(AngVert * Math.PI / 200)
            Dim Cv As Single = Math.Cos(AngVert * Math.PI / 200)

            ' Each vertex is first shifted by the view origin (OrigineVista3DX/Y/Z). It is then
            ' passed with DistPtoVis and the sines and cosines to From3Dto2DX for the horizontal
            ' value and From3Dto2DY for the vertical one. Every comparison calls the projection
            ' again.
            Dim NumTelid As Integer = tedis.GetCount
            For telid = 1 To NumTelid
                disp = tedis.EntDisPiantaByIndex(telid)
                If lu.LayerByIndex(disp.Layer).visibile Then
                    Select Case disp.Tipo
                        Case 1, 5, 6, 7, 8, 9, 11, 13, 14, 15
                            For j = 1 To disp.Num
                                ' The argument order is DistPtoVis, Sa, Sv, Ca, Cv, dx, dy, dz.
                                ' Any change to the projection functions' parameters must be made
                                ' in every call below.
                                If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ)
                                If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ)

                                If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ)
                                If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ)
                            Next
                        ' For these two types only the centre Vertex(1) is projected. Their size
                        ' and endpoints, used in the plan view, do not widen the projected box.
                        Case 3, 4
                            If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(1).x - OrigineVista3DX, disp.Vertex(1).y - OrigineVista3DY, disp.Vertex(1).z - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(1).x - OrigineVista3DX, disp.Vertex(1).y - OrigineVista3DY, disp.Vertex(1).z - OrigineVista3DZ)
                            If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(1).x - OrigineVista3DX, disp.Vertex(1).y - OrigineVista3DY, disp.Vertex(1).z - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(1).x - OrigineVista3DX, disp.Vertex(1).y - OrigineVista3DY, disp.Vertex(1).z - OrigineVista3DZ)

                            If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(1).x - OrigineVista3DX, disp.Vertex(1).y - OrigineVista3DY, disp.Vertex(1).z - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(1).x - OrigineVista3DX, disp.Vertex(1).y - OrigineVista3DY, disp.Vertex(1).z - OrigineVista3DZ)
                            If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(1).x - OrigineVista3DX, disp.Vertex(1).y - OrigineVista3DY, disp.Vertex(1).z - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(1).x - OrigineVista3DX, disp.Vertex(1).y - OrigineVista3DY, disp.Vertex(1).z - OrigineVista3DZ)

                        Case 12
                            ' As in the plan view, this type always projects exactly nine
                            ' vertices.
                            For j = 1 To 9
                                If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ)
                                If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ)

                                If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ)
                                If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, disp.Vertex(j).x - OrigineVista3DX, disp.Vertex(j).y - OrigineVista3DY, disp.Vertex(j).z - OrigineVista3DZ)
                            Next
                    End Select
                End If
            Next

            ' Topographic points again need a visible layer and a non-empty name; their full 3D
            ' position, including Pos.z, is projected.
            Dim NumPuntiT As Integer = cpt.GetCount
            For conto = 1 To NumPuntiT
                PuntoT3 = cpt.PointByIndex(conto)
                If lu.LayerByIndex(PuntoT3.Layer).visibile And PuntoT3.Nome <> "" Then
                    If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, PuntoT3.Pos.x - OrigineVista3DX, PuntoT3.Pos.y - OrigineVista3DY, PuntoT3.Pos.z - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, PuntoT3.Pos.x - OrigineVista3DX, PuntoT3.Pos.y - OrigineVista3DY, PuntoT3.Pos.z - OrigineVista3DZ)
                    If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, PuntoT3.Pos.x - OrigineVista3DX, PuntoT3.Pos.y - OrigineVista3DY, PuntoT3.Pos.z - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, PuntoT3.Pos.x - OrigineVista3DX, PuntoT3.Pos.y - OrigineVista3DY, PuntoT3.Pos.z - OrigineVista3DZ)

                    If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, PuntoT3.Pos.x - OrigineVista3DX, PuntoT3.Pos.y - OrigineVista3DY, PuntoT3.Pos.z - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, PuntoT3.Pos.x - OrigineVista3DX, PuntoT3.Pos.y - OrigineVista3DY, PuntoT3.Pos.z - OrigineVista3DZ)
                    If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, PuntoT3.Pos.x - OrigineVista3DX, PuntoT3.Pos.y - OrigineVista3DY, PuntoT3.Pos.z - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, PuntoT3.Pos.x - OrigineVista3DX, PuntoT3.Pos.y - OrigineVista3DY, PuntoT3.Pos.z - OrigineVista3DZ)
                End If
            Next

            ' Clouds are again sampled at odd indexes only, with their z included in the
            ' projection.
            For conto = 1 To Nuvole.GetUpperBound(0)
                If lu.LayerByIndex(Nuvole(conto).Layer).visibile And Nuvole(conto).Caricata Then
                    For conto2 = 1 To Nuvole(conto).NumP Step 2
                        If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, Nuvole(conto).Pos(conto2).x - OrigineVista3DX, Nuvole(conto).Pos(conto2).y - OrigineVista3DY, Nuvole(conto).Pos(conto2).z - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, Nuvole(conto).Pos(conto2).x - OrigineVista3DX, Nuvole(conto).Pos(conto2).y - OrigineVista3DY, Nuvole(conto).Pos(conto2).z - OrigineVista3DZ)
                        If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, Nuvole(conto).Pos(conto2).x - OrigineVista3DX, Nuvole(conto).Pos(conto2).y - OrigineVista3DY, Nuvole(conto).Pos(conto2).z - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, Nuvole(conto).Pos(conto2).x - OrigineVista3DX, Nuvole(conto).Pos(conto2).y - OrigineVista3DY, Nuvole(conto).Pos(conto2).z - OrigineVista3DZ)

                        If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, Nuvole(conto).Pos(conto2).x - OrigineVista3DX, Nuvole(conto).Pos(conto2).y - OrigineVista3DY, Nuvole(conto).Pos(conto2).z - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, Nuvole(conto).Pos(conto2).x - OrigineVista3DX, Nuvole(conto).Pos(conto2).y - OrigineVista3DY, Nuvole(conto).Pos(conto2).z - OrigineVista3DZ)
                        If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, Nuvole(conto).Pos(conto2).x - OrigineVista3DX, Nuvole(conto).Pos(conto2).y - OrigineVista3DY, Nuvole(conto).Pos(conto2).z - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, Nuvole(conto).Pos(conto2).x - OrigineVista3DX, Nuvole(conto).Pos(conto2).y - OrigineVista3DY, Nuvole(conto).Pos(conto2).z - OrigineVista3DZ)
                    Next
                End If
            Next

            ' Each visible, loaded DEM grid adds its four corners, each with the height stored in
            ' quotaM at that corner. Interior cells are not projected, so a peak inside the grid
            ' does not widen the box.
            For conto = 1 To ThpDEM.GetUpperBound(0)
                If lu.LayerByIndex(ThpDEM(conto).Layer).visibile And ThpDEM(conto).Caricato Then
                    ' Corner at the origin, with height quotaM(1, 1). The first index of quotaM is
                    ' the column and the second is the row.
                    If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(1, 1) - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(1, 1) - OrigineVista3DZ)
                    If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(1, 1) - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(1, 1) - OrigineVista3DZ)

                    If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(1, 1) - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(1, 1) - OrigineVista3DZ)
                    If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(1, 1) - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(1, 1) - OrigineVista3DZ)


                    ' Corner at the far X end of the first row: X grows by NColonne * magliaX and
                    ' the height is quotaM(NColonne, 1).
                    If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, 1) - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, 1) - OrigineVista3DZ)
                    If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, 1) - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, 1) - OrigineVista3DZ)

                    If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, 1) - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, 1) - OrigineVista3DZ)
                    If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, 1) - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, 1) - OrigineVista3DZ)


                    ' Corner opposite the origin: both offsets are applied and the height is
                    ' quotaM(NColonne, NRighe).
                    If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, ThpDEM(conto).NRighe) - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, ThpDEM(conto).NRighe) - OrigineVista3DZ)
                    If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, ThpDEM(conto).NRighe) - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, ThpDEM(conto).NRighe) - OrigineVista3DZ)

                    If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, ThpDEM(conto).NRighe) - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, ThpDEM(conto).NRighe) - OrigineVista3DZ)
                    If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, ThpDEM(conto).NRighe) - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x + (ThpDEM(conto).NColonne * ThpDEM(conto).magliaX) - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(ThpDEM(conto).NColonne, ThpDEM(conto).NRighe) - OrigineVista3DZ)

                    ' Corner at the far Y end of the first column: the height is quotaM(1,
                    ' NRighe). Together with the three above this closes the grid's outline.
                    If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(1, ThpDEM(conto).NRighe) - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(1, ThpDEM(conto).NRighe) - OrigineVista3DZ)
                    If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(1, ThpDEM(conto).NRighe) - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(1, ThpDEM(conto).NRighe) - OrigineVista3DZ)

                    If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(1, ThpDEM(conto).NRighe) - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(1, ThpDEM(conto).NRighe) - OrigineVista3DZ)
                    If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(1, ThpDEM(conto).NRighe) - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, ThpDEM(conto).Origine.x - OrigineVista3DX, ThpDEM(conto).Origine.y + (ThpDEM(conto).NRighe * ThpDEM(conto).magliaY) - OrigineVista3DY, ThpDEM(conto).quotaM(1, ThpDEM(conto).NRighe) - OrigineVista3DZ)
                End If
            Next

            ' The DTM map is projected vertex by vertex, with z included, and again switched on or
            ' off as a whole by LayerMappa.
            If MappaDTM.GetUpperBound(0) > 0 And lu.LayerByIndex(LayerMappa).visibile Then
                For conto = 1 To MappaDTM.GetUpperBound(0)
                    For j = 1 To MappaDTM(conto).NumV
                        If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, MappaDTM(conto).Vertex(j).x - OrigineVista3DX, MappaDTM(conto).Vertex(j).y - OrigineVista3DY, MappaDTM(conto).Vertex(j).z - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, MappaDTM(conto).Vertex(j).x - OrigineVista3DX, MappaDTM(conto).Vertex(j).y - OrigineVista3DY, MappaDTM(conto).Vertex(j).z - OrigineVista3DZ)
                        If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, MappaDTM(conto).Vertex(j).x - OrigineVista3DX, MappaDTM(conto).Vertex(j).y - OrigineVista3DY, MappaDTM(conto).Vertex(j).z - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, MappaDTM(conto).Vertex(j).x - OrigineVista3DX, MappaDTM(conto).Vertex(j).y - OrigineVista3DY, MappaDTM(conto).Vertex(j).z - OrigineVista3DZ)

                        If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, MappaDTM(conto).Vertex(j).x - OrigineVista3DX, MappaDTM(conto).Vertex(j).y - OrigineVista3DY, MappaDTM(conto).Vertex(j).z - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, MappaDTM(conto).Vertex(j).x - OrigineVista3DX, MappaDTM(conto).Vertex(j).y - OrigineVista3DY, MappaDTM(conto).Vertex(j).z - OrigineVista3DZ)
                        If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, MappaDTM(conto).Vertex(j).x - OrigineVista3DX, MappaDTM(conto).Vertex(j).y - OrigineVista3DY, MappaDTM(conto).Vertex(j).z - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, MappaDTM(conto).Vertex(j).x - OrigineVista3DX, MappaDTM(conto).Vertex(j).y - OrigineVista3DY, MappaDTM(conto).Vertex(j).z - OrigineVista3DZ)

                    Next
                Next
            End If

            ' Each visible raster with Layer above 0 adds its four corners, projected at height 0
            ' since a raster carries no elevation. Raster corners therefore lie on the z = 0 plane
            ' shifted by OrigineVista3DZ.
            For conto = 1 To telista.GetCount
                Dim tela As RasterImage = telista.EntRasterByIndex(conto)
                If tela.Layer > 0 Then
                    If lu.LayerByIndex(tela.Layer).visibile Then
                        ' Corner at the raster origin.
                        If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ)
                        If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ)

                        If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ)
                        If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ)

                        ' Corner at the far X edge: Origine.x plus Bmp.Width times FattScalaX.
                        If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ)
                        If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ)

                        If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ)
                        If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y - OrigineVista3DY, 0 - OrigineVista3DZ)

                        ' Corner opposite the origin, using both the width and height offsets.
                        If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ)
                        If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ)

                        If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ)
                        If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x + (tela.Bmp.Width * tela.FattScalaX) - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ)

                        ' Corner at the far Y edge; −OrigineVista3DZ and 0 − OrigineVista3DZ are
                        ' the same value.
                        If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ) < MinXVP Then MinXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ)
                        If From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ) > MaxXVP Then MaxXVP = From3Dto2DX(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ)

                        If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ) < MinYVP Then MinYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, -OrigineVista3DZ)
                        If From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ) > MaxYVP Then MaxYVP = From3Dto2DY(DistPtoVis, Sa, Sv, Ca, Cv, tela.Origine.x - OrigineVista3DX, tela.Origine.y + (tela.Bmp.Height * tela.FattScalaY) - OrigineVista3DY, 0 - OrigineVista3DZ)
                    End If
                End If
            Next


            ' Same empty-axis fallback as the other views, applied in projected units.
            If MinXVP = 9.0E+40 Then MinXVP = -10
            If MinYVP = 9.0E+40 Then MinYVP = -10
            If MaxXVP = -9.0E+40 Then MaxXVP = 10
            If MaxYVP = -9.0E+40 Then MaxYVP = 10

            ' A degenerate projected axis, for example when only one point is visible, is widened
            ' by 5 on each side so the view has a span greater than zero.
            If MinXVP = MaxXVP Then
                MinXVP = MinXVP - 5
                MaxXVP = MaxXVP + 5
            End If
            If MinYVP = MaxYVP Then
                MinYVP = MinYVP - 5
                MaxYVP = MaxYVP + 5
            End If
        End If

    End Sub

End Class
