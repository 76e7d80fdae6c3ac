' Splash form that shows the version text on load. A click closes it only once allowClose is true.
' Closing disposes the image list and the form itself.
Imports CubeDoc
Imports CubeOffice.var_global
Imports ImgStore


Public NotInheritable Class frm_splash
    Public allowClose As Boolean

    Private MyImg As New ListImages

#Region " Form"
    Private Sub frm_splash_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' Clicks are ignored until another part of the program sets allowClose.
        If allowClose Then
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    Private Sub frm_splash_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MyImg.Dispose()
        Me.Dispose()
    End Sub

    Private Sub frm_splash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lbl_ver.Text = "Version " & VersionCheck.getVersion()
    End Sub
#End Region

#Region " buttons click"
    Private Sub btn_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub lbl_www_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
#End Region


End Class
