''' <summary>
''' Sets the window title from message 60 and keeps the shared FinestraZoom flag true from loading
''' until the window closes.
''' </summary>
Public Class frm_ZoomFin

    Private Sub frm_ZoomFin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        FinestraZoom = False

        MyBase.Dispose()

    End Sub

    Private Sub frm_ZoomFin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = MsgLoader.GetMsg(60)
        FinestraZoom = True
    End Sub
End Class
