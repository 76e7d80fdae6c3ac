Imports AppShared

''' <summary>
''' Elenco dei report salvati del libretto: il nome scelto (relativo alla cartella del lavoro) va
''' in TextBoxSeleziona.
''' </summary>
Public Class frm_selezionaReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The selected index of ListBoxReport is used directly as an index into this array, so the two
    ''' must list the reports in the same order, and the array must be at least as long as the list.
    ''' </summary>
    Public reportList() As String
    Public Annulla As Boolean = True

    Friend WithEvents ListBoxReport As New ListBox
    Friend WithEvents TextBoxSeleziona As New TextBox
    Friend WithEvents btnAvanti As New Button
    Friend WithEvents btnAnnulla As New Button

    Public Sub New()
        ListBoxReport.Location = New Point(12, 12)
        ListBoxReport.Size = New Size(420, 200)
        TextBoxSeleziona.Location = New Point(12, 220)
        TextBoxSeleziona.Size = New Size(420, 22)
        ' Read-only, so the name can come only from a choice in the list.
        TextBoxSeleziona.ReadOnly = True
        btnAvanti.Location = New Point(186, 254)
        btnAvanti.Size = New Size(120, 30)
        btnAnnulla.Location = New Point(312, 254)
        btnAnnulla.Size = New Size(120, 30)
        Controls.AddRange(New Control() {ListBoxReport, TextBoxSeleziona, btnAvanti, btnAnnulla})
        ClientSize = New Size(446, 296)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub frm_selezionaReport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = MsgLoader.GetMsg(40252)
        btnAvanti.Text = MsgLoader.GetMsg(40105)
        btnAnnulla.Text = MsgLoader.GetMsg(40104)
    End Sub

    Private Sub ListBoxReport_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBoxReport.SelectedIndexChanged
        ' The text shown is the reportList entry, not the list item's own text.
        If ListBoxReport.SelectedIndex >= 0 Then TextBoxSeleziona.Text = reportList(ListBoxReport.SelectedIndex)
    End Sub

    Private Sub btnAvanti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAvanti.Click
        ' Avanti does nothing until a report has been picked; this form sets no AcceptButton.
        If TextBoxSeleziona.Text = "" Then Exit Sub
        Annulla = False
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnnulla.Click
        ' Resetting Annulla keeps the result of the form consistent with DialogResult.Cancel.
        Annulla = True
        DialogResult = DialogResult.Cancel
    End Sub

End Class
