Imports System.Drawing.Drawing2D
Imports AppShared

Imports AppShared.GlobalColorTable

Public Class frm_selezione

    Dim drawSimb As New DrawSimbManager

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Runs before the lists are filled and before Load, so the placeholder texts are in place
        ' before anything compares against them.
        ApplicaMessaggi()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Dim myLineTable As CubeDoc.CubeLineTable = var_global.getActiveDocument().GetLineTable   ' Tipi di linea

        drawSimb.CaricaListaSimboli(ListSimboli)

        ' One item is added per line table entry, in table order, so a SelectedIndex equals the
        ' table index used by SelezioneEntitaCAD. Entries 17 to 29 show message text instead of
        ' the stored name. Entries 0 to 16 and those above 29 show the stored name.
        For i As Short = 0 To myLineTable.GetCount - 1
            If i < 17 Then
                Dim linea As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(i)
                ListTipiLinea.Items.Add(linea.Nome)
            Else

                Select Case i
                    Case 17
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1504))
                    Case 18
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1505))
                    Case 19
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1506))
                    Case 20
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1507))
                    Case 21
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1508))
                    Case 22
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1509))
                    Case 23
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1510))
                    Case 24
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1511))
                    Case 25
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1512))
                    Case 26
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1513))
                    Case 27
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1514))
                    Case 28
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1515))
                    Case 29
                        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1516))
                    Case Else
                        Dim linea As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(i)
                        ListTipiLinea.Items.Add(linea.Nome)
                End Select
            End If
        Next i

        ' This item is appended after all table entries, so it never shifts their positions. It
        ' sits at position GetCount and matches no table index. Load shows it as the initial
        ' choice, and the line-type filter rejects its text.
        ListTipiLinea.Items.Add(MsgLoader.GetMsg(1471))
        ' 1471=--Non definito--

        ListOpNomi.Items.Add(MsgLoader.GetMsg(1472))
        ListOpNomi.Items.Add(MsgLoader.GetMsg(1473))
        ListOpNomi.Items.Add(MsgLoader.GetMsg(1474))
        ListOpNomi.Items.Add(MsgLoader.GetMsg(1475))
        ListOpNomi.Items.Add(MsgLoader.GetMsg(1476))
        ' 1472=Che iniziano con
        ' 1473=Che terminano con
        ' 1474=Non contengono
        ' 1475=Maggiori di
        ' 1476=Minori di

        ListEnt.Items.Add(MsgLoader.GetMsg(1477))
        ListEnt.Items.Add(MsgLoader.GetMsg(1478))
        ListEnt.Items.Add(MsgLoader.GetMsg(1479))
        ListEnt.Items.Add(MsgLoader.GetMsg(1480))
        ListEnt.Items.Add(MsgLoader.GetMsg(1481))
        ListEnt.Items.Add(MsgLoader.GetMsg(1482))
        ListEnt.Items.Add(MsgLoader.GetMsg(1483))
        ListEnt.Items.Add(MsgLoader.GetMsg(854))
        ListEnt.Items.Add(MsgLoader.GetMsg(1484))
        ListEnt.Items.Add(MsgLoader.GetMsg(1485))
        ListEnt.Items.Add(MsgLoader.GetMsg(1486))
        ListEnt.Items.Add(MsgLoader.GetMsg(1487))
        ListEnt.Items.Add(MsgLoader.GetMsg(1488))
        ListEnt.Items.Add(MsgLoader.GetMsg(1489))
        ListEnt.Items.Add(MsgLoader.GetMsg(1490))
        ' 1477=  ---- Selezionare tipo di entità -----
        ' 1478=Linee
        ' 1479=Polilinee
        ' 1480=Cerchi
        ' 1481=Archi
        ' 1482=Punti
        ' 1483=Facce 3D
        ' 854 =Curve di livello
        ' 1484=Sezioni
        ' 1485=Sezioni multiple
        ' 1486=Profili
        ' 1487=Retini
        ' 1488=Quote
        ' 1489=Quote altimetriche
        ' 1490=Testi

        CaricaLibretti()
    End Sub

    Private Sub btn_sel_layer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_sel_layer.Click
        ' Seleziona il layer
        Dim layers As CubeDoc.CubeLayers = var_global.getActiveDocument().GetLayers   ' Elenco layer
        Dim apri_form_CAD As New ThpCAD

        Dim indice As Short = apri_form_CAD.IndexLayerSel()

        ' IndexLayerSel returns -1 when no layer is picked. The index goes to the hidden
        ' lbl_Index, and the visible label shows the layer name.
        If indice <> (-1) Then
            lbl_layer_pti.Text = layers.LayerByIndex(indice).Nome
            lbl_Index.Text = indice.ToString
        End If
    End Sub

    Private Sub btn_sel_colore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_sel_colore.Click
        ' Seleziona il colore

        Dim selcolor As New AppShared.frm_colori
        Dim colval As Short = selcolor.IndexColorSel()

        ' IndexColorSel returns -10 when no colour is picked. Otherwise the number written to the
        ' label is parsed later by the selection code.
        If colval <> -10 Then
            lbl_colore_txt.BackColor = GlobalColorTable.ColorTable(colval)
            lbl_colore_txt.Text = colval.ToString.Trim

            selcolor.checkBackgroundColor(colval, lbl_colore_txt)

        End If
        selcolor = Nothing
    End Sub

    Private Sub btnColorSimb_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnColorSimb.Click
        ' Seleziona il colore del simbolo

        Dim selcolor As New AppShared.frm_colori
        Dim colval As Short = selcolor.IndexColorSel()

        ' -10 means no colour was picked. The label keeps its previous colour and text.
        If colval <> -10 Then
            lbl_colore_simb.BackColor = GlobalColorTable.ColorTable(colval)
            lbl_colore_simb.Text = colval.ToString.Trim

            selcolor.checkBackgroundColor(colval, lbl_colore_simb)

        End If
        selcolor = Nothing
    End Sub

    Private Sub ListSimboli_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListSimboli.DrawItem

        drawSimb.ListSimboli_DrawItem(ListSimboli, sender, e)

    End Sub

    Private Sub btnSeleziona_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSeleziona.Click

        Dim entGrafiche As CubeDoc.CubeEntDisPianta = var_global.getActiveDocument().GetEntDisPianta   ' Entita da disegno
        ' The branch is chosen by the designer names of the tab pages. Renaming a page stops its
        ' selection from running.
        Select Case TabControl.SelectedTab.Name
            Case "TabPuntiTopo"
                ' Selezione dei punti topografici
                If SelezionePuntiTopo() Then
                    ' The dialog closes only when the selection returned True. On False it stays
                    ' open so the input can be corrected.
                    Me.Close()
                    Me.Dispose()
                End If
            Case "TabCAD"
                ' CAD entities are selected only when ThpFinCAD is 1 or 3. Otherwise the button
                ' does nothing and the dialog stays open.
                If var_global.ThpFinCAD = var_global.tipoDoc.Pianta Or var_global.ThpFinCAD = var_global.tipoDoc.Oblique Then
                    ' Selezione delle entità Cad
                    If SelezioneEntitaCAD(entGrafiche) Then
                        Me.Close()
                        Me.Dispose()
                    End If
                End If
        End Select
    End Sub

    Private Sub frm_selezione_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The frame size is the outer size minus the client area. It is added back so that the
        ' client area fits the buttons.
        Dim DiffW As Short = Me.Width - Me.ClientRectangle.Width
        Dim DiffH As Short = Me.Height - Me.ClientRectangle.Height

        ' The client area ends 12 pixels right of btnAnnulla and 6 pixels below it. With the
        ' designer layout that is 362 + 120 + 12 = 494 wide and 419 + 40 + 6 = 465 high.
        Me.Width = btnAnnulla.Left + btnAnnulla.Width + DiffW + 12
        Me.Height = btnAnnulla.Top + btnAnnulla.Height + DiffH + 6

        If TabletMode Then
            Me.Top = 0
        End If

        ' The combos were filled in the constructor, so setting Text here selects the matching
        ' placeholder item in the DropDownList combos. ListSimboli is a plain drop-down, so its
        ' text is only shown. The selection code tests these same texts to detect that nothing was
        ' chosen.
        ListSimboli.Text = MsgLoader.GetMsg(1470)
        ListTipiLinea.Text = MsgLoader.GetMsg(1471)
        ListEnt.Text = MsgLoader.GetMsg(1477)
        ListOpNomi.Text = MsgLoader.GetMsg(1472)
        ListLibretti.Text = MsgLoader.GetMsg(1491)

    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnnulla.Click
        ' Sets the shared Annulla flag. op_tabella resets the same flag after frm_tabCoord closes.
        Annulla = True
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btn_sel_layerCAD_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_sel_layerCAD.Click
        ' Seleziona il layer
        Dim layers As CubeDoc.CubeLayers = var_global.getActiveDocument().GetLayers   ' Elenco layer
        Dim apri_form_CAD As New ThpCAD
        Dim indice As Short = apri_form_CAD.IndexLayerSel()

        ' -1 means no layer was picked. The index kept in the hidden lbl_index_cad is what the
        ' layer filter parses.
        If indice <> (-1) Then
            lbl_layer_cad.Text = layers.LayerByIndex(indice).Nome
            lbl_index_cad.Text = indice.ToString
        End If
    End Sub

    Private Sub btn_sel_colore_ent_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_sel_colore_ent.Click
        ' Seleziona il colore

        Dim selcolor As New AppShared.frm_colori
        Dim colval As Short = selcolor.IndexColorSel()

        ' -10 means no colour was picked. The label text is the colour number later read by the
        ' colour filter.
        If colval <> -10 Then
            lbl_colore_ent.BackColor = GlobalColorTable.ColorTable(colval)
            lbl_colore_ent.Text = colval.ToString.Trim
            selcolor.checkBackgroundColor(colval, lbl_colore_ent)
        End If
        selcolor = Nothing
    End Sub

    ''' <summary>
    ''' Carica l'elenco dei libretti delle misure
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CaricaLibretti()
        ' Carica la listbox dei libretti
        Me.ListLibretti.Items.Clear()
        ' This placeholder is rejected by SelezionePuntiTopo, and Load shows it as the initial
        ' choice.
        Me.ListLibretti.Items.Add(MsgLoader.GetMsg(1491))

        Me.ListLibretti.Items.Add(MsgLoader.GetMsg(1492))

        ' Index 0 of LibrettiMisure is never listed. Only entries with idLibretto > 0 appear,
        ' after the two fixed items 1491 and 1492.
        For i As Short = 1 To LibrettiMisure.GetUpperBound(0)
            If LibrettiMisure(i).idLibretto > 0 Then
                Me.ListLibretti.Items.Add(LibrettiMisure(i).Titolo)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Effettua la seleziona delle entità CAD in base alla scelta dell'operatore
    ''' </summary>
    ''' <param name="entGrafiche">Oggetto di classe CubeEntDisPianta</param>
    ''' <returns>Ritorna il risultato della selezione che può essere positivo o negativo</returns>
    ''' <remarks></remarks>
    Private Function SelezioneEntitaCAD(ByVal entGrafiche As CubeDoc.CubeEntDisPianta) As Boolean

        ' Returns True to close the dialog. False keeps it open after a message about missing
        ' input, or silently when no option matches.
        Dim _doc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = _doc.GetLayers   ' Elenco layer
        Dim tipolinee As CubeDoc.CubeLineTable = _doc.GetLineTable   ' Elenco tipi di linea

        If Me.opLayerCAD.Checked = True Then

            ' Selezione delle entità appartenenti ad un layer

            If lbl_layer_cad.Text = MsgLoader.GetMsg(1455) Then
                ' 1455=Seleziona layer ...
                MessageBox.Show(MsgLoader.GetMsg(1493), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1493=Non è stato indicato alcun layer
                ' 458=CubeOffice

                Return False
            End If

            Dim indice As Short
            ' This is the layer index written by btn_sel_layerCAD_Click. The placeholder check
            ' above ensures a layer was picked, so the hidden designer value is never read.
            indice = System.Convert.ToInt16(lbl_index_cad.Text)
            ' Entities are indexed from 1 to GetCount. Filters only set Sel to True, so results
            ' add to what is already selected. Entities that are already selected, deleted (Tipo
            ' <= 0), or on a hidden or locked layer are skipped.
            For i As Integer = 1 To entGrafiche.GetCount
                Dim entcad As CubeDoc.Types.Disegno
                entcad = entGrafiche.EntDisPiantaByIndex(i)
                Dim layer As CubeDoc.Types.Layer
                layer = layers.LayerByIndex(entcad.Layer)

                If layer.visibile = True And layer.bloccato = False Then
                    ' Layer visisbile e sbloccato

                    If entcad.Sel = False And entcad.Tipo > 0 Then
                        ' Entità non selezionata e non cancellata
                        If entcad.Layer = indice Then
                            entcad.Sel = True
                        End If

                    End If

                End If

            Next i
            Return True

        ElseIf Me.opColoreCAD.Checked = True Then

            ' Selezione delle entità di un determinato colore

            If lbl_colore_ent.Text = MsgLoader.GetMsg(1453) Then
                ' 1453=Seleziona colore ...
                MessageBox.Show(MsgLoader.GetMsg(1494), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1494=Non è stato indicato alcun colore
                ' 458=CubeOffice

                Return False
            End If

            Dim index As Short
            ' Once the placeholder is gone, the label holds the colour number written by
            ' btn_sel_colore_ent_Click, which parses as Int16.
            index = System.Convert.ToInt16(lbl_colore_ent.Text)
            ' Colour -1 means ByLayer. In that case the layer's colour is compared instead of the
            ' entity's own colour.
            For i As Integer = 1 To entGrafiche.GetCount
                Dim entcad As CubeDoc.Types.Disegno
                entcad = entGrafiche.EntDisPiantaByIndex(i)
                Dim layer As CubeDoc.Types.Layer
                layer = layers.LayerByIndex(entcad.Layer)

                If layer.visibile = True And layer.bloccato = False Then
                    ' Layer visisbile e sbloccato

                    If entcad.Sel = False And entcad.Tipo > 0 Then
                        ' Entità non selezionata e non cancellata
                        If entcad.Colore = -1 Then
                            ' Colore di tipo ByLayer
                            If layer.colore = index Then
                                entcad.Sel = True
                            End If
                        Else
                            ' Colore non di tipo ByLayer
                            If entcad.Colore = index Then
                                entcad.Sel = True
                            End If
                        End If

                    End If

                End If

            Next i
            Return True

        ElseIf Me.opTipoLinCAD.Checked = True Then

            ' Selezione delle entità di un determinato tipo linea

            If ListTipiLinea.Text = MsgLoader.GetMsg(1471) Then
                ' 1471=--Non definito--
                MessageBox.Show(MsgLoader.GetMsg(1495), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1495=Non è stato indicato alcun tipo di linea
                ' 458=CubeOffice

                Return False
            End If

            Dim index As Short
            ' The chosen position is used directly as a line table index, so ListTipiLinea must
            ' stay in line-table order with exactly one item per entry.
            index = System.Convert.ToInt16(ListTipiLinea.SelectedIndex)
            ' TipoLin -1 means the type comes from the layer's tipo_linea. In both cases the
            ' stored value is a Tipo code. It is looked up in the table to find its position j,
            ' which is then compared with the chosen index. A code that is not in the table
            ' matches nothing.
            For i As Integer = 1 To entGrafiche.GetCount
                Dim entcad As CubeDoc.Types.Disegno
                entcad = entGrafiche.EntDisPiantaByIndex(i)
                Dim layer As CubeDoc.Types.Layer
                layer = layers.LayerByIndex(entcad.Layer)

                If layer.visibile = True And layer.bloccato = False Then
                    ' Layer visisbile e sbloccato

                    If entcad.Sel = False And entcad.Tipo > 0 Then
                        ' Entità non selezionata e non cancellata

                        If entcad.TipoLin = -1 Then
                            ' Se il tipo è ByLayer
                            For j As Short = 0 To tipolinee.GetCount - 1
                                ' Controlla se il tipo di linea esiste tra quelli definiti nella line table
                                If tipolinee.LineTypeByIndex(j).Tipo = layer.tipo_linea Then
                                    ' Il tipo di linea esiste
                                    If index = j Then
                                        entcad.Sel = True

                                        Exit For
                                    End If
                                End If
                            Next j

                        Else
                            ' Se il tipo non è ByLayer
                            For j As Short = 0 To tipolinee.GetCount - 1
                                ' Controlla se il tipo di linea esiste tra quelli definiti nella line table
                                If tipolinee.LineTypeByIndex(j).Tipo = entcad.TipoLin Then
                                    ' Il tipo di linea esiste
                                    If index = j Then
                                        entcad.Sel = True
                                        Exit For
                                    End If
                                End If
                            Next j
                        End If

                    End If

                End If

            Next i
            Return True

        ElseIf OpTipoEnt.Checked Then

            ' Delle entità di un certo tipo

            If ListEnt.Text = MsgLoader.GetMsg(1477) Then
                ' 1477=  ---- Selezionare tipo di entità -----
                MessageBox.Show(MsgLoader.GetMsg(1496), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1496=Non è stato indicato il tipo di entità
                ' 458=CubeOffice

                Return False
            End If

            For i As Integer = 1 To entGrafiche.GetCount

                Dim entcad As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                Dim layer As CubeDoc.Types.Layer = layers.LayerByIndex(entcad.Layer)

                If layer.visibile And layer.bloccato = False Then
                    ' Layer visibile e sbloccato
                    If entcad.Sel = False And entcad.Tipo > 0 Then
                        ' Entità non selezionata e non cancellata
                        Select Case ListEnt.Text
                            ' Cases are matched by displayed text. Each message must differ from
                            ' the others and from the 1477 placeholder, because the first Case
                            ' with equal text wins.
                            Case MsgLoader.GetMsg(1478)
                                ' 1478=Linee
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.Line Then
                                    ' E' una linea
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(1479)
                                ' 1479=Polilinee
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.Polyline Then
                                    ' E' una polilinea
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(1480)
                                ' 1480=Cerchi
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.Circle Then
                                    ' E' un cerchio
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(1481)
                                ' 1481=Archi
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.Arc Then
                                    ' E' un arco
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(1482)
                                ' 1482=Punti
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.Point Then
                                    ' E' un punto
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(1483)
                                ' 1483=Facce 3D
                                ' E' una faccia 3D
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.Face3D Then
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(854)
                                ' 854=Curve di livello
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.IsoLine Then
                                    ' E' una curva di livello
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(1484)
                                ' 1484=Sezioni
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.CrossSection Then
                                    ' E' una sezione
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(1485)
                                ' 1485=Sezioni multiple
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.MultipleCrossSection Then
                                    ' E' una sezione multipla
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(1486)
                                ' 1486=Profili
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.Profile Then
                                    ' E' un profilo
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(1487)
                                ' 1487=Retini
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.Hatch Then
                                    ' E' un retino
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(1488)
                                ' 1488=Quote
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.Dimension Then
                                    ' E' una quota
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(1489)
                                ' 1489=Quote altimetriche
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.ZDimension Then
                                    ' E' una quota altimetrica
                                    entcad.Sel = True
                                End If
                            Case MsgLoader.GetMsg(1490)
                                ' 1490=Testi
                                If entcad.Tipo = CubeDoc.Types.EntityTypeEnum.Text Then
                                    ' E' un testo
                                    entcad.Sel = True
                                End If

                        End Select

                    End If

                End If

            Next i
            Return True

        ElseIf Me.opTestiSovrap.Checked = True Then
            ' Seleziona i testi CAD sovrapposti tra loro

            SelezioneTestiSovrapposti(entGrafiche)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Seleziona la tipologia di punto topografico da operare (selezionare, annullare la selezione o rimuovere) e lo seleziona, lo annulla o lo rimuove
    ''' </summary>
    ''' <returns>Ritorna un oggetto boolean in funzione della selezione operata dall'utente</returns>
    ''' <remarks></remarks>
    Private Function SelezionePuntiTopo() As Boolean

        ' Every branch only sets Sel to True, so matches add to the current selection and nothing
        ' is deselected. True closes the dialog. False keeps it open, after a message when input
        ' is missing. Points are indexed from 1 to GetCount, and an empty Nome marks a deleted
        ' point.
        Dim _doc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = _doc.GetLayers   ' Elenco layer
        Dim puntiTopo As CubeDoc.CubePuntiTopo = _doc.GetPuntiTopo   ' Elenco punti topografici

        If opLayerPti.Checked = True Then
            ' Seleziona o deseleziona i punti appartenenti ad un certo layer
            If lbl_layer_pti.Text = MsgLoader.GetMsg(1455) Then
                MessageBox.Show(MsgLoader.GetMsg(1497), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1455=Seleziona layer ...
                ' 1497=Non è stato indicato il layer
                ' 458=CubeOffice
                Return False
            End If

            Dim indice As Short
            ' This is the layer index written by btn_sel_layer_Click. The placeholder check
            ' guarantees a pick happened before it is parsed.
            indice = System.Convert.ToInt16(lbl_Index.Text)
            ' This is the only point filter that matches on layer alone. Visibility, lock state
            ' and an empty name are not checked here.
            For i As Integer = 1 To puntiTopo.GetCount
                Dim puntoTopo As CubeDoc.CubePuntoTopo
                puntoTopo = puntiTopo.PointByIndex(i)
                If puntoTopo.Layer = indice Then
                    puntoTopo.Sel = True
                End If
            Next i

            Return True

        ElseIf opColorTxt.Checked = True Then
            ' Seleziona o deseleziona i punti che hanno un testo di un determinato colore

            If lbl_colore_txt.Text = MsgLoader.GetMsg(1453) Then
                ' 1453=Seleziona colore ...
                MessageBox.Show(MsgLoader.GetMsg(1498), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1498=Non è stato indicato il colore
                ' 458=CubeOffice
                Return False
            End If

            Dim index As Short
            index = System.Convert.ToInt16(lbl_colore_txt.Text)
            ' Text colour -1 means ByLayer, so the layer colour is used for those points.
            For i As Integer = 1 To puntiTopo.GetCount
                Dim puntoTopo As CubeDoc.CubePuntoTopo
                puntoTopo = puntiTopo.PointByIndex(i)
                Dim layer As CubeDoc.Types.Layer
                layer = layers.LayerByIndex(puntoTopo.Layer)
                If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                    ' Layer visisbile e sbloccato e punto topografico non cancellato 

                    If puntoTopo.ColoreTxt = -1 Then
                        ' Colore di tipo ByLayer
                        If layer.colore = index Then
                            puntoTopo.Sel = True
                        End If
                    Else
                        ' Colore non di tipo ByLayer
                        If puntoTopo.ColoreTxt = index Then
                            puntoTopo.Sel = True
                        End If
                    End If
                End If
            Next i
            Return True

        ElseIf opColorSimb.Checked = True Then
            ' Seleziona o deseleziona i punti che hanno un simbolo di un determinato colore

            If lbl_colore_simb.Text = MsgLoader.GetMsg(1453) Then
                ' 1453=Seleziona colore ...
                MessageBox.Show(MsgLoader.GetMsg(1498), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1498=Non è stato indicato il colore
                ' 458=CubeOffice
                Return False
            End If

            Dim index As Short
            index = System.Convert.ToInt16(lbl_colore_simb.Text)
            ' Symbol colour -1 means ByLayer, so the layer colour is used for those points.
            For i As Integer = 1 To puntiTopo.GetCount
                Dim puntoTopo As CubeDoc.CubePuntoTopo
                puntoTopo = puntiTopo.PointByIndex(i)
                Dim layer As CubeDoc.Types.Layer
                layer = layers.LayerByIndex(puntoTopo.Layer)
                If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                    ' Layer visisbile e sbloccato e punto topografico non cancellato 

                    If puntoTopo.ColoreSimb = -1 Then
                        ' Colore di tipo ByLayer
                        If layer.colore = index Then
                            puntoTopo.Sel = True
                        End If
                    Else
                        ' Colore non di tipo ByLayer
                        If puntoTopo.ColoreSimb = index Then
                            puntoTopo.Sel = True
                        End If
                    End If

                End If

            Next i
            Return True
        ElseIf opTipoSimbolo.Checked = True Then
            ' Seleziona o deseleziona i punti che hanno un simbolo di un certo tipo

            If ListSimboli.Text = MsgLoader.GetMsg(1470) Then
                ' 1470=----- Seleziona simbolo -----
                MessageBox.Show(MsgLoader.GetMsg(1499), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1499=Non è stato inserito il tipo di simbolo
                ' 458=CubeOffice
                Return False
            End If

            Dim index As Short
            ' The position in ListSimboli is compared directly with the point's Simbolo value, so
            ' the list filled by CaricaListaSimboli must follow symbol numbering. ListSimboli is
            ' not a DropDownList, so the placeholder check above reads its Text, not its index.
            index = ListSimboli.SelectedIndex
            For i As Integer = 1 To puntiTopo.GetCount
                Dim puntoTopo As CubeDoc.CubePuntoTopo
                puntoTopo = puntiTopo.PointByIndex(i)
                Dim layer As CubeDoc.Types.Layer
                layer = layers.LayerByIndex(puntoTopo.Layer)

                If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                    ' Layer visisbile e sbloccato e punto topografico non cancellato 

                    If puntoTopo.Simbolo = index Then
                        puntoTopo.Sel = True
                    End If
                End If

            Next i

            Return True

        ElseIf op_tabella.Checked Then
            ' Seleziona un punto topografico mediante la tabella punti

            frm_tabCoord.ListPunti.CheckBoxes = True
            ' The shared table form is switched to checkbox selection, with select and cancel
            ' buttons, before it is shown modally.
            frm_tabCoord.btn_close.Visible = False
            frm_tabCoord.btnAnnulla.Visible = True
            frm_tabCoord.btnSel.Visible = True
            frm_tabCoord.ShowDialog()

            ' Annulla is a shared flag that is set on cancel. It is reset here so a later run does
            ' not read the old cancel. btnAnnulla_Click sets the same flag.
            If Annulla Then
                Annulla = False
                Return False
            Else
                Return True

            End If

        ElseIf op_vicini.Checked Then
            ' Seleziona o deseleziona i punti topografici sovrapposti o vicini tra loro

            Dim raggio As Single
            ' Val always reads '.' as the decimal separator, whatever the culture, so a typed
            ' comma is turned into a point first. "0,5" becomes 0.5; without the replace Val would
            ' stop at the comma and give 0. Text with no leading number, such as "abc", gives 0.
            raggio = CSng(Val(txt_raggio_ric.Text.Replace(",", ".")))

            ' Zero, negative or non-numeric input falls back to Teta.
            If raggio <= 0 Then
                raggio = Teta
            End If

            ' Each pair of points is compared once, with j > i, so i stops at GetCount - 1. When a
            ' pair is within the radius, only the point at index i gets Sel. A point that is
            ' already selected is still compared with the others.
            For i As Integer = 1 To puntiTopo.GetCount - 1

                Dim puntoTopo As CubeDoc.CubePuntoTopo
                puntoTopo = puntiTopo.PointByIndex(i)
                Dim layer As CubeDoc.Types.Layer
                layer = layers.LayerByIndex(puntoTopo.Layer)

                If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                    ' Layer visisbile e sbloccato e punto topografico non cancellato 

                    For j As Integer = i + 1 To puntiTopo.GetCount
                        Dim puntoTopo_2 As CubeDoc.CubePuntoTopo
                        puntoTopo_2 = puntiTopo.PointByIndex(j)
                        Dim layer_2 As CubeDoc.Types.Layer
                        layer_2 = layers.LayerByIndex(puntoTopo_2.Layer)

                        If layer_2.visibile = True And layer_2.bloccato = False And puntoTopo_2.Nome <> "" Then
                            ' Layer visisbile e sbloccato e punto topografico non cancellato 

                            If Math.Sqrt((puntoTopo.Pos.x - puntoTopo_2.Pos.x) ^ 2 + (puntoTopo.Pos.y - puntoTopo_2.Pos.y) ^ 2) <= raggio Then
                                ' This is the plain distance in the drawing plane. Points (0,0)
                                ' and (3,4) are 5 apart, so they match when raggio is 5 or more.
                                puntoTopo.Sel = True
                            End If

                        End If

                    Next j

                End If

            Next i

            Return True

        ElseIf op_descriz.Checked Then
            ' Seleziona o deseleziona i punti topografici la cui descrizione contiene un certo testo

            Dim txtdesc As String   ' Testo da cercare 
            txtdesc = txt_descriz.Text

            If txtdesc = "" Then
                MessageBox.Show(MsgLoader.GetMsg(1500), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1500=Non è stato inserito alcun testo
                ' 458=CubeOffice
                Return False
            End If

            ' IndexOf > 0 misses a match at position 0, so StartsWith is tested as well. Together
            ' they mean "contains". Both comparisons are case-sensitive.
            For i As Integer = 1 To puntiTopo.GetCount
                Dim puntoTopo As CubeDoc.CubePuntoTopo
                puntoTopo = puntiTopo.PointByIndex(i)
                Dim layer As CubeDoc.Types.Layer
                layer = layers.LayerByIndex(puntoTopo.Layer)

                If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                    ' Layer visibile e sbloccato e punto topografico non cancellato 

                    If puntoTopo.Descrizione.IndexOf(txtdesc) > 0 Or puntoTopo.Descrizione.StartsWith(txtdesc) Then
                        ' La descrizione contiene il testo
                        puntoTopo.Sel = True
                    End If

                End If
            Next i
            Return True

        ElseIf op_codice.Checked Then
            ' Seleziona o deseleziona i punti topografici il cui "code" contiene un certo testo

            Dim txtcode As String   ' Testo da cercare 
            txtcode = txt_code.Text

            If txtcode = "" Then
                MessageBox.Show(MsgLoader.GetMsg(1501), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1501=Non è stato inserito alcun codice
                ' 458=CubeOffice
                Return False
            End If

            ' This is the same "contains" test as for descriptions, IndexOf > 0 or StartsWith, and
            ' it is case-sensitive. The exact-code option below ignores case.
            For i As Integer = 1 To puntiTopo.GetCount
                Dim puntoTopo As CubeDoc.CubePuntoTopo
                puntoTopo = puntiTopo.PointByIndex(i)
                Dim layer As CubeDoc.Types.Layer
                layer = layers.LayerByIndex(puntoTopo.Layer)

                If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                    ' Layer visibile e sbloccato e punto topografico non cancellato 

                    If puntoTopo.Code.IndexOf(txtcode) > 0 Or puntoTopo.Code.StartsWith(txtcode) Then
                        ' Il codice contiene il testo
                        puntoTopo.Sel = True
                    End If

                End If

            Next i

            Return True

        ElseIf op_codice_tutto.Checked Then
            ' Seleziona o deseleziona i punti topografici il cui "code" corrisponde ad un certo testo

            Dim txtcode As String   ' Testo da cercare 
            ' String.Compare with ignoreCase True matches regardless of case, so a typed "ab"
            ' matches a code stored as "AB" or as "ab".
            txtcode = txt_code_tutto.Text.ToUpper

            If txtcode = "" Then
                MessageBox.Show(MsgLoader.GetMsg(1501), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1501=Non è stato inserito alcun codice
                ' 458=CubeOffice
                Return False
            End If

            For i As Integer = 1 To puntiTopo.GetCount
                Dim puntoTopo As CubeDoc.CubePuntoTopo
                puntoTopo = puntiTopo.PointByIndex(i)
                Dim layer As CubeDoc.Types.Layer
                layer = layers.LayerByIndex(puntoTopo.Layer)

                If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                    ' Layer visibile e sbloccato e punto topografico non cancellato 

                    If (String.Compare(puntoTopo.Code, txtcode, True) = 0) Then
                        ' Il codice corrisponde al testo
                        puntoTopo.Sel = True
                    End If

                End If

            Next i

            Return True


        ElseIf opOpNomi.Checked Then
            ' Seleziona o deseleziona i punti topografici il cui nome soddisfa una certa condizione

            Dim num As String
            num = TxtOpNomi.Text  ' Testo da cercare 

            Dim text As String
            If num = "" Then
                MessageBox.Show(MsgLoader.GetMsg(1502), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1502=Non è stato inserito alcun valore
                ' 458=CubeOffice
                Return False
            Else
                ' The value is upper-cased, and StartsWith, EndsWith and IndexOf compare
                ' case-sensitively. A letter in a point name therefore matches only when it is
                ' stored in upper case.
                text = num.ToUpper
                ' The cases follow the order in which the constructor fills ListOpNomi. Load
                ' selects index 0 by default. Index -1 falls to Case Else and returns False with
                ' no message.
                Select Case ListOpNomi.SelectedIndex
                    Case 0
                        ' Che iniziano con
                        For i As Integer = 1 To puntiTopo.GetCount
                            Dim puntoTopo As CubeDoc.CubePuntoTopo
                            puntoTopo = puntiTopo.PointByIndex(i)
                            Dim layer As CubeDoc.Types.Layer
                            layer = layers.LayerByIndex(puntoTopo.Layer)

                            If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                                ' Layer visibile e sbloccato e punto topografico non cancellato 

                                If puntoTopo.Nome.StartsWith(text) Then
                                    ' Il nome inizia con 
                                    puntoTopo.Sel = True
                                End If

                            End If

                        Next i
                        Return True

                    Case 1
                        ' Che terminano con
                        For i As Integer = 1 To puntiTopo.GetCount
                            Dim puntoTopo As CubeDoc.CubePuntoTopo
                            puntoTopo = puntiTopo.PointByIndex(i)
                            Dim layer As CubeDoc.Types.Layer
                            layer = layers.LayerByIndex(puntoTopo.Layer)

                            If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                                ' Layer visibile e sbloccato e punto topografico non cancellato 

                                If puntoTopo.Nome.EndsWith(text) Then
                                    ' Il nome termina con 
                                    puntoTopo.Sel = True
                                End If

                            End If

                        Next i
                        Return True

                    ' This is the inverse test: every visible, unlocked, undeleted point whose
                    ' name does not contain the value is marked.
                    Case 2
                        ' Non contengono
                        For i As Integer = 1 To puntiTopo.GetCount
                            Dim puntoTopo As CubeDoc.CubePuntoTopo
                            puntoTopo = puntiTopo.PointByIndex(i)
                            Dim layer As CubeDoc.Types.Layer
                            layer = layers.LayerByIndex(puntoTopo.Layer)

                            If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                                ' Layer visibile e sbloccato e punto topografico non cancellato 

                                If puntoTopo.Nome.IndexOf(text) < 0 Then
                                    ' Il nome non contiene il valore 
                                    puntoTopo.Sel = True
                                End If

                            End If

                        Next i
                        Return True

                    ' Val reads only the leading number of a name. With 100 typed, "150" and
                    ' "150B" are marked. "A150" reads as 0 and is not marked.
                    Case 3
                        ' Maggiori di
                        For i As Integer = 1 To puntiTopo.GetCount
                            Dim puntoTopo As CubeDoc.CubePuntoTopo
                            puntoTopo = puntiTopo.PointByIndex(i)
                            Dim layer As CubeDoc.Types.Layer
                            layer = layers.LayerByIndex(puntoTopo.Layer)

                            If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                                ' Layer visibile e sbloccato e punto topografico non cancellato 

                                If Val(puntoTopo.Nome) > Val(text) Then
                                    ' Il nome è maggiore
                                    puntoTopo.Sel = True
                                End If

                            End If

                        Next i
                        Return True

                    ' The same leading-number rule applies. With 100 typed, any name that starts
                    ' with a letter reads as 0 and is marked as smaller.
                    Case 4
                        ' Minori di
                        For i As Integer = 1 To puntiTopo.GetCount
                            Dim puntoTopo As CubeDoc.CubePuntoTopo
                            puntoTopo = puntiTopo.PointByIndex(i)
                            Dim layer As CubeDoc.Types.Layer
                            layer = layers.LayerByIndex(puntoTopo.Layer)

                            If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                                ' Layer visibile e sbloccato e punto topografico non cancellato 

                                If Val(puntoTopo.Nome) < Val(text) Then
                                    ' Il nome è minore
                                    puntoTopo.Sel = True
                                End If

                            End If

                        Next i
                        Return True

                    Case Else
                        Return False

                End Select

            End If

        ElseIf opLibretto.Checked Then
            ' Seleziona o deseleziona i punti associati ad un particolare libretto delle misure

            Dim libretto As String = ListLibretti.Text
            ' indice stays -1 when no title matches. In that case only points whose idLibretto is
            ' -1 are marked.
            Dim indice As Short = -1
            Dim _max As Integer

            If libretto = MsgLoader.GetMsg(1491) Then
                ' --- Selezionare libretto ----
                MessageBox.Show(MsgLoader.GetMsg(1503), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' 1503=Non è stato specificato alcun libretto
                ' 458=CubeOffice
                Return False
            Else
                ' Message 1492 stands for points with no field book, which carry idLibretto 0.
                If libretto = MsgLoader.GetMsg(1492) Then
                    ' 1492=Nessun libretto delle misure associato
                    indice = 0
                Else
                    ' Un primo ciclo per identificare il corretto indice del libretto
                    _max = LibrettiMisure.GetUpperBound(0)
                    ' The first field book with this title wins, so with duplicate titles only the
                    ' first one's points are marked. Entries with idLibretto 0 or less are
                    ' skipped, the same rule CaricaLibretti uses.
                    For i As Integer = 1 To _max
                        If LibrettiMisure(i).Titolo = libretto And LibrettiMisure(i).idLibretto > 0 Then
                            indice = LibrettiMisure(i).idLibretto
                            Exit For
                        End If
                    Next i
                End If

                For i As Integer = 1 To puntiTopo.GetCount
                    Dim puntoTopo As CubeDoc.CubePuntoTopo
                    puntoTopo = puntiTopo.PointByIndex(i)
                    Dim layer As CubeDoc.Types.Layer
                    layer = layers.LayerByIndex(puntoTopo.Layer)

                    If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                        ' Layer visibile e sbloccato e punto topografico non cancellato 

                        If puntoTopo.idLibretto = indice Then
                            ' lo stesso libretto
                            puntoTopo.Sel = True
                        End If
                    End If
                Next i

            End If
            Return True
        ElseIf opRisorsaAssociata.Checked Then
            ' Seleziona o deseleziona i punti associati ad una immagine

            For i As Integer = 1 To puntiTopo.GetCount
                Dim puntoTopo As CubeDoc.CubePuntoTopo
                puntoTopo = puntiTopo.PointByIndex(i)
                Dim layer As CubeDoc.Types.Layer
                layer = layers.LayerByIndex(puntoTopo.Layer)

                If layer.visibile = True And layer.bloccato = False And puntoTopo.Nome <> "" Then
                    ' Layer visibile e sbloccato e punto topografico non cancellato 
                    If puntoTopo.Risorsa <> "" Then
                        ' Risorsa associata
                        puntoTopo.Sel = True
                    End If
                End If
            Next i
            Return True

        Else
            Return False

        End If

    End Function

    ''' <summary>
    ''' Fills corners 1 to 4 of the box around a text and leaves element 0 untouched. The box starts
    ''' 0.25 × Vertex(0).y behind Vertex(1) and ends 0.7 × Vertex(0).y ahead of it, along the angle
    ''' Vertex(2).y. It is then widened by Vertex(0).x at that angle plus 90 degrees. Sin feeds x
    ''' and Cos feeds y, so angle 0 points along +y. Example: Vertex(1) = (0,0) and Vertex(0) =
    ''' (40,10) give (0,-2.5), (0,7), (40,7), (40,-2.5).
    ''' </summary>
    Private Sub RettangoloTesto(ByVal EntCad As CubeDoc.Types.Disegno, ByRef VertRett() As CubeDoc.Types.co2d)

        VertRett(1).x = EntCad.Vertex(1).x - EntCad.Vertex(0).y * 0.25 * Math.Sin(EntCad.Vertex(2).y)
        VertRett(1).y = EntCad.Vertex(1).y - EntCad.Vertex(0).y * 0.25 * Math.Cos(EntCad.Vertex(2).y)
        VertRett(2).x = EntCad.Vertex(1).x + EntCad.Vertex(0).y * 0.7 * Math.Sin(EntCad.Vertex(2).y)
        VertRett(2).y = EntCad.Vertex(1).y + EntCad.Vertex(0).y * 0.7 * Math.Cos(EntCad.Vertex(2).y)
        VertRett(3).x = VertRett(2).x + EntCad.Vertex(0).x * Math.Sin(EntCad.Vertex(2).y + (Math.PI / 2))
        VertRett(3).y = VertRett(2).y + EntCad.Vertex(0).x * Math.Cos(EntCad.Vertex(2).y + (Math.PI / 2))
        VertRett(4).x = VertRett(1).x + EntCad.Vertex(0).x * Math.Sin(EntCad.Vertex(2).y + (Math.PI / 2))
        VertRett(4).y = VertRett(1).y + EntCad.Vertex(0).x * Math.Cos(EntCad.Vertex(2).y + (Math.PI / 2))
    End Sub

    Private Sub SelezioneTestiSovrapposti(ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim layers As CubeDoc.CubeLayers = var_global.getActiveDocument().GetLayers   ' Elenco layer
        Dim i As Integer
        Dim j As Integer
        Dim RettanTesto1(4) As CubeDoc.Types.co2d
        Dim RettanTesto2(4) As CubeDoc.Types.co2d


        ' Each pair is compared once, with j > i, so the outer loop stops one short of the count.
        ' Only the later entity of a pair is marked. Once marked, it fails the Sel = False test
        ' and is skipped, both as an inner and as an outer entity.
        For i = 1 To entGrafiche.GetCount - 1
            Dim entcad As CubeDoc.Types.Disegno
            entcad = entGrafiche.EntDisPiantaByIndex(i)
            Dim layer As CubeDoc.Types.Layer
            layer = layers.LayerByIndex(entcad.Layer)
            If layer.visibile = True And layer.bloccato = False Then
                ' Layer visisbile e sbloccato
                If entcad.Sel = False And entcad.Tipo = CubeDoc.Types.EntityTypeEnum.Text Then
                    ' E' un Testo e non è selezionato
                    RettangoloTesto(entcad, RettanTesto1)
                    For j = i + 1 To entGrafiche.GetCount
                        Dim entcad_2 As CubeDoc.Types.Disegno
                        entcad_2 = entGrafiche.EntDisPiantaByIndex(j)
                        Dim layer_2 As CubeDoc.Types.Layer
                        layer_2 = layers.LayerByIndex(entcad_2.Layer)
                        If layer_2.visibile = True And layer_2.bloccato = False Then
                            ' Layer visisbile e sbloccato
                            If entcad_2.Sel = False And entcad_2.Tipo = CubeDoc.Types.EntityTypeEnum.Text Then
                                ' E' un Testo e non è selezionato
                                RettangoloTesto(entcad_2, RettanTesto2)
                                ' The second text is marked when PtoInside returns 4 for any one
                                ' of its four corners tested against the first box. Only the
                                ' corners of the second box are tested against the first, never
                                ' the other way round.
                                If CubeDoc.CubeGeomUtils.PtoInside(RettanTesto1, 4, RettanTesto2(1).x, RettanTesto2(1).y, Teta) = 4 Then
                                    entcad_2.Sel = True
                                End If
                                If CubeDoc.CubeGeomUtils.PtoInside(RettanTesto1, 4, RettanTesto2(2).x, RettanTesto2(2).y, Teta) = 4 Then
                                    entcad_2.Sel = True
                                End If
                                If CubeDoc.CubeGeomUtils.PtoInside(RettanTesto1, 4, RettanTesto2(3).x, RettanTesto2(3).y, Teta) = 4 Then
                                    entcad_2.Sel = True
                                End If
                                If CubeDoc.CubeGeomUtils.PtoInside(RettanTesto1, 4, RettanTesto2(4).x, RettanTesto2(4).y, Teta) = 4 Then
                                    entcad_2.Sel = True
                                End If
                            End If
                        End If
                    Next j
                End If
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Applica i messaggi della finestra in funzione della lingua
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ApplicaMessaggi()

        ' The label texts set here, 1453 and 1455, are the placeholders the selection code
        ' compares with to detect an unset layer or colour.
        Me.TabCAD.Text = MsgLoader.GetMsg(1449)
        ' 1449= Entità CAD

        Me.opTestiSovrap.Text = MsgLoader.GetMsg(1450)
        ' 1450=Testi CAD tra loro sovrapposti

        Me.OpTipoEnt.Text = MsgLoader.GetMsg(1451)
        ' 1451=Entità del seguente tipo :

        Me.opTipoLinCAD.Text = MsgLoader.GetMsg(1452)
        ' 1452=Entità che hanno il seguente tipo linea :

        Me.lbl_colore_ent.Text = MsgLoader.GetMsg(1453)
        ' 1453=Seleziona colore ...

        Me.opColoreCAD.Text = MsgLoader.GetMsg(1454)
        ' 1454=Entità che hanno il seguente colore :

        Me.lbl_layer_cad.Text = MsgLoader.GetMsg(1455)
        ' 1455=Seleziona layer ...

        Me.opLayerCAD.Text = MsgLoader.GetMsg(1456)
        ' 1456=Entità appartenenti al layer :

        Me.TabPuntiTopo.Text = MsgLoader.GetMsg(253)
        ' 253=Punti topografici

        Me.op_codice_tutto.Text = MsgLoader.GetMsg(1457)
        ' 1457=Punti il cui codice corrisponde a :

        Me.opRisorsaAssociata.Text = MsgLoader.GetMsg(1458)
        ' 1458=Punti con risorsa associata (immagine)

        Me.opLibretto.Text = MsgLoader.GetMsg(1459)
        ' 1459=Punti appartenenti al libretto :

        Me.opOpNomi.Text = MsgLoader.GetMsg(1460)
        ' 1460=Punti il cui nome ...

        Me.op_codice.Text = MsgLoader.GetMsg(1461)
        ' 1461=Punti il cui codice contiene :

        Me.op_descriz.Text = MsgLoader.GetMsg(1462)
        ' 1462=Punti la cui descrizione contiene :

        Me.op_vicini.Text = MsgLoader.GetMsg(1463)
        ' 1463=Punti vicini e/o sovrapposti - Raggio di ricerca =

        Me.op_tabella.Text = MsgLoader.GetMsg(1464)
        ' 1464=Selezione tramite tabella punti

        Me.opTipoSimbolo.Text = MsgLoader.GetMsg(1465)
        ' 1465=Punti il cui simbolo è :

        Me.lbl_colore_simb.Text = MsgLoader.GetMsg(1453)
        ' 1453=Seleziona colore ...

        Me.opColorSimb.Text = MsgLoader.GetMsg(1466)
        ' 1466=Punti il cui simbolo è del seguente colore :

        Me.lbl_colore_txt.Text = MsgLoader.GetMsg(1453)
        ' 1453=Seleziona colore ...

        Me.opColorTxt.Text = MsgLoader.GetMsg(1467)
        ' 1467=Punti il cui testo è del seguente colore :

        Me.lbl_layer_pti.Text = MsgLoader.GetMsg(1455)
        ' 1455=Seleziona layer ...

        Me.opLayerPti.Text = MsgLoader.GetMsg(1468)
        ' 1468=Punti appartenenti al layer :

        Me.btnSeleziona.Text = MsgLoader.GetMsg(1323)
        ' 1323=&Seleziona

        Me.btnAnnulla.Text = MsgLoader.GetMsg(1324)
        ' 1324=&Annulla

        Me.Text = MsgLoader.GetMsg(1469)
        ' 1469=Selezione rapida entità

    End Sub
End Class
