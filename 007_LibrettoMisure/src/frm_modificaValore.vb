Imports AppShared

''' <summary>
''' Chiede il nuovo valore per le celle selezionate del libretto: testo (TipoValore 0) o numero
''' (TipoValore 1, con il punto o la virgola decimale).
''' </summary>
Public Class frm_modificaValore
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the value 1 makes Avanti fill ValoreNumerico; with any other value it stays at 0.
    ''' </summary>
    Public TipoValore As Short = 0
    Public ValoreStringa As String = ""
    Public ValoreNumerico As Double = 0
    Public Annulla As Boolean = True

    Friend WithEvents txt_valore As New TextBox
    Friend WithEvents btnAvanti As New Button
    Friend WithEvents btnAnnulla As New Button

    Public Sub New()
        txt_valore.Location = New Point(12, 14)
        txt_valore.Size = New Size(300, 22)
        btnAvanti.Location = New Point(66, 50)
        btnAvanti.Size = New Size(120, 30)
        btnAnnulla.Location = New Point(192, 50)
        btnAnnulla.Size = New Size(120, 30)
        Controls.AddRange(New Control() {txt_valore, btnAvanti, btnAnnulla})
        ' Enter in the text box confirms, just as a click on Avanti does.
        AcceptButton = btnAvanti
        ClientSize = New Size(326, 92)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub frm_modificaValore_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = MsgLoader.GetMsg(40062)
        btnAvanti.Text = MsgLoader.GetMsg(40105)
        btnAnnulla.Text = MsgLoader.GetMsg(40104)
    End Sub

    Private Sub btnAvanti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAvanti.Click
        ' ValoreStringa is filled for both types, so the raw text is available even when a number
        ' was asked for.
        ValoreStringa = txt_valore.Text.Trim
        ' Val reads only the leading number and always uses '.', so commas become points first:
        ' "3,75" gives 3.75, "12,5 m" gives 12.5, "abc" gives 0, and "1.234,5" becomes "1.234.5",
        ' which gives 1.234.
        If TipoValore = 1 Then ValoreNumerico = Val(ValoreStringa.Replace(",", "."))
        Annulla = False
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnnulla.Click
        Annulla = True
        DialogResult = DialogResult.Cancel
    End Sub

End Class
