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

    ' Il dialogo delle impostazioni: l'unità degli angoli cambiata due volte (gradi, gon, radianti)
    ' converte ogni volta dall'unità mostrata; annullato, l'unità del programma resta quella di prima.
    <Fact>
    Public Sub UnitaAngoli_DueCambi_PassoNellUnitaScelta()
        Dim unita As System.Reflection.FieldInfo = Globali.GetField("UniMisAngle")
        Dim salvata As Object = unita.GetValue(Nothing)
        Dim passo As String = Nothing
        Try
            ConRito(Sub(f)
                        unita.SetValue(Nothing, 1S)
                        f.InviaComando(Messaggio(14), True)
                    End Sub,
                    Function(d)
                        If d.GetType.Name <> "frmImpostazioni" Then Return False
                        If Not d.Visible Then Return Nothing
                        Dim lista As ComboBox = CType(d.Controls.Find("ListUniAng", True)(0), ComboBox)
                        Dim testo As Control = d.Controls.Find("txtPassoPuntPolar", True)(0)
                        testo.Text = "90"
                        lista.SelectedIndex = 0
                        lista.SelectedIndex = 2
                        passo = testo.Text
                        Pulsante(d, "btn_annulla").PerformClick()
                        Return True
                    End Function)
            Assert.Equal(Math.PI / 2, Val(passo), 3)
            Assert.Equal(1S, CShort(unita.GetValue(Nothing)))
        Finally
            unita.SetValue(Nothing, salvata)
        End Try
    End Sub

End Class
