Imports System.Configuration
Imports System.Linq
Imports Xunit

' Le impostazioni (My.Settings) salvate e rilette come fa il programma: rito ne legge alcune e le
' salva all'avvio (e alla chiusura); all'avvio seguente si leggono dal file dell'utente. Quel che
' si rilegge è quel che le impostazioni tenevano, anche per quelle che prima nessuno aveva letto.
' Il test non cambia alcun valore: il file resta con i valori che aveva (o con i predefiniti).
Public Class ImpostazioniRiavvioTests

    <Fact>
    Public Sub SalvaERileggi_ValoriUguali()
        Dim tipo As Type = GetType(CubeOffice.rito).Assembly.GetType("CubeOffice.My.MySettings")
        Dim nuove = Function() CType(Activator.CreateInstance(tipo, True), ApplicationSettingsBase)
        ' i valori che le impostazioni tengono ora
        Dim prima As ApplicationSettingsBase = nuove()
        Dim nomi As String() = prima.Properties.Cast(Of SettingsProperty).Select(Function(p) p.Name).OrderBy(Function(n) n).ToArray()
        Dim attesi As Object() = nomi.Select(Function(n) prima(n)).ToArray()
        ' un avvio: letta solo la cartella del lavoro, come fa rito prima di salvare
        Dim avvio As ApplicationSettingsBase = nuove()
        Dim cartella As Object = avvio("CartellaLavoroAttuale")
        avvio.Save()
        ' l'avvio seguente
        Dim dopo As ApplicationSettingsBase = nuove()
        Assert.Equal(attesi, nomi.Select(Function(n) dopo(n)).ToArray())
    End Sub

End Class
