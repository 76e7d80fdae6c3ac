' Edits the active document's layer table through a grid dialog in which each row mirrors one
' layer, and most cell edits and clicks write straight into the live layer objects. On load the
' form sizes itself, then PopolaListaLayer builds the columns and rows and saves a clone of the
' whole layer set plus the active layer index; the cancel button hands that snapshot back through
' RipristinaLayer. Adding a layer appends a row in place and refreshes the snapshot, while
' deleting blanks the layer's name and rebuilds the grid, which hides nameless rows. Both adding
' and deleting write an undo record before changing anything. LayerInUso scans the document's
' entities and several shared arrays to refuse deletions and to colour the in-use label.
Imports AppShared.GlobalColorTable

''' <summary>
''' Layers are numbered from 1 and grid rows from 0, so every handler reaches layer N through row N
''' - 1 and back. The column positions fixed in PopolaListaLayer are the numbers the Select Case
''' blocks in the cell handlers test.
''' </summary>
Public Class frm_layer
    'variabili utilizzate per salvare le condizioni iniziali dei layer,in mondo da poter ripristirar lo stato in caso di saida con tasto annulla
    Dim LayerTemp As CubeDoc.CubeLayers 'salva le caratteristiche di tutti i layer alla chiamata della tabella
    Dim LayerCorrTemp As Short 'salva layer corrente alla chiamata della tabella

    'routine di ripristino delle condizioni testo iniziali a seguito di clic su pulsante annulla
    Private Sub RipristinaLayer()
        ' Gives the document back the clone saved in PopolaListaLayer, or the one refreshed in
        ' AggiungiLayer, and restores the active layer index saved with it. This undoes every
        ' direct edit made since that snapshot.
        getActiveDocument().GetLayers.RestoreFromClone(LayerTemp)
        var_global.LayerActive = LayerCorrTemp
    End Sub


    'Routine di popolamento della griglia della tabella contenente la lista dei layer e le loro proprietà
    Private Sub PopolaListaLayer()
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers
        Dim Linee As CubeDoc.CubeLineTable = Doc.GetLineTable
        '*****************************************
        GridLayer.SuspendLayout()
        '****************
        'Salvo stato iniziale per ripristino in caso si uscita dalla tabella con tasto annulla
        LayerTemp = Lay.Clone
        ' Together with the clone above, this is what RipristinaLayer restores. The snapshot is
        ' taken again on every rebuild, so after EliminaLayer calls this routine the cancel button
        ' restores the state that follows the deletion.
        LayerCorrTemp = var_global.LayerActive
        '*****************************************
        'Definizione proprietà grid stili proprietà righe e colonne
        '*****************************************
        GridLayer.Rows.Clear()
        ' Clearing both rows and columns lets this routine be called again, as EliminaLayer does,
        ' without stacking duplicate columns or stale rows.
        GridLayer.Columns.Clear()
        '*****************
        GridLayer.RowHeadersWidth = 55
        ' Multiple cell selection is what the toggle columns in GridLayer_CellMouseUp depend on: a
        ' click on one icon also applies the new state to every other selected cell in that
        ' column.
        GridLayer.MultiSelect = True
        GridLayer.SelectionMode = DataGridViewSelectionMode.CellSelect
        GridLayer.AllowUserToAddRows = False
        GridLayer.AllowUserToDeleteRows = False
        GridLayer.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
        ' The grid font size comes from the user settings; the two combo columns override it below
        ' with a fixed-width font.
        GridLayer.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", My.Settings.DimFontGrid, FontStyle.Regular)
        '*****************
        Dim Indice As Short 'indice dei layer
        Dim Ind As Short, IndL As Short
        '*****************
        'Definizione delle colonne
        'corrente
        Dim img_Curr As New DataGridViewImageColumn
        ' Order of addition fixes the column indexes used by the handlers: 0 curr, 1 nome, 2
        ' onoff, 3 lock, 4 colore, 5 tl, 6 sctl, 7 spess, 8 print, 9 nomip, 10 simbp. Inserting a
        ' column shifts every Case number after it.
        img_Curr.HeaderText = "Sel."
        img_Curr.Name = "curr"
        img_Curr.Width = 35
        img_Curr.ReadOnly = True
        img_Curr.SortMode = DataGridViewColumnSortMode.NotSortable
        GridLayer.Columns.Add(img_Curr)
        'testo temi
        GridLayer.Columns.Add("nome", MsgLoader.GetMsg(11400))
        GridLayer.Columns("nome").Width = 225
        GridLayer.Columns("nome").SortMode = DataGridViewColumnSortMode.NotSortable
        'on/off
        Dim img_OnOff As New DataGridViewImageColumn
        img_OnOff.HeaderText = "On/Off"
        img_OnOff.Name = "onoff"
        img_OnOff.Width = 46
        ' Icon columns are read-only, so they never enter edit mode; their state is flipped by
        ' GridLayer_CellMouseUp instead.
        img_OnOff.ReadOnly = True
        img_OnOff.SortMode = DataGridViewColumnSortMode.NotSortable
        GridLayer.Columns.Add(img_OnOff)
        'locked
        Dim img_lock As New DataGridViewImageColumn
        img_lock.HeaderText = MsgLoader.GetMsg(11427) '"Locked"
        img_lock.Name = "lock"
        img_lock.Width = 46
        img_lock.ReadOnly = True
        img_lock.SortMode = DataGridViewColumnSortMode.NotSortable
        GridLayer.Columns.Add(img_lock)
        'colore
        GridLayer.Columns.Add("colore", MsgLoader.GetMsg(11401))
        GridLayer.Columns("colore").Width = 45
        GridLayer.Columns("colore").ReadOnly = True
        GridLayer.Columns("colore").SortMode = DataGridViewColumnSortMode.NotSortable
        'tipo linea
        Dim Combo_tl As New DataGridViewComboBoxColumn
        ' With this display style the drop-down button shows only while the cell is being edited,
        ' so the column reads as plain text otherwise.
        Combo_tl.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
        Combo_tl.HeaderText = MsgLoader.GetMsg(11402)
        Combo_tl.Name = "tl"
        Combo_tl.Width = 185
        ' Line type names are listed in table order from index 0. CellEndEdit maps a chosen name
        ' back to its Tipo code by the same search, so two entries sharing a name resolve to the
        ' first one.
        For IndL = 0 To Linee.GetCount - 1
            Dim TL As CubeDoc.Types.TipoLinea = Linee.LineTypeByIndex(IndL)
            Combo_tl.Items.Add(TL.Nome)
        Next
        Combo_tl.ReadOnly = False
        Combo_tl.SortMode = DataGridViewColumnSortMode.NotSortable
        Combo_tl.DefaultCellStyle.Font = New Font("Courier New", 10)
        GridLayer.Columns.Add(Combo_tl)
        'scala LT
        GridLayer.Columns.Add("sctl", MsgLoader.GetMsg(11426))
        GridLayer.Columns("sctl").Width = 50
        GridLayer.Columns("sctl").ReadOnly = False
        GridLayer.Columns("sctl").SortMode = DataGridViewColumnSortMode.NotSortable
        'spessore
        Dim Combo_sp As New DataGridViewComboBoxColumn
        Combo_sp.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
        Combo_sp.HeaderText = MsgLoader.GetMsg(11403)
        Combo_sp.Name = "spess"
        Combo_sp.Width = 70
        ' CShort(0.1 * 10) is 1 and CShort(5 * 10) is 50, so the list holds 50 entries from 0.1 to
        ' 5.0 in steps of 0.1. The layer stores ten times the shown value: spessore 5 is shown as
        ' 0.50, with any comma from Format turned into a period so the text matches these items.
        For Ind = CShort(0.1 * 10) To CShort(5 * 10)
            Combo_sp.Items.Add(MyOutFormat(Ind / 10, "0.00", 0))
        Next
        Combo_sp.ReadOnly = False
        Combo_sp.DefaultCellStyle.Font = New Font("Courier New", 10)
        Combo_sp.SortMode = DataGridViewColumnSortMode.NotSortable
        GridLayer.Columns.Add(Combo_sp)

        'Print_on_off
        Dim Img_print As New DataGridViewImageColumn
        Img_print.HeaderText = MsgLoader.GetMsg(11404)
        Img_print.Name = "print"
        Img_print.Width = 46
        Img_print.ReadOnly = True
        Img_print.SortMode = DataGridViewColumnSortMode.NotSortable
        GridLayer.Columns.Add(Img_print)
        'nomi punti on/off
        Dim Img_nomip As New DataGridViewImageColumn
        Img_nomip.HeaderText = MsgLoader.GetMsg(11405)
        Img_nomip.Name = "nomip"
        Img_nomip.Width = 50
        Img_nomip.ReadOnly = True
        Img_nomip.SortMode = DataGridViewColumnSortMode.NotSortable
        GridLayer.Columns.Add(Img_nomip)
        'simboli punti on/off
        Dim Img_simbp As New DataGridViewImageColumn
        Img_simbp.HeaderText = MsgLoader.GetMsg(11406)
        Img_simbp.Name = "simbp"
        Img_simbp.Width = 50
        Img_simbp.ReadOnly = True
        Img_simbp.SortMode = DataGridViewColumnSortMode.NotSortable
        GridLayer.Columns.Add(Img_simbp)
        '*****************************************
        'aggiungo le righe 
        'deve eseere visibile per permettere l'aggiornamento dell'indice num. di riga
        GridLayer.RowHeadersVisible = True
        'ciclo per la creazione delle righe della griglia layer
        Dim Indice_new As Short = 0
        ' A row is added for every layer slot, including nameless ones, so the row index always
        ' stays the layer index minus one; nameless rows are only hidden. Indice_new counts
        ' visible rows so the headers run without gaps, e.g. names A, empty, B give headers 1, 1
        ' (hidden), 2.
        For Indice = 1 To Lay.GetCount
            Dim Layer As CubeDoc.Types.Layer = Lay.LayerByIndex(Indice)
            GridLayer.Rows.Add()
            If Layer.Nome = "" Then
                ' A hidden row keeps the count of visible rows before it as its header, which
                ' AggiungiLayer relies on when it numbers a new last row.
                GridLayer.Rows(Indice - 1).Visible = False
                'aggiorno indici delle righe
                GridLayer.Rows(Indice - 1).HeaderCell.Value = Indice_new.ToString.Trim
            Else
                Indice_new = Indice_new + 1
                'aggiorno indici delle righe
                GridLayer.Rows(Indice - 1).HeaderCell.Value = Indice_new.ToString.Trim

                '*****************************
                If Indice = LayerActive Then
                    'la riga corrente è indietfica da icona selezione
                    GridLayer("curr", Indice - 1).Value = My.Resources.selezionato
                Else
                    GridLayer("curr", Indice - 1).Value = My.Resources.vuoto_ico
                End If
                '*****************************
                'testo in colonna 1
                GridLayer("nome", Indice - 1).Value = Layer.Nome
                '*****************************
                'Visibile: immagine occhio aperto/chiuso
                If Layer.visibile = True Then
                    GridLayer("onoff", Indice - 1).Value = My.Resources.layer_on
                Else
                    GridLayer("onoff", Indice - 1).Value = My.Resources.layer_off
                End If
                '*****************************
                If Layer.bloccato Then
                    GridLayer("lock", Indice - 1).Value = My.Resources.lock
                Else
                    GridLayer("lock", Indice - 1).Value = My.Resources.unlock
                End If
                '**************************************
                'color
                GridLayer("colore", Indice - 1).Style.BackColor = ColorTable(Layer.colore)

                ' The cell shows the colour index as text over a background looked up in
                ' ColorTable at that same index; a click on column 4 replaces both together.
                GridLayer("colore", Indice - 1).Value = Layer.colore.ToString.Trim
                'tipo linea
                Dim objTL As CubeDoc.Types.TipoLinea
                ' The layer holds a line type code, not a table position, so the table is searched
                ' for the entry whose Tipo matches. If none matches, the cell is still Nothing
                ' after the loop and the first table entry is shown instead, without changing the
                ' layer's code.
                For IndL = 0 To Linee.GetCount - 1
                    objTL = Linee.LineTypeByIndex(IndL)
                    If objTL.Tipo = Layer.tipo_linea Then
                        GridLayer("tl", Indice - 1).Value = objTL.Nome
                        Exit For
                    End If
                Next
                If IsNothing(GridLayer("tl", Indice - 1).Value) Then
                    Dim objTL0 As CubeDoc.Types.TipoLinea = Linee.LineTypeByIndex(0)
                    GridLayer("tl", Indice - 1).Value = objTL0.Nome
                End If
                'scala tipo di linea
                GridLayer("sctl", Indice - 1).Value = Layer.LineTypeScale.ToString
                'spessori
                GridLayer("spess", Indice - 1).Value = Format(Layer.spessore / 10, "0.00").Trim.Replace(",", ".")
                '*****************************
                'item in no_print on/off
                If Layer.no_print Then
                    ' A layer with no_print set shows the no-print icon; column 8 clicks flip the
                    ' flag and the icon together.
                    GridLayer("print", Indice - 1).Value = My.Resources.no_print
                Else
                    GridLayer("print", Indice - 1).Value = My.Resources.si_print
                End If
                'nomi punti on/off
                If Layer.NomiOFF Then
                    GridLayer("nomip", Indice - 1).Value = My.Resources.occhio_chiuso
                Else
                    GridLayer("nomip", Indice - 1).Value = My.Resources.occhio_aperto
                End If
                'simboli punti on/off
                If Layer.SimbOFF Then
                    GridLayer("simbp", Indice - 1).Value = My.Resources.occhio_chiuso
                Else
                    GridLayer("simbp", Indice - 1).Value = My.Resources.occhio_aperto
                End If
                '****************
            End If
        Next
        '*****************************************
        img_Curr.Dispose()
        img_OnOff.Dispose()
        img_lock.Dispose()
        Combo_tl.Dispose()
        Combo_sp.Dispose()
        Img_print.Dispose()
        Img_nomip.Dispose()
        Img_simbp.Dispose()
        '*****************************************
        GridLayer.PerformLayout()
        ' The first row becomes current and the in-use label describes layer 1 to match it;
        ' Rows(0) exists only if the document has at least one layer.
        GridLayer.CurrentCell = GridLayer.Rows(0).Cells(1)
        If LayerInUso(1) Then
            lbl_in_uso.Text = MsgLoader.GetMsg(11407) '"Layer in uso"
            lbl_in_uso.BackColor = ColorTable(ThematicColors.ColRichiestoEdit)
        Else
            lbl_in_uso.Text = MsgLoader.GetMsg(11408) '"Layer non in uso"
            lbl_in_uso.BackColor = ColorTable(ThematicColors.Non_utilizzato)
        End If
    End Sub

    'Disegno di aggiunta di un nuovo layer
    Private Sub AggiungiLayer()
        ' Appends a layer with default properties and fills its grid row by hand instead of
        ' rebuilding the whole grid.
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers
        Dim TLinee As CubeDoc.CubeLineTable = Doc.GetLineTable
        Dim IndUltimo As Short
        'dimensione precedente 
        IndUltimo = Lay.GetCount

        ' The undo record is written before anything changes: ReindirFileUndo prepares MemUndo,
        ' then the short code 128, ThpFinCAD and the layer count before the addition are written
        ' and the stream is closed.
        ReindirFileUndo()
        MemUndo.Write(CShort(128))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Write(IndUltimo)
        MemUndo.Close()

        ' From here on the new layer is treated as index old count + 1, and its row as the last
        ' grid row.
        IndUltimo += 1
        '*****************************************
        ' crea nome default
        Dim NuovoNome As String = MsgLoader.GetMsg(11409)
        Dim ind As Short
        ' Tries the prefix from message 11410 followed by 1, 2, 3 and so on, stopping at the first
        ' name NomeEsistente accepts. If all 32500 candidates are refused, the last one tried is
        ' used.
        For ind = 1 To 32500
            NuovoNome = MsgLoader.GetMsg(11410) & ind.ToString.Trim
            If Not NomeEsistente(NuovoNome) Then
                Exit For
            End If
        Next
        '*****************************************
        Dim Lt As CubeDoc.Types.TipoLinea
        ' The defaults set here (colour 7, scale 1, spessore 1, line type code 0, visible,
        ' unlocked, printable) are repeated literally in the row below, so a change to one must be
        ' copied to the other.
        Dim Layer As CubeDoc.Types.Layer = Lay.AddNewLayer(NuovoNome)

        With Layer
            .bloccato = False
            .colore = 7
            .LineTypeScale = 1
            .no_print = False
            .spessore = 1
            .tipo_linea = 0
            .visibile = True
        End With
        '**************************
        'aggiungo la riga e scrivo i dati relativi al nuovo layer aggiunto
        GridLayer.Rows.Add()
        '*****************************
        'testo in colonna 1
        GridLayer.Rows(IndUltimo - 1).HeaderCell.Value = (CShort(GridLayer.Rows(IndUltimo - 2).HeaderCell.Value) + 1).ToString.Trim
        ' The header set just above continues from the previous row's header. Because hidden rows
        ' carry the count of visible rows before them, a previous header of 3 gives 4 even when
        ' that previous row is hidden.
        GridLayer("curr", IndUltimo - 1).Value = My.Resources.vuoto_ico
        '*****************************
        'testo in colonna 1
        GridLayer("nome", IndUltimo - 1).Value = NuovoNome
        '*****************************
        'Visibile: immagine occhio aperto/chiuso
        GridLayer("onoff", IndUltimo - 1).Value = My.Resources.layer_on
        GridLayer("lock", IndUltimo - 1).Value = My.Resources.unlock
        GridLayer("colore", IndUltimo - 1).Style.BackColor = ColorTable(7)
        GridLayer("colore", IndUltimo - 1).Value = "7"
        Lt = TLinee.LineTypeByIndex(0)
        ' The first line table entry is shown for the new layer, the same entry PopolaListaLayer
        ' falls back on when no code matches.
        GridLayer("tl", IndUltimo - 1).Value = Lt.Nome
        GridLayer("sctl", IndUltimo - 1).Value = "1"
        ' "0.10" is spessore 1 divided by ten, the same text PopolaListaLayer would produce for
        ' this layer.
        GridLayer("spess", IndUltimo - 1).Value = "0.10"
        '*****************************
        GridLayer("print", IndUltimo - 1).Value = My.Resources.si_print
        GridLayer("nomip", IndUltimo - 1).Value = My.Resources.occhio_aperto
        GridLayer("simbp", IndUltimo - 1).Value = My.Resources.occhio_aperto
        '*****************************
        GridLayer.CurrentCell = GridLayer.Rows(IndUltimo - 1).Cells(1)
        ' The new row is now current, so the label is refreshed for the new layer's index.
        If LayerInUso(IndUltimo) Then
            lbl_in_uso.Text = MsgLoader.GetMsg(11407) '"Layer in uso"
            lbl_in_uso.BackColor = ColorTable(ThematicColors.ColRichiestoEdit)
        Else
            lbl_in_uso.Text = MsgLoader.GetMsg(11408) '"Layer non in uso"
            lbl_in_uso.BackColor = ColorTable(ThematicColors.Non_utilizzato)
        End If
        '*************
        'aggiornamento variabile temp utilizzata per recuperare i valori in caso di clic su bottore anulla
        LayerTemp = Lay.Clone

    End Sub

    'Eliminazione del layer selezionato
    Private Sub EliminaLayer()
        'test se è selezionato un layer presente in griglia per eliminazione
        Dim Layer As CubeDoc.CubeLayers = getActiveDocument().GetLayers
        ' Only the name column's selection is checked, and only the first selected row in layer
        ' order is handled; the loop ends at that deletion or at any refusal.
        Dim TotLayer As Short = Layer.GetCount

        For ind As Short = 1 To TotLayer
            If GridLayer("nome", ind - 1).Selected = True Then
                ' Layer 1, the active layer and any layer LayerInUso reports as holding content
                ' are refused with a warning, and the routine returns at once without rebuilding
                ' the grid.
                If ind = 1 Then
                    MessageBox.Show(MsgLoader.GetMsg(11411), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                If ind = LayerActive Then
                    MessageBox.Show(MsgLoader.GetMsg(11413), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                If LayerInUso(ind) Then
                    MessageBox.Show(MsgLoader.GetMsg(11414), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                'scrittura elenco dei layer prima dell’eliminazione
                ReindirFileUndo()
                ' Undo record: the code 21, ThpFinCAD, the layer index and its name, written
                ' before the name is cleared so the record holds the name as it was.
                MemUndo.Write(CShort(21))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(ind)
                MemUndo.Write(Layer.LayerByIndex(ind).Nome)
                MemUndo.Close()
                'eliminazione vera e propria
                Layer.LayerByIndex(ind).Nome = ""
                ' Deletion keeps the slot and only empties its name, so no later layer index
                ' shifts and entity references to those indexes stay valid.
                Exit For
            End If

        Next

        ' Rebuilding hides the emptied row, renumbers the headers and takes the cancel snapshot
        ' again. With no name cell selected the grid is simply rebuilt unchanged.
        PopolaListaLayer()

    End Sub

    'Funzione di controllo che verifica se un certo layer è in uso (->se contiene entità grafiche)
    Private Function LayerInUso(ByVal IdLayer As Short) As Boolean
        '0) Layer contenente disegni
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        ' Returns True at the first reference to IdLayer in any of the sources below, so their
        ' order only affects how fast a match is found.
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers
        Dim IndD, MaxInd As Integer

        Dim PuntiTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        Dim Contorni As CubeDoc.CubeContorni = Doc.GetContorni
        Dim Raster As CubeDoc.CubeEntRaster = Doc.GetEntRaster
        Dim EntDisegno As CubeDoc.CubeEntDisPianta = Doc.GetEntDisPianta

        Dim objDisegno As CubeDoc.Types.Disegno

        '1) cerco disegni
        MaxInd = EntDisegno.GetCount
        For IndD = 1 To MaxInd
            objDisegno = EntDisegno.EntDisPiantaByIndex(IndD)
            ' Drawing entries count only when their Tipo is above zero; other entries are passed
            ' over even if their layer matches.
            If objDisegno.Tipo > 0 Then
                If objDisegno.Layer = IdLayer Then
                    Return True
                End If
            End If
        Next
        '2) cerco Raster
        MaxInd = Raster.GetCount
        ' Every raster entry is checked, with no filter on its other fields.
        For IndD = 1 To MaxInd
            If Raster.EntRasterByIndex(IndD).Layer = IdLayer Then
                Return True
            End If
        Next
        '3) cerco punti topo
        MaxInd = PuntiTopo.GetCount
        Dim ObjPunto As CubeDoc.CubePuntoTopo
        For IndD = 1 To MaxInd
            ObjPunto = PuntiTopo.PointByIndex(IndD)
            ' Topographic points with an empty name are skipped, whatever layer they record.
            If ObjPunto.Nome <> "" Then
                If ObjPunto.Layer = IdLayer Then
                    Return True
                End If
            End If
        Next
        '4) cerco contorni
        MaxInd = Contorni.GetCount
        For IndD = 1 To MaxInd
            If Contorni.ContornoByIndex(IndD).layer = IdLayer Then
                Return True
            End If
        Next
        '5) cerco nuvole
        MaxInd = Nuvole.GetUpperBound(0)
        For IndD = 1 To MaxInd
            If Nuvole(IndD).Layer = IdLayer Then
                Return True
            End If
        Next
        '6) cerco ThpDEM
        MaxInd = ThpDEM.GetUpperBound(0)
        For IndD = 1 To MaxInd
            If ThpDEM(IndD).Layer = IdLayer Then
                Return True
            End If
        Next
        '7) cerco param
        If ParamLayer = IdLayer Then
            Return True
        End If
        '8) cerco Mappa di sfondo
        If LayerMappa = IdLayer Then
            Return True
        End If
        '9) cerco Progetto Sez. geo.
        MaxInd = EntProgSez.GetUpperBound(0)
        ' The last source; a layer that matches none of them is reported as not in use.
        For IndD = 1 To MaxInd
            If EntProgSez(IndD).Layer = IdLayer Then
                Return True
            End If
        Next
        ' se non lo trovo è perchè non è in uso
        Return False

    End Function

    'Funzione di Verifica se il nome è già presente nella tabella o se è vuoto 
    Private Function NomeEsistente(ByVal LayerName As String) As Boolean
        ' Returns True whenever the name cannot be used, not only when it exists: when empty, when
        ' it contains any of / \ * " | < > ; :, when LayerExists finds it, or when, trimmed and
        ' lower-cased, it equals one of the two reserved names from messages 11415 and 11416.
        Dim Lay As CubeDoc.CubeLayers = getActiveDocument().GetLayers
        '*****************************
        'verifica del nome
        If LayerName = "" Then Return True
        If LayerName.IndexOf("/") <> -1 Or LayerName.IndexOf("\") <> -1 Or LayerName.IndexOf("*") <> -1 Or _
            LayerName.IndexOf(ControlChars.Quote) <> -1 Or LayerName.IndexOf("|") <> -1 Or LayerName.IndexOf("<") <> -1 Or _
            LayerName.IndexOf(">") <> -1 Or LayerName.IndexOf(";") <> -1 Or LayerName.IndexOf(":") <> -1 Then Return True
        '*****************************
        'ricerca se il nome è già presente 
        Dim Esistente As Boolean = Lay.LayerExists(LayerName)
        '*****************************
        If Esistente = False Then
            ' Only the reserved-name case shows its own warning here, so a caller that also warns
            ' on True, as GridLayer_CellEndEdit does, makes two messages appear for it.
            If LayerName.Trim.ToLower = MsgLoader.GetMsg(11415) _
                Or LayerName.Trim.ToLower = MsgLoader.GetMsg(11416) _
                    Then '"defpoints" : "defpoint"
                MessageBox.Show(MsgLoader.GetMsg(11417), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return True
            End If
            Return False
        End If
        Return True
    End Function


    Private Sub frm_layer_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' The form is disposed as soon as it closes, so each opening needs a new instance.
        Me.Dispose()
    End Sub

    Private Sub frm_layer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Captions are applied first so the sizing below works on the final controls.
        ApplicaMessaggi()
        '*****************************************
        'dimensione dinamica del form 
        If TabletMode Then
            'disposizione in verticale del form
            Me.Top = 0
            ' In tablet mode the grid is fixed at 350 pixels high and the two bottom buttons are
            ' placed 12 pixels below it.
            GridLayer.Height = 350
            btn_annulla.Top = GridLayer.Top + GridLayer.Height + 12
            BtnClose.Top = btn_annulla.Top
        End If
        ' The difference between outer and client size is the border and title bar. Adding it to
        ' the cancel button's right and bottom edges plus 6 pixels fits the window to the
        ' controls, e.g. a right edge of 500 and a border of 16 give a width of 522.
        Dim DimW As Short = Me.Width - Me.ClientRectangle.Width
        Dim DimH As Short = Me.Height - Me.ClientRectangle.Height
        Me.Width = btn_annulla.Left + btn_annulla.Width + DimW + 6
        Me.Height = btn_annulla.Top + btn_annulla.Height + DimH + 6
        '*****************************************
        PopolaListaLayer()
    End Sub

    Private Sub GridLayer_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles GridLayer.CellBeginEdit
        ' The on-screen keyboard is shown only in tablet mode, at the start of any cell edit.
        If TabletMode Then
            'comparesa della tastiera tactile mode senza calcolatrice
            MostraTastiera()
        End If
    End Sub
    Private Sub GridLayer_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridLayer.CellEndEdit
        ' Edits are written straight into the live layer with no undo record; only the cancel
        ' snapshot can reverse them.
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers
        Dim Linee As CubeDoc.CubeLineTable = Doc.GetLineTable
        '*****************************************
        Dim Layer As CubeDoc.Types.Layer = Lay.LayerByIndex(e.RowIndex + 1)
        ' Only the editable columns are handled: 1 name, 5 line type, 6 line type scale, 7
        ' thickness. The other columns are read-only.
        Select Case e.ColumnIndex
            Case 1
                'Nome layer
                If e.RowIndex + 1 = 1 Then
                    ' Layer 1 (row 0) cannot be renamed, so its cell is reset to the stored name.
                    MessageBox.Show(MsgLoader.GetMsg(11418), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    GridLayer("nome", e.RowIndex).Value = Layer.Nome
                    Exit Sub
                End If
                '*****************************
                Dim NewNome As String = Convert.ToString(GridLayer("nome", e.RowIndex).Value)
                'verifico esistenza dell'elemento
                NewNome = NewNome.ToUpper()
                ' Names are upper-cased before checking and storing, so the upper-case form is
                ' what the layer keeps and the cell shows. Any rejected name puts the layer's
                ' current name back in the cell.
                If NomeEsistente(NewNome) Then
                    MessageBox.Show(MsgLoader.GetMsg(11419), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    GridLayer("nome", e.RowIndex).Value = Layer.Nome
                    Exit Sub
                End If
                '*****************************
                GridLayer("nome", e.RowIndex).Value = NewNome
                Layer.Nome = NewNome
            Case 5
                'tipo linea
                For IndL As Short = 0 To Linee.GetCount - 1
                    Dim TL As CubeDoc.Types.TipoLinea = Linee.LineTypeByIndex(IndL)
                    If TL.Nome = GridLayer("tl", e.RowIndex).Value Then
                        Layer.tipo_linea = TL.Tipo
                        Exit For
                    End If
                Next
                '*****************************
            Case 6
                'scala tipo di linea
                Dim NewValore As Single = Val(GridLayer("sctl", e.RowIndex).Value.ToString.Replace(",", "."))
                ' Val reads only a period as the decimal separator and stops at the first
                ' character it cannot parse, hence the comma replace: "2,5" gives 2.5 and "abc"
                ' gives 0. Zero or below is refused, the cell is reset to 1, and the layer keeps
                ' its previous scale.
                If NewValore <= 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(11420), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    GridLayer("sctl", e.RowIndex).Value = "1"
                    Exit Sub
                End If
                Layer.LineTypeScale = NewValore
                '*****************************
            Case 7 'colonna spessori
                ' Shown value times ten, the inverse of the division in PopolaListaLayer: choosing
                ' 0.50 stores 5.
                Layer.spessore = Val(GridLayer("spess", e.RowIndex).Value) * 10
        End Select
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        ' Closing keeps every change already written into the layers; only btn_annulla restores
        ' the snapshot.
        GridLayer.Focus()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub GridLayer_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GridLayer.CellMouseUp
        ' A click on the column header row reports row -1 and is ignored.
        If e.RowIndex = -1 Then Exit Sub
        Dim Lay As CubeDoc.CubeLayers = getActiveDocument().GetLayers
        '*****************************************
        Dim Layer As CubeDoc.Types.Layer = Lay.LayerByIndex(e.RowIndex + 1)

        Dim ind As Short
        '*****************************************
        Dim thp As New ThpCAD
        '*****************************************
        Select Case e.ColumnIndex
            ' The active layer changes at once: the marker is removed from row LayerActive - 1 and
            ' placed on the clicked row.
            Case 0 'colonna layer corrente
                '*****************************************
                'svuoto layer corrente
                GridLayer("curr", LayerActive - 1).Value = My.Resources.vuoto_ico
                'inserisco nuovo cursore 
                var_global.LayerActive = e.RowIndex + 1
                GridLayer("curr", LayerActive - 1).Value = My.Resources.selezionato
            Case 1 'colonna layer selezionato
                ' Column 1 changes no data; a click on a name only refreshes the in-use label for
                ' that layer.
                If LayerInUso(e.RowIndex + 1) Then
                    lbl_in_uso.Text = MsgLoader.GetMsg(11407) '"Layer in uso"
                    lbl_in_uso.BackColor = ColorTable(ThematicColors.ColRichiestoEdit)
                Else
                    lbl_in_uso.Text = MsgLoader.GetMsg(11408) '"Layer non in uso"
                    lbl_in_uso.BackColor = ColorTable(ThematicColors.Non_utilizzato)
                End If
            Case 2 'colonna on/off
                ' The clicked layer's state sets the direction for every selected cell in the
                ' column, and those cells are deselected. E.g. with rows 1 and 3 selected, row 1
                ' visible and row 3 hidden, clicking row 1 hides both layers and clicking row 3
                ' shows both.
                If Layer.visibile Then
                    GridLayer("onoff", e.RowIndex).Value = My.Resources.layer_off
                    Layer.visibile = False
                    For ind = 1 To Lay.GetCount
                        If GridLayer("onoff", ind - 1).Selected = True Then
                            GridLayer("onoff", ind - 1).Selected = False
                            GridLayer("onoff", ind - 1).Value = My.Resources.layer_off
                            '*****************************
                            Lay.LayerByIndex(ind).visibile = False
                            '*****************************
                        End If
                    Next
                Else
                    GridLayer("onoff", e.RowIndex).Value = My.Resources.layer_on
                    Layer.visibile = True
                    For ind = 1 To Lay.GetCount
                        If GridLayer("onoff", ind - 1).Selected = True Then
                            GridLayer("onoff", ind - 1).Selected = False
                            GridLayer("onoff", ind - 1).Value = My.Resources.layer_on
                            '*****************************
                            Lay.LayerByIndex(ind).visibile = True
                            '*****************************
                        End If
                    Next
                End If
            Case 3 'lock
                ' Same rule as the on/off column: the clicked layer's lock state decides whether
                ' every selected lock cell is unlocked or locked.
                If Layer.bloccato Then
                    GridLayer("lock", e.RowIndex).Value = My.Resources.unlock
                    Layer.bloccato = False
                    For ind = 1 To Lay.GetCount
                        If GridLayer("lock", ind - 1).Selected = True Then
                            GridLayer("lock", ind - 1).Selected = False
                            GridLayer("lock", ind - 1).Value = My.Resources.unlock
                            '*****************************
                            Lay.LayerByIndex(ind).bloccato = False
                            '*****************************
                        End If
                    Next
                Else
                    GridLayer("lock", e.RowIndex).Value = My.Resources.lock
                    Layer.bloccato = True
                    For ind = 1 To Lay.GetCount
                        If GridLayer("lock", ind - 1).Selected = True Then
                            GridLayer("lock", ind - 1).Selected = False
                            GridLayer("lock", ind - 1).Value = My.Resources.lock
                            '*****************************
                            Lay.LayerByIndex(ind).bloccato = True
                            '*****************************
                        End If
                    Next
                End If
            Case 4 'colonna colore
                ' The chosen index sets the cell text, its background from ColorTable and the
                ' layer colour together, matching PopolaListaLayer.
                Dim colorSEL As New AppShared.frm_colori
                ' IndexColorSel is an instance method, so it runs on a new colour dialog. A result
                ' of -10 leaves the colour untouched.
                Dim ColSelez As Short = colorSEL.IndexColorSel(0)
                If ColSelez = -10 Then Exit Sub
                GridLayer("colore", e.RowIndex).Style.BackColor = ColorTable(ColSelez)
                GridLayer("colore", e.RowIndex).Value = ColSelez.ToString.Trim
                Layer.colore = ColSelez
            Case 8
                'Print_on_off
                If Layer.no_print Then
                    GridLayer("print", e.RowIndex).Value = My.Resources.si_print
                    Layer.no_print = False
                    For ind = 1 To Lay.GetCount
                        If GridLayer("print", ind - 1).Selected = True Then
                            GridLayer("print", ind - 1).Selected = False
                            GridLayer("print", ind - 1).Value = My.Resources.si_print
                            '*****************************
                            Lay.LayerByIndex(ind).no_print = False
                            '*****************************
                        End If
                    Next
                Else
                    GridLayer("print", e.RowIndex).Value = My.Resources.no_print
                    Layer.no_print = True
                    For ind = 1 To Lay.GetCount
                        If GridLayer("print", ind - 1).Selected = True Then
                            GridLayer("print", ind - 1).Selected = False
                            GridLayer("print", ind - 1).Value = My.Resources.no_print
                            '*****************************
                            Lay.LayerByIndex(ind).no_print = True
                            '*****************************
                        End If
                    Next
                End If
            Case 9
                'nomi punti on/off
                If Layer.NomiOFF Then
                    GridLayer("nomip", e.RowIndex).Value = My.Resources.occhio_aperto
                    Layer.NomiOFF = False
                    For ind = 1 To Lay.GetCount
                        If GridLayer("nomip", ind - 1).Selected = True Then
                            GridLayer("nomip", ind - 1).Selected = False
                            GridLayer("nomip", ind - 1).Value = My.Resources.occhio_aperto
                            '*****************************
                            Lay.LayerByIndex(ind).NomiOFF = False
                            '*****************************
                        End If
                    Next
                Else
                    GridLayer("nomip", e.RowIndex).Value = My.Resources.occhio_chiuso
                    Layer.NomiOFF = True
                    For ind = 1 To Lay.GetCount
                        If GridLayer("nomip", ind - 1).Selected = True Then
                            GridLayer("nomip", ind - 1).Selected = False
                            GridLayer("nomip", ind - 1).Value = My.Resources.occhio_chiuso
                            '*****************************
                            Lay.LayerByIndex(ind).NomiOFF = True
                            '*****************************
                        End If
                    Next
                End If
            Case 10
                'simboli punti on/off
                If Layer.SimbOFF Then
                    GridLayer("simbp", e.RowIndex).Value = My.Resources.occhio_aperto
                    Layer.SimbOFF = False
                    For ind = 1 To Lay.GetCount
                        If GridLayer("simbp", ind - 1).Selected = True Then
                            GridLayer("simbp", ind - 1).Selected = False
                            GridLayer("simbp", ind - 1).Value = My.Resources.occhio_aperto
                            '*****************************
                            Lay.LayerByIndex(ind).SimbOFF = False
                            '*****************************
                        End If
                    Next
                Else
                    GridLayer("simbp", e.RowIndex).Value = My.Resources.occhio_chiuso
                    Layer.SimbOFF = True
                    For ind = 1 To Lay.GetCount
                        If GridLayer("simbp", ind - 1).Selected = True Then
                            GridLayer("simbp", ind - 1).Selected = False
                            GridLayer("simbp", ind - 1).Value = My.Resources.occhio_chiuso
                            '*****************************
                            Lay.LayerByIndex(ind).SimbOFF = True
                            '*****************************
                        End If
                    Next
                End If
        End Select

    End Sub

    Private Sub btn_new_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_new.Click
        AggiungiLayer()
    End Sub

    Private Sub btn_elim_layer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_elim_layer.Click
        EliminaLayer()
    End Sub

    Private Sub btn_annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        ' The snapshot is restored before closing, and Annulla is set only on this path, never
        ' when the form closes through BtnClose.
        RipristinaLayer()
        Annulla = True
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btn_cerca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_cerca.Click
        ' Nothing happens for a blank search box; the name is passed to LayerIndexByName
        ' untrimmed.
        If txt_nome_layer.Text.Trim <> "" Then
            '*****************************
            'ricerca del layer e rendilo corrente
            Dim ind As Short = getActiveDocument().GetLayers.LayerIndexByName(txt_nome_layer.Text)
            ' A result above zero is taken as a found layer; its row becomes current and the
            ' in-use label is refreshed, while an unknown name changes nothing.
            If ind > 0 Then
                '*****************************
                'il layer esista
                GridLayer.CurrentCell = GridLayer.Rows(ind - 1).Cells(1)
                If LayerInUso(ind) Then
                    lbl_in_uso.Text = MsgLoader.GetMsg(11407) '"Layer in uso"
                    lbl_in_uso.BackColor = ColorTable(ThematicColors.ColRichiestoEdit)
                Else
                    lbl_in_uso.Text = MsgLoader.GetMsg(11408) '"Layer non in uso"
                    lbl_in_uso.BackColor = ColorTable(ThematicColors.Non_utilizzato)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Button and window captions come from the message catalogue, so the form follows the
    ''' program's language.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        'bottoni in testa alla finestra
        btn_cerca.Text = MsgLoader.GetMsg(11421) '"&Cerca"
        btn_annulla.Text = MsgLoader.GetMsg(11422) '"&Annulla"
        btn_elim_layer.Text = MsgLoader.GetMsg(11423) '"&Elimina"
        btn_new.Text = MsgLoader.GetMsg(11424) '"&Nuovo"
        BtnClose.Text = MsgLoader.GetMsg(11428)
        '
        Me.Text = MsgLoader.GetMsg(11425) 'Gestione proprietà layer
    End Sub
End Class
