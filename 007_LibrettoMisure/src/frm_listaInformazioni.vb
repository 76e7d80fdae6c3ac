Imports AppShared

''' <summary>
''' Sceglie l'informazione di un punto: si scrive in txt_informazione o si prende da quelle già
''' usate nel libretto. InformazioneSelezionata è la scelta confermata.
''' </summary>
Public Class frm_listaInformazioni
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays True unless Avanti is pressed, so closing the dialog with the window's close box also
    ''' reads as cancelled.
    ''' </summary>
    Public Annulla As Boolean = True
    ''' <summary>
    ''' Holds the trimmed text of txt_informazione when Avanti is pressed; it may be empty, because
    ''' btnAvanti_Click does not check it.
    ''' </summary>
    Public InformazioneSelezionata As String = ""

    ''' <summary>
    ''' This box is Public, unlike the other controls, so code outside the form can reach it.
    ''' </summary>
    Public WithEvents txt_informazione As New TextBox
    Friend WithEvents lst_informazioni As New ListBox
    Friend WithEvents btnAvanti As New Button
    Friend WithEvents btnAnnulla As New Button

    Public Sub New()
        txt_informazione.Location = New Point(12, 12)
        txt_informazione.Size = New Size(360, 22)
        lst_informazioni.Location = New Point(12, 42)
        lst_informazioni.Size = New Size(360, 160)
        btnAvanti.Location = New Point(126, 212)
        btnAvanti.Size = New Size(120, 30)
        btnAnnulla.Location = New Point(252, 212)
        btnAnnulla.Size = New Size(120, 30)
        Controls.AddRange(New Control() {txt_informazione, lst_informazioni, btnAvanti, btnAnnulla})
        ' Enter in the text box runs btnAvanti_Click and confirms whatever has been typed.
        AcceptButton = btnAvanti
        ClientSize = New Size(386, 254)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub frm_listaInformazioni_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = MsgLoader.GetMsg(40007)
        btnAvanti.Text = MsgLoader.GetMsg(40105)
        btnAnnulla.Text = MsgLoader.GetMsg(40104)
        'le informazioni già usate nel libretto, una volta sola
        Dim NumStaz As Integer
        ' Any exception while reading the length, such as FieldBook being Nothing, falls to the
        ' Catch and leaves zero stations and an empty list.
        Try
            NumStaz = FieldBook.Length
        Catch ex As Exception
            NumStaz = 0
        End Try
        ' The count runs from 1, so element i - 1 is read; with NumStaz = 0 the loop body never
        ' runs.
        For i As Integer = 1 To NumStaz
            AggiungeInformazione(FieldBook(i - 1).InfoStazione)
            ' A station without point information still contributed its InfoStazione on the line
            ' above.
            If FieldBook(i - 1).InfoPunto Is Nothing Then Continue For
            For Each Info As String In FieldBook(i - 1).InfoPunto
                AggiungeInformazione(Info)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Items are kept in the order they are first seen, and duplicates are compared after trimming
    ''' and case-sensitively: " muro " and "muro" give one entry, while "Muro" and "muro" give two.
    ''' </summary>
    Private Sub AggiungeInformazione(ByVal Info As String)
        If Info Is Nothing OrElse Info.Trim = "" Then Exit Sub
        If Not lst_informazioni.Items.Contains(Info.Trim) Then lst_informazioni.Items.Add(Info.Trim)
    End Sub

    Private Sub lst_informazioni_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lst_informazioni.SelectedIndexChanged
        ' The picked item only fills the text box, which stays editable; a SelectedIndex of -1, as
        ' when the selection is cleared, leaves the box as it was.
        If lst_informazioni.SelectedIndex >= 0 Then txt_informazione.Text = lst_informazioni.SelectedItem.ToString
    End Sub

    Private Sub btnAvanti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAvanti.Click
        InformazioneSelezionata = txt_informazione.Text.Trim
        Annulla = False
        ' Setting DialogResult closes the modal dialog, and the caller reads the public fields
        ' afterwards.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnnulla.Click
        Annulla = True
        DialogResult = DialogResult.Cancel
    End Sub

End Class
