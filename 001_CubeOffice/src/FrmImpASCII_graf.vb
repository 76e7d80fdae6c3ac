Imports System.IO

''' <summary>
''' Importazione di una tabella di coordinate da file di testo (txt/csv) sulla grafica. Ogni riga
''' porta, nell'ordine dell'esportazione su file ASCII, nome, X, Y, Z, descrizione e codice; Z,
''' descrizione e codice possono mancare. Tipo 0 importa i punti topografici, Tipo 1 solo le
''' coordinate come punti CAD. Gli array di uscita partono dall'indice 1 (0 non usato).
''' </summary>
Public Class FrmImpASCII_graf

    Public Annulla As Boolean = True
    Public Tipo As Short
    Public NomiP() As String
    Public Cx() As Double
    Public Cy() As Double
    Public Cz() As Double
    Public Descr() As String
    Public CodeP() As String

    Private Sub btn_sfoglia_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_sfoglia.Click
        Using DlgApri As New OpenFileDialog
            DlgApri.FileName = ""
            DlgApri.Filter = "File di testo (*.txt)|*.txt|File csv (*.csv)|*.csv|Tutti i file (*.*)|*.*"
            DlgApri.InitialDirectory = CartellaLavoroAttuale
            If DlgApri.ShowDialog = DialogResult.OK Then
                txt_file.Text = DlgApri.FileName
            End If
        End Using
    End Sub

    Private Sub OpTabASCII_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpTabASCII.CheckedChanged
        TxtSepASCII.Enabled = Not OpTabASCII.Checked
    End Sub

    Private Sub btn_annulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        Annulla = True
        Me.Hide()
    End Sub

    Private Sub btn_sel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_sel.Click
        Dim Sep As String
        If OpTabASCII.Checked Then Sep = vbTab Else Sep = TxtSepASCII.Text
        If Not File.Exists(txt_file.Text.Trim) Or Sep = "" Then
            MessageBox.Show("Indicare il file da importare e il separatore dei campi.", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If LeggiFileASCII(txt_file.Text.Trim, Sep, OpInvertiASCII.Checked, CheckBoxIntestazione.Checked) = 0 Then
            MessageBox.Show("Nessuna riga del file contiene nome e coordinate.", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If opPuntiCAD.Checked Then Tipo = 1 Else Tipo = 0
        Annulla = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Legge il file e riempie gli array dall'indice 1; restituisce il numero di righe lette.
    ''' Le righe vuote e quelle con meno di tre campi (nome, X, Y) sono saltate. Con Inverti la
    ''' seconda colonna è la Y e la terza la X. I numeri accettano la virgola decimale quando il
    ''' separatore non è la virgola.
    ''' </summary>
    Public Function LeggiFileASCII(ByVal NomeFile As String, ByVal Sep As String, ByVal Inverti As Boolean, ByVal Intestazione As Boolean) As Integer
        Dim n As Integer = 0
        Dim Opzioni As StringSplitOptions = StringSplitOptions.None
        ' Con spazi o tabulazioni più separatori di seguito valgono come uno solo.
        If Sep.Trim = "" Then Opzioni = StringSplitOptions.RemoveEmptyEntries
        ReDim NomiP(0), Cx(0), Cy(0), Cz(0), Descr(0), CodeP(0)

        Using Lettore As New StreamReader(NomeFile, System.Text.Encoding.Default)
            If Intestazione And Not Lettore.EndOfStream Then Lettore.ReadLine()
            Do Until Lettore.EndOfStream
                Dim Riga As String = Lettore.ReadLine()
                If Riga.Trim = "" Then Continue Do
                Dim Campi() As String = Riga.Split(New String() {Sep}, Opzioni)
                If Campi.Length < 3 Then Continue Do
                n += 1
                ReDim Preserve NomiP(n), Cx(n), Cy(n), Cz(n), Descr(n), CodeP(n)
                NomiP(n) = Campi(0).Trim
                If Inverti Then
                    Cy(n) = ValoreNumerico(Campi(1), Sep)
                    Cx(n) = ValoreNumerico(Campi(2), Sep)
                Else
                    Cx(n) = ValoreNumerico(Campi(1), Sep)
                    Cy(n) = ValoreNumerico(Campi(2), Sep)
                End If
                If Campi.Length > 3 Then Cz(n) = ValoreNumerico(Campi(3), Sep)
                If Campi.Length > 4 Then Descr(n) = Campi(4).Trim Else Descr(n) = ""
                If Campi.Length > 5 Then CodeP(n) = Campi(5).Trim Else CodeP(n) = ""
            Loop
        End Using
        Return n
    End Function

    Private Function ValoreNumerico(ByVal Campo As String, ByVal Sep As String) As Double
        If Sep <> "," Then Campo = Campo.Replace(",", ".")
        Return Val(Campo.Trim)
    End Function

End Class
