Imports System.IO
Imports CubeOffice

Namespace Global.ThEditor

''' <summary>
''' Editor di un file di risorse di ThpResDir (simboli, tipi di linea, campiture): il testo del
''' file si modifica e si salva. Si legge FileLettura (o, se manca, la sua copia localizzata) e si
''' scrive FileScrittura. Annulla resta True se non si salva.
''' </summary>
Public Class frmEdRisorsa

    Public ThpResDir As String = ""
    Public ThpTempDir As String = ""
    Public Annulla As Boolean = True

    Protected FileLettura As String = ""
    Protected FileScrittura As String = ""
    Protected IdTitolo As Integer = 0

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Il file che l'editor apre: FileScrittura se c'è già, poi la copia localizzata di
    ''' FileLettura, poi FileLettura.
    ''' </summary>
    Protected Function FileDaAprire() As String
        If File.Exists(ThpResDir & FileScrittura) Then Return ThpResDir & FileScrittura
        Dim Localizzato As String = ThpResDir & LocalizedFileSetter.LocalizedFileSetter.GetLocalized(FileLettura)
        If File.Exists(Localizzato) Then Return Localizzato
        Return ThpResDir & FileLettura
    End Function

    Private Sub frmEdRisorsa_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IdTitolo > 0 Then Me.Text = MsgLoader.GetMsg(IdTitolo) Else Me.Text = FileScrittura.TrimStart("\"c)
        btnSalva.Text = MsgLoader.GetMsg(211)
        btnAnnulla.Text = MsgLoader.GetMsg(1324)
        Annulla = True
        Dim NomeFile As String = FileDaAprire()
        If File.Exists(NomeFile) Then txt_file.Text = File.ReadAllText(NomeFile, System.Text.Encoding.Default)
        txt_file.Select(0, 0)
    End Sub

    Private Sub btnSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalva.Click
        Try
            File.WriteAllText(ThpResDir & FileScrittura, txt_file.Text, System.Text.Encoding.Default)
        Catch ex As Exception
            MessageBox.Show(ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try
        Annulla = False
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class

''' <summary>
''' Editor dei simboli dei punti: si salvano in simbpto.user, che il programma legge al posto
''' del catalogo simbpto.cat.
''' </summary>
Public Class FrmEdSimb
    Inherits frmEdRisorsa

    Public Sub New()
        MyBase.New()
        FileLettura = "\simbpto.cat"
        FileScrittura = "\simbpto.user"
    End Sub

End Class

''' <summary>
''' Editor dei tipi di linea (linepatt.txt).
''' </summary>
Public Class frmEdLine
    Inherits frmEdRisorsa

    Public Sub New()
        MyBase.New()
        FileLettura = "\linepatt.txt"
        FileScrittura = "\linepatt.txt"
    End Sub

End Class

''' <summary>
''' Editor delle campiture (campit.cat, righe "#numero,nome" seguite dai tratti).
''' </summary>
Public Class frmEdCampit
    Inherits frmEdRisorsa

    Public Sub New()
        MyBase.New()
        FileLettura = "\campit.cat"
        FileScrittura = "\campit.cat"
    End Sub

End Class

End Namespace
