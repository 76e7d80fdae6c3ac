Imports System.IO

''' <summary>
''' Chiede il file SRTM3 (.hgt, 1201 x 1201 quote a 16 bit) della cella di 1° x 1° che contiene
''' l'area e il passo della maglia del DTM. Il file scelto viene copiato in DrasanexTempDir con
''' il nome della cella (es. N45E011.hgt) e FileHGT ne riporta il nome.
''' </summary>
Public Class frm_dtm_srtm3

    ''' <summary>
    ''' Dimensione di un file SRTM3: 1201 x 1201 campioni da 2 byte.
    ''' </summary>
    Public Const DimensioneFileHGT As Long = 1201L * 1201L * 2L

    Public LatStri As String
    Public LonStri As String
    Public DrasanexTempDir As String
    Public FileHGT As String = ""
    Public PassoX As Single
    Public PassoY As Single
    Public Annulla As Boolean = True

    Private Sub frm_dtm_srtm3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lbl_cella.Text = "Cella SRTM3 richiesta: " & NomeFileSRTM3(CInt(Val(LatStri)), CInt(Val(LonStri)))
    End Sub

    ''' <summary>
    ''' Nome della cella SRTM3 dal suo vertice sud-ovest in gradi interi: N/S con due cifre di
    ''' latitudine, E/W con tre di longitudine. Es. 45, 11 dà N45E011.hgt; -4, -60 dà S04W060.hgt.
    ''' </summary>
    Public Shared Function NomeFileSRTM3(ByVal Lat As Integer, ByVal Lon As Integer) As String
        Return If(Lat >= 0, "N", "S") & Math.Abs(Lat).ToString("00") & If(Lon >= 0, "E", "W") & Math.Abs(Lon).ToString("000") & ".hgt"
    End Function

    Private Sub btn_sfoglia_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_sfoglia.Click
        Using DlgApri As New OpenFileDialog
            DlgApri.FileName = NomeFileSRTM3(CInt(Val(LatStri)), CInt(Val(LonStri)))
            DlgApri.Filter = "SRTM3 (*.hgt)|*.hgt"
            If DlgApri.ShowDialog = DialogResult.OK Then
                txt_file.Text = DlgApri.FileName
            End If
        End Using
    End Sub

    Private Sub btn_annulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        Annulla = True
        Me.Hide()
    End Sub

    Private Sub btn_sel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_sel.Click
        Dim Messaggio As String = PreparaFileHGT(txt_file.Text.Trim, Val(TxtPassoX.Text.Replace(",", ".")), Val(TxtPassoY.Text.Replace(",", ".")))
        If Messaggio <> "" Then
            MessageBox.Show(Messaggio, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Annulla = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Controlla il file e i passi, copia il file nella cartella temporanea con il nome della
    ''' cella e imposta FileHGT, PassoX e PassoY. Restituisce "" se è tutto in ordine, altrimenti
    ''' il motivo del rifiuto (e le uscite restano come erano).
    ''' </summary>
    Public Function PreparaFileHGT(ByVal FileScelto As String, ByVal PassoMagliaX As Double, ByVal PassoMagliaY As Double) As String
        If Not File.Exists(FileScelto) Then Return "Indicare il file SRTM3 (.hgt) della cella."
        If New FileInfo(FileScelto).Length <> DimensioneFileHGT Then Return "Il file non è un SRTM3 (1201 x 1201 quote)."
        If PassoMagliaX <= 0 Or PassoMagliaY <= 0 Then Return "Il passo della maglia deve essere maggiore di zero."
        Dim NomeCella As String = NomeFileSRTM3(CInt(Val(LatStri)), CInt(Val(LonStri)))
        Dim Destinazione As String = Path.Combine(DrasanexTempDir, NomeCella)
        If String.Compare(Path.GetFullPath(FileScelto), Path.GetFullPath(Destinazione), True) <> 0 Then
            File.Copy(FileScelto, Destinazione, True)
        End If
        FileHGT = NomeCella
        PassoX = CSng(PassoMagliaX)
        PassoY = CSng(PassoMagliaY)
        Return ""
    End Function

End Class
