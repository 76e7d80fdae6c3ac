Imports System.IO
Imports ActivationCube.Obsolete_MsgLoader_ActivationCube
Imports ActivationCube.Obsolete_FolderSetter_ActivationCube

Public Class FrmAttivazioneLink

    ' Resta True finché non viene inserito il numero di attivazione giusto, così la
    ' finestra chiusa in qualunque altro modo vale come annullata (rito chiude il programma)
    Public Annulla As Boolean = True

    Private Domanda As String = ""
    Private Risposta As String = ""

    Private Sub FrmAttivazioneLink_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ApplicaMessaggi()
        Annulla = True
        'codice di richiesta del volume da cui gira il programma
        globalVariables.ComponeDomanda(Domanda, Risposta)
        TxtDomanda.Text = Domanda
    End Sub

    Private Sub btnAnnulla_Click(sender As System.Object, e As System.EventArgs) Handles btnAnnulla.Click
        Annulla = True
        Close()
    End Sub

    Private Sub btnAvanti_Click(sender As System.Object, e As System.EventArgs) Handles btnAvanti.Click
        Dim Numero As String = UCase(Trim(TxtNumero.Text))
        If Numero <> Risposta Then
            'numero di attivazione errato: la finestra resta aperta
            MessageBox.Show(MsgLoader.GetMsg(11504), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            TxtNumero.Focus()
            Exit Sub
        End If

        ' Il numero va sulla prima riga del file che il controllo all'avvio legge
        ' (rito Timeraativazione_Tick): stessa cartella e stesso nome, "32" solo nei processi a 32 bit
        Dim Cubetxt As String = FolderSetter.GetDataFolder() + "WCubeNumeri" + IIf(System.Environment.Is64BitProcess, "", "32") + ".cub"
        Dim sw_wr As StreamWriter = New StreamWriter(Cubetxt, False, System.Text.Encoding.Default)
        sw_wr.WriteLine(Numero)
        sw_wr.Close()
        sw_wr.Dispose()
        Annulla = False
        Close()
    End Sub

    Private Sub ApplicaMessaggi()
        lbl_domanda.Text = MsgLoader.GetMsg(11502)
        lbl_numero.Text = MsgLoader.GetMsg(11503)
        btnAnnulla.Text = MsgLoader.GetMsg(1324)
        btnAvanti.Text = MsgLoader.GetMsg(10180)
        Text = MsgLoader.GetMsg(11501)
    End Sub
End Class
