Imports System.IO
Imports CubeOffice

Namespace Global.ThEditor

''' <summary>
''' Immagine associata a un punto (NomePunto del libretto idLib nel lavoro FileThp): mostra
''' FileImg, permette di sceglierne un'altra o di toglierla. Con OK FileImg è il file scelto
''' ("" se tolta) e Annulla è False; altrimenti Annulla è True e FileImg resta com'era.
''' </summary>
Public Class frmEditImg

    Public FileImg As String = ""
    Public Annulla As Boolean = False
    Public idLib As Integer
    Public FileThp As String = ""
    Public NomePunto As String = ""
    Public ThpTempDir As String = ""

    Private FileScelto As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmEditImg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Path.GetFileName(FileThp)
        lbl_punto.Text = NomePunto
        btnAnnulla.Text = MsgLoader.GetMsg(1324)
        ' se si chiude la finestra senza OK vale come annullato
        Annulla = True
        MostraImmagine(FileImg)
    End Sub

    ''' <summary>
    ''' Carica l'immagine senza tenere aperto il file; un file che non è un'immagine lascia il
    ''' riquadro vuoto.
    ''' </summary>
    Private Sub MostraImmagine(ByVal NomeFile As String)
        FileScelto = NomeFile
        If PicImg.Image IsNot Nothing Then PicImg.Image.Dispose()
        PicImg.Image = Nothing
        If NomeFile = "" OrElse Not File.Exists(NomeFile) Then Exit Sub
        Try
            Using ms As New MemoryStream(File.ReadAllBytes(NomeFile))
                PicImg.Image = New Bitmap(Image.FromStream(ms))
            End Using
        Catch ex As Exception
            PicImg.Image = Nothing
        End Try
    End Sub

    Private Sub btnSfoglia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSfoglia.Click
        Dim o As New OpenFileDialog()
        o.Filter = "(*.jpg;*.jpeg;*.png;*.bmp;*.gif;*.tif)|*.jpg;*.jpeg;*.png;*.bmp;*.gif;*.tif|(*.*)|*.*"
        If FileScelto <> "" Then o.InitialDirectory = Path.GetDirectoryName(FileScelto)
        If o.ShowDialog() = System.Windows.Forms.DialogResult.OK Then MostraImmagine(o.FileName)
        o.Dispose()
    End Sub

    Private Sub btnRimuovi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRimuovi.Click
        MostraImmagine("")
    End Sub

    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click
        FileImg = FileScelto
        Annulla = False
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class

End Namespace
