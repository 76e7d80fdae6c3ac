Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit

' "Carica libretto" dal programma: il pulsante del ribbon manda il comando a rito.InviaComando, che apre
' frm_leggeFileLibretto (FormazioneLibrettoMisure); l'utente sceglie il file e preme Avanti fino
' all'inserimento, poi i punti vanno nel lavoro. rito non si mostra: il controllo di attivazione non parte.
Public Class LibrettoDalProgrammaTests

    ' Leica GSI 8: due stazioni note; ogni punto letto nelle due posizioni del cannocchiale.
    Private Shared Function LibrettoGsi() As String
        Dim v = Function(x As Double) "+" & Math.Round(x).ToString("0").PadLeft(8, "0"c)
        Dim stazione = Function(nome As String, e As Double, n As Double, q As Double, hi As Double) _
            "110001+" & nome.PadLeft(8, "0"c) & " 84..10" & v(e * 1000) & " 85..10" & v(n * 1000) & " 86..10" & v(q * 1000) & " 88..10" & v(hi * 1000)
        Dim lettura = Function(nome As String, lo As Double, lv As Double, sd As Double) _
            "110002+" & nome.PadLeft(8, "0"c) & " 21.322" & v(lo * 100000) & " 22.322" & v(lv * 100000) & " 31..00" & v(sd * 1000) & " 87..10" & v(1600)
        Return String.Join(vbCrLf, {
            stazione("S1", 1000, 2000, 100, 1.5), lettura("P1", 100, 100, 100), lettura("P1", 300, 300, 100),
            stazione("S2", 1100, 2000, 101, 1.4), lettura("P2", 0, 99, 50), lettura("P2", 200, 301, 50)}) & vbCrLf
    End Function

    <Fact>
    Public Sub CaricaLibretto_PuntiNelLavoro()
        DatiInstallati("initfile.lst")
        Dim nomeFile As String = Path.Combine(Path.GetTempPath(), "rilievo_" & Guid.NewGuid.ToString("N") & ".gsi")
        File.WriteAllText(nomeFile, LibrettoGsi())
        ' il programma parte con l'istanza predefinita di rito (My.Forms.rito, MainForm di My.Application),
        ' e il suo codice la usa per nome (p.es. rito.PicCADPianta in var_globalGPS.FattoreScalaPixel)
        ' un'istanza predefinita fatta da un test precedente può avere perso la cartella temporanea (le
        ' cartelle sono condivise in var_global): si parte da una nuova, come all'avvio
        Using f As CubeOffice.rito = NuovoRitoPredefinito()
            Dim puntiPrima As Integer = Documento().GetPuntiTopo().GetCount()
            Dim aperto As Boolean
            ' il form modale del libretto: file, Avanti (lettura), Avanti (punti), Avanti (inserimento);
            ' alle domande si risponde Sì/OK, altre finestre si chiudono
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If Not d.Modal Then Continue For
                                       If TypeOf d Is LibrettoMisure.frm_leggeFileLibretto Then
                                           If aperto Then Continue For
                                           aperto = True
                                           ' fuori dal Tick, che così continua a rispondere alle domande
                                           d.BeginInvoke(Sub()
                                                             d.Controls.Find("txt_file", True).Cast(Of TextBox).First.Text = nomeFile
                                                             For i As Integer = 1 To 3
                                                                 d.Controls.Find("btnAvanti", True).Cast(Of Button).First.PerformClick()
                                                             Next
                                                             If d.Visible Then d.Close()
                                                         End Sub)
                                       Else
                                           Dim si As Button = Conferma(d)
                                           If si IsNot Nothing Then si.PerformClick() Else d.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            ' il pulsante "Crea libretto da file" del ribbon
            Clic(f, "RibbonButtonCaricaLibretto")
            t.Stop()
            t.Dispose()
            File.Delete(nomeFile)
            Assert.True(aperto)

            ' i punti del libretto nel lavoro attivo, con le coordinate calcolate dal form
            Dim punti As CubeDoc.CubePuntiTopo = Documento().GetPuntiTopo()
            Dim nuovi = Enumerable.Range(puntiPrima + 1, punti.GetCount() - puntiPrima).Select(Function(i) punti.PointByIndex(i)).ToList()
            Assert.Equal({"S1", "S2", "P1", "P2"}, nuovi.Select(Function(p) p.Nome).ToArray())
            ' le stazioni con le loro coordinate; i punti battuti con la quota della livellazione trigonometrica
            ' (quota stazione + h strumento + dislivello - h prisma); la planimetria si calcola poi (dettaglio)
            Dim atteso(,) As Double = {{1000, 2000, 100}, {1100, 2000, 101}, {0, 0, 99.9}, {0, 0, 101.585}}
            For i As Integer = 0 To 3
                Assert.Equal(atteso(i, 0), nuovi(i).Pos.x, 3)
                Assert.Equal(atteso(i, 1), nuovi(i).Pos.y, 3)
                Assert.Equal(atteso(i, 2), nuovi(i).Pos.z, 3)
            Next
            ' e il libretto tra quelli del lavoro, con le sue stazioni
            Dim libretti As Array = CType(Globali.GetField("LibrettiMisure", Privato).GetValue(Nothing), Array)
            Dim libretto As Object = libretti.GetValue(libretti.GetUpperBound(0))
            Dim stazioni As Array = CType(libretto.GetType.GetField("FieldBook").GetValue(libretto), Array)
            Assert.Equal({"S1", "S2"}, Enumerable.Range(1, 2).Select(Function(i) CStr(stazioni.GetValue(i).GetType.GetField("NomeStazione").GetValue(stazioni.GetValue(i)))).ToArray())
            Assert.Equal(nuovi(2).idLibretto, libretti.GetUpperBound(0))
        End Using
        TogliRito()
    End Sub

    Private Shared Function Conferma(ByVal c As Control) As Button
        For Each figlio As Control In c.Controls
            Dim b As Button = TryCast(figlio, Button)
            If b IsNot Nothing AndAlso (b.DialogResult = DialogResult.Yes Or b.DialogResult = DialogResult.OK) Then Return b
            b = Conferma(figlio)
            If b IsNot Nothing Then Return b
        Next
        Return Nothing
    End Function

    ' il primo libretto in un lavoro che ha già un punto col nome di una sua stazione: si apre la tabella dei
    ' punti comuni; annullata, il lavoro torna com'era
    <Fact>
    Public Sub PrimoLibretto_PuntoGiaNelLavoro_TabellaPuntiComuni()
        Dim nomeFile As String = Path.Combine(Path.GetTempPath(), "rilievo_" & Guid.NewGuid.ToString("N") & ".gsi")
        File.WriteAllText(nomeFile, LibrettoGsi())
        Dim campo As FieldInfo = Globali.GetField("LibrettiMisure", Privato)
        Dim salvati As Object = campo.GetValue(Nothing)
        Dim tabella As Boolean, nomi As String() = Nothing
        campo.SetValue(Nothing, Nothing)
        Try
            ConRito(Sub(f)
                        Dim p As CubeDoc.CubePuntoTopo = Documento().GetPuntiTopo().AddNewPoint("S1")
                        p.Pos = New CubeDoc.Types.co3d(1000, 2000, 100)
                        p.Layer = 1
                        Clic(f, "RibbonButtonCaricaLibretto")
                        Dim punti As CubeDoc.CubePuntiTopo = Documento().GetPuntiTopo()
                        nomi = Enumerable.Range(1, punti.GetCount()).Select(Function(i) punti.PointByIndex(i).Nome).ToArray()
                    End Sub, Function(d)
                                 If TypeOf d Is LibrettoMisure.frm_leggeFileLibretto Then
                                     d.Controls.Find("txt_file", True).Cast(Of TextBox).First.Text = nomeFile
                                     For i As Integer = 1 To 3
                                         d.Controls.Find("btnAvanti", True).Cast(Of Button).First.PerformClick()
                                     Next
                                     If d.Visible Then d.Close()
                                 ElseIf d.Name = "frm_TabellaPuntiComuni" Then
                                     tabella = True
                                     Pulsante(d, "btnAnnulla").PerformClick()
                                 Else
                                     Dim si As Button = Conferma(d)
                                     If si Is Nothing Then Return False
                                     si.PerformClick()
                                 End If
                                 Return True
                             End Function)
        Finally
            campo.SetValue(Nothing, salvati)
            File.Delete(nomeFile)
        End Try
        Assert.True(tabella)
        Assert.Equal({"S1"}, nomi)
    End Sub

End Class
