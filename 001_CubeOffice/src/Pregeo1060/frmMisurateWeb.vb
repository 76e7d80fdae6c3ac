Imports System.IO

Namespace Global.Pregeo1060

    ''' <summary>
    ''' Archivi delle misurate fra punti fiduciali, nella cartella "misurate" delle risorse.
    ''' </summary>
    Public Class frmMisurateWeb

        Public Property ThoposTempDir As String = ""
        Public Property ThoposResDir As String = ""

        Private Sub frmMisurateWeb_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' Only the names of files directly in the folder are listed, without subfolders. If
            ' the folder is missing, the list stays empty but the label still shows the path,
            ' which is relative to the current directory when ThoposResDir is empty.
            Dim cartella As String = Path.Combine(ThoposResDir, "misurate")
            lbl_archivio.Text = cartella
            If Directory.Exists(cartella) Then
                For Each f As String In Directory.GetFiles(cartella)
                    lst_misurate.Items.Add(Path.GetFileName(f))
                Next
            End If
        End Sub

    End Class

End Namespace
