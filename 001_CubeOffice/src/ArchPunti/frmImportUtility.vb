Imports System.IO
Imports CubeOffice

Namespace Global.ArchPunti

''' <summary>
''' Copia un file nella cartella dove il programma lo legge. CosaCopia è il comando che la apre:
''' file .dat (GetMsg(2033), cartella delle risorse), immagine (2034, CartellaFoto), database
''' (2035, CartellaDB) o grigliati IGM ("gridigm", GetItalyGridsFolder, dove li cerca la
''' conversione di coordinate).
''' </summary>
Public Class frmImportUtility

    ''' <summary>
    ''' Set this before the form loads. It becomes the window title and is matched against messages
    ''' 2033, 2034 and 2035 or the literal "gridigm" to choose the default folder and the file
    ''' filter.
    ''' </summary>
    Public CosaCopia As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmImportUtility_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = CosaCopia
        btnAvanti.Text = MsgLoader.GetMsg(159)
        btnAnnulla.Text = MsgLoader.GetMsg(165)
        ' The cases are tried in order. Message 2033 and any value not listed fall to Case Else,
        ' so .dat files go to ThpResDir.
        Select Case CosaCopia
            Case "gridigm" : txt_cartella.Text = AppSharedCS.AppParameterSet.GetItalyGridsFolder()
            Case MsgLoader.GetMsg(2034) : txt_cartella.Text = var_global.CartellaFoto
            Case MsgLoader.GetMsg(2035) : txt_cartella.Text = var_global.CartellaDB
            Case Else : txt_cartella.Text = var_global.ThpResDir
        End Select
    End Sub

    ''' <summary>
    ''' "gridigm" has no case of its own here, so the grids get the all-files filter.
    ''' </summary>
    Private Function Filtro() As String
        Select Case CosaCopia
            Case MsgLoader.GetMsg(2033) : Return "(*.dat)|*.dat|(*.*)|*.*"
            Case MsgLoader.GetMsg(2034) : Return "(*.jpg;*.jpeg;*.png;*.bmp;*.tif)|*.jpg;*.jpeg;*.png;*.bmp;*.tif|(*.*)|*.*"
            Case MsgLoader.GetMsg(2035) : Return "(*.db;*.sqlite;*.mdb)|*.db;*.sqlite;*.mdb|(*.*)|*.*"
            Case Else : Return "(*.*)|*.*"
        End Select
    End Function

    Private Sub btnSelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelFile.Click
        Dim o As New OpenFileDialog()
        o.Filter = Filtro()
        If o.ShowDialog() = System.Windows.Forms.DialogResult.OK Then txt_file.Text = o.FileName
        o.Dispose()
    End Sub

    Private Sub btnSelCartella_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelCartella.Click
        Dim f As New FolderBrowserDialog()
        f.SelectedPath = txt_cartella.Text
        If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then txt_cartella.Text = f.SelectedPath
        f.Dispose()
    End Sub

    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click
        Dim Origine As String = txt_file.Text.Trim
        ' An empty or missing source path leaves the form open and shows no message.
        If Not File.Exists(Origine) Then Exit Sub
        Try
            ' The destination folder is created if it does not exist, so a folder typed by hand
            ' may be new.
            Directory.CreateDirectory(txt_cartella.Text.Trim)
            ' The copy keeps the source file name and overwrites any file with the same name
            ' already there.
            File.Copy(Origine, Path.Combine(txt_cartella.Text.Trim, Path.GetFileName(Origine)), True)
        Catch ex As Exception
            ' On any error the message is shown and DialogResult stays unset, so the caller sees
            ' OK only after a successful copy.
            MessageBox.Show(ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try
        ' Setting DialogResult closes a modal dialog, and OK tells the caller the file is now in
        ' place.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class

End Namespace
