Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' Esportazione SHAPE (frmExpShape, "espshape") e importazione DEM (InOutData.ImportaDEMascPuglia,
' "importadem") con il codice del programma; i file si fanno e si cancellano nella cartella temporanea.
Public Class EsportazioniImportazioniTests

    ' Intero big-endian come lo scrive frmExpShape.Inverso
    Private Shared Function BigEndian(ByVal b As Byte(), ByVal pos As Integer) As Integer
        Return (CInt(b(pos)) << 24) Or (CInt(b(pos + 1)) << 16) Or (CInt(b(pos + 2)) << 8) Or b(pos + 3)
    End Function

    <Fact>
    Public Sub EsportazioneShape_TreLinee_LunghezzaENumeriDeiRecord()
        Dim base As String = Path.Combine(Path.GetTempPath(), "shape_" & Guid.NewGuid.ToString("N"))
        Dim t As New Timer With {.Interval = 100}
        Try
            ' il programma parte: l'istanza predefinita di rito crea il lavoro vuoto
            Using f As CubeOffice.rito = NuovoRitoPredefinito()
                Dim documento As CubeDoc.CubeDocument = Programma.Documento()
                ' tre linee sul layer "0"
                For i As Integer = 1 To 3
                    Dim linea As CubeDoc.Types.Disegno = documento.GetEntDisPianta.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
                    linea.Num = 2
                    ReDim linea.Vertex(2)
                    linea.Vertex(1).x = 100 : linea.Vertex(1).y = i * 10
                    linea.Vertex(2).x = 100 + i * 10 : linea.Vertex(2).y = i * 10
                    linea.Layer = 1
                Next

                ' come dopo la scelta del file col pulsante "...": nome, elenco dei file, poi Procedi
                Dim frm As New CubeOffice.frmExpShape
                Dim elenco As String() = Nothing
                ' (dentro il ciclo della finestra modale, che Procedi chiude ed elimina)
                AddHandler frm.Shown, Sub() frm.BeginInvoke(Sub()
                                                                frm.Controls.Find("txt_file", True).Cast(Of TextBox).First.Text = base & ".shp"
                                                                GetType(CubeOffice.frmExpShape).GetField("NomeShape", Privato).SetValue(frm, base & ".shp")
                                                                frm.VeirificaShapeDaCreare()
                                                                elenco = frm.Controls.Find("ListaShape", True).Cast(Of ListBox).First.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray
                                                                frm.Controls.Find("btnAvanti", True).Cast(Of Button).First.PerformClick()
                                                            End Sub)
                ' se resta aperta una finestra (anche un messaggio) la si chiude dopo 10 s
                Dim inizio As DateTime = DateTime.Now
                AddHandler t.Tick, Sub()
                                       If (DateTime.Now - inizio).TotalSeconds < 10 Then Return
                                       For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If d.Modal Then d.Close()
                                       Next
                                   End Sub
                t.Start()
                frm.ShowDialog()
                t.Stop()
                Assert.Equal({base & "_linee"}, elenco)

                ' 100 byte di intestazione e tre record di 8 + 80 byte: la lunghezza in parole di 16 bit
                ' sta nei byte 24-27; i record sono numerati 1, 2, 3
                Dim shp As Byte() = File.ReadAllBytes(base & "_linee.shp")
                Assert.Equal(364, shp.Length)
                Assert.Equal(9994, BigEndian(shp, 0))
                Assert.Equal(182, BigEndian(shp, 24))
                Assert.Equal({1, 2, 3}, {BigEndian(shp, 100), BigEndian(shp, 188), BigEndian(shp, 276)})
                ' l'indice: 100 byte + 8 per record
                Assert.Equal(62, BigEndian(File.ReadAllBytes(base & "_linee.shx"), 24))
            End Using
        Finally
            t.Dispose()
            TogliRito()
            For Each est As String In {".shp", ".shx", ".dbf"}
                File.Delete(base & "_linee" & est)
            Next
        End Try
    End Sub

    ' importa la griglia ASCII data in un elenco dei DEM vuoto; l'elenco di prima torna com'era
    Private Shared Function ImportaDEM(ByVal righe As String(), ByRef idN As Short) As CubeDoc.Types.DEM
        Dim nome As String = Path.Combine(Path.GetTempPath(), "dem_" & Guid.NewGuid.ToString("N") & ".asc")
        File.WriteAllLines(nome, righe)
        Dim campo As FieldInfo = Globali.GetField("ThpDEM", Privato)
        Dim salvato As Object = campo.GetValue(Nothing)
        Try
            campo.SetValue(Nothing, New CubeDoc.Types.DEM(0) {})
            Call New CubeOffice.InOutData().ImportaDEMascPuglia(nome, "dem", idN)
            Return CType(campo.GetValue(Nothing), CubeDoc.Types.DEM())(idN)
        Finally
            campo.SetValue(Nothing, salvato)
            File.Delete(nome)
        End Try
    End Function

    <Fact>
    Public Sub ImportazioneDEM_QuoteTutteSopraZero_MinimoEMassimo()
        Dim idN As Short = 0
        Dim dem As CubeDoc.Types.DEM = ImportaDEM({"ncols 3", "nrows 3", "xllcorner 1000", "yllcorner 2000", "cellsize 10", "NODATA_value -9999",
                                                  "200 210 220", "230 240 250", "260 -9999 255"}, idN)
        Assert.Equal(1S, idN)
        Assert.Equal(200.0F, dem.quotaMIN)
        Assert.Equal(260.0F, dem.quotaMAX)
        ' la cella senza dato prende la quota minima
        Assert.Equal(200.0F, dem.quotaM(2, 1))
    End Sub

    ' una griglia col centro della cella in basso a sinistra (XLLCENTER) ha l'origine mezza cella più in basso
    ' e a sinistra, nell'angolo come con XLLCORNER
    <Fact>
    Public Sub ImportazioneDEM_CentroDellaCella_OrigineNellAngolo()
        Dim dem As CubeDoc.Types.DEM = ImportaDEM({"ncols 3", "nrows 2", "xllcenter 1005", "yllcenter 2005", "cellsize 10", "NODATA_value -9999",
                                                  "1 2 3", "4 5 6"}, 0S)
        Assert.Equal({1000.0, 2000.0}, {dem.Origine.x, dem.Origine.y})
    End Sub

    ' DEM costiero: una quota vera 0 resta 0, solo la cella senza dato prende la quota minima (-5)
    <Fact>
    Public Sub ImportazioneDEM_QuotaZeroENegativa_SoloLaCellaSenzaDatoAlMinimo()
        Dim dem As CubeDoc.Types.DEM = ImportaDEM({"ncols 3", "nrows 2", "xllcorner 0", "yllcorner 0", "cellsize 10", "NODATA_value -9999",
                                                  "0 -5 10", "-9999 3 7"}, 0S)
        ' la prima riga del file è quella in alto (jj = 2)
        Assert.Equal({0.0F, -5.0F, -5.0F}, {dem.quotaM(1, 2), dem.quotaM(2, 2), dem.quotaM(1, 1)})
        Assert.Equal(-5.0F, dem.quotaMIN)
    End Sub

    ' Importa DXF: una POLYLINE di 4 vertici coi primi due coincidenti resta una polilinea di 4 vertici
    <Fact>
    Public Sub ImportaDxfPolilineaPrimiDueVerticiCoincidenti_RestaPolilinea()
        Dim cartella As String = Path.Combine(Path.GetTempPath(), "dxf_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(cartella)
        Dim nomeFile As String = Path.Combine(cartella, "recinto.dxf")
        File.WriteAllText(nomeFile, String.Join(vbCrLf, {
            "0", "SECTION", "2", "ENTITIES", "0", "POLYLINE", "8", "0", "66", "1", "70", "0",
            "0", "VERTEX", "8", "0", "10", "0", "20", "0", "30", "0", "0", "VERTEX", "8", "0", "10", "0", "20", "0", "30", "0",
            "0", "VERTEX", "8", "0", "10", "10", "20", "0", "30", "0", "0", "VERTEX", "8", "0", "10", "10", "20", "10", "30", "0",
            "0", "SEQEND", "0", "ENDSEC", "0", "EOF"}) & vbCrLf)
        Dim ents As CubeDoc.CubeEntDisPianta = Nothing, prima As Integer
        ConRito(Sub(f)
                    ents = Documento().GetEntDisPianta()
                    prima = ents.GetCount()
                    f.InviaComando(Messaggio(1086), True)
                End Sub, Function(d) d.GetType.Name = "DialogForm" AndAlso ScegliFile(d, nomeFile))

        Dim nuove = Enumerable.Range(prima + 1, ents.GetCount() - prima).Select(Function(i) ents.EntDisPiantaByIndex(i)).ToArray()
        Assert.Equal({"8 4"}, nuove.Select(Function(e) CInt(e.Tipo) & " " & e.Num).ToArray())
    End Sub

    ' KML col disegno (InOutData.CreaFileKML): l'anello di un triangolo torna al suo primo vertice
    <Fact>
    Public Sub EsportazioneKML_Triangolo_AnelloChiusoSulPrimoVertice()
        Dim kml As String = Path.Combine(Path.GetTempPath(), "kml_" & Guid.NewGuid.ToString("N") & ".kml")
        ' (Comprimi lascia la cartella corrente in quella del programma)
        Dim corrente As String = Environment.CurrentDirectory
        ConRito(Sub(f)
                    Dim t As CubeDoc.Types.Disegno = Documento().GetEntDisPianta().AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Face3D)
                    t.Num = 3 : t.Layer = 1
                    ReDim t.Vertex(3)
                    t.Vertex(1).x = 500000 : t.Vertex(1).y = 5000000 : t.Vertex(2).x = 500100 : t.Vertex(2).y = 5000000
                    t.Vertex(3).x = 500000 : t.Vertex(3).y = 5000100
                    Call New CubeOffice.InOutData().CreaFileKML(kml, False, False, False, True, "FF", "2", 0S, 0S, False, False)
                End Sub)
        Environment.CurrentDirectory = corrente
        ' il KML impacchettato nel .kmz accanto
        Dim righe As String()
        Using kmz As New ICSharpCode.SharpZipLib.Zip.ZipFile(Path.ChangeExtension(kml, "kmz")), r As New StreamReader(kmz.GetInputStream(kmz.GetEntry(Path.GetFileName(kml))))
            righe = r.ReadToEnd.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
        File.Delete(Path.ChangeExtension(kml, "kmz"))
        Dim anello As String() = righe.SkipWhile(Function(r) r.Trim <> "<coordinates>").Skip(1).TakeWhile(Function(r) r.Trim <> "</coordinates>").ToArray
        Assert.Equal(4, anello.Length)
        Assert.Equal(anello(0), anello(3))
    End Sub

    ' DTM da DEM (ElabDEM.DTMdaDEM) su una griglia di 130 x 130 nodi tutta dentro il poligono: 2 x 129 x 129
    ' triangoli, più di quanti ne conta uno Short
    <Fact>
    Public Sub DTMdaDEM_GrigliaGrande_TuttiITriangoli()
        Dim campo As FieldInfo = Globali.GetField("ThpDEM", Privato)
        Dim salvato As Object = campo.GetValue(Nothing)
        Try
            Dim dem(1) As CubeDoc.Types.DEM
            dem(1).NColonne = 130 : dem(1).NRighe = 130 : dem(1).magliaX = 1 : dem(1).magliaY = 1
            ReDim dem(1).quotaM(130, 130)
            ConRito(Sub(f)
                        campo.SetValue(Nothing, dem)
                        Dim entita As CubeDoc.CubeEntDisPianta = Documento().GetEntDisPianta()
                        Dim poligono As CubeDoc.Types.Disegno = entita.AddNewEntityOfType(CType(8, CubeDoc.Types.EntityTypeEnum))
                        poligono.Num = 5 : poligono.Flag = 1
                        ReDim poligono.Vertex(5)
                        poligono.Vertex(2).x = 200 : poligono.Vertex(3).x = 200 : poligono.Vertex(3).y = 200 : poligono.Vertex(4).y = 200
                        Dim prima As Integer = entita.GetCount()
                        Call New CubeOffice.ElabDEM().DTMdaDEM(prima, 1)
                        Assert.Equal(prima + 2 * 129 * 129, entita.GetCount())
                    End Sub)
        Finally
            campo.SetValue(Nothing, salvato)
        End Try
    End Sub

    ' un DEM piatto (quota massima uguale alla minima), importato, si disegna nella vista 3D
    <Fact>
    Public Sub ImportazioneDEM_Piatto_Vista3D()
        Dim nome As String = Path.Combine(Path.GetTempPath(), "dem_" & Guid.NewGuid.ToString("N") & ".asc")
        File.WriteAllLines(nome, {"ncols 3", "nrows 3", "xllcorner 0", "yllcorner 0", "cellsize 10", "NODATA_value -9999",
                                  "100 100 100", "100 100 100", "100 100 100"})
        Dim campo As FieldInfo = Globali.GetField("ThpDEM", Privato)
        Dim salvato As Object = campo.GetValue(Nothing)
        Dim modale As String = Nothing
        Try
            ConRito(Sub(f)
                        campo.SetValue(Nothing, New CubeDoc.Types.DEM(0) {})
                        Call New CubeOffice.InOutData().ImportaDEMascPuglia(nome, "piano", 0S)
                        f.InviaComando(Messaggio(1384), True)
                    End Sub, Function(d)
                                 modale = d.Text
                                 Return False
                             End Function)
            Assert.True(modale Is Nothing, "messaggio inatteso: " & modale)
        Finally
            campo.SetValue(Nothing, salvato)
            File.Delete(nome)
        End Try
    End Sub

    ' Esportazione Pregeo (frmExpPregeo): l'ora di un rilievo del pomeriggio, come la dà il libretto GPS,
    ' passa nel campo dell'ora d'inizio.
    <Fact>
    Public Sub EsportazionePregeo_OraDelPomeriggio()
        Using frm As New CubeOffice.frmExpPregeo
            Assert.Equal("14:30:05", frm.GetTimeFromString("14:30:05"))
        End Using
    End Sub

    ' Esporta immagine con una larghezza scritta troppo grande per un intero (nella casella di InputBox): il
    ' programma dice che è fuori dai limiti (100-32000), senza eccezione
    <Fact>
    Public Sub EsportaImmagine_LarghezzaEnorme_FuoriDaiLimiti()
        Dim modali As New List(Of String)
        ConRito(Sub(f) DaManager(Sub() f.InviaComando(Messaggio(2001), True)),
                Function(d)
                    Dim casella As TextBox = d.Controls.OfType(Of TextBox).FirstOrDefault()
                    If casella Is Nothing Then modali.Add(d.Text) : Return False
                    If Not d.Visible Then Return Nothing
                    casella.Text = "99999999999"
                    d.AcceptButton.PerformClick()
                    Return True
                End Function)

        Assert.Equal({Messaggio(458)}, modali.ToArray)
    End Sub

End Class
