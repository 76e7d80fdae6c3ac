Namespace Global.ArchPunti

    ''' <summary>
    ''' Sceglie il file di testo da importare e il separatore dei suoi campi. InputCosa dice che
    ''' cosa si importa ("pregeo" un libretto Pregeo, altrimenti un file di punti).
    ''' </summary>
    Public Class frmImpFileTesto
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Set by the caller before the dialog is shown; only the exact value "pregeo" makes
        ''' btnSelFile_Click offer Pregeo .dat files, and any other value offers .txt and .csv
        ''' files.
        ''' </summary>
        Public InputCosa As String = ""
        Public CartellaLavoroAttuale As String = ""
        ''' <summary>
        ''' Starts True, so a window closed any way other than an accepted OK counts as cancelled;
        ''' only btnAvanti_Click sets it to False.
        ''' </summary>
        Public Annulla As Boolean = True
        ''' <summary>
        ''' Filled only when OK is accepted, and then with the trimmed path of a file that exists.
        ''' </summary>
        Public FileTesto As String = ""
        ''' <summary>
        ''' Holds the actual separator text, not the list label. It defaults to a comma, the same as
        ''' list entry 0 selected in the constructor.
        ''' </summary>
        Public Separatore As String = ","

        Friend WithEvents txt_file As New TextBox
        Friend WithEvents btnSelFile As New Button
        Friend WithEvents lbl_separatore As New Label
        Friend WithEvents cmb_separatore As New ComboBox
        Friend WithEvents btnAvanti As New Button
        Friend WithEvents btnAnnulla As New Button

        Public Sub New()
            txt_file.Location = New Point(12, 14)
            txt_file.Size = New Size(380, 22)
            btnSelFile.Text = "..."
            btnSelFile.Location = New Point(398, 12)
            btnSelFile.Size = New Size(40, 26)
            lbl_separatore.Text = "Separatore"
            lbl_separatore.Location = New Point(12, 50)
            lbl_separatore.Size = New Size(120, 20)
            ' DropDownList prevents typed text, so cmb_separatore.Text is always one of the five
            ' entries that btnAvanti_Click maps.
            cmb_separatore.DropDownStyle = ComboBoxStyle.DropDownList
            cmb_separatore.Items.AddRange(New Object() {",", ";", "Tab", "Spazio", "|"})
            cmb_separatore.SelectedIndex = 0
            cmb_separatore.Location = New Point(140, 48)
            cmb_separatore.Size = New Size(100, 22)
            btnAvanti.Text = "OK"
            btnAvanti.Location = New Point(192, 88)
            btnAvanti.Size = New Size(120, 30)
            btnAnnulla.Text = "Annulla"
            btnAnnulla.Location = New Point(318, 88)
            btnAnnulla.Size = New Size(120, 30)
            Controls.AddRange(New Control() {txt_file, btnSelFile, lbl_separatore, cmb_separatore, btnAvanti, btnAnnulla})
            ClientSize = New Size(452, 130)
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            Text = " "
        End Sub

        Private Sub btnSelFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelFile.Click
            Dim o As New OpenFileDialog()
            If InputCosa = "pregeo" Then
                o.Filter = "Pregeo (*.dat)|*.dat|(*.*)|*.*"
            Else
                o.Filter = "(*.txt;*.csv)|*.txt;*.csv|(*.*)|*.*"
            End If
            o.InitialDirectory = CartellaLavoroAttuale
            ' Cancelling the file dialog keeps whatever path is already in txt_file, typed or
            ' chosen earlier.
            If o.ShowDialog() = DialogResult.OK Then txt_file.Text = o.FileName
            o.Dispose()
        End Sub

        Private Sub btnAvanti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAvanti.Click
            ' A path that does not exist leaves the dialog open without a message, and FileTesto
            ' and Separatore unchanged.
            If Not IO.File.Exists(txt_file.Text.Trim) Then Exit Sub
            FileTesto = txt_file.Text.Trim
            ' "Tab" becomes vbTab and "Spazio" a single space; the comma, semicolon and "|" are
            ' used as they are shown.
            Select Case cmb_separatore.Text
                Case "Tab" : Separatore = vbTab
                Case "Spazio" : Separatore = " "
                Case Else : Separatore = cmb_separatore.Text
            End Select
            Annulla = False
            ' Setting DialogResult closes the modal dialog and returns OK to ShowDialog, after
            ' which the caller reads FileTesto and Separatore.
            DialogResult = DialogResult.OK
        End Sub

        Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnnulla.Click
            Annulla = True
            DialogResult = DialogResult.Cancel
        End Sub

    End Class

End Namespace
