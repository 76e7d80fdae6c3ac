''' <summary>
''' Collects the output file path for a GPS export, plus a separate .pos raw-data path, through save
''' dialogs, and loads all visible text from MsgLoader by numeric id when the form loads. Both
''' buttons hide the form rather than close it, so the instance and its fields survive after it is
''' dismissed. Annulla is set only on cancel. FilterW must be assigned before the file button is
''' used, because it becomes that dialog's filter.
''' </summary>
Public Class frmExportGPS

    ''' <summary>
    ''' Set to True only by the cancel button and never reset here, so a reused instance keeps it.
    ''' </summary>
    Public Annulla As Boolean
    ''' <summary>
    ''' Filter in SaveFileDialog "description|pattern" pairs, assigned from outside the form.
    ''' </summary>
    Public FilterW As String

    Private Sub frmExportGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplicaMessaggi()
    End Sub

    Private Sub frmExportGPS_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim bru As New SolidBrush(Color.White)
        ' Paints a 60-pixel white header band, and the instruction label's background is matched
        ' to it.
        e.Graphics.FillRectangle(bru, 0, 0, Me.ClientRectangle.Width, 60)
        lbl_istruz.BackColor = bru.Color
        e.Graphics.DrawImage(My.Resources.GPS48, 10, 4, 47, 53)
        bru.Dispose()
    End Sub

    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click

        ' Only txt_file is required, so the raw-data path may stay blank when continuing.
        If txt_file.Text.Trim = "" Then
            MessageBox.Show(MsgLoader.GetMsg(14310), MsgLoader.GetMsg(14311), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If


        Me.Hide() ' Chiude la maschera di input per procedere
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        Annulla = True
        Me.Hide() ' Chiude la maschera di input per Annullare.
    End Sub

    Private Sub btnSelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelFile.Click
        Dim sfile As New SaveFileDialog()

        sfile.Filter = FilterW

        ' FilterIndex is 1-based, so this preselects the first filter pair.
        sfile.FilterIndex = 1

        If sfile.ShowDialog = Windows.Forms.DialogResult.OK Then
            txt_file.Text = sfile.FileName
        End If
        sfile.Dispose()
    End Sub

    Private Sub btnSelRawData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelRawData.Click
        Dim sfile As New SaveFileDialog()
        ' The first pair is .pos files and the second is all files.
        sfile.Filter = MsgLoader.GetMsg(14312) + " (*.pos)|*.pos|" + MsgLoader.GetMsg(14313) + " (*.*)|*.*"
        sfile.FilterIndex = 1

        If sfile.ShowDialog = Windows.Forms.DialogResult.OK Then
            txt_file_ezSurv.Text = sfile.FileName
        End If
        sfile.Dispose()
    End Sub


    Sub ApplicaMessaggi()
        rdb_point.Text = MsgLoader.GetMsg(14301)
        rdb_all.Text = MsgLoader.GetMsg(14302)
        LabelEzSurv.Text = MsgLoader.GetMsg(14303)
        LabelNomeFile.Text = MsgLoader.GetMsg(14304)
        btnAnnulla.Text = MsgLoader.GetMsg(14306)
        btnAvanti.Text = MsgLoader.GetMsg(14307)
        ' This label uses the same message, 14304, as LabelNomeFile.
        LabelFile.Text = MsgLoader.GetMsg(14304)
        CheckBoxCRD.Text = MsgLoader.GetMsg(14308)
        Me.Text = MsgLoader.GetMsg(14309)
    End Sub

End Class
