Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports LibrettoMisure
Imports LibrettoMisure.VarGlobal
Imports Xunit

Partial Public Class LibrettoTests

    <Fact>
    Public Sub LibrettoRaw_OgniStazioneHaLAltezzaDelSuoLS()
        ' FieldGenius: l'LS con l'altezza strumentale viene dopo l'OC della sua stazione
        Dim cartella As String = NuovaCartella()
        Dim nomeFile As String = Path.Combine(cartella, "rilievo.raw")
        File.WriteAllLines(nomeFile, {"JB,NMLibretto,DT06-01-2020,TM10:00:00", "MO,AD0,UN2,SF1.00000000,EC0,EO0.0,AU1",
                                      "OC,OPS1,N 2000.000,E 1000.000,EL100.000,--", "LS,HI1.500,HR1.300",
                                      "SS,OPS1,FPP1,AR100.0000,ZE95.0000,SD100.000,--", "SS,OPS1,FPP2,AR150.0000,ZE100.0000,SD50.000,--",
                                      "OC,OPS2,N 2000.000,E 1100.000,EL101.000,--", "LS,HI1.600,HR1.300",
                                      "SS,OPS2,FPP3,AR10.0000,ZE99.0000,SD80.000,--", "SS,OPS2,FPP4,AR60.0000,ZE100.0000,SD30.000,--"})
        LeggeLibretto(cartella, nomeFile).Dispose()
        Assert.Equal({"S1", "S2"}, FieldBook.Select(Function(s) s.NomeStazione).ToArray())
        Assert.Equal({1.5, 1.6}, FieldBook.Select(Function(s) s.HsStazione).ToArray())
        ' nel report da stampare l'altezza segue il nome della stazione (CELLTEXT, riga, colonna 2)
        Dim report As List(Of String) = File.ReadAllLines(Path.Combine(cartella, "reportlib.prt")).ToList()
        Assert.Equal("1.500", report(report.IndexOf("S1") + 4))
        Assert.Equal("1.600", report(report.IndexOf("S2") + 4))
    End Sub

    <Fact>
    Public Sub PoligonaleAperta_IlPrimoLatoSullaLetturaInAvanti()
        ' A-B senza orientamenti: da A la lettura su B e' 100g, quindi B 100 m a est
        FieldBook = Nothing
        Stazione(1, "A", 0, 0, 0, 0) : Punto(1, 1, "B", 100, 100, 1.0)
        Stazione(2, "B", 0, 0, 0, 0) : Punto(2, 1, "A", 0, 100, -1.0)
        Dim f As frm_CalcoliTopografici = Calcola("poligonale", 0, 1)
        Dim lista As Array = CType(GetType(frm_CalcoliTopografici).GetField("ListaStazioniPoliginale", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Array)
        f.Dispose()
        Dim b As CubeDoc.Types.co3d = CType(lista.GetValue(1).GetType.GetField("CoorrdinateMisurate").GetValue(lista.GetValue(1)), CubeDoc.Types.co3d)
        Assert.Equal({100.0, 0.0}, {Math.Round(b.x, 6), Math.Round(b.y, 6)})
    End Sub

    ' FieldGenius nell'ordine OC, BK, LS, SS: il BK (lettura indietro, senza distanza) precede l'LS
    ' con l'altezza della stazione. V1-V2-V3 e' una poligonale aperta: da V1 su V2 50g, 100 m in
    ' piano; da V2 su V3 100g piu' avanti dell'indietro, 50 m.
    Private Shared ReadOnly RawBK() As String = {"JB,NMPoligonale,DT06-01-2020,TM10:00:00", "MO,AD0,UN2,SF1.00000000,EC0,EO0.0,AU1",
        "OC,OPV1,N 2000.000,E 1000.000,EL100.000,--", "BK,OPV1,BPR1,BS0.0000,BC0.0000", "LS,HI1.555,HR1.300",
        "SS,OPV1,FPV2,AR50.0000,ZE100.0000,SD100.000,--",
        "OC,OPV2,N 2070.711,E 1070.711,EL100.255,--", "BK,OPV2,BPV1,BS250.0000,BC250.0000", "LS,HI1.720,HR1.300",
        "SS,OPV2,FPV3,AR350.0000,ZE100.0000,SD50.000,--",
        "OC,OPV3,N 2106.066,E 1035.355,EL100.675,--", "BK,OPV3,BPV2,BS150.0000,BC150.0000", "LS,HI1.610,HR1.300"}

    <Fact>
    Public Sub LibrettoRaw_BKPrimaDellLS_OgniStazioneHaLaSuaAltezza()
        Dim cartella As String = NuovaCartella()
        Dim nomeFile As String = Path.Combine(cartella, "poligonale.raw")
        File.WriteAllLines(nomeFile, RawBK)
        LeggeLibretto(cartella, nomeFile).Dispose()
        Assert.Equal({1.555, 1.72, 1.61}, FieldBook.Select(Function(s) s.HsStazione).ToArray())
        ' il BK resta una lettura della sua stazione
        Assert.Equal({"R1", "V2"}, FieldBook(0).NomePunto)
        Assert.Equal({"V1", "V3"}, FieldBook(1).NomePunto)
        Dim report As List(Of String) = File.ReadAllLines(Path.Combine(cartella, "reportlib.prt")).ToList()
        ' la riga della stazione viene dopo quella del punto con lo stesso nome
        Dim altezza As Func(Of String, String) = Function(nome) report(report.IndexOf(nome, report.IndexOf(nome) + 1) + 4)
        Assert.Equal({"1.720", "1.610"}, {altezza("V2"), altezza("V3")})
    End Sub

    <Fact>
    Public Sub PoligonaleDalMenu_IlReportMostraLeStazioniCalcolate()
        ' il libretto letto (edizione Cubemanager: sotto CubeLink il menu non c'e'), poi Calcoli >
        ' Poligonale: V1, V2, V3, Avanti e Report
        Dim cartella As String = NuovaCartella()
        Dim nomeFile As String = Path.Combine(cartella, "poligonale.raw")
        File.WriteAllLines(nomeFile, RawBK)
        Dim edizione As CubeDoc.ModuleAppID.appIDEnum = CubeDoc.ModuleAppID.appID
        CubeDoc.ModuleAppID.appID = CubeDoc.ModuleAppID.appIDEnum.Cubemanager
        Dim f As frm_leggeFileLibretto = LeggeLibretto(cartella, nomeFile)
        CubeDoc.ModuleAppID.appID = edizione
        ' il report si apre modale dentro il click: lo legge un secondo timer
        Dim righe As New List(Of String)
        Dim calcoli As New Timer With {.Interval = 50}, report As New Timer With {.Interval = 50}
        AddHandler calcoli.Tick, Sub()
                                     Dim d As Form = Application.OpenForms.OfType(Of frm_CalcoliTopografici).FirstOrDefault
                                     If d Is Nothing OrElse Not d.Visible Then Exit Sub
                                     calcoli.Stop()
                                     For s As Integer = 0 To 2
                                         Controllo(Of ListBox)(d, "lst_stazioni").SelectedIndex = s
                                     Next
                                     Controllo(Of Button)(d, "btnAvanti").PerformClick()
                                     Controllo(Of Button)(d, "btn_report").PerformClick()
                                     d.Close()
                                 End Sub
        AddHandler report.Tick, Sub()
                                    Dim d As Form = Application.OpenForms.OfType(Of ThEditor.ShowEditor).FirstOrDefault
                                    If d Is Nothing OrElse Not d.Visible Then Exit Sub
                                    For Each r As DataGridViewRow In d.Controls.OfType(Of DataGridView).First.Rows
                                        righe.Add(String.Join(" ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value)).Trim)
                                    Next
                                    d.Close()
                                End Sub
        calcoli.Start()
        report.Start()
        CType(Controllo(Of MenuStrip)(f, "MenuStrip").Items("CalcoliToolStripMenuItem"), ToolStripMenuItem).DropDownItems("PoligonaleToolStripMenuItem").PerformClick()
        calcoli.Dispose()
        report.Dispose()
        f.Dispose()
        ' V2 e V3 dalle letture: quote con le altezze di V1 (1.555) e V2 (1.720) sul prisma a 1.300
        Assert.Equal({"V1   1000.000 2000.000 100.000", "V2   1070.711 2070.711 100.255", "V3   1035.355 2106.066 100.675"},
                     righe.Where(Function(r) r.StartsWith("V")))
    End Sub

    <Fact>
    Public Sub LibrettoRawDiUnaStazione_LIDXHaLaDataDiCreazione()
        ' una sola stazione: la data e l'ora del JB sono la data di creazione del file IDX
        Dim cartella As String = NuovaCartella()
        Dim nomeFile As String = Path.Combine(cartella, "rilievo.raw")
        File.WriteAllLines(nomeFile, {"JB,NMLibretto,DT06-01-2020,TM10:00:00", "OC,OPS1,N 2000.000,E 1000.000,EL100.000,--",
                                      "LS,HI1.500,HR1.300", "SS,OPS1,FPP1,AR100.0000,ZE95.0000,SD100.000,--"})
        Dim f As frm_leggeFileLibretto = LeggeLibretto(cartella, nomeFile)
        ' il dialogo dei file di Mono: il nome nella sua casella, poi Salva; poi OK al messaggio
        Dim idx As String = Path.Combine(cartella, "rilievo.idx")
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each d As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                   Dim dialogo As FileDialog = TryCast(d.GetType.GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(d), FileDialog)
                                   If dialogo Is Nothing Then d.DialogResult = DialogResult.OK : Continue For
                                   Dim campo = Function(n As String) GetType(FileDialog).GetField(n, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(dialogo)
                                   CType(campo("fileNameComboBox"), ComboBox).Text = idx
                                   CType(campo("openSaveButton"), Button).PerformClick()
                               Next
                           End Sub
        t.Start()
        CType(Controllo(Of MenuStrip)(f, "MenuStrip").Items("LibrettoMisureToolStripMenuItem"), ToolStripMenuItem).DropDownItems("ToolStripMenuItemExpIDX").PerformClick()
        t.Dispose()
        f.Dispose()
        Assert.Contains(vbTab & vbTab & "CREATION_DATE" & vbTab & "06-01-2020/10:00:00", File.ReadAllLines(idx))
    End Sub

    <Fact>
    Public Sub PoligonaleVincolata_OrientamentiDiChiusuraInTolleranza()
        ' A nota, orientata su R1 (0g) e R2 (100g) con lo zero del cerchio a 30g; B a 50g e 100 m;
        ' da B a C 100g e 50 m; C nota, orientata su Q1 (150g) e Q2 (250g) con lo zero a 10g
        FieldBook = Nothing
        Stazione(1, "A", 2, 1000, 2000, 0)
        Punto(1, 1, "R1", 370, 0, 0, 2, 1000, 2100) : Punto(1, 2, "R2", 70, 0, 0, 2, 1100, 2000) : Punto(1, 3, "B", 20, 100, 0)
        Stazione(2, "B", 0, 0, 0, 0) : Punto(2, 1, "A", 150, 100, 0) : Punto(2, 2, "C", 0, 50, 0)
        Stazione(3, "C", 2, 1120.7107, 2070.7107, 0) : Punto(3, 1, "B", 290, 50, 0)
        Punto(3, 2, "Q1", 140, 0, 0, 2, 1191.4214, 2000.0) : Punto(3, 3, "Q2", 240, 0, 0, 2, 1050.0, 2000.0)
        Dim f As frm_CalcoliTopografici = Calcola("poligonale", 0, 1, 2)
        Dim avviso As String = Controllo(Of Label)(f, "lbl_avvisoOrientamenti").Text
        f.Dispose()
        Assert.Equal("msg40240", avviso)
    End Sub

End Class
