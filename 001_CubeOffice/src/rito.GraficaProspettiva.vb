Imports System.Drawing.SystemColors
Imports CubeDoc.Types
Imports CubeDoc
Imports System.Drawing.Drawing2D
Imports AppShared.GlobalColorTable
Imports CubeOffice.nsDisegno
Imports AppShared


Partial Public Class rito
    Inherits RibbonForm

#Region "Disegna grafica 3D"
    ''' <summary>
    ''' Repaints the whole 3D view into BufferGraphic. Fast thins DEM cells and entities by count.
    ''' NoVideo skips the final copy onto the control.
    ''' </summary>
    Private Sub DisegnaGrafica3D(ByVal BufferGraphic As Graphics, ByVal Fast As Boolean, ByVal NoVideo As Boolean)
        'Ridisegna tutti gli oggetti della grafica 3D
        If PicCAD3D.Size.Width <= 0 Or PicCAD3D.Size.Height <= 0 Then
            ' Returning here skips everything below: BufferGraphic is not cleared, nothing is
            ' copied to the control, ElemVista keeps the count from the last redraw, and the
            ' overview window is not updated.
            Exit Sub
        End If
        ' Layers, points, line types and entities are all read from this one active document.
        ' Every loop below therefore works on the same drawing for the whole redraw.
        Dim cDoc As CubeDocument = getActiveDocument()
        ' Each entity and each point is resolved through this collection. Its visibility, colour,
        ' width, line type and label switches all come from here.
        Dim Layers As CubeLayers = cDoc.GetLayers()
        ' Survey points are drawn in their own loop near the end. That puts them, their labels and
        ' their selection marks over every entity and shaded face.
        Dim PuntiTopo As CubePuntiTopo = cDoc.GetPuntiTopo()
        ' The line-type table supplies the MultiCaps flag that chooses motif drawing over a dashed
        ' pen. Its count is also handed to every MakePenBrush call.
        Dim LineTable As CubeLineTable = cDoc.GetLineTable()
        ' This entity list is walked once by the main loop. In Fast mode the loop steps by
        ' MeshFactor and does not visit every entity.
        Dim EntDisPianta As CubeEntDisPianta = cDoc.GetEntDisPianta()


        ' I, j and EpW are reused by several loops with different meanings. EpW is a vertex
        ' counter in the polyline branches, and later a colour index in the gradient fills. Any
        ' new nested loop must not reuse these names.
        Dim I As Integer, j As Integer, EpW As Integer
        ' App is resized for each entity to hold its projected points. AppT always holds the three
        ' corners of a 3D face drawn as an outline.
        Dim App() As PointF, AppT(2) As PointF
        Dim AppLay As Layer
        ' This array holds the four screen corners of one DEM cell. It is sized only when at least
        ' one DEM exists.
        Dim CaratDaDisegnare() As PointF
        ' CaradrOrig starts at zero, which is the Visual Basic default. Every test of the form
        ' CaradrOrig = 0 sends that case straight to a plain pen draw.
        Dim CaradrOrig As Short
        ' Penna1 is the working pen, restyled per entity by MakePenBrush. Penna2 begins as a plain
        ' grey pen and is turned into the selection highlight before the entities are drawn.
        Dim Penna1 As Pen, Penna2 As Pen
        Dim PennaGriglia2 As Pen
        Dim NumPti As Integer
        ' These hold the resolved style of the current entity. In the survey-point loop, Colore is
        ' reused for the text colour index and TipoLin for the symbol colour index.
        Dim Spessore As Short, Colore As Short, TipoLin As Short
        ' These remember the style last applied to Penna1 and SolidBrush. When an entity's
        ' resolved style equals them, the pen and brush are used as they are.
        Dim OldSpessore As Short, OldColore As Short, OldTipoLin As Short, OldColoreRiemp As Short
        Dim ArrPuntDefault(4) As co2d
        ' The local SolidBrush shares its name with the System.Drawing type. It is the working
        ' fill brush for DEM cells, solid polygon fills, points and label text.
        Dim SolidBrush As SolidBrush, Fontina As New Font("Arial", 10, FontStyle.Regular)
        Dim UbB As Integer
        ' PathMotivi is reset and refilled for each type-7 polyline with a positive line type.
        ' Each entity therefore draws only its own vertex pairs.
        Dim PathDisegno As New GraphicsPath, PathMotivi As New GraphicsPath
        Dim Esponente As Single, ValTesto As String
        ' FilledBrush changes role as the method goes on. It fills 3D faces at alpha 64, fills
        ' arrowheads and type-14 triangles with the opaque pen colour, and fills faces in the
        ' shading pass.
        Dim FilledBrush As New SolidBrush(Color.FromArgb(64, Color.White))
        Dim j1 As Integer
        Dim ReadyPath As Boolean, SizeT As SizeF
        ' Azim1 and Azim2 are differences along x and y. Azimut is called with them and PuntaX,
        ' and PuntaX is then read as the direction angle that places motifs and arrowheads.
        Dim Azim1 As Double, Azim2 As Double, PuntaX As Double
        Dim LngLinea As Double, LngMotivo As Double, PuntoMotivo As co2d
        ' CofScDem is the elevation range of the DEM being drawn. It is zero for a flat model, and
        ' the colour index then stays at 256.
        Dim ArrayColor() As Color, CofScDem As Single
        ' PPPunti is the viewpoint and PPPrisma the centroid of the current face, both relative to
        ' OrigineVista3D. App2 records whether any part of an entity reached the screen.
        Dim PPPunti As co3d, PPPrisma As co3d, App2 As Boolean
        ' TriList and DotValues are parallel arrays. Entry k of DotValues is the sort key of
        ' triangle k, and Array.Sort keeps the pairs together.
        Dim TriList() As Tri3D
        Dim DotValues() As Single
        'Punto di vista
        Dim LuceProd As co3d
        Dim DotMin As Double, DotMax As Double
        Dim TriNum As Integer
        Dim Dot As Double
        Dim VectA As co3d


        ' X3D and Y3D are the screen position of a segment's first point, and X32D and Y32D of its
        ' second. Points and circles reuse them with the same meaning.
        Dim X3D As Single, Y3D As Single, X32D As Single, Y32D As Single
        Dim v_x As Double, v_y As Double, v_z As Double
        ' Seno and Coseno come from AngOriz, S1 and C1 from AngVert. All four are passed,
        ' unchanged, to every From3Dto2DX and From3Dto2DY call in the method.
        Dim Seno As Double, Coseno As Double, S1 As Double, C1 As Double
        ' NumVert holds the number of line types in LineTable. It is passed through to every
        ' MakePenBrush call.
        Dim NumVert As Short
        ' MeshFactor is first the DEM cell stride and then the entity stride. Each loop that uses
        ' it sets it again just before.
        Dim MeshFactor As Short

        ' Graf3D is built with the same view globals that the projection calls in this method use.
        ' Its grid, raster, DTM map, grips, symbols and axis icon therefore line up with the
        ' entities.
        Dim Grafica3D As Graf3D
        Dim MapCol1(), MapCol2(), MapCol3(), MapCol4(), MapCol5(), MapCol6(), MapColB() As Color
        Dim ClassiColori As MappeTerr
        Dim l1 As Integer, rgba As Color
        ' indC indexes the DEM colour table. indcolori indexes a shading family, and CofSc scales
        ' face Dot values onto that family.
        Dim indC As Short, indcolori As Short, CofSc As Double

        ' MappeTerr supplies both the DEM colour table and the shading gradients, so a new
        ' instance is made on every redraw.
        ClassiColori = New MappeTerr()
        ' Built from the current view globals on every call, so angle or zoom changes take effect
        ' on the next redraw.
        Grafica3D = New Graf3D(OrigineVista3D.x, OrigineVista3D.y, OrigineVista3D.z, AngOriz, AngVert, DistPtoVis, FattScreen3D, FinX3D, FinY3D, MinX3D, MinY3D)
        ' Every array has one entry even with shading off. They are read only by the shading pass,
        ' which is guarded by the same two-button test that fills them.
        ReDim MapCol1(0), MapCol2(0), MapCol3(0), MapCol4(0), MapCol5(0), MapCol6(0), MapColB(0)
        If btnOmbre3D.Checked = True Or btnOmbreBordo3D.Checked = True Then
            ' 257 entries, indexes 0..256. Shading reads only 1..256. Otherwise each array keeps a
            ' single entry, and the shading pass never runs.
            ReDim MapCol1(256), MapCol2(256), MapCol3(256), MapCol4(256), MapCol5(256), MapCol6(256), MapColB(256)
            ' Each family goes from a dark to a bright shade of one hue: red, yellow, green, cyan,
            ' blue, magenta, and grey for MapColB. The family is chosen by the face colour index.
            ClassiColori.CreateGradateColors(MapCol1, 25, 0, 0, 250, 0, 0)
            ClassiColori.CreateGradateColors(MapCol2, 25, 25, 0, 250, 250, 0)
            ClassiColori.CreateGradateColors(MapCol3, 0, 25, 0, 0, 250, 0)
            ClassiColori.CreateGradateColors(MapCol4, 0, 25, 25, 0, 250, 250)
            ClassiColori.CreateGradateColors(MapCol5, 0, 0, 25, 0, 0, 250)
            ClassiColori.CreateGradateColors(MapCol6, 25, 0, 25, 250, 0, 250)
            ' This is the last family filled. All seven must exist before the shading pass picks
            ' one by face colour.
            ClassiColori.CreateGradateColors(MapColB, 30, 30, 30, 250, 250, 250)
        End If

        ' Clipped to the drawing area FinX3D × FinY3D.
        BufferGraphic.Clip = New Region(New Rectangle(0, 0, FinX3D, FinY3D))

        ' The buffer is wiped to the 3D control's background colour, so nothing from the previous
        ' frame survives under the new drawing.
        BufferGraphic.Clear(PicCAD3D.BackColor)

        ' The line-type count is read once per redraw. Line types added while a redraw is running
        ' are not seen until the next one.
        NumVert = LineTable.GetCount()
        ' Penna2 is set up as a plain solid grey pen here. The raster step runs before it is
        ' restyled as the selection pen.
        Penna2 = New Pen(Color.Gray)
        Penna2.Width = 1
        Penna2.DashStyle = Drawing2D.DashStyle.Solid
        PennaGriglia2 = New Pen(Color.Gray)
        PennaGriglia2.Width = 1
        PennaGriglia2.DashStyle = Drawing2D.DashStyle.Dot
        ' Both start on palette entry 6. The DEM pass recolours SolidBrush for each cell, and
        ' MakePenBrush restyles both for entities, so this colour appears only when neither has
        ' run yet.
        Penna1 = New Pen(GlobalColorTable.ColorTable(6)) : SolidBrush = New SolidBrush(GlobalColorTable.ColorTable(6))
        Penna1.Width = 1
        ' Angles are in gradians (400 per turn), so they are divided by 200 before multiplying by
        ' π. Example: AngOriz 100 becomes π/2.
        Seno = System.Math.Sin(AngOriz * Math.PI / 200)
        Coseno = System.Math.Cos(AngOriz * Math.PI / 200)
        S1 = System.Math.Sin(AngVert * Math.PI / 200)
        C1 = System.Math.Cos(AngVert * Math.PI / 200)
        ' Viewpoint position relative to OrigineVista3D, used only as the depth-sort reference for
        ' shaded faces. Example: AngOriz 0 gives x = 0 and y = -DistPtoVis, with height DistPtoVis
        ' * C1.
        PPPunti.x = DistPtoVis * Seno : PPPunti.y = -DistPtoVis * Coseno : PPPunti.z = DistPtoVis * C1
        ' With shading off the arrays stay this size and are never filled. With shading on they
        ' are resized to the entity count further down.
        ReDim TriList(0), DotValues(0)
        ' These start beyond any Dot value, so the first face sets both. If no face is collected
        ' they keep these values, and the shading loop then runs zero times.
        DotMin = -1.0E+30 : DotMax = 1.0E+30
        ' The light vector is fixed along +Y and never follows AngOriz or AngVert. Rotating the
        ' view therefore does not change the shade of any face.
        LuceProd.x = 0 : LuceProd.y = 1 : LuceProd.z = 0

        ' With the view at or above 100 gradians the grid is drawn first, under everything.
        ' Otherwise it is drawn last, near the end of the method.
        If btnGrid3D.Checked And AngVert <= 100 Then
            ' The last argument is 0 here and 1 in the later call for views above 100 gradians.
            ' The two calls are the two stacking positions of the grid.
            Grafica3D.DisegnaGriglia(MinX_V3D, MaxX_V3D, MinY_V3D, MaxY_V3D, MinZ_V3D, MaxZ_V3D, BufferGraphic, 0)
        End If

        'Disegno dei rasters
        If Ras3D_ON Then Grafica3D.DisegnaRaster3D(BufferGraphic, Fast, ZoomRasON, RasterBordo, Elevazione)

        ' From here Penna2 is the selection highlight: background colour, width 5, dashed. Drawn
        ' over a selected entity, it makes the entity appear broken into dashes.
        Penna2.Color = PicCAD3D.BackColor
        Penna2.Width = 5
        Penna2.DashStyle = DashStyle.Dash


        ' The survey-book block runs after the raster and before the DEM, so DEM cells and
        ' entities are painted over these lines.
        If schemaLibrettoOn Then
            ' The lines are rebuilt before the display flag is read, so this runs on every 3D
            ' redraw while the schema is on, even when the connections are hidden.
            CostruisceLineeLibretto()

            ' This is the same display flag the plan view reads, here accessed through
            ' var_globalGPS.
            If var_globalGPS.variabiliSchemaLibretto.visualizzaCollegamentiPolare Then
                ' One pen is created per redraw and only its colour and dash style change for each
                ' line. It is disposed right after the loop.
                Dim PennelloLineaLibretto As New Pen(Color.Black)
                If Not IsNothing(LineeLibretto) Then
                    ' Slot 0 is unused and ContalineeLibretto is one past the last valid line.
                    For l1 = 1 To ContalineeLibretto - 1

                        ' Each point is made relative to OrigineVista3D, projected with the view
                        ' sines and cosines, then scaled to screen pixels.
                        X3D = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, LineeLibretto(l1).StartL.x - OrigineVista3D.x, LineeLibretto(l1).StartL.y - OrigineVista3D.y, LineeLibretto(l1).StartL.z - OrigineVista3D.z))
                        Y3D = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, LineeLibretto(l1).StartL.x - OrigineVista3D.x, LineeLibretto(l1).StartL.y - OrigineVista3D.y, LineeLibretto(l1).StartL.z - OrigineVista3D.z))


                        ' The end point goes through the same chain as the start: subtract the
                        ' origin, project, convert to screen. X and Y are projected by separate
                        ' calls, so each endpoint is projected twice.
                        X32D = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, LineeLibretto(l1).EndL.x - OrigineVista3D.x, LineeLibretto(l1).EndL.y - OrigineVista3D.y, LineeLibretto(l1).EndL.z - OrigineVista3D.z))
                        Y32D = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, LineeLibretto(l1).EndL.x - OrigineVista3D.x, LineeLibretto(l1).EndL.y - OrigineVista3D.y, LineeLibretto(l1).EndL.z - OrigineVista3D.z))


                        ' Each line carries its own palette index, so the line kinds are told
                        ' apart by colour alone.
                        PennelloLineaLibretto.Color = ColorTable(LineeLibretto(l1).Colore)
                        PennelloLineaLibretto.DashStyle = DashStyle.Solid

                        ' These lines are not tested against the screen. The clip region set above
                        ' trims anything outside the drawing area.
                        BufferGraphic.DrawLine(PennelloLineaLibretto, X3D, Y3D, X32D, Y32D)
                    Next
                End If
                ' The pen is disposed inside the display-flag branch, the only place where it is
                ' created.
                PennelloLineaLibretto.Dispose()

            End If

        End If






        'Disegno del modello 3d

        If ThpDEM.GetUpperBound(0) > 0 Then
            ' The array holds four corners, indexes 0 to 3. It is filled for each cell and passed
            ' whole to FillPolygon.
            ReDim CaratDaDisegnare(3)
            ' DEMs are read from index 1. Slot 0 is not used, which is why the test above asks for
            ' an upper bound greater than 0.
            For I = 1 To ThpDEM.GetUpperBound(0)
                ' The table is requested with 1280 entries because the index below can reach 1279.
                ArrayColor = ClassiColori.TabellaColori(1280, ThpDEM(I).Trasp)
                ' Models on hidden layers and models not yet loaded are skipped. The colour table
                ' on the previous line is still built for them.
                If Layers.LayerByIndex(ThpDEM(I).Layer).visibile = True And ThpDEM(I).Caricato = True Then
                    If Fast = True Then
                        ' In Fast mode only one cell in every MeshFactor is drawn along each axis,
                        ' chosen from the total cell count. Example: 500 × 500 = 250000 cells
                        ' gives MeshFactor 4. Each drawn quad still spans a single cell, from j to
                        ' j + 1.
                        If ThpDEM(I).NRighe * ThpDEM(I).NColonne <= 100000 Then
                            MeshFactor = 1
                        ElseIf ThpDEM(I).NRighe * ThpDEM(I).NColonne > 100000 And ThpDEM(I).NRighe * ThpDEM(I).NColonne <= 200000 Then
                            MeshFactor = 2
                        ElseIf ThpDEM(I).NRighe * ThpDEM(I).NColonne > 200000 And ThpDEM(I).NRighe * ThpDEM(I).NColonne <= 400000 Then
                            MeshFactor = 4
                        ElseIf ThpDEM(I).NRighe * ThpDEM(I).NColonne > 400000 And ThpDEM(I).NRighe * ThpDEM(I).NColonne <= 800000 Then
                            MeshFactor = 8
                        ElseIf ThpDEM(I).NRighe * ThpDEM(I).NColonne > 800000 And ThpDEM(I).NRighe * ThpDEM(I).NColonne <= 1600000 Then
                            MeshFactor = 16
                        ElseIf ThpDEM(I).NRighe * ThpDEM(I).NColonne > 1600000 And ThpDEM(I).NRighe * ThpDEM(I).NColonne <= 3200000 Then
                            MeshFactor = 32
                        ElseIf ThpDEM(I).NRighe * ThpDEM(I).NColonne > 3200000 And ThpDEM(I).NRighe * ThpDEM(I).NColonne <= 6400000 Then
                            MeshFactor = 64
                        ElseIf ThpDEM(I).NRighe * ThpDEM(I).NColonne > 6400000 Then
                            ' Anything over 6400000 cells uses a stride of 128. There is no higher
                            ' step.
                            MeshFactor = 128
                        End If
                    Else
                        ' Without Fast, every cell is drawn.
                        MeshFactor = 1
                    End If
                    ' The range is recomputed for each DEM, so every model spreads its own heights
                    ' over the whole colour span.
                    CofScDem = ThpDEM(I).quotaMAX - ThpDEM(I).quotaMIN
                    ' quotaM is indexed (column, row) from 1. Both loops stop one short of the
                    ' count because the corners read j + 1 and j1 + 1.
                    For j = 1 To ThpDEM(I).NColonne - 1 Step MeshFactor
                        'Calcolo del quadrato del modello
                        For j1 = 1 To ThpDEM(I).NRighe - 1 Step MeshFactor
                            ' Corners go (j, j1), (j+1, j1), (j+1, j1+1), (j, j1+1), that is,
                            ' around the cell, so the filled quad never crosses itself. The node x
                            ' is Origine.x + (j - 1) * magliaX, so j = 1 lies on the origin.
                            CaratDaDisegnare(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, ThpDEM(I).Origine.x + (j - 1) * ThpDEM(I).magliaX - OrigineVista3D.x, ThpDEM(I).Origine.y + (j1 - 1) * ThpDEM(I).magliaY - OrigineVista3D.y, ThpDEM(I).quotaM(j, j1) - OrigineVista3D.z))
                            CaratDaDisegnare(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, ThpDEM(I).Origine.x + (j - 1) * ThpDEM(I).magliaX - OrigineVista3D.x, ThpDEM(I).Origine.y + (j1 - 1) * ThpDEM(I).magliaY - OrigineVista3D.y, ThpDEM(I).quotaM(j, j1) - OrigineVista3D.z))

                            ' Corner 1 is one magliaX further along x than corner 0, at the same
                            ' y. Its height comes from column j + 1.
                            CaratDaDisegnare(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, ThpDEM(I).Origine.x + j * ThpDEM(I).magliaX - OrigineVista3D.x, ThpDEM(I).Origine.y + (j1 - 1) * ThpDEM(I).magliaY - OrigineVista3D.y, ThpDEM(I).quotaM(j + 1, j1) - OrigineVista3D.z))
                            CaratDaDisegnare(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, ThpDEM(I).Origine.x + j * ThpDEM(I).magliaX - OrigineVista3D.x, ThpDEM(I).Origine.y + (j1 - 1) * ThpDEM(I).magliaY - OrigineVista3D.y, ThpDEM(I).quotaM(j + 1, j1) - OrigineVista3D.z))

                            ' Corner 2 is the diagonal opposite of corner 0. Its height comes from
                            ' quotaM(j + 1, j1 + 1).
                            CaratDaDisegnare(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, ThpDEM(I).Origine.x + j * ThpDEM(I).magliaX - OrigineVista3D.x, ThpDEM(I).Origine.y + j1 * ThpDEM(I).magliaY - OrigineVista3D.y, ThpDEM(I).quotaM(j + 1, j1 + 1) - OrigineVista3D.z))
                            CaratDaDisegnare(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, ThpDEM(I).Origine.x + j * ThpDEM(I).magliaX - OrigineVista3D.x, ThpDEM(I).Origine.y + j1 * ThpDEM(I).magliaY - OrigineVista3D.y, ThpDEM(I).quotaM(j + 1, j1 + 1) - OrigineVista3D.z))

                            ' Corner 3 closes the cell at x of column j and y of row j1 + 1.
                            CaratDaDisegnare(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, ThpDEM(I).Origine.x + (j - 1) * ThpDEM(I).magliaX - OrigineVista3D.x, ThpDEM(I).Origine.y + j1 * ThpDEM(I).magliaY - OrigineVista3D.y, ThpDEM(I).quotaM(j, j1 + 1) - OrigineVista3D.z))
                            CaratDaDisegnare(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, ThpDEM(I).Origine.x + (j - 1) * ThpDEM(I).magliaX - OrigineVista3D.x, ThpDEM(I).Origine.y + j1 * ThpDEM(I).magliaY - OrigineVista3D.y, ThpDEM(I).quotaM(j, j1 + 1) - OrigineVista3D.z))


                            ' Only the diagonal from corner 0 to corner 2 is tested for
                            ' visibility.
                            If OutOfScreen3D(CaratDaDisegnare(0).X, CaratDaDisegnare(0).Y, CaratDaDisegnare(2).X, CaratDaDisegnare(2).Y, False) = True Then
                                'possibile ottimizzazione
                            Else
                                ' The cell colour comes from the elevation of corner 0 only,
                                ' mapped onto indexes 256..1279 of ArrayColor. Example: quotaMIN
                                ' gives 256, quotaMAX gives 1023 + 256 = 1279. When quotaMAX
                                ' equals quotaMIN, CofScDem is zero and index 256 is used.
                                ' This loop has no Try around it.
                                If CofScDem <> 0 Then indC = System.Convert.ToInt16(1023 * (ThpDEM(I).quotaM(j, j1) - ThpDEM(I).quotaMIN) / CofScDem) + 256 Else indC = 256
                                ' SolidBrush keeps the last cell colour. DisegnaMappaDTM below
                                ' receives it as it is.
                                SolidBrush.Color = ArrayColor(indC)
                                ' Cells are filled with no outline, so neighbouring cells meet
                                ' without grid lines between them.
                                BufferGraphic.FillPolygon(SolidBrush, CaratDaDisegnare)

                            End If
                        Next
                    Next

                End If
            Next

        End If
        ' The DTM map is drawn after the DEM cells, so it lies over them. It needs entries beyond
        ' slot 0 and a visible LayerMappa.
        If MappaDTM.GetUpperBound(0) > 0 And Layers.IsLayerVisible(LayerMappa) = True Then
            ' The view extents passed here are the same globals used by both grid calls.
            Grafica3D.DisegnaMappaDTM(MinX_V3D, MaxX_V3D, MinY_V3D, MaxY_V3D, SolidBrush, BufferGraphic)
        End If
        ' NumPti now holds the entity count, and later the survey point count.
        NumPti = EntDisPianta.GetCount()


        ' Faces are collected only when at least one of the two shading buttons is checked. That
        ' is the same test used by the shading pass after the loop.
        If btnOmbre3D.Checked = True Or btnOmbreBordo3D.Checked = True Then
            ' Sized for the worst case of every entity being a face.
            ReDim TriList(NumPti)
            ' DotValues gets the same bounds as TriList, so the two arrays stay paired for the
            ' sort.
            ReDim DotValues(NumPti)
            ' TriNum counts collected faces from zero on each redraw.
            TriNum = 0
        End If


        If Fast = True Then
            ' ElemVista is the number of entities drawn by the last full redraw. Fast mode uses it
            ' to draw only every MeshFactor-th entity. Example: 300000 gives MeshFactor 8, so
            ' entities 1, 9, 17 and so on are drawn.
            If ElemVista <= 50000 Then
                MeshFactor = 1

            ElseIf ElemVista > 50000 And ElemVista <= 100000 Then
                MeshFactor = 2
            ElseIf ElemVista > 100000 And ElemVista <= 200000 Then
                MeshFactor = 4
            ElseIf ElemVista > 200000 And ElemVista <= 400000 Then
                MeshFactor = 8
            ElseIf ElemVista > 400000 And ElemVista <= 800000 Then
                MeshFactor = 12
            ElseIf ElemVista > 800000 And ElemVista <= 1200000 Then
                MeshFactor = 20
            ElseIf ElemVista > 1200000 And ElemVista <= 2400000 Then
                MeshFactor = 40
            ElseIf ElemVista > 2400000 Then
                ' Counts above 2400000 all use a stride of 60.
                MeshFactor = 60
            End If
        Else
            ' Without Fast, every entity is visited.
            MeshFactor = 1
        End If
        ' A full redraw recounts from zero. Each branch below adds one only for an entity it
        ' actually draws. In Fast mode the count from the last full redraw is kept.
        If Fast = False Then ElemVista = 0
        ' -2 matches no resolved style, because -1 is replaced by the layer value above. The first
        ' visible entity therefore always reaches MakePenBrush.
        OldSpessore = -2 : OldColore = -2 : OldTipoLin = -2
        OldColoreRiemp = -2
        ' With MeshFactor 1 every entity from 1 to NumPti is visited. A larger stride always
        ' starts at entity 1.
        For I = 1 To NumPti Step MeshFactor
            ' The With block fetches the entity once. The MakePenBrush calls inside still fetch it
            ' again by index I.
            With EntDisPianta.EntDisPiantaByIndex(I)
                ' The layer is read before the Tipo test, so even entities with Tipo 0 or less
                ' look up their layer.
                AppLay = Layers.LayerByIndex(.Layer)
                ' Entities with Tipo 0 or less are never drawn.
                If AppLay.visibile = True And .Tipo > 0 Then
                    ' With SpessoriVideo off, every entity compares as width 1. A value of -1
                    ' means the layer value.
                    If SpessoriVideo = True Then
                        If .Spessore = -1 Then Spessore = AppLay.spessore Else Spessore = .Spessore
                    Else
                        Spessore = 1
                    End If
                    ' Colour and line type always fall back to the layer when the value is -1.
                    ' Only width also depends on SpessoriVideo.
                    If .Colore = -1 Then Colore = AppLay.colore Else Colore = .Colore
                    If .TipoLin = -1 Then TipoLin = AppLay.tipo_linea Else TipoLin = .TipoLin
                    ' One Try per entity, so a failure skips only that entity and the loop goes
                    ' on. GDI+ reports some invalid geometry as OutOfMemoryException. That case
                    ' resets the pen and paths silently. Any other error shows a message and calls
                    ' TrovaMaxMin.
                    Try

                        ' Only the Tipo values listed below draw anything. Others, such as 2 or
                        ' 10, pass through with no drawing and are not added to ElemVista.
                        Select Case .Tipo
                            Case 1 'Linea()

                                ' A line is drawn from Vertex(1) to Vertex(2). Both ends are
                                ' projected here, before the visibility test.
                                X3D = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                Y3D = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                X32D = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z))
                                Y32D = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z))
                                ' A line counts toward ElemVista only when this test finds it on
                                ' screen.
                                If OutOfScreen3D(X3D, Y3D, X32D, Y32D, True) = True Then
                                    'possibile ottimizzazione
                                Else
                                    If Fast = False Then ElemVista = ElemVista + 1
                                    ' The pen is rebuilt only when width, colour or line type
                                    ' differ from the previous entity that reached a MakePenBrush
                                    ' call.
                                    If OldSpessore <> Spessore Or OldColore <> Colore Or OldTipoLin <> TipoLin Then
                                        ' CaradrOrig is assigned nowhere else in this method. When
                                        ' this call is skipped, it keeps the line type of the
                                        ' previous call, whose style matched.
                                        MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)

                                    End If
                                    ' Line types with MultiCaps are drawn as a repeated motif
                                    ' along the segment instead of a dashed pen.
                                    If CaradrOrig = 0 OrElse LineTable.LineTypeByIndex(CaradrOrig).MultiCaps = False Then
                                        ' A plain line is drawn when there is no line type, or
                                        ' when the line type has no MultiCaps motif.
                                        BufferGraphic.DrawLine(Penna1, X3D, Y3D, X32D, Y32D)
                                    Else
                                        ' The motif direction uses projected coordinates, not
                                        ' screen pixels. The positions step with sin on x and cos
                                        ' on y, so PuntaX is read as an angle from the y axis.
                                        Azim1 = From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z) - From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)
                                        Azim2 = From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z) - From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)
                                        ' Azimut turns the projected deltas into PuntaX. That
                                        ' angle orients both the motif steps and each motif.
                                        Azimut(Azim1, Azim2, PuntaX)
                                        ' LngLinea is shortened by one motif so the last motif
                                        ' ends at the segment end. Example: length 10 and scale 2
                                        ' put motifs at 0, 2, 4, 6 and 8. LineTypeScale must be
                                        ' positive for the For loop below to finish.
                                        LngLinea = System.Math.Sqrt(Azim1 * Azim1 + Azim2 * Azim2) - AppLay.LineTypeScale
                                        Dim tags1 As Double = AppLay.LineTypeScale
                                        ' The loop runs while LngMotivo does not exceed LngLinea.
                                        ' When the segment is shorter than one motif, LngLinea is
                                        ' negative and no motif is drawn.
                                        For LngMotivo = 0 To LngLinea Step tags1
                                            ' Each motif start lies on the segment from the
                                            ' projected Vertex(1), LngMotivo units along PuntaX.
                                            PuntoMotivo.x = From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z) + LngMotivo * System.Math.Sin(PuntaX)
                                            PuntoMotivo.y = From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z) + LngMotivo * System.Math.Cos(PuntaX)
                                            ' The motif point is passed in projected coordinates,
                                            ' not screen pixels, together with the line type, the
                                            ' layer scale and the direction.
                                            DisegnaMotivoLinea(PuntoMotivo, CaradrOrig, AppLay.LineTypeScale, PuntaX, BufferGraphic, Penna1, 3, 0)
                                        Next
                                    End If
                                    ' The highlight is drawn after the line itself, so it always
                                    ' lies on top.
                                    If .Sel = True Then

                                        BufferGraphic.DrawLine(Penna2, X3D, Y3D, X32D, Y32D)
                                        ' Grips are shown only while no command is active.
                                        If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                    End If
                                End If
                                'ritaglio della linea sulla larghezza dello schermo

                            Case 3 'Cerchio()
                                ' Circles are counted before the size test below, so a circle too
                                ' small or too large to draw still adds to ElemVista.
                                If Fast = False Then ElemVista = ElemVista + 1
                                If OldSpessore <> Spessore Or OldColore <> Colore Or OldTipoLin <> TipoLin Then
                                    MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                End If
                                ' A motif cannot follow a curve, so MultiCaps types are drawn
                                ' solid here. OldTipoLin = 0 records that the pen is now solid, so
                                ' the next entity with another line type rebuilds it.
                                If LineTable.LineTypeByIndex(CaradrOrig).MultiCaps = True Then Penna1.DashStyle = Drawing2D.DashStyle.Solid : OldTipoLin = 0
                                ' 201 points at steps of π/100 cover 0 to 2π, so the last point
                                ' repeats the first. The centre is Vertex(1) and the radius is
                                ' Vertex(2).x, in the horizontal plane at the centre's height.
                                ReDim App(200)
                                For j = 0 To 200
                                    App(j).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x + .Vertex(2).x * System.Math.Sin((Math.PI / 100) * j), .Vertex(1).y - OrigineVista3D.y + .Vertex(2).x * System.Math.Cos((Math.PI / 100) * j), .Vertex(1).z - OrigineVista3D.z))
                                    App(j).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x + .Vertex(2).x * System.Math.Sin((Math.PI / 100) * j), .Vertex(1).y - OrigineVista3D.y + .Vertex(2).x * System.Math.Cos((Math.PI / 100) * j), .Vertex(1).z - OrigineVista3D.z))
                                Next
                                ' No off-screen test for circles. Instead, circles whose screen
                                ' radius is 1 px or less, or 100000 px or more, are skipped. The
                                ' selection highlight needs more than 3 px.
                                If .Vertex(2).x * FattScreen3D > 1 And .Vertex(2).x * FattScreen3D < 100000 Then
                                    ' DrawPolygon joins the last point back to the first, closing
                                    ' the circle.
                                    BufferGraphic.DrawPolygon(Penna1, App)
                                End If
                                If .Sel = True Then
                                    'Evidenzia gli oggetti selezionati in rosso
                                    If .Vertex(2).x * FattScreen3D > 3 And .Vertex(2).x * FattScreen3D < 100000 Then
                                        ' This uses the same 201 points, redrawn with the dashed
                                        ' selection pen.
                                        BufferGraphic.DrawPolygon(Penna2, App)
                                        If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                    End If
                                End If
                            ' Arcs are counted in the same way as circles, before any size test.
                            Case 4 'Arco
                                If Fast = False Then ElemVista = ElemVista + 1
                                If OldSpessore <> Spessore Or OldColore <> Colore Or OldTipoLin <> TipoLin Then
                                    MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                End If
                                ' As with circles, a MultiCaps line type is replaced by a solid
                                ' pen, and the cache records line type 0.
                                If LineTable.LineTypeByIndex(CaradrOrig).MultiCaps = True Then Penna1.DashStyle = Drawing2D.DashStyle.Solid : OldTipoLin = 0
                                ' There are 201 points, indexes 0 to 200, giving 200 equal steps
                                ' over the sweep.
                                ReDim App(200)
                                For j = 0 To 200
                                    ' The arc starts at angle Vertex(2).y and sweeps Vertex(2).z
                                    ' radians in 200 equal steps, offset by π/2 to match the
                                    ' sin/cos axis convention. Example: a sweep of π advances
                                    ' π/200 per point.
                                    App(j).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x + .Vertex(2).x * System.Math.Sin(.Vertex(2).y + (.Vertex(2).z / 200) * j + Math.PI / 2), .Vertex(1).y - OrigineVista3D.y + .Vertex(2).x * System.Math.Cos(.Vertex(2).y + (.Vertex(2).z / 200) * j + Math.PI / 2), .Vertex(1).z - OrigineVista3D.z))
                                    App(j).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x + .Vertex(2).x * System.Math.Sin(.Vertex(2).y + (.Vertex(2).z / 200) * j + Math.PI / 2), .Vertex(1).y - OrigineVista3D.y + .Vertex(2).x * System.Math.Cos(.Vertex(2).y + (.Vertex(2).z / 200) * j + Math.PI / 2), .Vertex(1).z - OrigineVista3D.z))
                                Next
                                If .Vertex(2).x * FattScreen3D > 1 And .Vertex(2).x * FattScreen3D < 100000 Then
                                    ' DrawLines leaves the path open, so the arc is not joined
                                    ' back to its start, unlike the circle.
                                    BufferGraphic.DrawLines(Penna1, App)
                                End If
                                If .Sel = True Then
                                    'Evidenzia gli oggetti selezionati in rosso
                                    If .Vertex(2).x * FattScreen3D > 3 And .Vertex(2).x * FattScreen3D < 100000 Then
                                        ' The arc highlight follows the same open path with the
                                        ' selection pen.
                                        BufferGraphic.DrawLines(Penna2, App)
                                        If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                    End If
                                End If

                            ' A point is a single vertex, Vertex(1). It needs no motif and no
                            ' selection highlight.
                            Case 5 'Punto()
                                X3D = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                Y3D = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                ' The second corner is one pixel away, so the visibility test
                                ' covers a 1 px box around the point.
                                X32D = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)) + 1
                                Y32D = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)) + 1
                                ' A point counts toward ElemVista only when its one-pixel box is
                                ' on screen.
                                If OutOfScreen3D(X3D, Y3D, X32D, Y32D, False) = True Then
                                    'possibile ottimizzazione
                                Else
                                    If Fast = False Then ElemVista = ElemVista + 1
                                    If OldSpessore <> Spessore Or OldColore <> Colore Or OldTipoLin <> TipoLin Then
                                        MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                    End If
                                    ' Points always use a solid pen. Setting OldTipoLin to 0 makes
                                    ' the next entity with any other line type rebuild the pen.
                                    Penna1.DashStyle = Drawing2D.DashStyle.Solid : OldTipoLin = 0
                                    ' A point is drawn as a 2 × 2 px square whose top-left corner
                                    ' is at the projected position.
                                    BufferGraphic.FillRectangle(SolidBrush, X3D, Y3D, 2, 2)
                                End If
                            ' Type-7 entities are counted before any visibility test, whichever
                            ' fill or line mode they use.
                            Case 7 'Polilinea
                                If Fast = False Then ElemVista = ElemVista + 1
                                If OldSpessore <> Spessore Or OldColore <> Colore Or OldTipoLin <> TipoLin Then
                                    MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                End If
                                ' For this type the line type selects the rendering. Above 0 means
                                ' pairs of vertices after .Num drawn as separate segments. 0 means
                                ' a solid fill, -1 a radial gradient, -2 a linear gradient. For
                                ' fills, Vertex(0) carries y = fill colour, z = second colour
                                ' index, x = gradient angle.
                                If .TipoLin > 0 Then
                                    ' The vertex pairs are drawn solid, and the cache records line
                                    ' type 0 so the next entity rebuilds the pen if needed.
                                    Penna1.DashStyle = Drawing2D.DashStyle.Solid : OldTipoLin = 0
                                    ' UbB is the highest vertex index. The pairs run from just
                                    ' after the .Num outline vertices up to it.
                                    UbB = .Vertex.GetUpperBound(0)
                                    ' The shared path is emptied so that pairs from the previous
                                    ' type-7 entity are not drawn again.
                                    PathMotivi.Reset()
                                    ' Each pair (j, j+1) becomes its own closed figure, so the
                                    ' count of vertices after .Num must be even.
                                    For j = .Num + 1 To UbB Step 2
                                        ' Each pair is projected and added as one straight line.
                                        ' The next line closes it into its own figure.
                                        PathMotivi.AddLine(RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j).x - OrigineVista3D.x, .Vertex(j).y - OrigineVista3D.y, .Vertex(j).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j).x - OrigineVista3D.x, .Vertex(j).y - OrigineVista3D.y, .Vertex(j).z - OrigineVista3D.z)), RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j + 1).x - OrigineVista3D.x, .Vertex(j + 1).y - OrigineVista3D.y, .Vertex(j + 1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j + 1).x - OrigineVista3D.x, .Vertex(j + 1).y - OrigineVista3D.y, .Vertex(j + 1).z - OrigineVista3D.z)))

                                        PathMotivi.CloseFigure()
                                    Next
                                    ' All pairs are drawn in one DrawPath call with the current
                                    ' pen.
                                    BufferGraphic.DrawPath(Penna1, PathMotivi)
                                    If .Sel = True Then
                                        'Evidenzia gli oggetti selezionati in rosso
                                        BufferGraphic.DrawPath(Penna2, PathMotivi)
                                        If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                    End If
                                ' Line type 0 means a plain fill of the first .Num vertices with
                                ' SolidBrush.
                                ElseIf .TipoLin = 0 Then
                                    ' The fill brush is rebuilt only when the fill colour in
                                    ' Vertex(0).y changes.
                                    If OldColoreRiemp <> .Vertex(0).y Then
                                        ' MakePenBrush can run twice for one entity: once from the
                                        ' style test at the top of this case, and again here when
                                        ' the fill colour in Vertex(0).y changed.
                                        MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                    End If
                                    ' Convert.ToInt16 rounds, so a fractional Vertex(0).y is
                                    ' stored rounded. With 3.4, the stored 3 differs from 3.4 on
                                    ' the next entity and the brush is rebuilt again. Values
                                    ' beyond the Int16 range throw and reach the general Catch
                                    ' below.
                                    OldColoreRiemp = System.Convert.ToInt16(.Vertex(0).y)
                                    ' Vertices 1 to .Num go into App indexes 0 to .Num - 1.
                                    ReDim App(.Num - 1)
                                    For EpW = 1 To .Num
                                        App(EpW - 1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z))
                                        App(EpW - 1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z))
                                    Next
                                    ' The polygon is filled without an outline, using the brush
                                    ' prepared by MakePenBrush.
                                    BufferGraphic.FillPolygon(SolidBrush, App)

                                    If .Sel = True Then
                                        Dim MyBrush As HatchBrush
                                        ' The background alpha of 1 leaves the fill visible under
                                        ' the grey cross hatch that marks selection.
                                        MyBrush = New HatchBrush(HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))

                                        ' The hatch is painted over the fill already drawn, so the
                                        ' selected polygon keeps its colour under the grid.
                                        BufferGraphic.FillPolygon(MyBrush, App)
                                        MyBrush.Dispose()
                                        If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                    End If
                                ' Line type -1 fills with a radial gradient. It builds the same
                                ' outline as the plain fill.
                                ElseIf .TipoLin = -1 Then
                                    If OldColoreRiemp <> .Vertex(0).y Then
                                        MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                    End If
                                    ' The fill colour is cached in the same way as for the plain
                                    ' fill, with the same rounding.
                                    OldColoreRiemp = System.Convert.ToInt16(.Vertex(0).y)
                                    ' The point array is rebuilt for this entity, with one entry
                                    ' per outline vertex.
                                    ReDim App(.Num - 1)
                                    For EpW = 1 To .Num
                                        App(EpW - 1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z))
                                        App(EpW - 1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z))
                                    Next
                                    ' Any failure building or using the gradient skips this
                                    ' polygon and its selection hatch without a message.
                                    Try
                                        Dim patgrad3 As PathGradientBrush
                                        ' The gradient brush is built from the projected outline.
                                        ' Its centre colour is set just below.
                                        patgrad3 = New System.Drawing.Drawing2D.PathGradientBrush(App)
                                        ' EpW is reused as the second colour index. Values outside
                                        ' 0..255 fall back to 7.
                                        EpW = Convert.ToInt16(.Vertex(0).z)
                                        If EpW < 0 Or EpW > 255 Then EpW = 7
                                        ' A single surround colour is applied to every boundary
                                        ' point.
                                        Dim agr3() As Color = {GlobalColorTable.ColorTable(EpW)}
                                        ' The centre takes the current SolidBrush colour, and the
                                        ' boundary takes palette entry EpW. The colour blends
                                        ' between the two.
                                        patgrad3.CenterColor = SolidBrush.Color
                                        patgrad3.SurroundColors = agr3
                                        ' The same outline is filled with the gradient brush,
                                        ' which is disposed right after.
                                        BufferGraphic.FillPolygon(patgrad3, App)
                                        patgrad3.Dispose()
                                        If .Sel = True Then
                                            Dim MyBrush As HatchBrush
                                            MyBrush = New HatchBrush(HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))

                                            BufferGraphic.FillPolygon(MyBrush, App)
                                            MyBrush.Dispose()
                                            If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                        End If
                                    Catch oErr As Exception
                                    End Try
                                ' Line type -2 fills with a linear gradient between SolidBrush's
                                ' colour and palette entry EpW.
                                ElseIf .TipoLin = -2 Then
                                    If OldColoreRiemp <> .Vertex(0).y Then
                                        MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                    End If
                                    OldColoreRiemp = System.Convert.ToInt16(.Vertex(0).y)
                                    ReDim App(.Num - 1)
                                    For EpW = 1 To .Num
                                        App(EpW - 1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z))
                                        App(EpW - 1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z))
                                    Next
                                    ' This conversion sits outside the inner Try. A value beyond
                                    ' the Int16 range therefore reaches the general Catch and
                                    ' shows the error message.
                                    EpW = Convert.ToInt16(.Vertex(0).z)
                                    If EpW < 0 Or EpW > 255 Then EpW = 7
                                    ' rgba is the end colour of the gradient. It is read before
                                    ' the Try, so a bad index has already been clamped to 7.
                                    rgba = GlobalColorTable.ColorTable(EpW)
                                    Try
                                        ' The gradient spans the polygon's bounding rectangle.
                                        ' Vertex(0).x is passed as the angle, which
                                        ' LinearGradientBrush takes in degrees.
                                        Dim imb3 As LinearGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(RettangoloPoli(App), SolidBrush.Color, _
                                            rgba, System.Convert.ToSingle(.Vertex(0).x), False)

                                        ' The fill covers only the polygon, even though the
                                        ' gradient spans its whole bounding rectangle.
                                        BufferGraphic.FillPolygon(imb3, App)
                                        imb3.Dispose()
                                        If .Sel = True Then
                                            Dim MyBrush As HatchBrush
                                            MyBrush = New HatchBrush(HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))

                                            BufferGraphic.FillPolygon(MyBrush, App)
                                            MyBrush.Dispose()
                                            If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                        End If
                                    Catch oErr3 As Exception
                                    End Try

                                End If
                            ' Vertices that make an off-screen segment and fail PointOutGDI are
                            ' collapsed. Before the first visible segment the earlier point moves
                            ' onto the later one. After it, the later point moves onto the earlier
                            ' one, so the path stalls there instead of reaching that coordinate.
                            Case 6, 8 'Polilinea 2d/Poligono
                                ' Types 6 and 8 project all .Num vertices and test each segment
                                ' against the screen as they go.
                                ReDim App(.Num - 1)
                                ' ReadyPath turns True at the first segment found on screen. It
                                ' also decides which end moves when a vertex is collapsed.
                                ReadyPath = False
                                For EpW = 1 To .Num
                                    App(EpW - 1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z))
                                    App(EpW - 1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z))
                                    If EpW > 1 Then
                                        If OutOfScreen3D(App(EpW - 2).X, App(EpW - 2).Y, App(EpW - 1).X, App(EpW - 1).Y, True) = False Then
                                            ReadyPath = True
                                        Else
                                            If ReadyPath = False Then
                                                If PointOutGDI(App(EpW - 2)) = True Or PointOutGDI(App(EpW - 1)) = True Then
                                                    ' Example: A is far off screen, B is off screen and
                                                    ' C is on screen. Segment A–B fails the test, and if
                                                    ' PointOutGDI flags A or B, A is moved onto B. The
                                                    ' drawn path then starts at B.
                                                    App(EpW - 2) = App(EpW - 1)
                                                End If
                                            Else
                                                If PointOutGDI(App(EpW - 2)) = True Or PointOutGDI(App(EpW - 1)) = True Then
                                                    App(EpW - 1) = App(EpW - 2)
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                                ' Nothing is drawn or counted unless at least one segment is on
                                ' screen.
                                If ReadyPath = True Then
                                    ' The entity is counted only when at least one segment is on
                                    ' screen.
                                    If Fast = False Then ElemVista = ElemVista + 1
                                    If OldSpessore <> Spessore Or OldColore <> Colore Or OldTipoLin <> TipoLin Then
                                        MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                    End If
                                    'possibile ottimizzazione
                                    If CaradrOrig = 0 OrElse LineTable.LineTypeByIndex(CaradrOrig).MultiCaps = False Or .Tipo = 6 Then
                                        ' DrawLines draws the projected points, including any that
                                        ' were collapsed, as one connected path. Type 6 always
                                        ' comes here, so only type 8 can draw motifs.
                                        BufferGraphic.DrawLines(Penna1, App)
                                    Else

                                        ' The motifs are computed from the original vertices, not
                                        ' from the collapsed screen points. Segments off screen
                                        ' still get their motifs, and the clip region trims them.
                                        For EpW = 1 To .Num - 1
                                            Azim1 = From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW + 1).x - OrigineVista3D.x, .Vertex(EpW + 1).y - OrigineVista3D.y, .Vertex(EpW + 1).z - OrigineVista3D.z) - From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z)
                                            Azim2 = From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW + 1).x - OrigineVista3D.x, .Vertex(EpW + 1).y - OrigineVista3D.y, .Vertex(EpW + 1).z - OrigineVista3D.z) - From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z)
                                            Azimut(Azim1, Azim2, PuntaX)
                                            ' Each segment is shortened by one motif, as for
                                            ' single lines, so no motif starts past the segment's
                                            ' end.
                                            LngLinea = System.Math.Sqrt(Azim1 * Azim1 + Azim2 * Azim2) - AppLay.LineTypeScale
                                            Dim tags1 As Double = AppLay.LineTypeScale
                                            For LngMotivo = 0 To LngLinea Step tags1
                                                PuntoMotivo.x = From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z) + LngMotivo * System.Math.Sin(PuntaX)
                                                PuntoMotivo.y = From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z) + LngMotivo * System.Math.Cos(PuntaX)
                                                DisegnaMotivoLinea(PuntoMotivo, CaradrOrig, AppLay.LineTypeScale, PuntaX, BufferGraphic, Penna1, 3, 0)
                                            Next
                                        Next
                                    End If
                                    ' The highlight uses the collapsed screen points in App.
                                    If .Sel = True Then
                                        'Evidenzia gli oggetti selezionati in rosso

                                        For EpW = 1 To .Num - 1
                                            ' The highlight is drawn segment by segment so
                                            ' off-screen segments are skipped.
                                            If OutOfScreen3D(App(EpW - 1).X, App(EpW - 1).Y, App(EpW).X, App(EpW).Y, True) = False Then
                                                BufferGraphic.DrawLine(Penna2, App(EpW - 1).X, App(EpW - 1).Y, App(EpW).X, App(EpW).Y)
                                            End If
                                        Next
                                        ' Grips are added once for the whole entity, after all
                                        ' segment highlights.
                                        If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                    End If
                                    'ritaglio della linea sulla larghezza dello schermo

                                End If
                            ' 3D faces take one of three paths: collected for the shading pass,
                            ' drawn as an outline, or skipped when NascondiFacce3D is set and
                            ' shading is off.
                            Case 9 '3Dface
                                ' With shading on, faces are only collected here and painted after
                                ' the loop in depth order. Otherwise they are drawn at once as
                                ' outlines, unless NascondiFacce3D hides them.
                                If btnOmbre3D.Checked = True Or btnOmbreBordo3D.Checked = True Then
                                    ' Shaded faces are counted when collected, with no visibility
                                    ' test.
                                    If Fast = False Then ElemVista = ElemVista + 1
                                    ' Pre-increment, so triangles occupy TriList(1..TriNum) and
                                    ' slot 0 stays unused. The arrays were sized to the entity
                                    ' count, so even an all-face drawing fits.
                                    TriNum = TriNum + 1
                                    ' Vertices are stored relative to OrigineVista3D, and the
                                    ' final pass projects them without subtracting it again.
                                    TriList(TriNum).v1.x = .Vertex(1).x - OrigineVista3D.x
                                    TriList(TriNum).v1.y = .Vertex(1).y - OrigineVista3D.y
                                    TriList(TriNum).v1.z = .Vertex(1).z - OrigineVista3D.z
                                    TriList(TriNum).v2.x = .Vertex(2).x - OrigineVista3D.x
                                    TriList(TriNum).v2.y = .Vertex(2).y - OrigineVista3D.y
                                    TriList(TriNum).v2.z = .Vertex(2).z - OrigineVista3D.z
                                    TriList(TriNum).v3.x = .Vertex(3).x - OrigineVista3D.x
                                    TriList(TriNum).v3.y = .Vertex(3).y - OrigineVista3D.y
                                    TriList(TriNum).v3.z = .Vertex(3).z - OrigineVista3D.z
                                    ' The resolved colour index does two jobs in the shading pass.
                                    ' It colours the border pen and picks the gradient family.
                                    TriList(TriNum).idBorderColor = Colore
                                    ' Piano3Pti receives the three relative vertices and fills
                                    ' v_x, v_y and v_z. Only v_x and v_y are read below.
                                    Piano3Pti(TriList(TriNum).v1, TriList(TriNum).v2, TriList(TriNum).v3, v_x, v_y, v_z)
                                    ' The normal is taken as (v_x, v_y, -1), scaled to unit
                                    ' length. Example: v_x = 0, v_y = 1 gives a factor of 1/√2 ≈
                                    ' 0.707 and VectA = (0, 0.707, -0.707). A horizontal face
                                    ' gives (0, 0, -1).
                                    Dot = 1 / Math.Sqrt(v_x * v_x + v_y * v_y + 1)
                                    VectA.x = v_x * Dot
                                    VectA.y = v_y * Dot
                                    VectA.z = -1 * Dot
                                    ' LuceProd is (0, 1, 0), so Dot equals VectA.y. Horizontal
                                    ' faces get 0, and faces tilted along Y get up to ±1.
                                    Dot = DotProduct(VectA, LuceProd)
                                    ' Running extremes despite the names: DotMin collects the
                                    ' largest Dot and DotMax the smallest. Both start beyond
                                    ' any possible Dot.
                                    If Dot > DotMin Then DotMin = Dot
                                    If Dot < DotMax Then DotMax = Dot
                                    ' FillColor holds the raw Dot value for now. The shading pass
                                    ' turns it into a gradient index once the full Dot range is
                                    ' known.
                                    TriList(TriNum).FillColor = Dot
                                    ' The centroid is the mean of the three relative vertices.
                                    ' Only its distance from the viewpoint is kept.
                                    PPPrisma.x = (TriList(TriNum).v1.x + TriList(TriNum).v2.x + TriList(TriNum).v3.x) / 3
                                    PPPrisma.y = (TriList(TriNum).v1.y + TriList(TriNum).v2.y + TriList(TriNum).v3.y) / 3
                                    PPPrisma.z = (TriList(TriNum).v1.z + TriList(TriNum).v2.z + TriList(TriNum).v3.z) / 3
                                    ' The sort key is the distance from the face centroid to
                                    ' PPPunti. Both are relative to OrigineVista3D, because the
                                    ' vertices above had the origin subtracted.
                                    DotValues(TriNum) = System.Math.Sqrt((PPPunti.x - PPPrisma.x) * (PPPunti.x - PPPrisma.x) + (PPPunti.y - PPPrisma.y) * (PPPunti.y - PPPrisma.y) + (PPPunti.z - PPPrisma.z) * (PPPunti.z - PPPrisma.z))
                                    ' Selection is copied onto the triangle because sorting loses
                                    ' the link to entity index I. For this reason shaded faces get
                                    ' no PuntiNotevoliEnt3D grips.
                                    TriList(TriNum).Sel = .Sel
                                ElseIf NascondiFacce3D = False Then
                                    ' App2 starts False and turns True if any edge is on screen.
                                    App2 = False
                                    For j = 1 To 3
                                        ' The three corners are projected in order into AppT(0) to
                                        ' AppT(2).
                                        AppT(j - 1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j).x - OrigineVista3D.x, .Vertex(j).y - OrigineVista3D.y, .Vertex(j).z - OrigineVista3D.z))
                                        AppT(j - 1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j).x - OrigineVista3D.x, .Vertex(j).y - OrigineVista3D.y, .Vertex(j).z - OrigineVista3D.z))
                                    Next
                                    ' The face counts as visible if the box of any one of its
                                    ' three edges is on screen.
                                    If OutOfScreen3D(AppT(0).X, AppT(0).Y, AppT(1).X, AppT(1).Y, False) = False Or OutOfScreen3D(AppT(1).X, AppT(1).Y, AppT(2).X, AppT(2).Y, False) = False Or OutOfScreen3D(AppT(2).X, AppT(2).Y, AppT(0).X, AppT(0).Y, False) = False Then
                                        App2 = True
                                    End If
                                    If App2 = True Then
                                        If Fast = False Then ElemVista = ElemVista + 1
                                        If OldSpessore <> Spessore Or OldColore <> Colore Or OldTipoLin <> TipoLin Then
                                            MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)

                                        End If
                                        ' The outline is drawn with DrawPolygon, which closes the
                                        ' triangle.
                                        BufferGraphic.DrawPolygon(Penna1, AppT)

                                        ' With TriangleFill off, faces are drawn as outlines only.
                                        If TriangleFill = True Then
                                            ' The fill uses the pen colour at alpha 64, so
                                            ' overlapping faces stay visible.
                                            FilledBrush.Color = Color.FromArgb(64, Penna1.Color)
                                            ' The translucent fill goes on top of the outline
                                            ' already drawn, inside the triangle.
                                            BufferGraphic.FillPolygon(FilledBrush, AppT)
                                        End If
                                        If .Sel = True Then
                                            ' The selection pen is drawn over the outline, and
                                            ' grips follow only when no command is active.
                                            BufferGraphic.DrawPolygon(Penna2, AppT)
                                            If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                        End If
                                    End If
                                End If
                            ' Type 11 is a segment from Vertex(1) to Vertex(2), drawn like a line,
                            ' with a filled arrowhead at each end.
                            Case 11 'Puntamento
                                X3D = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                Y3D = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                X32D = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z))
                                Y32D = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z))
                                ' When the segment is off screen, neither the line nor the
                                ' arrowheads are drawn and the entity is not counted.
                                If OutOfScreen3D(X3D, Y3D, X32D, Y32D, True) = True Then
                                    'possibile ottimizzazione
                                Else
                                    ' The count is added once the segment passes the screen test.
                                    If Fast = False Then ElemVista = ElemVista + 1
                                    If OldSpessore <> Spessore Or OldColore <> Colore Or OldTipoLin <> TipoLin Then
                                        MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                    End If
                                    ' This is the same choice as for lines: a plain pen, or
                                    ' repeated motifs for MultiCaps line types.
                                    If CaradrOrig = 0 OrElse LineTable.LineTypeByIndex(CaradrOrig).MultiCaps = False Then
                                        BufferGraphic.DrawLine(Penna1, X3D, Y3D, X32D, Y32D)
                                    Else
                                        Azim1 = From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z) - From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)
                                        Azim2 = From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z) - From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)
                                        Azimut(Azim1, Azim2, PuntaX)
                                        LngLinea = System.Math.Sqrt(Azim1 * Azim1 + Azim2 * Azim2) - AppLay.LineTypeScale
                                        Dim tags1 As Double = AppLay.LineTypeScale
                                        For LngMotivo = 0 To LngLinea Step tags1
                                            PuntoMotivo.x = From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z) + LngMotivo * System.Math.Sin(PuntaX)
                                            PuntoMotivo.y = From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z) + LngMotivo * System.Math.Cos(PuntaX)
                                            DisegnaMotivoLinea(PuntoMotivo, CaradrOrig, AppLay.LineTypeScale, PuntaX, BufferGraphic, Penna1, 3, 0)
                                        Next
                                    End If
                                    If .Sel = True Then
                                        BufferGraphic.DrawLine(Penna2, X3D, Y3D, X32D, Y32D)
                                        If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                    End If
                                    ' Arrowhead direction is taken from world coordinates of the
                                    ' two vertices, so the heads are built in the horizontal plane
                                    ' and then projected.
                                    Azim1 = .Vertex(2).x - .Vertex(1).x
                                    Azim2 = .Vertex(2).y - .Vertex(1).y
                                    ' PuntaX now follows the world x and y direction. This
                                    ' replaces the projected direction used for the motifs above.
                                    Azimut(Azim1, Azim2, PuntaX)
                                    ' The heads use the opaque pen colour, replacing the alpha-64
                                    ' colour used for face fills.
                                    FilledBrush.Color = Penna1.Color
                                    ' The array holds four points: three corners and a repeat of
                                    ' the first.
                                    ReDim App(3)
                                    'Prima linea
                                    App(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    ' App(1) adds a further step of the same length at PuntaX +
                                    ' π/3, and App(2) at PuntaX + 2π/3. Both steps start from
                                    ' App(0) and are 60 degrees apart, so the three points form an
                                    ' equilateral triangle.
                                    App(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX + Math.PI / 3) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX + Math.PI / 3) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX + Math.PI / 3) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX + Math.PI / 3) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX + (Math.PI / 3) * 2) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX + (Math.PI / 3) * 2) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX + (Math.PI / 3) * 2) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX + (Math.PI / 3) * 2) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    ' The fourth point repeats the first to close the triangle.
                                    App(3) = App(0)
                                    ' The first head is filled in the opaque pen colour.
                                    BufferGraphic.FillPolygon(FilledBrush, App)
                                    'seconda linea del ferro di suocera
                                    PuntaX = PuntaX + Math.PI
                                    ' Only values above 2π are reduced. Sin and cos give the same
                                    ' result either way.
                                    If PuntaX > (Math.PI * 2) Then PuntaX = PuntaX - (Math.PI * 2)
                                    ' This head is built at Vertex(2) with side steps at PuntaX -
                                    ' 2π/3 and PuntaX - π/3. Because PuntaX was turned by π, those
                                    ' point in the same world directions as the first head's
                                    ' sides: the original angle plus π/3 and plus 2π/3.
                                    App(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) - OrigineVista3D.x, .Vertex(2).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z))
                                    App(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) - OrigineVista3D.x, .Vertex(2).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z))
                                    App(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX - (Math.PI / 3) * 2) - OrigineVista3D.x, .Vertex(2).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX - (Math.PI / 3) * 2) - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z))
                                    App(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX - (Math.PI / 3) * 2) - OrigineVista3D.x, .Vertex(2).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX - (Math.PI / 3) * 2) - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z))
                                    App(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX - (Math.PI / 3)) - OrigineVista3D.x, .Vertex(2).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX - (Math.PI / 3)) - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z))
                                    App(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX - (Math.PI / 3)) - OrigineVista3D.x, .Vertex(2).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX - (Math.PI / 3)) - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z))
                                    App(3) = App(0)
                                    ' The second head uses the same brush and is filled as a
                                    ' closed four-point polygon.
                                    BufferGraphic.FillPolygon(FilledBrush, App)
                                End If
                            ' Type 12 is counted before any segment is tested.
                            Case 12 'Quadrilatero Traslabile
                                If Fast = False Then ElemVista = ElemVista + 1
                                If OldSpessore <> Spessore Or OldColore <> Colore Or OldTipoLin <> TipoLin Then
                                    MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                End If
                                App2 = False
                                ' Three separate segments: 1–2, 3–4 and 5–6. Vertex must reach
                                ' index 6.
                                For j = 1 To 6 Step 2
                                    X3D = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j).x - OrigineVista3D.x, .Vertex(j).y - OrigineVista3D.y, .Vertex(j).z - OrigineVista3D.z))
                                    Y3D = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j).x - OrigineVista3D.x, .Vertex(j).y - OrigineVista3D.y, .Vertex(j).z - OrigineVista3D.z))
                                    X32D = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j + 1).x - OrigineVista3D.x, .Vertex(j + 1).y - OrigineVista3D.y, .Vertex(j + 1).z - OrigineVista3D.z))
                                    Y32D = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j + 1).x - OrigineVista3D.x, .Vertex(j + 1).y - OrigineVista3D.y, .Vertex(j + 1).z - OrigineVista3D.z))
                                    ' Each segment is tested and drawn on its own. App2 records
                                    ' that at least one was drawn.
                                    If OutOfScreen3D(X3D, Y3D, X32D, Y32D, False) = False Then
                                        BufferGraphic.DrawLine(Penna1, X3D, Y3D, X32D, Y32D) : App2 = True
                                    End If
                                Next
                                ' The highlight needs one visible segment, then redraws all three
                                ' segments, including any off screen.
                                If .Sel = True And App2 = True Then
                                    'Evidenzia gli oggetti selezionati in rosso
                                    For j = 1 To 6 Step 2
                                        BufferGraphic.DrawLine(Penna2, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j).x - OrigineVista3D.x, .Vertex(j).y - OrigineVista3D.y, .Vertex(j).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j).x - OrigineVista3D.x, .Vertex(j).y - OrigineVista3D.y, .Vertex(j).z - OrigineVista3D.z)), RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j + 1).x - OrigineVista3D.x, .Vertex(j + 1).y - OrigineVista3D.y, .Vertex(j + 1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j + 1).x - OrigineVista3D.x, .Vertex(j + 1).y - OrigineVista3D.y, .Vertex(j + 1).z - OrigineVista3D.z)))
                                    Next
                                    If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                End If
                            ' Type 13 builds its path with the same collapsing rule as types 6 and
                            ' 8, then adds one arrowhead at each end.
                            Case 13 'Polilinea Traslabile
                                ReDim App(.Num - 1)
                                ReadyPath = False
                                For EpW = 1 To .Num
                                    App(EpW - 1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z))
                                    App(EpW - 1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z))
                                    If EpW > 1 Then
                                        If OutOfScreen3D(App(EpW - 2).X, App(EpW - 2).Y, App(EpW - 1).X, App(EpW - 1).Y, True) = False Then
                                            ReadyPath = True
                                        Else
                                            If ReadyPath = False Then
                                                If PointOutGDI(App(EpW - 2)) = True Or PointOutGDI(App(EpW - 1)) = True Then
                                                    App(EpW - 2) = App(EpW - 1)
                                                End If
                                            Else
                                                If PointOutGDI(App(EpW - 2)) = True Or PointOutGDI(App(EpW - 1)) = True Then
                                                    App(EpW - 1) = App(EpW - 2)
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                                ' The entity is counted and drawn only once at least one segment
                                ' is on screen.
                                If ReadyPath = True Then
                                    If Fast = False Then ElemVista = ElemVista + 1
                                    If OldSpessore <> Spessore Or OldColore <> Colore Or OldTipoLin <> TipoLin Then
                                        MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                    End If
                                    If CaradrOrig = 0 OrElse LineTable.LineTypeByIndex(CaradrOrig).MultiCaps = False Then
                                        ' Unlike types 6 and 8, no Tipo exception applies here.
                                        ' Any MultiCaps line type switches to motifs.
                                        BufferGraphic.DrawLines(Penna1, App)
                                    Else
                                        For EpW = 1 To .Num - 1
                                            Azim1 = From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW + 1).x - OrigineVista3D.x, .Vertex(EpW + 1).y - OrigineVista3D.y, .Vertex(EpW + 1).z - OrigineVista3D.z) - From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z)
                                            Azim2 = From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW + 1).x - OrigineVista3D.x, .Vertex(EpW + 1).y - OrigineVista3D.y, .Vertex(EpW + 1).z - OrigineVista3D.z) - From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z)
                                            Azimut(Azim1, Azim2, PuntaX)
                                            LngLinea = System.Math.Sqrt(Azim1 * Azim1 + Azim2 * Azim2) - AppLay.LineTypeScale
                                            Dim tags1 As Double = AppLay.LineTypeScale
                                            For LngMotivo = 0 To LngLinea Step tags1
                                                PuntoMotivo.x = From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z) + LngMotivo * System.Math.Sin(PuntaX)
                                                PuntoMotivo.y = From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z) + LngMotivo * System.Math.Cos(PuntaX)
                                                DisegnaMotivoLinea(PuntoMotivo, CaradrOrig, AppLay.LineTypeScale, PuntaX, BufferGraphic, Penna1, 3, 0)
                                            Next
                                        Next
                                    End If
                                    If .Sel = True Then
                                        'Evidenzia gli oggetti selezionati in rosso
                                        BufferGraphic.DrawLines(Penna2, App)
                                        If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                    End If
                                    ' Heads at both ends. The first follows segment 1–2, the
                                    ' second the last segment, so .Num must be at least 2.
                                    Azim1 = .Vertex(2).x - .Vertex(1).x
                                    Azim2 = .Vertex(2).y - .Vertex(1).y
                                    Azimut(Azim1, Azim2, PuntaX)
                                    FilledBrush.Color = Penna1.Color
                                    ' App is reset to four points for the arrowheads, discarding
                                    ' the path points.
                                    ReDim App(3)
                                    'Prima linea
                                    App(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX + Math.PI / 3) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX + Math.PI / 3) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX + Math.PI / 3) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX + Math.PI / 3) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX + 2 * Math.PI / 3) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX + 2 * Math.PI / 3) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX + 2 * Math.PI / 3) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX + 2 * Math.PI / 3) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(3) = App(0)
                                    BufferGraphic.FillPolygon(FilledBrush, App)


                                    ' The end head follows the last segment, from Vertex(.Num - 1)
                                    ' to Vertex(.Num).
                                    Azim1 = .Vertex(.Num).x - .Vertex(.Num - 1).x
                                    Azim2 = .Vertex(.Num).y - .Vertex(.Num - 1).y
                                    Azimut(Azim1, Azim2, PuntaX)
                                    'seconda linea del ferro di suocera
                                    PuntaX = PuntaX + Math.PI
                                    If PuntaX > (Math.PI * 2) Then PuntaX = PuntaX - (Math.PI * 2)
                                    ' The second head is built at the last vertex with the
                                    ' mirrored offsets used by type 11.
                                    App(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(.Num).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) - OrigineVista3D.x, .Vertex(.Num).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) - OrigineVista3D.y, .Vertex(.Num).z - OrigineVista3D.z))
                                    App(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(.Num).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) - OrigineVista3D.x, .Vertex(.Num).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) - OrigineVista3D.y, .Vertex(.Num).z - OrigineVista3D.z))
                                    App(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(.Num).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX - 2 * Math.PI / 3) - OrigineVista3D.x, .Vertex(.Num).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX - 2 * Math.PI / 3) - OrigineVista3D.y, .Vertex(.Num).z - OrigineVista3D.z))
                                    App(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(.Num).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX - 2 * Math.PI / 3) - OrigineVista3D.x, .Vertex(.Num).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX - 2 * Math.PI / 3) - OrigineVista3D.y, .Vertex(.Num).z - OrigineVista3D.z))
                                    App(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(.Num).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX - Math.PI / 3) - OrigineVista3D.x, .Vertex(.Num).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX - Math.PI / 3) - OrigineVista3D.y, .Vertex(.Num).z - OrigineVista3D.z))
                                    App(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(.Num).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX - Math.PI / 3) - OrigineVista3D.x, .Vertex(.Num).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX - Math.PI / 3) - OrigineVista3D.y, .Vertex(.Num).z - OrigineVista3D.z))
                                    App(3) = App(0)
                                    BufferGraphic.FillPolygon(FilledBrush, App)
                                End If
                            ' Type 14 is counted before its edges are tested.
                            Case 14 'Poligono
                                If Fast = False Then ElemVista = ElemVista + 1
                                ' The line type is not compared because the pen is forced solid
                                ' just below.
                                If OldSpessore <> Spessore Or OldColore <> Colore Then
                                    MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                End If
                                App2 = False
                                ' The pen is forced solid for every edge, whatever the line type.
                                Penna1.DashStyle = Drawing2D.DashStyle.Solid
                                ' Edges 1–2 through 5–6 are drawn only for a positive line type.
                                ' App2 stays False otherwise, so nothing below is drawn or
                                ' highlighted.
                                If .TipoLin > 0 Then
                                    ' Five edges join six consecutive vertices, so Vertex must
                                    ' reach index 6.
                                    For j = 1 To 5
                                        X3D = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j).x - OrigineVista3D.x, .Vertex(j).y - OrigineVista3D.y, .Vertex(j).z - OrigineVista3D.z))
                                        Y3D = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j).x - OrigineVista3D.x, .Vertex(j).y - OrigineVista3D.y, .Vertex(j).z - OrigineVista3D.z))
                                        X32D = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j + 1).x - OrigineVista3D.x, .Vertex(j + 1).y - OrigineVista3D.y, .Vertex(j + 1).z - OrigineVista3D.z))
                                        Y32D = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j + 1).x - OrigineVista3D.x, .Vertex(j + 1).y - OrigineVista3D.y, .Vertex(j + 1).z - OrigineVista3D.z))
                                        If OutOfScreen3D(X3D, Y3D, X32D, Y32D, False) = False Then
                                            BufferGraphic.DrawLine(Penna1, X3D, Y3D, X32D, Y32D) : App2 = True
                                        End If
                                    Next
                                End If
                                ' The extras below are drawn only when at least one edge reached
                                ' the screen.
                                If App2 = True Then
                                    ' Line type 1 adds the diagonal 2–4, type 2 fills triangle
                                    ' 2–3–4, and types 3 and 4 draw a circle of radius Vertex(0).y
                                    ' about Vertex(2).
                                    If .TipoLin = 1 Then
                                        ' The diagonal joins Vertex(2) to Vertex(4).
                                        BufferGraphic.DrawLine(Penna1, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z)), RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(4).x - OrigineVista3D.x, .Vertex(4).y - OrigineVista3D.y, .Vertex(4).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(4).x - OrigineVista3D.x, .Vertex(4).y - OrigineVista3D.y, .Vertex(4).z - OrigineVista3D.z)))
                                    ElseIf .TipoLin = 2 Then

                                        ' The triangle is filled in the opaque pen colour.
                                        FilledBrush.Color = Penna1.Color
                                        ReDim App(2)
                                        App(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z))
                                        App(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z))
                                        App(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(3).x - OrigineVista3D.x, .Vertex(3).y - OrigineVista3D.y, .Vertex(3).z - OrigineVista3D.z))
                                        App(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(3).x - OrigineVista3D.x, .Vertex(3).y - OrigineVista3D.y, .Vertex(3).z - OrigineVista3D.z))
                                        App(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(4).x - OrigineVista3D.x, .Vertex(4).y - OrigineVista3D.y, .Vertex(4).z - OrigineVista3D.z))
                                        App(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(4).x - OrigineVista3D.x, .Vertex(4).y - OrigineVista3D.y, .Vertex(4).z - OrigineVista3D.z))
                                        ' The triangle 2–3–4 is filled without an outline.
                                        BufferGraphic.FillPolygon(FilledBrush, App)
                                        'Ellisse
                                    ElseIf .TipoLin = 3 Then
                                        ReDim App(200)
                                        For j = 0 To 200
                                            App(j).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x + .Vertex(0).y * System.Math.Sin((Math.PI / 100) * j), .Vertex(2).y - OrigineVista3D.y + .Vertex(0).y * System.Math.Cos((Math.PI / 100) * j), .Vertex(2).z - OrigineVista3D.z))
                                            App(j).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x + .Vertex(0).y * System.Math.Sin((Math.PI / 100) * j), .Vertex(2).y - OrigineVista3D.y + .Vertex(0).y * System.Math.Cos((Math.PI / 100) * j), .Vertex(2).z - OrigineVista3D.z))
                                        Next
                                        ' DrawLines is given 201 points whose last equals the
                                        ' first, so the outline closes. Only a lower size limit
                                        ' applies here, with no upper bound as circle entities
                                        ' have.
                                        If .Vertex(0).y * FattScreen3D > 1 Then BufferGraphic.DrawLines(Penna1, App)


                                    ElseIf .TipoLin = 4 Then
                                        ReDim App(200)
                                        For j = 0 To 200
                                            App(j).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x + .Vertex(0).y * System.Math.Sin((Math.PI / 100) * j), .Vertex(2).y - OrigineVista3D.y + .Vertex(0).y * System.Math.Cos((Math.PI / 100) * j), .Vertex(2).z - OrigineVista3D.z))
                                            App(j).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(2).x - OrigineVista3D.x + .Vertex(0).y * System.Math.Sin((Math.PI / 100) * j), .Vertex(2).y - OrigineVista3D.y + .Vertex(0).y * System.Math.Cos((Math.PI / 100) * j), .Vertex(2).z - OrigineVista3D.z))
                                        Next
                                        ' Type 4 uses exactly the same points and test as type 3.
                                        If .Vertex(0).y * FattScreen3D > 1 Then BufferGraphic.DrawLines(Penna1, App)


                                    End If
                                    ' The highlight redraws all five edges, including any off
                                    ' screen.
                                    If .Sel = True Then
                                        'Evidenzia gli oggetti selezionati in rosso

                                        For j = 1 To 5
                                            BufferGraphic.DrawLine(Penna2, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j).x - OrigineVista3D.x, .Vertex(j).y - OrigineVista3D.y, .Vertex(j).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j).x - OrigineVista3D.x, .Vertex(j).y - OrigineVista3D.y, .Vertex(j).z - OrigineVista3D.z)), RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j + 1).x - OrigineVista3D.x, .Vertex(j + 1).y - OrigineVista3D.y, .Vertex(j + 1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(j + 1).x - OrigineVista3D.x, .Vertex(j + 1).y - OrigineVista3D.y, .Vertex(j + 1).z - OrigineVista3D.z)))
                                        Next
                                        If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                    End If
                                    'ritaglio della linea sulla larghezza dello schermo

                                End If
                            ' Type 15 uses the same path and motif logic as type 13, but draws a
                            ' single, differently shaped head at Vertex(1) only.
                            Case 15 'Polilinea Traslabile
                                ReDim App(.Num - 1)
                                ReadyPath = False
                                For EpW = 1 To .Num
                                    App(EpW - 1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z))
                                    App(EpW - 1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z))
                                    If EpW > 1 Then
                                        If OutOfScreen3D(App(EpW - 2).X, App(EpW - 2).Y, App(EpW - 1).X, App(EpW - 1).Y, True) = False Then
                                            ReadyPath = True
                                        Else
                                            If ReadyPath = False Then
                                                If PointOutGDI(App(EpW - 2)) = True Or PointOutGDI(App(EpW - 1)) = True Then
                                                    App(EpW - 2) = App(EpW - 1)
                                                End If
                                            Else
                                                If PointOutGDI(App(EpW - 2)) = True Or PointOutGDI(App(EpW - 1)) = True Then
                                                    App(EpW - 1) = App(EpW - 2)
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                                If ReadyPath = True Then
                                    If Fast = False Then ElemVista = ElemVista + 1
                                    If OldSpessore <> Spessore Or OldColore <> Colore Or OldTipoLin <> TipoLin Then
                                        MakePenBrush(Penna1, SolidBrush, EntDisPianta.EntDisPiantaByIndex(I), NumVert, CaradrOrig, OldSpessore, OldColore, OldTipoLin)
                                    End If
                                    If CaradrOrig = 0 OrElse LineTable.LineTypeByIndex(CaradrOrig).MultiCaps = False Then
                                        BufferGraphic.DrawLines(Penna1, App)
                                    Else
                                        For EpW = 1 To .Num - 1
                                            Azim1 = From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW + 1).x - OrigineVista3D.x, .Vertex(EpW + 1).y - OrigineVista3D.y, .Vertex(EpW + 1).z - OrigineVista3D.z) - From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z)
                                            Azim2 = From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW + 1).x - OrigineVista3D.x, .Vertex(EpW + 1).y - OrigineVista3D.y, .Vertex(EpW + 1).z - OrigineVista3D.z) - From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z)
                                            Azimut(Azim1, Azim2, PuntaX)
                                            LngLinea = System.Math.Sqrt(Azim1 * Azim1 + Azim2 * Azim2) - AppLay.LineTypeScale
                                            Dim tags1 As Double = AppLay.LineTypeScale
                                            For LngMotivo = 0 To LngLinea Step tags1
                                                PuntoMotivo.x = From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z) + LngMotivo * System.Math.Sin(PuntaX)
                                                PuntoMotivo.y = From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(EpW).x - OrigineVista3D.x, .Vertex(EpW).y - OrigineVista3D.y, .Vertex(EpW).z - OrigineVista3D.z) + LngMotivo * System.Math.Cos(PuntaX)
                                                DisegnaMotivoLinea(PuntoMotivo, CaradrOrig, AppLay.LineTypeScale, PuntaX, BufferGraphic, Penna1, 3, 0)
                                            Next
                                        Next
                                    End If
                                    If .Sel = True Then
                                        'Evidenzia gli oggetti selezionati in rosso
                                        BufferGraphic.DrawLines(Penna2, App)
                                        If VarCmdP = "" Then Grafica3D.PuntiNotevoliEnt3D(I, BufferGraphic)
                                    End If
                                    ' The head direction comes from the first world segment,
                                    ' Vertex(1) to Vertex(2).
                                    Azim1 = .Vertex(2).x - .Vertex(1).x
                                    Azim2 = .Vertex(2).y - .Vertex(1).y
                                    Azimut(Azim1, Azim2, PuntaX)
                                    FilledBrush.Color = Penna1.Color
                                    ReDim App(3)
                                    'Prima linea
                                    App(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 0.75 * System.Math.Sin(PuntaX - Math.PI / 2) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 0.75 * System.Math.Cos(PuntaX - Math.PI / 2) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 0.75 * System.Math.Sin(PuntaX - Math.PI / 2) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 0.75 * System.Math.Cos(PuntaX - Math.PI / 2) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 1.5 * System.Math.Sin(PuntaX) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 1.5 * System.Math.Cos(PuntaX) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 0.75 * System.Math.Sin(PuntaX + Math.PI / 2) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 0.75 * System.Math.Cos(PuntaX + Math.PI / 2) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Vertex(1).x + .Vertex(0).z * CharFact * 0.75 * System.Math.Sin(PuntaX + Math.PI / 2) - OrigineVista3D.x, .Vertex(1).y + .Vertex(0).z * CharFact * 0.75 * System.Math.Cos(PuntaX + Math.PI / 2) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z))
                                    App(3) = App(0)
                                    ' The triangle is filled in the opaque pen colour. There is no
                                    ' head at the far end.
                                    BufferGraphic.FillPolygon(FilledBrush, App)
                                End If
                        End Select
                    Catch oErr As System.OutOfMemoryException
                        ' After an OutOfMemoryException the pen goes back to solid, and both paths
                        ' and App are emptied. The next entity then starts from a known state.
                        Penna1.DashStyle = Drawing2D.DashStyle.Solid
                        PathDisegno.Reset()
                        PathMotivi.Reset()
                        ReDim App(0)
                    Catch ex As Exception
                        ' The dialog is modal. Every entity that fails this way shows its own
                        ' message before the loop goes on.
                        MessageBox.Show(ex.Message & ControlChars.NewLine & MsgLoader.GetMsg(471), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' TrovaMaxMin is called with the current view kind after the message is
                        ' closed.
                        TrovaMaxMin(ThpFinCAD)
                    End Try

                End If
            End With
        Next

        ' The shading pass runs after all entities, so shaded faces cover every entity drawn by
        ' the loop.
        If btnOmbre3D.Checked = True Or btnOmbreBordo3D.Checked = True Then
            ' Trims to the faces actually collected. Slot 0 stays as an unused entry.
            ReDim Preserve TriList(TriNum), DotValues(TriNum)
            If TriNum > 0 Then
                ' Sorts entries 1 to TriNum by distance from the viewpoint, nearest first,
                ' carrying each triangle with its key. Start index 1 and length equal to the upper
                ' bound (TriNum) keep the unused slot 0 out of the sort.
                Array.Sort(Of Single, Tri3D)(DotValues, TriList, 1, TriList.GetUpperBound(0))
            End If
            ' App gets four points so the outline can close back on the first corner.
            ReDim App(3)
            ' A width-0 GDI+ pen draws one pixel wide whatever the transform.
            Penna1.Width = 0
            Penna1.DashStyle = DashStyle.Solid
            Penna1.EndCap = Drawing2D.LineCap.Flat
            Penna1.StartCap = Drawing2D.LineCap.Flat
            ' Maps the Dot range onto about 1..256. DotMin holds the largest Dot seen and DotMax
            ' the smallest. The 0.001 keeps the divisor non-zero when every face has the same Dot.
            ' Example: largest 0.7, smallest 0.2 gives CofSc = 254.745 / 0.501 ≈ 508.5, so a face
            ' with Dot 0.7 gets 1 + 0.5 * 508.5 ≈ 255.
            CofSc = 254.745 / (DotMin - DotMax + 0.001)
            ' Walks the sorted list from the far end, so farther faces are painted first and
            ' nearer faces cover them.
            For j = TriNum To 1 Step -1
                ' Each border takes the face's own resolved colour.
                Penna1.Color = ColorTable(TriList(j).idBorderColor)
                App(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, TriList(j).v1.x, TriList(j).v1.y, TriList(j).v1.z))
                App(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, TriList(j).v1.x, TriList(j).v1.y, TriList(j).v1.z))
                App(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, TriList(j).v2.x, TriList(j).v2.y, TriList(j).v2.z))
                App(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, TriList(j).v2.x, TriList(j).v2.y, TriList(j).v2.z))
                App(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, TriList(j).v3.x, TriList(j).v3.y, TriList(j).v3.z))
                App(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, TriList(j).v3.x, TriList(j).v3.y, TriList(j).v3.z))
                ' Repeating the first corner lets DrawLines close the triangle.
                App(3) = App(0)
                ' Convert.ToInt16 rounds to the nearest whole number. The clamp below keeps the
                ' index inside the 1..256 entries filled by CreateGradateColors.
                indcolori = System.Convert.ToInt16(1.0# + (TriList(j).FillColor - DotMax) * CofSc)
                If indcolori < 1 Then indcolori = 1
                If indcolori > 256 Then indcolori = 256
                ' The face's colour index picks one gradient family. An index in none of these
                ' lists (0, or above 255) leaves FilledBrush with the colour of the previous face
                ' or of an earlier drawing step.
                Select Case TriList(j).idBorderColor
                    Case 1, 10 To 39, 240 To 249
                        FilledBrush.Color = MapCol1(indcolori)
                    Case 2, 40 To 79
                        FilledBrush.Color = MapCol2(indcolori)
                    Case 3, 80 To 119
                        FilledBrush.Color = MapCol3(indcolori)
                    Case 4, 120 To 159
                        FilledBrush.Color = MapCol4(indcolori)
                    Case 5, 160 To 199
                        FilledBrush.Color = MapCol5(indcolori)
                    Case 6, 200 To 239
                        FilledBrush.Color = MapCol6(indcolori)
                    Case 7, 8, 9, 250 To 255
                        FilledBrush.Color = MapColB(indcolori)
                End Select

                ' The fill is drawn first, then the optional border and the selection outline on
                ' top.
                BufferGraphic.FillPolygon(FilledBrush, App)
                ' With only btnOmbre3D checked, faces are filled with no border.
                If btnOmbreBordo3D.Checked = True Then BufferGraphic.DrawLines(Penna1, App)
                If TriList(j).Sel = True Then
                    ' Selected faces get the dashed background-colour pen, drawn around them.
                    BufferGraphic.DrawLines(Penna2, App)
                End If
            Next
            ' The arrays are released here. The gradient arrays are rebuilt on the next redraw.
            Erase TriList, DotValues, MapCol1, MapCol2, MapCol3, MapCol4, MapCol5, MapCol6, MapColB
        End If

        'Disegno sorgent o riceventi della strumentazione gps
        If VarCmdP = "vernorm" And VarCmdS = 2 Or VarCmdP = "adattalib" And VarCmdS = 2 Then
            ' The flag overlay is drawn after entities and shaded faces, so it stays visible over
            ' them.
            Dim PicBan As Bitmap = My.Resources.bandiera
            PicBan.MakeTransparent(Color.Magenta)
            ' The loop also reads CoordRelZ. CoordRelX, CoordRelY and CoordRelZ must all share the
            ' same upper bound.
            For I = 1 To CoordRelX.GetUpperBound(0)
                ' The bitmap is shifted 16 px left and 32 px up so it stands above the projected
                ' point.
                BufferGraphic.DrawImage(PicBan, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, CoordRelX(I) - OrigineVista3D.x, CoordRelY(I) - OrigineVista3D.y, CoordRelZ(I) - OrigineVista3D.z)) - 16, RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, CoordRelX(I) - OrigineVista3D.x, CoordRelY(I) - OrigineVista3D.y, CoordRelZ(I) - OrigineVista3D.z)) - 32)
            Next
            PicBan.Dispose()
        End If

        'Disegno dei punti di stazionamento in campagne gps
        If VarCmdP = "mistps" And VarCmdS = 2 Then
            ' These overlays are drawn after the flags and before the survey points.
            Dim PicStz As New Bitmap(My.Resources.staz_cele), PicPris As New Bitmap(My.Resources.prisma)
            Penna1.Width = 4
            Penna1.DashStyle = Drawing2D.DashStyle.Dash
            ' The arrow cap sits at the P1Click end.
            Penna1.StartCap = Drawing2D.LineCap.ArrowAnchor
            Penna1.Color = Color.BlueViolet
            ' The dashed line runs from P1Click to P2Click, both projected from their full 3D
            ' position.
            BufferGraphic.DrawLine(Penna1, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)))
            ' No width or height is passed. GDI+ sizes each image from its own resolution, unlike
            ' the plan view, which forces 16 × 32.
            BufferGraphic.DrawImage(PicPris, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)) - 8, RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)) - 32)
            BufferGraphic.DrawImage(PicStz, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)) - 8, RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)) - 32)
            ' Width and start cap go back to defaults. The dash style stays until the reset before
            ' the points.
            Penna1.Width = 1
            Penna1.StartCap = Drawing2D.LineCap.Flat
            PicStz.Dispose() : PicPris.Dispose()
        End If

        'Disegno riprese fotografiche
        If VarCmdP = "tpspicch" And (VarCmdS = 4 Or VarCmdS = 5) Then
            Dim PicStz As New Bitmap(My.Resources.staz_cele) 'Stazionamento
            Dim PicRip As New Bitmap(My.Resources.picch_1632) 'Punto ripreso
            Dim PicFre As New Bitmap(My.Resources.freccia_or) 'freccia orientamento macchina fotografica
            Dim PicPri As Bitmap

            Penna1.Width = 2 : Penna1.DashStyle = Drawing2D.DashStyle.Dash : Penna1.Color = Color.Green
            ' The green line leads to the orientation arrow at VettCoord(2), the blue-violet one
            ' to the shot point at VettCoord(3).
            BufferGraphic.DrawLine(Penna1, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(1).x - OrigineVista3D.x, VettCoord(1).y - OrigineVista3D.y, VettCoord(1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(1).x - OrigineVista3D.x, VettCoord(1).y - OrigineVista3D.y, VettCoord(1).z - OrigineVista3D.z)), RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(2).x - OrigineVista3D.x, VettCoord(2).y - OrigineVista3D.y, VettCoord(2).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(2).x - OrigineVista3D.x, VettCoord(2).y - OrigineVista3D.y, VettCoord(2).z - OrigineVista3D.z)))
            Penna1.Color = Color.BlueViolet
            BufferGraphic.DrawLine(Penna1, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(1).x - OrigineVista3D.x, VettCoord(1).y - OrigineVista3D.y, VettCoord(1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(1).x - OrigineVista3D.x, VettCoord(1).y - OrigineVista3D.y, VettCoord(1).z - OrigineVista3D.z)), RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(3).x - OrigineVista3D.x, VettCoord(3).y - OrigineVista3D.y, VettCoord(3).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(3).x - OrigineVista3D.x, VettCoord(3).y - OrigineVista3D.y, VettCoord(3).z - OrigineVista3D.z)))
            BufferGraphic.DrawImage(PicStz, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(1).x - OrigineVista3D.x, VettCoord(1).y - OrigineVista3D.y, VettCoord(1).z - OrigineVista3D.z)) - 8, RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(1).x - OrigineVista3D.x, VettCoord(1).y - OrigineVista3D.y, VettCoord(1).z - OrigineVista3D.z)) - 32)
            BufferGraphic.DrawImage(PicFre, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(2).x - OrigineVista3D.x, VettCoord(2).y - OrigineVista3D.y, VettCoord(2).z - OrigineVista3D.z)) - 8, RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(2).x - OrigineVista3D.x, VettCoord(2).y - OrigineVista3D.y, VettCoord(2).z - OrigineVista3D.z)) - 32) 'Freccia punta macchia fotografica
            BufferGraphic.DrawImage(PicRip, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(3).x - OrigineVista3D.x, VettCoord(3).y - OrigineVista3D.y, VettCoord(3).z - OrigineVista3D.z)) - 8, RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(3).x - OrigineVista3D.x, VettCoord(3).y - OrigineVista3D.y, VettCoord(3).z - OrigineVista3D.z)) - 32)
            If VarCmdS = 5 Then 'Dopo la prima ripresa viene disegnato il visore del tipo di terreno
                PicPri = New Bitmap(My.Resources.prisma)
                Penna1.Color = Color.Red
                ' At step 5 a red line to VettCoord(4) is added, with the prism image there.
                BufferGraphic.DrawLine(Penna1, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(1).x - OrigineVista3D.x, VettCoord(1).y - OrigineVista3D.y, VettCoord(1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(1).x - OrigineVista3D.x, VettCoord(1).y - OrigineVista3D.y, VettCoord(1).z - OrigineVista3D.z)), RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(4).x - OrigineVista3D.x, VettCoord(4).y - OrigineVista3D.y, VettCoord(4).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(4).x - OrigineVista3D.x, VettCoord(4).y - OrigineVista3D.y, VettCoord(4).z - OrigineVista3D.z)))
                BufferGraphic.DrawImage(PicPri, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(4).x - OrigineVista3D.x, VettCoord(4).y - OrigineVista3D.y, VettCoord(4).z - OrigineVista3D.z)) - 8, RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, VettCoord(4).x - OrigineVista3D.x, VettCoord(4).y - OrigineVista3D.y, VettCoord(4).z - OrigineVista3D.z)) - 32)
                PicPri.Dispose()
            End If
            ' The dash style is left as set by this overlay. The reset just before the points
            ' restores solid.
            Penna1.Width = 1 : Penna1.EndCap = Drawing2D.LineCap.Flat

            PicStz.Dispose() : PicRip.Dispose() : PicFre.Dispose()

        End If


        ' From here NumPti counts survey points.
        NumPti = PuntiTopo.GetCount()

        ' The pen is reset because the overlays above may leave dashes or caps, and points must
        ' start solid.
        Penna1.DashStyle = Drawing2D.DashStyle.Solid
        Penna1.EndCap = Drawing2D.LineCap.Flat
        Penna1.StartCap = Drawing2D.LineCap.Flat
        ' The shading pass may have left the width at 0. Points are drawn with at least 1 px.
        If Penna1.Width = 0 Then Penna1.Width = 1
        ' Fontina is remade at PtDimEtic size. In the alternate label mode it is the only font
        ' used to measure and draw.
        Fontina.Dispose() : Fontina = New Font("Arial", PtDimEtic, FontStyle.Regular)
        Penna1.Color = Color.DarkBlue
        ' App shrinks to one point, reused below as the moving label anchor.
        ReDim App(0)
        ' -2 sentinels again, so the first point's colours differ from any real index.
        OldTipoLin = -2 : OldColore = -2

        ' Points are read from index 1 to the count.
        For I = 1 To NumPti
            With PuntiTopo.PointByIndex(I)
                ' Each point's layer supplies its visibility, its default colours and its symbol
                ' and name switches.
                AppLay = Layers.LayerByIndex(.Layer)
                If AppLay.visibile = True Then
                    ' Tipo is not tested here, so points with negative Tipo are still drawn as
                    ' long as they have a name.
                    If .Nome <> "" Then
                        ' Points outside OutOfLimit3D are skipped entirely, including the
                        ' selection highlight.
                        If OutOfLimit3D(.Pos.x, .Pos.y, .Pos.z) = False Then
                            If PtModoRil = False Then
                                ' Colore now holds the label text colour. A value of -1 takes the
                                ' layer colour.
                                If .ColoreTxt = -1 Then Colore = AppLay.colore Else Colore = .ColoreTxt
                                If OldColore <> Colore Then
                                    SolidBrush.Color = ColorTable(Colore)
                                Else
                                    OldColore = Colore
                                End If
                                ' TipoLin now holds the symbol colour index, with the same -1
                                ' rule.
                                If .ColoreSimb = -1 Then TipoLin = AppLay.colore Else TipoLin = .ColoreSimb
                                If OldTipoLin <> TipoLin Then
                                    Penna1.Color = ColorTable(TipoLin)
                                Else
                                    OldTipoLin = TipoLin
                                End If
                                If AppLay.SimbOFF = False Then
                                    ' The symbol is drawn at the point's full 3D position with the
                                    ' current pen.
                                    Grafica3D.DisegnaSimboloPuntoTopo3D(I, .Pos.x, .Pos.y, .Pos.z, Penna1, BufferGraphic)
                                End If
                                If AppLay.NomiOFF = False Then
                                    ' The label anchor adds the offsets in real units and keeps
                                    ' the point's height.
                                    App(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Pos.x + .OffsetX - OrigineVista3D.x, .Pos.y + .OffsetY - OrigineVista3D.y, .Pos.z - OrigineVista3D.z))
                                    App(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Pos.x + .OffsetX - OrigineVista3D.x, .Pos.y + .OffsetY - OrigineVista3D.y, .Pos.z - OrigineVista3D.z))
                                    ' The label size follows zoom. Example: HFont 2000, CharFact 1
                                    ' and FattScreen3D 10 give 10. Sizes of 0.1 or less, or 3000
                                    ' or more, hide the label.
                                    Esponente = .HFont / 1000 * CharFact * FattScreen3D / 2
                                    If Esponente > 0.1 And Esponente < 3000 Then
                                        ' A new font is made for each labelled point and the
                                        ' previous one is disposed.
                                        Fontina.Dispose() : Fontina = New Font(.NomeFont, Esponente, FontStyle.Regular)
                                        ValTesto = .Etichetta.Replace("[nome]", .Nome).Replace("[descrizione]", .Descrizione).Replace("[codice]", .Code). _
                                        Replace("[coordx]", MyOutFormat(.Pos.x, dec_coordScreen, 0)).Replace("[coordy]", MyOutFormat(.Pos.y, dec_coordScreen, 0)). _
                                        Replace("[quota]", MyOutFormat(.Pos.z, dec_quotaScreen, 0)).Replace("[layer]", AppLay.Nome).Replace("[sqmx]", MyOutFormat(.sqmX, dec_scarti, 0)). _
                                        Replace("[sqmy]", MyOutFormat(.sqmY, dec_scarti, 0)).Replace("[sqmz]", MyOutFormat(.sqmZ, dec_scarti, 0))
                                        ' Each non-blank line moves down 1.3 × the font size.
                                        ' Blank lines are skipped without moving.
                                        For j = 1 To estrai(vbNewLine, ValTesto)
                                            If StrEstr(j - 1).Trim() <> "" Then
                                                BufferGraphic.DrawString(StrEstr(j - 1), Fontina, SolidBrush, App(0))
                                                App(0).Y = App(0).Y + Esponente * 1.3
                                            End If
                                        Next
                                    End If
                                End If
                                ' Tipo from 101 to 200 gets a filled disc, and from 201 to 300 a
                                ' ring. Both are drawn after the label, so they lie over it.
                                If .Tipo > 100 And .Tipo <= 200 Then
                                    'Cerchio Pieno
                                    SolidBrush.Color = Color.Blue
                                    ' Symbol diameter is DimSimb / 4 * FattScreen3D, centred by
                                    ' subtracting half of it. Example: DimSimb 8 with FattScreen3D
                                    ' 10 gives 20 px.
                                    BufferGraphic.FillEllipse(SolidBrush, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Pos.x - OrigineVista3D.x, .Pos.y - OrigineVista3D.y, .Pos.z - OrigineVista3D.z)) - CType(.DimSimb / 8 * FattScreen3D, Single), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Pos.x - OrigineVista3D.x, .Pos.y - OrigineVista3D.y, .Pos.z - OrigineVista3D.z)) - CType(.DimSimb / 8 * FattScreen3D, Single), CType(.DimSimb / 4 * FattScreen3D, Single), CType(.DimSimb / 4 * FattScreen3D, Single))
                                ElseIf .Tipo > 200 And .Tipo <= 300 Then
                                    'Cerchio Vuoto
                                    Penna1.Color = Color.Blue
                                    ' The ring uses Penna1 recoloured blue. The point that follows
                                    ' sets its own pen colour again.
                                    BufferGraphic.DrawEllipse(Penna1, RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Pos.x - OrigineVista3D.x, .Pos.y - OrigineVista3D.y, .Pos.z - OrigineVista3D.z)) - CType(.DimSimb / 8 * FattScreen3D, Single), RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Pos.x - OrigineVista3D.x, .Pos.y - OrigineVista3D.y, .Pos.z - OrigineVista3D.z)) - CType(.DimSimb / 8 * FattScreen3D, Single), CType(.DimSimb / 4 * FattScreen3D, Single), CType(.DimSimb / 4 * FattScreen3D, Single))
                                End If
                            Else
                                ' This branch measures with the PtDimEtic font set before the
                                ' loop, because Fontina changes only in the other branch.
                                ValTesto = .Etichetta.Replace("[nome]", .Nome).Replace("[descrizione]", .Descrizione).Replace("[codice]", .Code). _
                                        Replace("[coordx]", MyOutFormat(.Pos.x, dec_coordScreen, 0)).Replace("[coordy]", MyOutFormat(.Pos.y, dec_coordScreen, 0)). _
                                        Replace("[quota]", MyOutFormat(.Pos.z, dec_quotaScreen, 0)).Replace("[layer]", AppLay.Nome).Replace("[sqmx]", MyOutFormat(.sqmX, dec_scarti, 0)). _
                                        Replace("[sqmy]", MyOutFormat(.sqmY, dec_scarti, 0)).Replace("[sqmz]", MyOutFormat(.sqmZ, dec_scarti, 0))
                                ' The whole label is measured at once, so the box fits every line.
                                SizeT = BufferGraphic.MeasureString(ValTesto, Fontina)
                                App(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, Seno, S1, Coseno, C1, .Pos.x - OrigineVista3D.x, .Pos.y - OrigineVista3D.y, .Pos.z - OrigineVista3D.z))
                                App(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, Seno, S1, Coseno, C1, .Pos.x - OrigineVista3D.x, .Pos.y - OrigineVista3D.y, .Pos.z - OrigineVista3D.z))
                                ' Here the box colour always comes from the layer. ColoreTxt and
                                ' ColoreSimb are not read.
                                Colore = AppLay.colore
                                If OldColore <> Colore Then
                                    ' Alpha 160 lets the drawing show through the label
                                    ' background.
                                    SolidBrush.Color = Color.FromArgb(160, CType(ColorTable(Colore).R, Integer), CType(ColorTable(Colore).G, Integer), CType(ColorTable(Colore).B, Integer))
                                Else
                                    OldColore = Colore
                                End If
                                ' A 6 × 6 px red square centred on the point. The label box starts
                                ' 3 px right and below it.
                                BufferGraphic.FillRectangle(Brushes.Red, App(0).X - 3, App(0).Y - 3, 6, 6)
                                If AppLay.NomiOFF = False Then
                                    ' The box is drawn at the measured size, 3 px right and below
                                    ' the point, with the current pen as its border.
                                    BufferGraphic.FillRectangle(SolidBrush, App(0).X + 3, App(0).Y + 3, SizeT.Width, SizeT.Height)
                                    BufferGraphic.DrawRectangle(Penna1, App(0).X + 3, App(0).Y + 3, SizeT.Width, SizeT.Height)
                                    ' The text is always black, drawn inside the box.
                                    BufferGraphic.DrawString(ValTesto, Fontina, Brushes.Black, App(0).X + 3, App(0).Y + 3)
                                End If
                            End If
                            ' The highlight and grips are drawn after the label, so they lie on
                            ' top.
                            If .Sel = True Then
                                EvidenziaPuntoTopo3D(I, BufferGraphic)
                                If VarCmdP = "" Then PuntiNotevoliPuntoTopo3D(I, BufferGraphic)
                            End If
                        End If
                    End If
                End If
            End With
        Next
        ' Outlines are drawn over the survey points.
        Grafica3D.DisegnaContorni(BufferGraphic, SolidBrush, FilledBrush, Penna1, Penna2)
        ' Penna2 goes back to a plain grey pen for the grid and icons that follow.
        Penna2.Dispose() : Penna2 = New Pen(Color.Gray)
        Penna2.Width = 1
        Penna2.DashStyle = Drawing2D.DashStyle.Solid
        ' For views above 100 gradians the grid is drawn last, over points and contours.
        If btnGrid3D.Checked And AngVert > 100 Then
            Grafica3D.DisegnaGriglia(MinX_V3D, MaxX_V3D, MinY_V3D, MaxY_V3D, MinZ_V3D, MaxZ_V3D, BufferGraphic, 1)
        End If
        ' The axis icon and cube are drawn last of all, so nothing covers them.
        If IconaAssi = True Then
            Grafica3D.DisegnaIconaAssi3D(BufferGraphic)
            Grafica3D.DisegnaCubo3D(BufferGraphic)

        End If


        ' Every pen, brush, path and font made in this method is disposed here. Penna2 is the
        ' replacement created above.
        Penna1.Dispose() : Penna2.Dispose() : PennaGriglia2.Dispose() : SolidBrush.Dispose() : PathDisegno.Dispose() : PathMotivi.Dispose() : Fontina.Dispose() : FilledBrush.Dispose()
        ClassiColori = Nothing
        Grafica3D = Nothing
        ' The copy to the control happens only after all drawing into the buffer is finished.
        If NoVideo = False Then
            ' Unless NoVideo is set, BufferBitmap3D is copied onto the control.
            If BufferBitmap3D IsNot Nothing Then
                ' The Using block disposes the control's Graphics right after the single
                ' DrawImage.
                Using g As Graphics = PicCAD3D.CreateGraphics()
                    g.DrawImage(BufferBitmap3D, 0, 0)
                End Using
            End If
        End If


        ' Screen y grows downward, so FinY3D gives the lower real Y and 0 the upper.
        If VistaPanoramica = True And ThpFinCAD = CAD_3D Then
            frm_vistapanor.MinRiqX = ScreenToRealX3D(0)
            frm_vistapanor.MinRiqY = ScreenToRealY3D(FinY3D)
            frm_vistapanor.MaxRiqX = ScreenToRealX3D(FinX3D)
            frm_vistapanor.MaxRiqY = ScreenToRealY3D(0)
            ' The overview receives the same distance, angles, origin and Elevazione that this
            ' redraw used.
            frm_vistapanor.DistPtoVis = DistPtoVis
            frm_vistapanor.AngOriz = AngOriz
            frm_vistapanor.AngVert = AngVert
            frm_vistapanor.OrigineVista3DX = OrigineVista3D.x
            frm_vistapanor.OrigineVista3DY = OrigineVista3D.y
            frm_vistapanor.OrigineVista3DZ = OrigineVista3D.z
            ' Elevazione is converted to Single for the overview form.
            frm_vistapanor.Elevazione = CSng(Elevazione)
            ' The overview is redrawn with False at the end of every 3D redraw while it is open
            ' and the 3D view is active.
            frm_vistapanor.DisegnaVistaPanoramica(False)
        End If
    End Sub
#End Region
End Class
