' Stand-in for the rename dialog of the USBConnection library: old and new name, the warning, and whether the new name goes to every station and every observed point with the old one.
Namespace Global.USBConnection

    Public Class frm_controllaNome
        Inherits System.Windows.Forms.Form

        Public Annulla As Boolean = True

        Friend WithEvents lbl_avviso As New Label
        Friend WithEvents txt_nomevecchio As New TextBox
        Friend WithEvents txt_nomenuovo As New TextBox
        Friend WithEvents chk_assegnatuttestazioni As New CheckBox
        Friend WithEvents chk_assegnatuttiosservati As New CheckBox
        Friend WithEvents btnAvanti As New Button
        Friend WithEvents btnAnnulla As New Button

        Public Sub New()
            lbl_avviso.Location = New Point(12, 10)
            lbl_avviso.Size = New Size(420, 36)
            txt_nomevecchio.Location = New Point(12, 52)
            txt_nomevecchio.Size = New Size(200, 22)
            txt_nomevecchio.ReadOnly = True
            txt_nomenuovo.Location = New Point(232, 52)
            txt_nomenuovo.Size = New Size(200, 22)
            chk_assegnatuttestazioni.Text = "Stazioni"
            chk_assegnatuttestazioni.Location = New Point(12, 84)
            chk_assegnatuttestazioni.Size = New Size(200, 22)
            chk_assegnatuttiosservati.Text = "Punti osservati"
            chk_assegnatuttiosservati.Location = New Point(232, 84)
            chk_assegnatuttiosservati.Size = New Size(200, 22)
            btnAvanti.Text = "OK"
            btnAvanti.Location = New Point(186, 118)
            btnAvanti.Size = New Size(120, 30)
            btnAnnulla.Text = "Annulla"
            btnAnnulla.Location = New Point(312, 118)
            btnAnnulla.Size = New Size(120, 30)
            Controls.AddRange(New Control() {lbl_avviso, txt_nomevecchio, txt_nomenuovo, chk_assegnatuttestazioni, chk_assegnatuttiosservati, btnAvanti, btnAnnulla})
            ClientSize = New Size(446, 160)
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            Text = " "
        End Sub

        Private Sub btnAvanti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAvanti.Click
            Annulla = False
            DialogResult = DialogResult.OK
        End Sub

        Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnnulla.Click
            Annulla = True
            DialogResult = DialogResult.Cancel
        End Sub

    End Class

End Namespace
