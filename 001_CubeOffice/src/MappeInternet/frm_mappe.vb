Namespace Global.MappeInternet

    ''' <summary>
    ''' Mappa da Internet intorno al centro dato (gradi): FileRas e' l'immagine salvata in
    ''' ThoposTempDir e FactImg la sua scala (metri per pixel); senza immagine FileRas resta vuoto.
    ''' </summary>
    Public Class frm_mappe

        Public Property ThoposTempDir As String = ""
        Public Property CenterLat As Double
        Public Property CenterLong As Double
        Public Property FileRas As String = ""
        Public Property FactImg As Double = 1

        Private Sub frm_mappe_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            lbl_coordinate.Text = "Lat " & CenterLat.ToString("0.000000") & "°  Long " & CenterLong.ToString("0.000000") & "°"
        End Sub

    End Class

End Namespace
