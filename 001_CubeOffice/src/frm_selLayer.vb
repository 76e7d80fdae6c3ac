''' <summary>
''' Shows the active document's layers in a grid so the user can pick one or add a new one. On load
''' it sets the captions, sizes the window around the cancel button, then fills the grid with one
''' row per layer. A cell click writes a 1-based layer index into lbl_layer_sel and cancel writes
''' "-1". Both buttons only hide the form, so the caller reads the label afterwards. Adding a layer
''' creates a document layer and appends a matching grid row, so row positions keep following layer
''' indices.
''' </summary>
Public Class frm_selLayer

    Private Sub PopolaListaLayer()
        Dim Livelli As CubeDoc.CubeLayers = getActiveDocument.GetLayers
        'imposto dimensione della prima colonna
        With GridLayer
            .RowHeadersWidth = 55

            .MultiSelect = False                                                    'Una sola riga selezionabile
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect                'Riga selezionata intera
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .EditMode = DataGridViewEditMode.EditProgrammatically

            ' -----------------------------------------------------
            ' creazione griglia
            ' -----------------------------------------------------
            .Columns.Add("nome", MsgLoader.GetMsg(1355))
            .Columns("nome").Width = 200

            'Visibile
            Dim onoff As DataGridViewImageColumn = New DataGridViewImageColumn
            onoff.HeaderText = MsgLoader.GetMsg(1373)
            onoff.Name = "onoff"
            onoff.Width = 45
            onoff.ReadOnly = True
            .Columns.Add(onoff)

            'lock (bloccato)
            Dim lock As DataGridViewImageColumn = New DataGridViewImageColumn
            lock.HeaderText = MsgLoader.GetMsg(1374)
            lock.Name = "lock"
            lock.Width = 45
            lock.ReadOnly = True
            .Columns.Add(lock)

            'colore layer
            .Columns.Add("colore", MsgLoader.GetMsg(1375))
            .Columns("colore").Width = 45
            .Columns("colore").ReadOnly = True

            .RowHeadersVisible = True

            ' -----------------------------------------------------
            ' popolo la griglia con i dati
            ' -----------------------------------------------------
            Dim IndLayer As Short = 0
            ' Layers are indexed from 1 and grid rows from 0, so layer i sits in row i-1. A layer
            ' with an empty name still gets a row, which is hidden, so this mapping holds. The
            ' header counter only advances on named layers: names "A", "", "B" give headers 1, 1
            ' (hidden), 2.
            For i As Short = 1 To Livelli.GetCount
                Dim l As CubeDoc.Types.Layer = Livelli.LayerByIndex(i)

                .Rows.Add()

                If l.Nome = "" Then
                    .Rows(i - 1).Visible = False
                    .Rows(i - 1).HeaderCell.Value = IndLayer.ToString.Trim
                Else
                    IndLayer += 1
                    .Rows(i - 1).HeaderCell.Value = IndLayer.ToString.Trim
                    .Item("nome", i - 1).Value = l.Nome
                    If l.visibile = True Then
                        .Item("onoff", i - 1).Value = My.Resources.layer_on
                    Else
                        .Item("onoff", i - 1).Value = My.Resources.layer_off
                    End If
                    If l.bloccato = True Then
                        .Item("lock", i - 1).Value = My.Resources.lock
                    Else
                        .Item("lock", i - 1).Value = My.Resources.unlock
                    End If

                    ' The layer's colour number is used as an index into the shared colour table.
                    ' The cell shows that number over the matching background.
                    .Item("colore", i - 1).Style.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(l.colore)
                    .Item("colore", i - 1).Value = l.colore.ToString.Trim

                End If

            Next

            ' Selecting the first row here does not set lbl_layer_sel; only a cell click does.
            .Rows(0).Selected = True

            onoff.Dispose()
            lock.Dispose()

        End With

    End Sub

    Private Sub AggiungiLayer()
        Dim Livelli As CubeDoc.CubeLayers = getActiveDocument.GetLayers
        Dim nLayers As Short
        Dim strNewName As String

        ' The new layer is expected at index count+1, which means grid row nLayers-1, as long as
        ' the grid has one row per existing layer.
        nLayers = Livelli.GetCount + 1

        strNewName = MsgLoader.GetMsg(1376)
        ' Tries the prefix followed by 1, 2, 3… and keeps the first name that no layer uses yet.
        For i As Short = 1 To 32500
            strNewName = MsgLoader.GetMsg(1377) & i.ToString.Trim
            If Not NomeEsistente(strNewName) Then Exit For
        Next

        Dim l As CubeDoc.Types.Layer = Livelli.AddNewLayer(strNewName)

        ' immetto i valori di default del nuovo layer
        l.bloccato = False
        ' Defaults for a new layer: colour index 7, unlocked, visible, printable, line type 0,
        ' scale and thickness 1.
        l.colore = 7
        l.LineTypeScale = 1
        l.no_print = False
        l.spessore = 1
        l.tipo_linea = 0
        l.visibile = True


        GridLayer.Rows.Add()
        ' The header continues numbering from the previous row, so a previous header "3" gives
        ' "4". A hidden previous row carries its predecessor's count, so the sequence stays
        ' unbroken.
        GridLayer.Rows(nLayers - 1).HeaderCell.Value = (Convert.ToInt16(GridLayer.Rows(nLayers - 2).HeaderCell.Value) + 1).ToString.Trim
        GridLayer.Item("nome", nLayers - 1).Value = strNewName
        GridLayer.Item("onoff", nLayers - 1).Value = My.Resources.layer_on
        GridLayer.Item("lock", nLayers - 1).Value = My.Resources.unlock
        ' Fills the new row the same way PopolaListaLayer fills a named layer.
        GridLayer.Item("colore", nLayers - 1).Style.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(l.colore)
        GridLayer.Item("colore", nLayers - 1).Value = CStr(l.colore)

    End Sub

    Private Function NomeEsistente(ByVal LayerName As String) As Boolean
        Return getActiveDocument.GetLayers.LayerExists(LayerName)
    End Function

    Private Sub frm_selLayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ApplicaMessaggi()

        Dim XBorder, YBorder As Short
        ' Border sizes are the outer size minus the client area. Adding them back makes the client
        ' area end 9 px to the right of and 6 px below the cancel button.
        XBorder = Me.Width - Me.ClientRectangle.Width
        YBorder = Me.Height - Me.ClientRectangle.Height

        Me.Width = btn_annulla.Left + btn_annulla.Width + XBorder + 9
        Me.Height = btn_annulla.Top + btn_annulla.Height + YBorder + 6

        PopolaListaLayer()

    End Sub

    Private Sub btn_sel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel.Click
        ' Leaves lbl_layer_sel at whatever the last cell click set.
        Me.Hide()
    End Sub

    Private Sub GridLayer_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridLayer.CellClick
        ' Because row i-1 holds layer i, adding 1 gives the layer index. A click on a column
        ' header has RowIndex -1, which stores "0".
        lbl_layer_sel.Text = (e.RowIndex + 1).ToString
    End Sub

    Private Sub btn_annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        lbl_layer_sel.Text = "-1"
        Me.Hide()
    End Sub

    Private Sub btn_nuovo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_nuovo.Click
        AggiungiLayer()
    End Sub

    Private Sub ApplicaMessaggi()
        Me.Label1.Text = MsgLoader.GetMsg(1370)

        Me.btn_sel.Text = MsgLoader.GetMsg(1323)
        Me.btn_annulla.Text = MsgLoader.GetMsg(1324)
        Me.btn_nuovo.Text = MsgLoader.GetMsg(1371)

        Me.Text = MsgLoader.GetMsg(1372)
    End Sub

End Class
