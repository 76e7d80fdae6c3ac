Namespace Global.Pregeo1060

    ''' <summary>
    ''' Collegamento ai servizi catastali Sister all'indirizzo SisterURL, aperto nel browser.
    ''' </summary>
    Public Class frm_sister

        ''' <summary>
        ''' Empty by default, so the caller sets it before showing the form.
        ''' </summary>
        Public Property SisterURL As String = ""

        Private Sub frm_sister_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' The label text is copied once on load, so changing SisterURL later does not change
            ' what is shown.
            lnk_sister.Text = SisterURL
        End Sub

        Private Sub lnk_sister_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnk_sister.LinkClicked
            Try
                ' If the shell cannot open the address, the exception is shown as a warning titled
                ' with the form caption instead of escaping the handler.
                Process.Start(SisterURL)
            Catch ex As Exception
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

    End Class

End Namespace
