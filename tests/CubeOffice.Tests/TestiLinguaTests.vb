Imports System.Reflection
Imports Xunit

' I testi dei file di lingua dove il programma li mostra, in italiano e in inglese, dal rito
' dell'avvio (Programma.ConRito) con la lingua caricata da SelectLanguage del programma: senza lavoro aperto
' il titolo della finestra principale è il nome del prodotto; nell'edizione link il controllo dell'edizione
' rifiuta i comandi del drone e lascia passare 923 e 1130. Alla fine torna la lingua installata.
Public Class TestiLinguaTests

    Friend Shared Sub InDueLingue(ByVal azione As Action(Of CubeOffice.rito), ByVal risposta As Func(Of Form, Boolean?))
        Dim lingua As MethodInfo = GetType(CubeOffice.rito).Assembly.GetType("CubeOffice.MsgLoader").GetMethod("SelectLanguage")
        For Each l As Integer In {0, 1}
            Try
                ConRito(Sub(f)
                            lingua.Invoke(Nothing, New Object() {l})
                            azione(f)
                        End Sub, risposta)
            Finally
                lingua.Invoke(Nothing, New Object() {CubeOffice.rito.checkLanguage()})
            End Try
        Next
    End Sub

    <Fact>
    Public Sub NuovoLavoro_TitoloSenzaLavoro_NomeDelProdotto()
        Dim prodotto As FieldInfo = GetType(CubeOffice.rito).Assembly.GetType("CubeOffice.var_globalGPS").GetField("NomeProdotto")
        InDueLingue(Sub(f)
                        Assert.Equal(CStr(prodotto.GetValue(Nothing)), f.Text)
                        GetType(CubeOffice.rito).GetMethod("NuovoLavoro", Privato).Invoke(f, Nothing)
                        Assert.Equal(CStr(prodotto.GetValue(Nothing)), f.Text)
                    End Sub, Function(d)
                                 ' nuovo lavoro vuoto
                                 If d.Name <> "frm_NewJobOpts" Then Return False
                                 CType(d.Controls.Find("opNuovoVuoto", True)(0), RadioButton).Checked = True
                                 Pulsante(d, "btn_sel").PerformClick()
                                 Return True
                             End Function)
    End Sub

    <Fact>
    Public Sub ControlloEdizione_RifiutaIlDrone_LasciaCurvePoliEQuotaCurve()
        Dim rifiuti As New List(Of String)
        InDueLingue(Sub(f)
                        For Each id As Integer In {2037, 2038, 2040, 2045}
                            Dim prima As Integer = rifiuti.Count
                            Assert.False(f.InviaComando(Messaggio(id), True), Messaggio(id))
                            Assert.Equal(prima + 1, rifiuti.Count)
                        Next
                        For Each id As Integer In {923, 1130}
                            Assert.True(f.InviaComando(Messaggio(id), True), Messaggio(id))
                        Next
                    End Sub, Function(d)
                                 ' il messaggio del comando non disponibile in questa edizione
                                 rifiuti.Add(d.Text)
                                 Return False
                             End Function)
        Assert.Equal(8, rifiuti.Count)
    End Sub

End Class
