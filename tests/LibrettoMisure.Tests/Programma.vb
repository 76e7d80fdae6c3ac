Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports LibrettoMisure

' Il libretto si apre come fa il programma (rito.FormazioneLibrettoMisure): New frm_leggeFileLibretto,
' TipoOperazione, cartelle, ShowDialog; l'utente sceglie il file e preme Avanti. Alle domande che
' si aprono nel frattempo si risponde Sì (OK), le altre finestre si chiudono.
Friend Module Programma

    ' Il programma registra all'avvio la cartella dei dati, i messaggi e il gestore dei simboli.
    Private Class SimboliDiProva
        Implements AppShared.DrawSimbInterface
        Public Property SimbLoaded As Boolean Implements AppShared.DrawSimbInterface.SimbLoaded
        Public Sub CaricaListaSimboli(ByVal lista As ComboBox) Implements AppShared.DrawSimbInterface.CaricaListaSimboli
            lista.Items.AddRange(New Object() {"0", "1", "2", "3", "4"})
        End Sub
        Public Sub LoadSimboli() Implements AppShared.DrawSimbInterface.LoadSimboli
        End Sub
        Public Sub ListSimboli_DrawItem(ByVal lista As ComboBox, ByVal sender As Object, ByVal e As DrawItemEventArgs) Implements AppShared.DrawSimbInterface.ListSimboli_DrawItem
        End Sub
    End Class

    Sub New()
        AppShared.FolderSetter.setExternalGetDataFolder(Function() Path.GetTempPath())
        AppShared.MsgLoader.setExternalGetMsg(Function(id) "msg" & id)
        AppShared.LocalizeSimb.setSimbManager(New SimboliDiProva)
    End Sub

    Public Function NuovaCartella() As String
        Dim c As String = Path.Combine(Path.GetTempPath(), "libretto_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(c)
        Return c
    End Function

    ' Apre il form come il programma ed esegue azione quando è visibile; poi lo chiude. Passati 20 s
    ' ogni finestra modale, il form compreso, si annulla: sotto Mono Close non chiude una finestra
    ' modale disabilitata (sotto un'altra), DialogResult sì.
    Public Function ApreLibretto(ByVal cartella As String, ByVal azione As Action(Of frm_leggeFileLibretto),
                                 Optional ByVal operazione As String = "loadfieldbook") As frm_leggeFileLibretto
        Dim f As New frm_leggeFileLibretto(New CubeDoc.CubeDocument(New CubeDoc.CubeDocument.CreateCubeDocumentOptions()))
        f.TipoOperazione = operazione
        f.ThpTempDir = cartella
        f.CartellaLavoroAttuale = cartella
        Dim scadenza As Date = Now.AddSeconds(20)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not d.Modal Then Continue For
                                   If Now > scadenza Then d.DialogResult = DialogResult.Cancel : Continue For
                                   If d Is f Then Continue For
                                   Dim si As Button = Conferma(d)
                                   If si IsNot Nothing Then si.PerformClick() Else d.Close()
                               Next
                           End Sub
        AddHandler f.Shown, Sub()
                                azione(f)
                                If f.Visible Then f.Close()
                            End Sub
        t.Start()
        f.ShowDialog()
        t.Dispose()
        Return f
    End Function

    ' Il libretto nomeFile letto nel form: il file, poi Avanti.
    Public Function LeggeLibretto(ByVal cartella As String, ByVal nomeFile As String) As frm_leggeFileLibretto
        Return ApreLibretto(cartella, Sub(f)
                                          Controllo(Of TextBox)(f, "txt_file").Text = nomeFile
                                          Controllo(Of Button)(f, "btnAvanti").PerformClick()
                                      End Sub)
    End Function

    Private Function Conferma(ByVal c As Control) As Button
        For Each figlio As Control In c.Controls
            Dim b As Button = TryCast(figlio, Button)
            If b IsNot Nothing AndAlso (b.DialogResult = DialogResult.Yes Or b.DialogResult = DialogResult.OK) Then Return b
            b = Conferma(figlio)
            If b IsNot Nothing Then Return b
        Next
        Return Nothing
    End Function

    Public Function Controllo(Of T As Control)(ByVal f As Form, ByVal nome As String) As T
        Return CType(f.Controls.Find(nome, True)(0), T)
    End Function

End Module
