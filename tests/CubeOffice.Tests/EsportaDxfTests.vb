Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit

' Esporta DXF (comando dxfout, frm_dxf): CreaFileDXF scrive intestazione, tabelle e entità e vi inserisce
' i blocchi dxfblk1/2/3.dxf della cartella dati (Risorse\DXF). Senza quei file compaiono gli avvisi
' M(11909) e il DXF non ha la sezione BLOCKS né OBJECTS chiuse come si deve.
Public Class EsportaDxfTests

    <Fact>
    Public Sub EsportaDxf_SezioniValideConLeEntitaDelLavoro()
        DatiInstallati("Risorse/DXF/dxfblk1.dxf")
        Dim nomeFile As String = Path.Combine(Path.GetTempPath(), "esporta_" & Guid.NewGuid.ToString("N") & ".dxf")
        Dim avvisi As New List(Of String)
        Dim esportato As Boolean
        Using f As CubeOffice.rito = NuovoRitoPredefinito()
            ' il form dell'esportazione scrive il file dal suo CreaFileDXF (il pulsante apre prima la
            ' finestra di salvataggio); il testo si conferma nel suo form; ogni avviso si annota e si chiude
            Dim inizio As Date = Date.Now
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If Not d.Modal Then Continue For
                                       If (Date.Now - inizio).TotalSeconds > 20 Then
                                           d.Close()
                                       ElseIf TypeOf d Is CubeOffice.frm_dxf Then
                                           If esportato Then Continue For
                                           esportato = True
                                           d.BeginInvoke(Sub()
                                                             d.GetType.GetMethod("CreaFileDXF", Privato).Invoke(d, {nomeFile})
                                                             d.Close()
                                                         End Sub)
                                       ElseIf TypeOf d Is CubeOffice.frm_txt Then
                                           d.Controls.Find("txt_ins", True).First.Text = "Prova"
                                           d.Controls.Find("btn_conf", True).Cast(Of Button).First.PerformClick()
                                       Else
                                           avvisi.Add(d.Text & ": " & String.Join(" ", d.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                                           d.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            ' il lavoro: due linee, una polilinea, un cerchio e un testo, come dalla riga comando
            For Each comando As String() In {
                New String() {"linea", "0,0", "10,0", "esci"}, New String() {"linea", "0,5", "10,5", "esci"},
                New String() {"polilinea", "0,20", "10,20", "10,30", "esci"}, New String() {"cerchio", "20,20", "5"},
                New String() {"testo", "30,0", "40,0"}, New String() {"dxfout"}}
                f.InviaComando(comando(0), True)
                For Each dato In comando.Skip(1)
                    f.InviaComando(dato, False)
                Next
            Next
            t.Stop()
            t.Dispose()
        End Using
        TogliRito()
        Assert.True(esportato)
        Assert.Empty(avvisi)
        Dim righe As String() = File.ReadAllLines(nomeFile)
        File.Delete(nomeFile)

        ' coppie codice/valore; sezioni in ordine, ognuna chiusa prima della successiva, poi EOF
        Dim coppie = Enumerable.Range(0, righe.Length \ 2).Select(Function(i) Tuple.Create(righe(2 * i).Trim, righe(2 * i + 1).Trim)).ToList()
        Dim sezioni As New List(Of String)
        Dim aperta As String = Nothing
        Dim tabellaAperta As Boolean
        Dim oggetti As New Dictionary(Of String, List(Of String))
        For i As Integer = 0 To coppie.Count - 1
            If coppie(i).Item1 <> "0" Then Continue For
            Select Case coppie(i).Item2
                Case "SECTION"
                    Assert.Null(aperta)
                    aperta = coppie(i + 1).Item2
                    sezioni.Add(aperta)
                    oggetti(aperta) = New List(Of String)
                Case "ENDSEC"
                    Assert.NotNull(aperta)
                    Assert.False(tabellaAperta)
                    aperta = Nothing
                Case "TABLE"
                    Assert.Equal("TABLES", aperta)
                    tabellaAperta = True
                Case "ENDTAB"
                    tabellaAperta = False
                Case "EOF"
                    Assert.Null(aperta)
                    Assert.Equal(coppie.Count - 1, i)
                Case Else
                    Assert.NotNull(aperta)
                    oggetti(aperta).Add(coppie(i).Item2)
            End Select
        Next
        Assert.Equal({"HEADER", "CLASSES", "TABLES", "BLOCKS", "ENTITIES", "OBJECTS"}, sezioni.ToArray())
        Assert.Contains("BLOCK_RECORD", coppie.Where(Function(c) c.Item1 = "2").Select(Function(c) c.Item2))
        Assert.Equal({"BLOCK", "ENDBLK", "BLOCK", "ENDBLK", "BLOCK", "ENDBLK"}, oggetti("BLOCKS").Where(Function(o) o = "BLOCK" Or o = "ENDBLK").ToArray())
        Assert.Equal("DICTIONARY", oggetti("OBJECTS").First)
        Assert.Equal({"LINE", "LINE", "POLYLINE", "CIRCLE", "MTEXT"}, oggetti("ENTITIES").Where(Function(o) o <> "VERTEX" And o <> "SEQEND").ToArray())
    End Sub

End Class
