Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit

' Sviste viste usando il programma: lavoro riaperto, RW5, DXF con LTYPE, blocco con suffisso,
' Informazioni del menu, tabella dei punti, punto su un layer spento, area in SHAPE, R2Plus senza numero
' del job. rito è l'istanza predefinita, nuova, non mostrata (il controllo di attivazione non parte); le
' finestre modali le tratta un timer (Programma.ConRito), che dopo 20 s le annulla tutte.
Public Class SvisteInUsoTests

    Private Shared Function Cartella() As String
        Dim c As String = Path.Combine(Path.GetTempPath(), "sviste_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(c)
        Return c
    End Function

    Private Shared Function NomiLayer() As String()
        Dim l As CubeDoc.CubeLayers = Documento().GetLayers()
        Return Enumerable.Range(1, l.GetCount()).Select(Function(i) l.LayerByIndex(i).Nome).ToArray()
    End Function

    Private Shared Function NuovoPunto(ByVal nome As String, ByVal x As Double, ByVal y As Double) As CubeDoc.CubePuntoTopo
        Dim p As CubeDoc.CubePuntoTopo = Documento().GetPuntiTopo().AddNewPoint()
        p.Nome = nome
        p.Layer = 1
        p.Pos = New CubeDoc.Types.co3d(x, y, 0)
        Return p
    End Function

    ' I dialoghi dei file di Mono ricevono il file dato; le altre finestre modali si chiudono.
    Private Shared Function SoloFile(ByVal d As Form, ByVal nomeFile As String) As Boolean?
        Return d.GetType.Name = "DialogForm" AndAlso ScegliFile(d, nomeFile)
    End Function

    ' importa il file col pulsante RW5 del nastro, come l'utente, e rende l'ultimo libretto
    Private Shared Function ImportaRW5(ByVal nomeFile As String) As Object
        Dim libretto As Object = Nothing
        ConRito(Sub(f)
                    Clic(f, "RibbonButtonImportaRW5")
                    Dim libretti As Array = CType(Globali.GetField("LibrettiMisure", Privato).GetValue(Nothing), Array)
                    libretto = libretti.GetValue(libretti.GetUpperBound(0))
                End Sub, Function(d As Form) As Boolean?
                             Select Case d.GetType.Name
                                 Case "FrmImpRW5"
                                     Pulsante(d, "btnSelFile").PerformClick()
                                     Pulsante(d, "btnAvanti").PerformClick()
                                 Case "frm_caratteristichePuntiGPS"
                                     d.AcceptButton.PerformClick()
                                 Case Else
                                     Return SoloFile(d, nomeFile)
                             End Select
                             Return True
                         End Function)
        Return libretto
    End Function

    <Fact>
    Public Sub LavoroConPuntiRiaperto_NessunLayerInPiu()
        Dim nomeFile As String = Path.Combine(Cartella(), "lavoro.thp")
        Dim prima As String() = Nothing
        ConRito(Sub(f)
                    Documento().GetPuntiTopo().DeleteAll()
                    NuovoPunto("P1", 1, 2)
                    NuovoPunto("P2", 3, 4).Layer = CubeOffice.InOutData.LayerByName("RILIEVO", True)
                    prima = NomiLayer()
                    ' "salva con nome", poi "apri" lo stesso file
                    f.InviaComando(Messaggio(1999), True)
                    f.InviaComando(Messaggio(493), True)
                End Sub, Function(d) SoloFile(d, nomeFile))

        Assert.Equal(prima, NomiLayer())
        Assert.Equal(2, Documento().GetPuntiTopo().GetCount())
    End Sub

    <Fact>
    Public Sub ImportaRW5_AngoliInGradiPrimiSecondiETitoloDalFile()
        Dim nomeFile As String = Path.Combine(Cartella(), "rilievo33.rw5")
        File.WriteAllLines(nomeFile, {"JB,NMJOB33,DT12-15-2026,TM10:00:00", "MO,AD0,UN2,SF1.00000000,EC0,EO0.0,AU0",
                                      "BP,PNBASE1,LA45.300000,LN9.150000,EL150.000,--", "LS,HR2.000",
                                      "GPS,PNP1,LA45.300000,LN9.150000,EL152.000,--Picchetto",
                                      "--GS,PNP1,N 5039000.000,E 511000.000,EL150.000,--Picchetto"})
        Dim libretto As Object = ImportaRW5(nomeFile)

        ' LA45.300000 è 45°30'00" = 45.5°, LN9.150000 è 9°15'00" = 9.25°
        Assert.Equal("rilievo33.rw5", CStr(libretto.GetType.GetField("Titolo").GetValue(libretto)))
        Dim stazione As Object = CType(libretto.GetType.GetField("PuntiGPS").GetValue(libretto), Array).GetValue(1)
        Dim punto As Object = CType(stazione.GetType.GetField("gpsCoordg").GetValue(stazione), Array).GetValue(1)
        Assert.Equal(45.5, CDbl(punto.GetType.GetField("Lat").GetValue(punto)), 9)
        Assert.Equal(9.25, CDbl(punto.GetType.GetField("Lon").GetValue(punto)), 9)
    End Sub

    ' un RAW importato con le impostazioni italiane: la quota del GS ha il punto decimale come il file
    <Fact>
    Public Sub ImportaRawConCulturaItaliana_QuotaDelGS()
        Dim nomeFile As String = Path.Combine(Cartella(), "rilievo26.raw")
        File.WriteAllLines(nomeFile, {"JB,NMJOB26,DT12-15-2026,TM10:00:00",
                                      "GS,PNP1,N 5039000.000,E 511000.000,EL150.123,--Picchetto"})
        Dim libretto As Object = Nothing
        Dim cultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
            libretto = ImportaRW5(nomeFile)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = cultura
        End Try

        Assert.Equal("NMJOB26", CStr(libretto.GetType.GetField("Titolo").GetValue(libretto)))
        Dim stazione As Object = CType(libretto.GetType.GetField("PuntiGPS").GetValue(libretto), Array).GetValue(1)
        Dim punto As Object = CType(stazione.GetType.GetField("gpsCoord").GetValue(stazione), Array).GetValue(1)
        Assert.Equal(150.123, CDbl(punto.GetType.GetField("z").GetValue(punto)), 9)
    End Sub

    ' un RW5 con un punto nel nome del file: l'estensione è quella dopo l'ultimo punto
    <Fact>
    Public Sub ImportaRW5ConPuntoNelNome_Caricato()
        Dim nomeFile As String = Path.Combine(Cartella(), "rilievo.2024.rw5")
        File.WriteAllLines(nomeFile, {"JB,NMJOB43,DT12-15-2026,TM10:00:00", "MO,AD0,UN2,SF1.00000000,EC0,EO0.0,AU0",
                                      "BP,PNBASE1,LA45.300000,LN9.150000,EL150.000,--", "LS,HR2.000",
                                      "GPS,PNP1,LA45.300000,LN9.150000,EL152.000,--Picchetto",
                                      "--GS,PNP1,N 5039000.000,E 511000.000,EL150.000,--Picchetto"})
        Dim libretto As Object = ImportaRW5(nomeFile)

        Assert.Equal("rilievo.2024.rw5", CStr(libretto.GetType.GetField("Titolo").GetValue(libretto)))
    End Sub

    <Fact>
    Public Sub ImportaDxfConTabellaLtype_SoloISuoiLayer()
        Dim nomeFile As String = Path.Combine(Cartella(), "strade.dxf")
        File.WriteAllText(nomeFile, String.Join(vbCrLf, {
            "0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LTYPE", "70", "2",
            "0", "LTYPE", "2", "CONTINUOUS", "70", "0", "3", "Solid line", "72", "65", "73", "0", "40", "0.0",
            "0", "LTYPE", "2", "DASHED", "70", "0", "3", "__ __", "72", "65", "73", "2", "40", "0.75", "49", "0.5", "49", "-0.25",
            "0", "ENDTAB", "0", "TABLE", "2", "LAYER", "70", "1",
            "0", "LAYER", "2", "STRADE", "70", "0", "62", "1", "6", "DASHED", "0", "ENDTAB", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES", "0", "LINE", "8", "STRADE", "10", "0", "20", "0", "30", "0", "11", "10", "21", "5", "31", "0",
            "0", "ENDSEC", "0", "EOF"}) & vbCrLf)
        Dim prima As String() = Nothing
        ConRito(Sub(f)
                    prima = NomiLayer()
                    f.InviaComando(Messaggio(1086), True)
                End Sub, Function(d) SoloFile(d, nomeFile))

        Assert.Equal({"STRADE"}, NomiLayer().Except(prima).ToArray())
        Assert.Equal(prima.Length + 1, NomiLayer().Length)
    End Sub

    ' Il blocco PALO con un punto in (1,2), inserito in (100,200): il punto entra in (101,202).
    <Fact>
    Public Sub ImportaDxfBloccoConPunto_IlPuntoEntra()
        Dim nomeFile As String = Path.Combine(Cartella(), "pali.dxf")
        File.WriteAllText(nomeFile, String.Join(vbCrLf, {
            "0", "SECTION", "2", "BLOCKS", "0", "BLOCK", "8", "0", "2", "PALO", "70", "0", "10", "0", "20", "0", "30", "0",
            "0", "POINT", "8", "0", "10", "1", "20", "2", "30", "0", "0", "ENDBLK", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES", "0", "INSERT", "8", "0", "2", "PALO", "10", "100", "20", "200", "30", "0",
            "0", "ENDSEC", "0", "EOF"}) & vbCrLf)
        Dim ents As CubeDoc.CubeEntDisPianta = Nothing, prima As Integer
        ConRito(Sub(f)
                    ents = Documento().GetEntDisPianta()
                    prima = ents.GetCount()
                    f.InviaComando(Messaggio(1086), True)
                End Sub, Function(d) SoloFile(d, nomeFile))

        Dim punti = Enumerable.Range(prima + 1, ents.GetCount() - prima).Select(Function(i) ents.EntDisPiantaByIndex(i)).Where(Function(e) CInt(e.Tipo) = 5)
        Assert.Equal({"101 202"}, punti.Select(Function(e) Math.Round(e.Vertex(1).x, 3) & " " & Math.Round(e.Vertex(1).y, 3)).ToArray())
    End Sub

    <Fact>
    Public Sub ImportaDxfBloccoConPolilineaNonInserito_NessunaEntitaDelBlocco()
        Dim nomeFile As String = Path.Combine(Cartella(), "segno.dxf")
        ' il blocco SEGNO (una polilinea col suo SEQEND, poi una linea) non è inserito: del DXF resta la sola linea
        File.WriteAllText(nomeFile, String.Join(vbCrLf, {
            "0", "SECTION", "2", "BLOCKS", "0", "BLOCK", "8", "0", "2", "SEGNO", "70", "0", "10", "0", "20", "0", "30", "0",
            "0", "POLYLINE", "8", "0", "66", "1", "70", "0", "0", "VERTEX", "8", "0", "10", "0", "20", "0", "30", "0",
            "0", "VERTEX", "8", "0", "10", "1", "20", "1", "30", "0", "0", "SEQEND",
            "0", "LINE", "8", "0", "10", "0", "20", "0", "30", "0", "11", "1", "21", "0", "31", "0", "0", "ENDBLK", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES", "0", "LINE", "8", "0", "10", "5", "20", "5", "30", "0", "11", "6", "21", "6", "31", "0",
            "0", "ENDSEC", "0", "EOF"}) & vbCrLf)
        Dim prima As Integer
        ConRito(Sub(f)
                    prima = Documento().GetEntDisPianta().GetCount()
                    f.InviaComando(Messaggio(1086), True)
                End Sub, Function(d) SoloFile(d, nomeFile))

        Assert.Equal(prima + 1, Documento().GetEntDisPianta().GetCount())
    End Sub

    <Fact>
    Public Sub InserisciBloccoRinominaConSuffisso_PuntiColSuffisso()
        Dim blocco As String = Path.Combine(Cartella(), "blocco.thp")
        ConRito(Sub(f)
                    Dim punti As CubeDoc.CubePuntiTopo = Documento().GetPuntiTopo()
                    punti.DeleteAll()
                    NuovoPunto("P1", 1, 2).Sel = True
                    NuovoPunto("P2", 3, 4).Sel = True
                    Call New CubeOffice.InOutData().SalvaBloccoTHP(1003, blocco, 0, 0, 0)
                    ' "insblocco" (edizione Cubemanager): il file, poi il punto d'inserimento
                    DaManager(Sub()
                                  f.InviaComando(Messaggio(8), True)
                                  f.InviaComando("100,200", False)
                              End Sub)
                End Sub, Function(d As Form) As Boolean?
                             If d.GetType.Name <> "frm_OpCalc" Then Return SoloFile(d, blocco)
                             CType(d.Controls.Find("OpRinomPoste", True)(0), RadioButton).Checked = True
                             d.Controls.Find("TxtRinomPoste", True)(0).Text = "_b"
                             Pulsante(d, "btn_sel").PerformClick()
                             Return True
                         End Function)

        Dim tutti As CubeDoc.CubePuntiTopo = Documento().GetPuntiTopo()
        Dim nuovi = Enumerable.Range(3, tutti.GetCount() - 2).Select(Function(i) tutti.PointByIndex(i)).ToList()
        Assert.Equal({"P1_B", "P2_B"}, nuovi.Select(Function(p) p.Nome).ToArray())
        Assert.Equal({101.0, 202.0}, {nuovi(0).Pos.x, nuovi(0).Pos.y})
    End Sub

    <Fact>
    Public Sub InformazioniDelMenu_Aprono_LaFinestraInformazioniSu()
        Dim aperte As New List(Of String)
        ConRito(Sub(f) Clic(f, "RibbonOrbOptionButtonConfig"),
                Function(d As Form) As Boolean?
                    aperte.Add(d.GetType.Name)
                    Return False
                End Function)

        Assert.Equal({"frm_splash"}, aperte.ToArray())
    End Sub

    <Fact>
    Public Sub TabellaPunti_RigheNellOrdineDelLavoro()
        Dim nomi As String() = Enumerable.Range(1, 40).Select(Function(i) "Q" & (i * 7 Mod 40)).ToArray()
        Dim righe As String() = Nothing
        ConRito(Sub(f)
                    Documento().GetPuntiTopo().DeleteAll()
                    For i As Integer = 0 To nomi.Length - 1
                        NuovoPunto(nomi(i), i, i)
                    Next
                    f.InviaComando(Messaggio(1385), True)
                    Using tabella As Form = Application.OpenForms.OfType(Of CubeOffice.frm_tabCoord).Single()
                        Dim lista As ListView = CType(tabella.Controls.Find("ListPunti", True)(0), ListView)
                        righe = lista.Items.Cast(Of ListViewItem).Select(Function(r) r.Text).ToArray()
                    End Using
                End Sub)

        Assert.Equal(nomi, righe)
    End Sub

    ' un lavoro con più di 32767 punti: la tabella si costruisce fino all'ultimo punto
    <Fact>
    Public Sub TabellaPunti_OltreI32767Punti()
        Dim righe As String() = Nothing
        ConRito(Sub(f)
                    Documento().GetPuntiTopo().DeleteAll()
                    For i As Integer = 1 To 32768
                        Documento().GetPuntiTopo().AddNewPoint().Layer = 1
                    Next
                    NuovoPunto("ULTIMO", 1, 2)
                    f.InviaComando(Messaggio(1385), True)
                    Using tabella As Form = Application.OpenForms.OfType(Of CubeOffice.frm_tabCoord).Single()
                        righe = CType(tabella.Controls.Find("ListPunti", True)(0), ListView).Items.Cast(Of ListViewItem).Select(Function(r) r.Text).ToArray()
                    End Using
                End Sub)

        Assert.Equal({"ULTIMO"}, righe)
    End Sub

    ' un punto su un layer con simboli e nomi spenti, attivo un altro layer: il suo disegno resta vuoto
    <Fact>
    Public Sub PuntoSuLayerSpento_NonDisegnato()
        Using b As New Bitmap(200, 200), g As Graphics = Graphics.FromImage(b)
            ConRito(Sub(f)
                        Dim p As CubeDoc.CubePuntoTopo = NuovoPunto("P1", 10, 10)
                        p.Layer = CubeOffice.InOutData.LayerByName("SPENTO", True)
                        Documento().GetLayers().LayerByIndex(p.Layer).SimbOFF = True
                        Documento().GetLayers().LayerByIndex(p.Layer).NomiOFF = True
                        ' la vista: (10,10) cade in (104,96)
                        Globali.GetField("MinX").SetValue(Nothing, 0.0) : Globali.GetField("MinY").SetValue(Nothing, 0.0)
                        Globali.GetField("FattScreen").SetValue(Nothing, 10.0) : Globali.GetField("FinY").SetValue(Nothing, 200)
                        Globali.GetField("LayerActive").SetValue(Nothing, 1S)
                        Call New CubeOffice.GrafPianta().UpgradeBufferPuntoTopo2D(g, Documento().GetPuntiTopo().GetCount(), Color.White, 10, False)
                    End Sub)
            Assert.True(Enumerable.Range(0, 40000).All(Function(i) b.GetPixel(i Mod 200, i \ 200).A = 0))
        End Using
    End Sub

    ' un'area chiusa esportata in SHAPE: il file delle aree ha il suo anello e la lunghezza del record
    <Fact>
    Public Sub EsportaShapeArea_AnelloRiletto()
        Dim c As String = Cartella()
        ConRito(Sub(f)
                    Dim area As CubeDoc.Contorno = Documento().GetContorni().AddNewContorno()
                    area.Nome = "A1" : area.Tipo = 2 : area.NumV = 5
                    ReDim area.vertex(5) : ReDim area.ColTl(5)
                    area.vertex(2).y = 10 : area.vertex(3).x = 10 : area.vertex(3).y = 10 : area.vertex(4).x = 10
                    f.InviaComando(Messaggio(2029), True)
                End Sub, Function(d As Form) As Boolean?
                             If d.GetType.Name <> "frmExpShape" Then Return SoloFile(d, Path.Combine(c, "rilievo.shp"))
                             Pulsante(d, "ButtonFile").PerformClick()
                             Pulsante(d, "btnAvanti").PerformClick()
                             Return True
                         End Function)

        Dim nome As String = Path.Combine(c, "rilievo_" & Messaggio(15967) & ".shp")
        Dim anello = NetTopologySuite.IO.Esri.Shapefile.ReadAllGeometries(nome).Single().Coordinates
        Assert.Equal({"0 0", "0 10", "10 10", "10 0", "0 0"}, anello.Select(Function(p) p.X & " " & p.Y).ToArray())
        ' l'unico record: la lunghezza dichiarata (parole di 16 bit, byte 104-107) arriva alla fine del file
        Dim shp As Byte() = File.ReadAllBytes(nome)
        Assert.Equal(shp.Length - 108, 2 * (shp(106) * 256 + shp(107)))
    End Sub

    ' esportazione R2Plus in JOBA.dat: senza numero del job non c'è anteprima, e la clessidra se ne va
    <Fact>
    Public Sub EsportaR2PlusJobSenzaNumero_CursoreNormale()
        Dim cursore As Cursor = Nothing
        ConRito(Sub(f)
                    NuovoPunto("P1", 10, 20)
                    f.InviaComando("expr2plus", True)
                End Sub, Function(d As Form) As Boolean?
                             Select Case d.GetType.Name
                                 Case "frm_SelezionaPuntiTopo"
                                     CType(d.Controls.Find("chk_tuttipunti", True)(0), CheckBox).Checked = True
                                     Pulsante(d, "btnAvanti").PerformClick()
                                 Case "Frm_EsportaCoordinateLibretto"
                                     If d.Controls.Find("txt_file", True)(0).Text = "" Then Return Nothing
                                     cursore = d.Cursor
                                     Return False
                                 Case Else
                                     Return SoloFile(d, Path.Combine(Cartella(), "JOBA.dat"))
                             End Select
                             Return True
                         End Function)

        Assert.Equal(Cursors.Default, cursore)
    End Sub

End Class
