' Implements layer and drawing-entity commands of the form: isolating, showing or unlocking
' layers, moving items to the active layer, taking the active layer from a picked item, exploding
' entities into lines, and reordering entities. Most commands run in two passes driven by the
' shared VarCmdS field. With VarCmdS = 1 the command string feeds a selection routine. With
' VarCmdS = 2 and the confirmation string from message 601, the change is applied to the selected
' items and VarCmdS returns to 1. Before each change, either MemUndo (opened by ReindirFileUndo)
' gets a record starting with a Short operation code and ThpFinCAD, or MemUndoPropLayer saves the
' layer state. Each command ends by refreshing the layer list or calling RigeneraGrafica so the
' view matches the document.
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm


    ''' <summary>
    ''' Hides every layer, then shows only those holding at least one selected drawing entity or
    ''' topographic point. Each item's Layer value is used as an index into cLayer, so a selected
    ''' item on layer 3 turns layer 3 visible whatever its earlier state.
    ''' </summary>
    Private Sub IsolaLayerSelezionati(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim doc As CubeDoc.CubeDocument
        doc = getActiveDocument()
        Dim cLayer As CubeDoc.CubeLayers = doc.GetLayers
        Dim ptopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo
        If VarCmdS = 1 Then
            SelezioneGenerale(StriCmd)
        ElseIf VarCmdS = 2 And (StriCmd = MsgLoader.GetMsg(601)) Then
            ' With nothing selected, the command warns and drops VarCmdS back by one, so the next
            ' input is treated as selection again instead of confirmation.
            If Not SelezioneAttiva(3) Then
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS -= 1
                Exit Sub
            End If
            VarCmdS = 2
            Dim i As Integer
            ' Layer properties are saved before SetAllVisible, so undo can restore the visibility
            ' each layer had before isolating.
            MemUndoPropLayer()
            'Rende invisibile tutti i layer
            cLayer.SetAllVisible(False)
            'Individua ed isola i layer di disegni e punti topo selezionati
            'Disegni
            Dim numEnt As Integer = entGrafiche.GetCount
            ' Selection flags are cleared as each item is used, so the command consumes the
            ' selection.
            For i = 1 To numEnt
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                If ent.Sel Then
                    cLayer.LayerByIndex(ent.Layer).visibile = True
                    ent.Sel = False
                End If
            Next i
            Dim numPt As Integer = ptopo.GetCount
            For i = 1 To numPt
                Dim ptAct As CubeDoc.CubePuntoTopo = ptopo.PointByIndex(i)
                If ptAct.Sel Then
                    cLayer.LayerByIndex(ptAct.Layer).visibile = True
                    ptAct.Sel = False
                End If
            Next i
            ' The layer list is repopulated before redrawing so it shows the new visibility.
            PopolaListaLayer()
            RigeneraGrafica(False)
            VarCmdS = 1
        End If

    End Sub

    ''' <summary>
    ''' Moves selected drawing entities onto LayerActive and, after asking the user, selected
    ''' topographic points too. Each group gets its own undo record: code 19 for entities and code
    ''' 34 for points. Each record holds a count followed by per-item data written by the
    ''' MemorizzaDatiUndo routines.
    ''' </summary>
    Private Sub SpostaSuLayerCorrente(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim doc As CubeDoc.CubeDocument
        doc = getActiveDocument()
        Dim cLayer As CubeDoc.CubeLayers = doc.GetLayers
        Dim ptopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo
        If VarCmdS = 1 Then
            SelezioneGenerale(StriCmd)
        ElseIf VarCmdS = 2 And (StriCmd = MsgLoader.GetMsg(601)) Then
            If Not SelezioneAttiva(3) Then
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS -= 1
                Exit Sub
            End If
            VarCmdS = 2
            Dim i, Num As Integer
            'Memorizza i numeri delle entità selezionate
            ReindirFileUndo()
            ' The header is the operation code and the view type. Seek then skips four bytes as a
            ' placeholder for the count, which is only known after the loop.
            MemUndo.Write(CType(19, Short))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Seek(4, IO.SeekOrigin.Current)
            Num = 0
            Dim numEnt As Integer = entGrafiche.GetCount
            ' Num is not incremented in this loop; any change to it comes from
            ' MemorizzaDatiUndoCAD, so the count written after the loop is whatever that call
            ' leaves.
            For i = 1 To numEnt
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                If ent.Sel Then
                    ' The undo routine is called before ent.Layer changes, so it sees the entity
                    ' as it was before the move.
                    MemorizzaDatiUndoCAD(Num, ent, i)
                    ent.Layer = LayerActive
                    ent.Sel = False
                End If
            Next i
            ' Returns to byte 4 to overwrite the placeholder with the real count, then closes the
            ' stream; writing another record needs another ReindirFileUndo.
            MemUndo.Seek(4, IO.SeekOrigin.Begin)
            MemUndo.Write(Num)
            MemUndo.Close()
            ' Points are handled only if some are selected. Answering No leaves their layers
            ' unchanged but still clears their selection, so no point stays selected either way.
            If SelezioneAttiva(2) Then
                If MessageBox.Show(MsgLoader.GetMsg(1757), MsgLoader.GetMsg(732), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ReindirFileUndo()
                    MemUndo.Write(CType(34, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, IO.SeekOrigin.Current)
                    Num = 0
                    Dim numPt As Integer = ptopo.GetCount
                    For i = 1 To numPt
                        Dim ptAct As CubeDoc.CubePuntoTopo = ptopo.PointByIndex(i)
                        If ptAct.Sel Then
                            MemorizzaDatiUndoPuntiTopo(Num, ptAct, i)
                            ptAct.Layer = LayerActive
                            ptAct.Sel = False
                        End If
                    Next i
                    MemUndo.Seek(4, IO.SeekOrigin.Begin)
                    MemUndo.Write(Num)
                    MemUndo.Close()
                Else
                    Dim numPt As Integer = ptopo.GetCount
                    For i = 1 To numPt
                        ptopo.PointByIndex(i).Sel = False
                    Next i
                End If
            End If
            RigeneraGrafica(False)
            VarCmdS = 1
        End If
    End Sub

    ''' <summary>
    ''' Makes LayerActive equal to the layer of a single picked item, entirely within the VarCmdS =
    ''' 1 pass with no confirmation step. Candidates are tried in a fixed priority: topographic
    ''' point, drawing entity, contour, then raster image in plan view only. The first hit wins and
    ''' later kinds are not tested. Each hit writes undo code 18 holding the previous LayerActive
    ''' before it is replaced.
    ''' </summary>
    Private Sub LayerDaEntita(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        ''''''''''''''''''''''''''''''''''''''''''''
        'Cerca il contorno e porta il suo layer a disegno corrente
        ''''''''''''''''''''''''''''''''''''''''''''
        Dim doc As CubeDoc.CubeDocument
        doc = getActiveDocument()
        Dim cLayer As CubeDoc.CubeLayers = doc.GetLayers
        Dim ptopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo
        Dim cCont As CubeDoc.CubeContorni = doc.GetContorni
        Dim cRaster As CubeDoc.CubeEntRaster = doc.GetEntRaster
        If VarCmdS = 1 Then
            'Selezione singolo punto topografico
            Dim pmou As CubeDoc.Types.co3d, Mou As Short, indPvis As Integer
            ' This call also fills pmou and Mou from StriCmd; the entity, contour and raster tests
            ' below reuse those values, so it must run first.
            If SelezionaSingoloPuntoTopo(StriCmd, pmou, Mou, indPvis) Then
                If indPvis > 0 Then
                    ReindirFileUndo()
                    MemUndo.Write(CType(18, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Write(LayerActive)
                    MemUndo.Close()
                    LayerActive = ptopo.PointByIndex(indPvis).Layer
                    PopolaListaLayer()
                Else
                    'Selezione singola entità CAD
                    Dim indCad As Integer, subEnt As Integer
                    ' A zero indCad means no entity was hit, which moves the search on to
                    ' contours.
                    If SelezionaSingolaEntCAD(entGrafiche, StriCmd, Mou, indCad, subEnt, pmou) Then
                        If indCad > 0 Then
                            ReindirFileUndo()
                            MemUndo.Write(CType(18, Short))
                            MemUndo.Write(ThpFinCAD)
                            MemUndo.Write(LayerActive)
                            MemUndo.Close()
                            LayerActive = entGrafiche.EntDisPiantaByIndex(indCad).Layer
                            PopolaListaLayer()
                        Else
                            'Selezione singolo contorno
                            If SelezionaSingoloContorno(StriCmd, Mou, indCad, subEnt, pmou) Then
                                If indCad > 0 Then
                                    ReindirFileUndo()
                                    MemUndo.Write(CType(18, Short))
                                    MemUndo.Write(ThpFinCAD)
                                    MemUndo.Write(LayerActive)
                                    MemUndo.Close()
                                    LayerActive = cCont.ContornoByIndex(indCad).layer
                                    PopolaListaLayer()
                                Else
                                    'Selezione singolo contorno raster
                                    If ThpFinCAD = CAD_PIANTA Then
                                        Dim xp As Single = RealToScreenX(pmou.x)
                                        Dim yp As Single = RealToScreenY(pmou.y)
                                        Dim numImg As Short = IndiceImmagine(xp, yp)
                                        If numImg <> -1 Then
                                            ReindirFileUndo()
                                            MemUndo.Write(CType(18, Short))
                                            MemUndo.Write(ThpFinCAD)
                                            MemUndo.Write(LayerActive)
                                            MemUndo.Close()
                                            LayerActive = cRaster.EntRasterByIndex(numImg).Layer
                                            PopolaListaLayer()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs in one step without selection. It saves layer properties for undo, then makes every
    ''' layer visible and refreshes the list and the drawing.
    ''' </summary>
    Private Sub AttivaTuttiLayer()
        Dim cLayer As CubeDoc.CubeLayers = getActiveDocument().GetLayers
        MemUndoPropLayer()
        'Attiva tutti i layer
        cLayer.SetAllVisible(True)
        PopolaListaLayer()
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Follows the same save-change-refresh steps as AttivaTuttiLayer but clears the lock state of
    ''' every layer instead of changing visibility.
    ''' </summary>
    Private Sub SbloccaTuttiLayer()
        Dim cLayer As CubeDoc.CubeLayers = getActiveDocument().GetLayers
        MemUndoPropLayer()
        'sblocca tutti i layer Cad
        cLayer.SetAllLocked(False)
        PopolaListaLayer()
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Breaks selected drawing entities and contours into separate line entities, plus a text for
    ''' dimensions, all placed on LayerActive. The first pass builds the selection by property
    ''' filter or by clicks, which toggle single entities or blocks, select a contour, or record a
    ''' first point. The confirming pass creates the pieces.
    ''' </summary>
    Private Sub EsplodiCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim doc As CubeDoc.CubeDocument
        doc = getActiveDocument()
        Dim cLayer As CubeDoc.CubeLayers = doc.GetLayers
        Dim ptopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo
        Dim cCont As CubeDoc.CubeContorni = doc.GetContorni
        Dim mx, my As Single
        Dim subEnt, indCad As Integer
        If VarCmdS = 1 Then
            ' The command string from message 1134 switches to selection by properties instead of
            ' a click.
            If StriCmd = MsgLoader.GetMsg(1134) Then
                SelezioneConProprieta()
            Else
                Dim pMouse As CubeDoc.Types.co3d, tastoMouse As Short, valore As Double = 0, strivalore As String = ""
                If EstraiCoordinate(StriCmd, pMouse, tastoMouse, valore, strivalore) Then
                    ' In plan view, real coordinates map straight to screen; in 3D view they are
                    ' first made relative to OrigineVista3D. A zero indCad afterwards means no
                    ' entity was hit.
                    If ThpFinCAD = CAD_PIANTA Then
                        mx = RealToScreenX(pMouse.x)
                        my = RealToScreenY(pMouse.y)
                        SelezioneCAD(mx, my, indCad, subEnt, 0)
                    ElseIf ThpFinCAD = CAD_3D Then
                        mx = RealToScreenX3D(pMouse.x - OrigineVista3D.x)
                        my = RealToScreenY3D(pMouse.y - OrigineVista3D.y)
                        SelezioneCAD3D(mx, my, indCad, subEnt, 0)
                    End If
                    If indCad > 0 Then
                        Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(indCad)
                        ' Without Shift, the click adds the entity to the selection and, if it
                        ' belongs to a block (NumBlocco > 0), every entity of that block; with
                        ' Shift it removes them. Adding only highlights the selection, while
                        ' removing redraws everything through RigeneraGrafica.
                        If Not ShiftPress Then
                            ent.Sel = True
                            If ent.NumBlocco > 0 Then
                                SelezionaBlocco(entGrafiche, ent.NumBlocco)
                            End If
                            EvidenziaSelezione()
                        Else
                            ent.Sel = False
                            If ent.NumBlocco > 0 Then
                                ToglieSelezioneBlocco(entGrafiche, ent.NumBlocco)
                            End If
                            RigeneraGrafica(False)
                        End If
                    Else
                        If ThpFinCAD = CAD_PIANTA Then
                            mx = RealToScreenX(pMouse.x)
                            my = RealToScreenY(pMouse.y)
                            SelezionaContorno(mx, my, indCad, subEnt)
                        ElseIf ThpFinCAD = 2 Then

                        ElseIf ThpFinCAD = CAD_3D Then
                            mx = RealToScreenX3D(pMouse.x - OrigineVista3D.x)
                            my = RealToScreenY3D(pMouse.y - OrigineVista3D.y)
                            SelezionaContorno3D(mx, my, indCad, subEnt)
                        End If
                        If indCad > 0 Then
                            cCont.ContornoByIndex(indCad).Sel = True
                            If ThpFinCAD = CAD_PIANTA Then
                                EvidenziaContorno2D(indCad, BufferGraphicPianta)
                            ElseIf ThpFinCAD = CAD_3D Then
                                EvidenziaContorno3D(indCad, BufferGraphic3D)
                            End If
                        Else
                            ' On an empty click, the point is kept in P1Click (in 3D relative to
                            ' OrigineVista3D, like the picks above) and SelFin is set to True.
                            If ThpFinCAD = CAD_PIANTA Then
                                P1Click = pMouse
                            ElseIf ThpFinCAD = 2 Then

                            ElseIf ThpFinCAD = CAD_3D Then
                                P1Click.x = pMouse.x - OrigineVista3D.x
                                P1Click.y = pMouse.y - OrigineVista3D.y
                            End If
                            SelFin = True
                        End If
                    End If
                End If
            End If
        ElseIf VarCmdS = 2 And (StriCmd = MsgLoader.GetMsg(601)) Then
            Dim i As Integer, nvCng As Integer
            Dim numEnt As Integer = entGrafiche.GetCount
            'salva gli elementi cancell per l'undo
            ReindirFileUndo()
            MemUndo.Write(CType(40, Short))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Write(numEnt)
            MemUndo.Close()
            nvCng = 0
            ' numEnt is read once, so the loop bound does not grow as pieces are added. Original
            ' entities are only deselected; the pieces are added alongside them, and nvCng counts
            ' every piece created.
            For i = 1 To numEnt
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                If ent.Sel Then
                    Select Case ent.Tipo
                        Case 7          'campitura
                            If ent.TipoLin > 0 Then
                                For subEnt = ent.Num + 1 To ent.Vertex.GetUpperBound(0) Step 2
                                    nvCng += 1
                                    Dim nvEnt As CubeDoc.Types.Disegno
                                    nvEnt = entGrafiche.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
                                    nvEnt.Tipo = 1
                                    nvEnt.Colore = ent.Colore
                                    nvEnt.TipoLin = 1                           'linea tratteggiata
                                    nvEnt.Layer = LayerActive
                                    nvEnt.Spessore = 1
                                    ' Vertex arrays are sized (2) and filled from index 1,
                                    ' matching the 1-based vertex use throughout, with Num = 2.
                                    nvEnt.Vertex = New CubeDoc.Types.co3d(2) {}
                                    nvEnt.Vertex(1) = ent.Vertex(subEnt)
                                    nvEnt.Vertex(2) = ent.Vertex(subEnt + 1)
                                    nvEnt.Num = 2
                                Next subEnt
                            End If
                        Case 8          'polilinea
                            For subEnt = 1 To ent.Num - 1
                                nvCng += 1
                                Dim nvEnt As CubeDoc.Types.Disegno
                                nvEnt = entGrafiche.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
                                nvEnt.Tipo = 1
                                nvEnt.Colore = ent.Colore
                                nvEnt.TipoLin = ent.TipoLin
                                nvEnt.Layer = LayerActive
                                nvEnt.Spessore = ent.Spessore
                                nvEnt.Vertex = New CubeDoc.Types.co3d(2) {}
                                nvEnt.Vertex(1) = ent.Vertex(subEnt)
                                nvEnt.Vertex(2) = ent.Vertex(subEnt + 1)
                                nvEnt.Num = 2
                            Next subEnt
                        Case 9           'faccia 3D
                            ' The face is read as three vertices, with subEntNext wrapping 4 back
                            ' to 1 to give edges 1-2, 2-3 and 3-1.
                            For subEnt = 1 To 3
                                nvCng += 1
                                Dim subEntNext As Short
                                subEntNext = subEnt + 1
                                If subEntNext = 4 Then
                                    subEntNext = 1
                                End If
                                Dim nvEnt As CubeDoc.Types.Disegno
                                nvEnt = entGrafiche.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
                                nvEnt.Colore = ent.Colore
                                nvEnt.TipoLin = ent.TipoLin
                                nvEnt.Layer = LayerActive
                                nvEnt.Spessore = ent.Spessore
                                nvEnt.Vertex = New CubeDoc.Types.co3d(2) {}
                                nvEnt.Vertex(1) = ent.Vertex(subEnt)
                                nvEnt.Vertex(2) = ent.Vertex(subEntNext)
                                nvEnt.Num = 2
                            Next subEnt
                        Case 12         'quotatura
                            ' Pairs 1-2, 3-4 and 5-6 become lines only when their ends differ by
                            ' more than Teta in x or y, so near-zero segments are dropped.
                            For subEnt = 1 To 6 Step 2				'svincoli
                                If Math.Abs(ent.Vertex(subEnt).x - ent.Vertex(subEnt + 1).x) > Teta Or Math.Abs(ent.Vertex(subEnt).y - ent.Vertex(subEnt + 1).y) > Teta Then
                                    nvCng += 1
                                    Dim nvEnt As CubeDoc.Types.Disegno
                                    nvEnt = entGrafiche.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
                                    nvEnt.Colore = ent.Colore
                                    nvEnt.TipoLin = -1
                                    nvEnt.Layer = LayerActive
                                    nvEnt.Spessore = ent.Spessore
                                    nvEnt.Vertex = New CubeDoc.Types.co3d(2) {}
                                    nvEnt.Vertex(1) = ent.Vertex(subEnt)
                                    nvEnt.Vertex(2) = ent.Vertex(subEnt + 1)
                                    nvEnt.Num = 2
                                End If
                            Next subEnt
                            ' One text entity is always added per dimension. Its first vertex is
                            ' Vertex(9), its second takes x from Vertex(10).x and y from
                            ' Vertex(11).x, and its string is rebuilt by StringaQuotatura from the
                            ' dimension.
                            nvCng += 1
                            Dim nvEntt As CubeDoc.Types.Disegno
                            nvEntt = entGrafiche.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Text)
                            nvEntt.Colore = ent.Colore
                            nvEntt.TipoLin = 0
                            nvEntt.Layer = LayerActive
                            nvEntt.Spessore = 0
                            nvEntt.Flag = 0
                            nvEntt.Vertex = New CubeDoc.Types.co3d(2) {}
                            nvEntt.Vertex(1) = ent.Vertex(9)
                            nvEntt.Vertex(2).x = ent.Vertex(10).x
                            nvEntt.Vertex(2).y = ent.Vertex(11).x
                            nvEntt.Vertex(2).z = 0
                            nvEntt.Num = 2
                            nvEntt.StriNomi = ent.StriNomi
                            nvEntt.Stri = StringaQuotatura(ent)
                    End Select
                    ent.Sel = False
                End If
            Next i
            'Cambia la selezione per i contorni
            Dim numCont As Integer = cCont.GetCount
            For i = 1 To numCont
                Dim cont As CubeDoc.Contorno = cCont.ContornoByIndex(i)
                If cont.Sel Then
                    ' A selected contour with NumV vertices gives NumV - 1 lines; colour, line
                    ' type and thickness are set to -1 rather than copied.
                    For subEnt = 1 To cont.NumV - 1
                        nvCng += 1
                        Dim nvEnt As CubeDoc.Types.Disegno
                        nvEnt = entGrafiche.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
                        nvEnt.Tipo = 1
                        nvEnt.Colore = -1
                        nvEnt.TipoLin = -1
                        nvEnt.Layer = LayerActive
                        nvEnt.Spessore = -1
                        nvEnt.Vertex = New CubeDoc.Types.co3d(2) {}
                        nvEnt.Vertex(1) = cont.vertex(subEnt)
                        nvEnt.Vertex(2) = cont.vertex(subEnt + 1)
                        nvEnt.Num = 2
                    Next subEnt
                    cont.Sel = False
                End If
            Next i
            If SelezioneAttiva(2) Then
                MessageBox.Show(MsgLoader.GetMsg(1758), MsgLoader.GetMsg(1759), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                'Deseleziona tutti i punti (se vengono sparati col tasto destro del mouse gli elementi cad selezionati non punti vengono cmq deselezionati)
                ptopo.UnselectAll()
            End If
            'Rigenera la grafica
            RigeneraGrafica(False)
            ' Returns to the selection pass, shows a new instruction in LblIstruz and makes the
            ' confirmation string the default command.
            VarCmdS = 1
            LblIstruz.Text = MsgLoader.GetMsg(1173)
            VarCmdOpDef = MsgLoader.GetMsg(601)
        End If
    End Sub


    ''' <summary>
    ''' Moves selected drawing entities to the start of the entity list by swapping, keeping their
    ''' relative order. Walking forward, NewPosEnt is the next front slot and never exceeds i, so
    ''' the swapped-out entity lands at an index already passed and is not revisited. That displaced
    ''' entity takes the selected one's old slot, so unselected entities can change order: A B C D
    ''' with C selected becomes C B A D.
    ''' </summary>
    Private Sub OrdineSecondoPiCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        If VarCmdS = 1 Then
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)
        ElseIf VarCmdS = 2 And (StriCmd = MsgLoader.GetMsg(601)) Then
            If Not SelezioneAttiva(1) Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS -= 1
                Exit Sub
            End If
            Dim i, num, NewPosEnt As Integer
            'Memorizza gli indici delle entità selezionate
            ReindirFileUndo()
            MemUndo.Write(CType(28, Short))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Seek(4, IO.SeekOrigin.Current)
            num = 0
            NewPosEnt = 0
            Dim numEnt As Integer = entGrafiche.GetCount
            For i = 1 To numEnt
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                If ent.Sel Then
                    ent.Sel = False
                    ent = Nothing
                    NewPosEnt += 1
                    entGrafiche.SwapEntities(i, NewPosEnt)
                    num += 1
                    MemUndo.Write(i)
                    MemUndo.Write(NewPosEnt)
                End If
            Next i
            'Imposta il numero degli elementi
            MemUndo.Seek(4, IO.SeekOrigin.Begin)
            MemUndo.Write(num)
            MemUndo.Close()
            RigeneraGrafica(False)
            VarCmdS = 1
            LblIstruz.Text = MsgLoader.GetMsg(1177)
            VarCmdOpDef = MsgLoader.GetMsg(601)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors OrdineSecondoPiCAD: walking backward from the last entity, NewPosEnt starts one past
    ''' the end and steps down, so selected entities gather at the end of the list in their original
    ''' relative order. For example, A B C D with B selected swaps positions 2 and 4, giving A D C
    ''' B.
    ''' </summary>
    Private Sub OrdinePrimoPiCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        If VarCmdS = 1 Then
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)
        ElseIf VarCmdS = 2 And (StriCmd = MsgLoader.GetMsg(601)) Then
            If Not SelezioneAttiva(1) Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS -= 1
                Exit Sub
            End If
            Dim i, num, NewPosEnt As Integer
            'Memorizza gli indici delle entità selezionate
            ReindirFileUndo()
            MemUndo.Write(CType(28, Short))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Seek(4, IO.SeekOrigin.Current)
            num = 0
            NewPosEnt = entGrafiche.GetCount + 1
            ' The start value GetCount is evaluated once, before any swap.
            For i = entGrafiche.GetCount To 1 Step -1
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                If ent.Sel Then
                    ent.Sel = False
                    ent = Nothing
                    NewPosEnt -= 1
                    entGrafiche.SwapEntities(i, NewPosEnt)
                    num += 1
                    MemUndo.Write(i)
                    MemUndo.Write(NewPosEnt)
                End If
            Next i
            'Imposta il numero degli elementi
            MemUndo.Seek(4, IO.SeekOrigin.Begin)
            MemUndo.Write(num)
            MemUndo.Close()
            RigeneraGrafica(False)
            VarCmdS = 1
            LblIstruz.Text = MsgLoader.GetMsg(1175)
            VarCmdOpDef = MsgLoader.GetMsg(601)
        End If
    End Sub


End Class
