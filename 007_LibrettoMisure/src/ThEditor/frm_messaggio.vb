Namespace Global.ThEditor

    ''' <summary>
    ''' Finestra di messaggio con un testo lungo in LabelMessaggio e il solo tasto OK.
    ''' </summary>
    Public Class frm_messaggio
        Inherits System.Windows.Forms.Form

        Friend WithEvents LabelMessaggio As New Label
        Friend WithEvents btnOK As New Button

        Public Sub New()
            LabelMessaggio.Location = New Point(12, 12)
            LabelMessaggio.Size = New Size(456, 200)
            btnOK.Text = "OK"
            btnOK.Location = New Point(348, 222)
            btnOK.Size = New Size(120, 30)
            ' With a DialogResult on the button, a click closes the modal window with OK and needs
            ' no Click handler.
            btnOK.DialogResult = DialogResult.OK
            Controls.Add(LabelMessaggio)
            Controls.Add(btnOK)
            ' Enter presses OK as well.
            AcceptButton = btnOK
            ClientSize = New Size(480, 264)
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            Text = " "
        End Sub

    End Class

End Namespace
