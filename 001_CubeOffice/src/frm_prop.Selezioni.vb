' Runs the property dialog's pickers and input cleanup. The layer and color buttons open a picker
' and copy the chosen layer name or color index into a label, and the font button keeps a typeface
' name. Numeric text boxes turn commas into dots as the user types. On load the form is sized
' around the cancel button and then filled. Confirm applies the properties before closing, while
' cancel only sets Annulla.
Imports CubeDoc
Imports CubeADriver
Imports AppShared

Partial Public Class frm_prop
    Inherits System.Windows.Forms.Form

#Region "Selezione Layer/Font/Linee/Colori"

    Private Sub btn_sel_layer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_layer.Click


        Dim ListaLayer As CubeDoc.CubeLayers = var_global.getActiveDocument().GetLayers
        Dim ind_layer_sel As Short


        Dim calccad As New ThpCAD

        ind_layer_sel = calccad.IndexLayerSel()

        ' A result of -1 is treated as no selection, so the label keeps its current layer name.
        If ind_layer_sel <> -1 Then
            lbl_layer.Text = ListaLayer.LayerByIndex(ind_layer_sel).Nome
        End If

    End Sub

    Private Sub btn_sel_colore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_colore.Click

        Dim ind_colore_sel As Short
        Dim tavolozzacol As New frm_colori

        ind_colore_sel = tavolozzacol.IndexColorSel(-1)


        ' A result of -10 is treated as no choice, and the label is left unchanged.
        If ind_colore_sel <> -10 Then

            ' Index -1 skips the ColorTable lookup and shows a white label with a message text
            ' instead of a number.
            If ind_colore_sel = -1 Then
                lbl_colore.BackColor = Color.White

                lbl_colore.Text = MsgLoader.GetMsg(10327)

            Else

                lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(ind_colore_sel)
                lbl_colore.Text = (ind_colore_sel.ToString).Trim

                tavolozzacol.checkBackgroundColor(ind_colore_sel, lbl_colore)
            End If

        End If

        tavolozzacol = Nothing
    End Sub

#End Region

#Region "Selezione Font"
    Private Sub btn_annulla_Click(sender As Object, e As EventArgs) Handles btn_annulla.Click
        Annulla = True
        Me.Close()
    End Sub

    Private Sub btn_sel_Click(sender As Object, e As EventArgs) Handles btn_sel.Click
        AttribuzioneProp()
        Me.Close()
    End Sub

    Private Sub btn_sel_colore_grad_Click(sender As Object, e As EventArgs) Handles btn_sel_colore_grad.Click

        Dim ind_colore_sel As Short
        Dim tavolozzacol As New frm_colori

        ind_colore_sel = tavolozzacol.IndexColorSel(0)


        ' Unlike the main color, this path has no -1 branch, so any result other than -10 indexes
        ' ColorTable directly.
        If ind_colore_sel <> -10 Then

            lbl_colore_grad.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(ind_colore_sel)
            lbl_colore_grad.Text = (ind_colore_sel.ToString).Trim

            tavolozzacol.checkBackgroundColor(ind_colore_sel, lbl_colore_grad)

        End If

        tavolozzacol = Nothing

    End Sub

    Private Sub btn_sel_font_Click(sender As Object, e As EventArgs) Handles btn_sel_font.Click
        Dim vbfontdialog As New FontDialog

        If vbfontdialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                lbl_font.Text = vbfontdialog.Font.Name
                ' Only the face name is kept and previewed at size 10. The style and size picked
                ' in the dialog are dropped, and a failure to build the font shows a warning.
                lbl_font.Font = New Font(vbfontdialog.Font.Name, "10")
            Catch ex As Exception
                MessageBox.Show(MsgLoader.GetMsg(10306), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End If

        ' Disposed on every path, whether or not the user pressed OK.
        vbfontdialog.Dispose()

    End Sub

#End Region

#Region "Modifiche per controllo caratteri inseriti"
    Private Sub txt_scala_campit_TextChanged(sender As Object, e As EventArgs) Handles txt_scala_campit.TextChanged
        ' Setting Text raises TextChanged again, but the second pass finds no comma and stops. The
        ' caret is moved to the end because reassigning Text resets it, so typing "1,5" yields
        ' "1.5" with the caret after the 5.
        If txt_scala_campit.Text.IndexOf(",") >= 0 Then

            txt_scala_campit.Text = txt_scala_campit.Text.Replace(",", ".")
            txt_scala_campit.SelectionStart = txt_scala_campit.Text.Length

        End If
    End Sub

    Private Sub txt_dim_font_TextChanged(sender As Object, e As EventArgs) Handles txt_dim_font.TextChanged
        If txt_dim_font.Text.IndexOf(",") >= 0 Then

            txt_dim_font.Text = txt_dim_font.Text.Replace(",", ".")
            txt_dim_font.SelectionStart = txt_dim_font.Text.Length

        End If
    End Sub

    Private Sub txt_dim_testo_qt_TextChanged(sender As Object, e As EventArgs) Handles txt_dim_testo_qt.TextChanged
        If txt_dim_testo_qt.Text.IndexOf(",") >= 0 Then

            txt_dim_testo_qt.Text = txt_dim_testo_qt.Text.Replace(",", ".")
            txt_dim_testo_qt.SelectionStart = txt_dim_testo_qt.Text.Length

        End If
    End Sub
    Private Sub txt_rotaz_qt_TextChanged(sender As Object, e As EventArgs) Handles txt_rotaz_qt.TextChanged
        If txt_rotaz_qt.Text.IndexOf(",") >= 0 Then

            txt_rotaz_qt.Text = txt_rotaz_qt.Text.Replace(",", ".")
            txt_rotaz_qt.SelectionStart = txt_rotaz_qt.Text.Length

        End If
    End Sub
#End Region

    Private Sub frm_prop_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ApplicaMessaggi()
        ' Lascio un po' di aria alla finestra di dialogo rispetto ai bottoni
        Dim deltaw As Short
        Dim deltah As Short

        ' This is the border and title size outside the client area. For example, a window 300
        ' wide with a client area 284 wide gives 16, and the new width is the cancel button's
        ' right edge plus 16 plus a 6 pixel margin.
        deltaw = Me.Width - Me.ClientRectangle.Width
        deltah = Me.Height - Me.ClientRectangle.Height
        Me.Width = btn_annulla.Left + btn_annulla.Width + deltaw + 6
        Me.Height = btn_annulla.Top + btn_annulla.Height + deltah + 3

        ' In tablet mode the dialog is pinned to the top of the screen.
        If (TabletMode) Then
            Me.Top = 0
        End If

        ' The fields are filled only after the messages are applied and the form is resized.
        PopolaForm()
    End Sub


End Class
