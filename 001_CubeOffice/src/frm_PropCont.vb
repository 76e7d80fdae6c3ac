''' <summary>
''' Collects the properties of a contour through one of two panels, pnl_Italia and pnl_Generico,
''' which Load places at the same spot inside PanProp; the panel that is visible decides which name
''' box btn_sel_Click checks. The form never closes itself: confirm and cancel both only hide it,
''' and var_global.Annulla tells the caller which one happened, because Load sets it False and only
''' btn_annulla sets it True. GridPunti lists points with a per-row line-type combo, whose items are
''' owner-drawn in colour through EditingControlShowing and ColLine_DrawItem. Three numeric text
''' boxes turn typed commas into dots as the user types.
''' </summary>
Public Class frm_PropCont
    Private Sub btn_sel_layer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_layer.Click
        ' The index from IndexLayerSel is used directly on the active document's layer list, so
        ' both must use the same ordering; -1 means no selection and leaves the label unchanged.
        Dim layers As CubeDoc.CubeLayers = var_global.getActiveDocument.GetLayers
        Dim cad As New CubeOffice.ThpCAD
        Dim i As Short
        i = cad.IndexLayerSel
        If i <> -1 Then lbl_layer.Text = layers.LayerByIndex(i).Nome
    End Sub
    Private Sub btn_sel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel.Click
        ' pnl_Italia is tested first; in every other case txt_nome_cont_g is the one checked, even
        ' if neither panel is visible.
        If pnl_Italia.Visible Then
            ' Only the exact text "***" after trimming is rejected; any other text, empty
            ' included, is accepted.
            If txt_nome_cont.Text.Trim = "***" Then
                System.Windows.Forms.MessageBox.Show("Attribuire un nome corretto", MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Else
                ' Hiding keeps the instance and its control values alive, and Annulla keeps the
                ' False set in Load, which is how the caller tells a confirm from a cancel.
                Me.Hide()
            End If
        Else
            If txt_nome_cont_g.Text.Trim = "***" Then
                System.Windows.Forms.MessageBox.Show("Attribuire un nome corretto", MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Else
                Me.Hide()
            End If
        End If
    End Sub
    Private Sub btn_annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        ' Set before hiding so the caller sees the cancel once the form is no longer shown.
        var_global.Annulla = True
        Me.Hide()
    End Sub
    Private Sub txt_rd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_rd.TextChanged
        ' Turns "12,5" into "12.5". Assigning Text raises TextChanged again, but the second pass
        ' finds no comma, so it stops there. The caret is moved to the end because assigning Text
        ' moves it back to the start.
        If txt_rd.Text.IndexOf(",") >= 0 Then
            txt_rd.Text = txt_rd.Text.Replace(",", ".")
            txt_rd.SelectionStart = txt_rd.Text.Length
        End If
    End Sub
    Private Sub txt_ra_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_ra.TextChanged
        ' Same comma-to-dot rewrite as txt_rd.
        If txt_ra.Text.IndexOf(",") >= 0 Then
            txt_ra.Text = txt_ra.Text.Replace(",", ".")
            txt_ra.SelectionStart = txt_ra.Text.Length
        End If
    End Sub
    Private Sub txt_sup_cens_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_sup_cens.TextChanged
        ' Same comma-to-dot rewrite as txt_rd.
        If txt_sup_cens.Text.IndexOf(",") >= 0 Then
            txt_sup_cens.Text = txt_sup_cens.Text.Replace(",", ".")
            txt_sup_cens.SelectionStart = txt_sup_cens.Text.Length
        End If
    End Sub
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

        GridPunti.RowHeadersWidth = 80
        ' Rows can be neither added nor deleted by the user, so only code decides the row set.
        ' EditOnEnter opens the combo editor as soon as a cell is entered, which raises
        ' EditingControlShowing.
        GridPunti.ColumnHeadersVisible = True
        GridPunti.MultiSelect = False
        GridPunti.SelectionMode = DataGridViewSelectionMode.CellSelect
        GridPunti.AllowUserToAddRows = False
        GridPunti.AllowUserToDeleteRows = False
        GridPunti.EditMode = DataGridViewEditMode.EditOnEnter

        ' The first column shows the point name and cannot be edited.
        GridPunti.Columns.Add("pto", "Nome punto")
        GridPunti.Columns.Item("pto").Width = 150
        GridPunti.Columns.Item("pto").ReadOnly = True

        Dim cbTL As New DataGridViewComboBoxColumn
        ' With DisplayStyle set to Nothing no drop-down button is drawn in the cell outside
        ' editing.
        cbTL.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
        cbTL.HeaderText = "Tipo Linea"
        cbTL.Name = "tl"
        cbTL.Width = 190
        ' The order of these eleven items gives the indices 0 to 10 that ColLine_DrawItem switches
        ' on.
        cbTL.Items.Add("NC ( ——————————————————— )")
        cbTL.Items.Add("RC ( ——————————————————— )")
        cbTL.Items.Add("VC ( ——————————————————— )")
        cbTL.Items.Add("NT ( —    —    —    —    —    —    — )")
        cbTL.Items.Add("RT ( —    —    —    —    —    —    — )")
        cbTL.Items.Add("VT ( —    —    —    —    —    —    — )")
        cbTL.Items.Add("NP ( ·   ·   ·   ·   ·   ·   ·   ·   ·   · )")
        cbTL.Items.Add("RP ( ·   ·   ·   ·   ·   ·   ·   ·   ·   · )")
        cbTL.Items.Add("VP ( ·   ·   ·   ·   ·   ·   ·   ·   ·   · )")
        cbTL.Items.Add("VI ( Vincolo DTM )")
        cbTL.Items.Add("ES ( Esclusione DTM )")
        cbTL.ReadOnly = False
        GridPunti.Columns.Add(cbTL)
        cbTL.Dispose()

        ' The numeric prefix is not the list index: codes 8 and 9 are absent, so index 7 holds
        ' code 10 and index 8 holds code 11.
        ListTipo.Items.Add("1 - Contorno generico")
        ListTipo.Items.Add("2 - Particella catastale")
        ListTipo.Items.Add("3 - Fabbricato catastale")
        ListTipo.Items.Add("4 - Area interna")
        ListTipo.Items.Add("5 - Strada")
        ListTipo.Items.Add("6 - Acqua")
        ListTipo.Items.Add("7 - Linea EDM")
        ListTipo.Items.Add("10 - Contorno vincolo DTM")
        ListTipo.Items.Add("11 - Contorno esclusione DTM")

        ' Same entries and index-to-code gap as ListTipo, for the panel that uses listTipo_g.
        listTipo_g.Items.Add("1 - Contorno generico")
        listTipo_g.Items.Add("2 - Particella catastale")
        listTipo_g.Items.Add("3 - Fabbricato catastale")
        listTipo_g.Items.Add("4 - Area interna")
        listTipo_g.Items.Add("5 - Strada")
        listTipo_g.Items.Add("6 - Acqua")
        listTipo_g.Items.Add("7 - Linea EDM")
        listTipo_g.Items.Add("10 - Contorno vincolo DTM")
        listTipo_g.Items.Add("11 - Contorno esclusione DTM")

        ' This message entry occupies index 0. The loop starts at element 1 of LibrettiMisure and
        ' skips entries whose idLibretto is not positive, so a list index matches an array index
        ' only while nothing is skipped.
        ListLib.Items.Add(MsgLoader.GetMsg(10288))
        Dim i As Short
        For i = 1 To var_global.LibrettiMisure.GetUpperBound(0)
            If var_global.LibrettiMisure(i).idLibretto > 0 Then
                ListLib.Items.Add(var_global.LibrettiMisure(i).Titolo)
            End If
        Next
    End Sub
    Private Sub GridPunti_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles GridPunti.EditingControlShowing
        ' OwnerDrawFixed is needed for DrawItem to be raised at all. The grid can show the same
        ' ComboBox editor again, so the handler is removed before being added to keep exactly one
        ' subscription.
        If TypeOf e.Control Is ComboBox Then
            Dim Combo As ComboBox = CType(e.Control, ComboBox)
            Combo.DrawMode = DrawMode.OwnerDrawFixed
            Try
                RemoveHandler Combo.DrawItem, AddressOf ColLine_DrawItem
            Catch ex As Exception
            End Try
            AddHandler Combo.DrawItem, AddressOf ColLine_DrawItem
        End If
    End Sub
    ''' <summary>
    ''' The Case numbers must follow the order of the items added to cbTL in New, and the texts are
    ''' repeated here, so both lists must be edited together. Drawing the edit box also recolours the
    ''' "tl" cell of the current row.
    ''' </summary>
    Private Sub ColLine_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
        ' ComboBoxEdit marks the drawing of the edit box, as opposed to an item in the open list.
        Dim selected As Boolean = ((e.State And DrawItemState.Selected) <> 0)
        Dim iscombo As Boolean = ((e.State And DrawItemState.ComboBoxEdit) <> 0)
        ' With index -1, when no item is chosen, nothing is drawn.
        If e.Index <> -1 Then
            ' The row is taken from CurrentRow, on the assumption that the cell being edited is in
            ' the current row.
            Dim rig As Short = GridPunti.CurrentRow.Index
            Dim index As Short = e.Index
            Dim rect As Rectangle = e.Bounds
            ' The shrunken rect is used only for the selection overlay, so its outline sits 1
            ' pixel inside the item; a 190 by 18 item gives 188 by 16 at (X+1, Y+1).
            rect.Inflate(-1, -1)
            ' The background is always painted with the Window colour, so the system highlight
            ' never appears; selection is shown only by the overlay below.
            e.Graphics.FillRectangle(SystemBrushes.Window, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            ' The first letters N, R and V map to black, red and dark green; index 9 is blue and
            ' index 10 magenta.
            Select Case index
                Case 0
                    e.Graphics.DrawString("NC ( ——————————————————— )", GridPunti.Font, Brushes.Black, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                    e.DrawFocusRectangle()
                    ' The cell's ForeColor is changed only while the edit box is drawn, so the
                    ' colour stays on the cell after the editor closes.
                    If iscombo Then GridPunti.Item("tl", rig).Style.ForeColor = Color.Black
                Case 1
                    e.Graphics.DrawString("RC ( ——————————————————— )", GridPunti.Font, Brushes.Red, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                    e.DrawFocusRectangle()
                    If iscombo Then GridPunti.Item("tl", rig).Style.ForeColor = Color.Red
                Case 2
                    e.Graphics.DrawString("VC ( ——————————————————— )", GridPunti.Font, Brushes.DarkGreen, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                    e.DrawFocusRectangle()
                    If iscombo Then GridPunti.Item("tl", rig).Style.ForeColor = Color.DarkGreen
                Case 3
                    e.Graphics.DrawString("NT ( —    —    —    —    —    —    — )", GridPunti.Font, Brushes.Black, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                    e.DrawFocusRectangle()
                    If iscombo Then GridPunti.Item("tl", rig).Style.ForeColor = Color.Black
                Case 4
                    e.Graphics.DrawString("RT ( —    —    —    —    —    —    — )", GridPunti.Font, Brushes.Red, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                    e.DrawFocusRectangle()
                    If iscombo Then GridPunti.Item("tl", rig).Style.ForeColor = Color.Red
                Case 5
                    e.Graphics.DrawString("VT ( —    —    —    —    —    —    — )", GridPunti.Font, Brushes.DarkGreen, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                    e.DrawFocusRectangle()
                    If iscombo Then GridPunti.Item("tl", rig).Style.ForeColor = Color.DarkGreen
                Case 6
                    e.Graphics.DrawString("NP ( ·   ·   ·   ·   ·   ·   ·   ·   ·   · )", GridPunti.Font, Brushes.Black, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                    e.DrawFocusRectangle()
                    If iscombo Then GridPunti.Item("tl", rig).Style.ForeColor = Color.Black
                Case 7
                    e.Graphics.DrawString("RP ( ·   ·   ·   ·   ·   ·   ·   ·   ·   · )", GridPunti.Font, Brushes.Red, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                    e.DrawFocusRectangle()
                    If iscombo Then GridPunti.Item("tl", rig).Style.ForeColor = Color.Red
                Case 8
                    e.Graphics.DrawString("VP ( ·   ·   ·   ·   ·   ·   ·   ·   ·   · )", GridPunti.Font, Brushes.DarkGreen, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                    e.DrawFocusRectangle()
                    If iscombo Then GridPunti.Item("tl", rig).Style.ForeColor = Color.DarkGreen
                Case 9
                    e.Graphics.DrawString("VI ( Vincolo DTM )", GridPunti.Font, Brushes.Blue, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                    e.DrawFocusRectangle()
                    If iscombo Then GridPunti.Item("tl", rig).Style.ForeColor = Color.Blue
                Case 10
                    e.Graphics.DrawString("ES ( Esclusione DTM )", GridPunti.Font, Brushes.Magenta, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                    e.DrawFocusRectangle()
                    If iscombo Then GridPunti.Item("tl", rig).Style.ForeColor = Color.Magenta
            End Select
            ' A selected list item gets a blue fill at alpha 32 of 255, about 12 percent opacity,
            ' plus a blue outline; the edit box never gets this overlay.
            If selected And Not iscombo Then
                Using Velo As New SolidBrush(Color.FromArgb(32, 0, 125, 255))
                    e.Graphics.FillRectangle(Velo, rect)
                End Using
                e.Graphics.DrawRectangle(Pens.Blue, rect)
            End If
        End If
    End Sub
    Private Sub frm_PropCont_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A known size is set first so that the border and caption sizes can be measured as outer
        ' minus client size.
        Size = New Size(504, 500)
        Dim winBrd As Short = Me.Width - Me.ClientRectangle.Width
        Dim winCap As Short = Me.Height - Me.ClientRectangle.Height
        ' The window is fitted to btn_annulla plus a margin: with an outer width of 504 and a
        ' client width of 488, winBrd is 16, and a button at Left 400 with Width 80 gives 400 + 80
        ' + 16 + 6 = 502.
        Me.Width = btn_annulla.Left + btn_annulla.Width + winBrd + 6
        Me.Height = btn_annulla.Top + btn_annulla.Height + winCap + 3
        If var_global.TabletMode Then Me.Top = 0
        ' Both panels overlap at (0, 2), so only their Visible state decides which set of fields
        ' the user sees and btn_sel_Click validates.
        PanProp.Controls.Add(pnl_Italia)
        PanProp.Controls.Add(pnl_Generico)
        pnl_Italia.Location = New Point(0, 2)
        pnl_Generico.Location = New Point(0, 2)
        ' Reset on each Load so that a cancel from an earlier showing does not carry over to this
        ' one.
        var_global.Annulla = False
    End Sub
    Private Sub btn_sel_ditta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_ditta.Click

    End Sub
    Private Sub btn_sel_layer_g_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_layer_g.Click
        ' Same layer pick as btn_sel_layer, but it writes the label of the pnl_Generico side.
        Dim layers As CubeDoc.CubeLayers = var_global.getActiveDocument.GetLayers
        Dim cad As New CubeOffice.ThpCAD
        Dim i As Short
        i = cad.IndexLayerSel
        If i <> -1 Then lbl_layer_g.Text = layers.LayerByIndex(i).Nome

    End Sub
End Class
