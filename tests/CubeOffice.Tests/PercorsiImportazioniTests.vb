Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit

' Lavori che prendono o scrivono file con percorsi "/", dal programma come li usa l'utente:
' rito è l'istanza predefinita, nuova, non mostrata (il controllo di attivazione non parte). Un timer
' risponde alle finestre modali; passati 20 s le chiude tutte, così nessun test resta appeso.
Public Class PercorsiImportazioniTests

    ' Il file .dat come lo scrive l'esportazione Pregeo del programma: un libretto GPS (base e due
    ' vettori) e uno topografico (stazione S1, punto P1).
    Private Shared ReadOnly DatPregeo() As String = {
        "0|15122026|1|A123|0120|45|ROSSI MARIO|GEOMETRA|MILANO|", "9|99|10|20|500011|10.00-G|FR|Nota:  |",
        "1|BASE1|4462041.679,706717.974,4487419.12|0|", "6|L2|15122026-01:29|15122026-01:29|RTK|PDOP=1|",
        "2|G1|10,5,-3|0.0001,0.0000,0.0000,0.0001,0.0000,0.0001|PDOP=1|0|pt|",
        "2|G2|-20,15,7|0.0001,0.0000,0.0000,0.0001,0.0000,0.0001|PDOP=1|0|pt|",
        "0|15122026|1|A123|0120|45|ROSSI MARIO|GEOMETRA|MILANO|", "9|99|10|20|500011|10.00-G|FR|Nota:  |",
        "1|S1|1.5|", "2|P1|100|100|100|1.6|"}

    Private Shared Function Cartella() As String
        Dim c As String = Path.Combine(Path.GetTempPath(), "percorsi_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(c)
        Return c
    End Function

    Private Shared Function Campo(ByVal o As Object, ByVal nome As String) As Object
        Return o.GetType.GetField(nome).GetValue(o)
    End Function

    Private Shared Function Libretti() As Array
        Return CType(Globali.GetField("LibrettiMisure", Privato).GetValue(Nothing), Array)
    End Function

    Private Shared Function NumeroLibretti() As Integer
        Return If(Libretti() Is Nothing, 0, Libretti().GetUpperBound(0))
    End Function

    ' Il controllo per nome, o dal campo del form dove il controllo non ha nome.
    Private Shared Function Controllo(Of T As Control)(ByVal c As Control, ByVal nome As String) As T
        Dim trovato As T = c.Controls.Find(nome, True).OfType(Of T).FirstOrDefault()
        If trovato Is Nothing Then trovato = CType(c.GetType.GetProperty(nome, Privato).GetValue(c, Nothing), T)
        Return trovato
    End Function

    ' Risposta di base: nei messaggi No (così non si apre il browser) o OK, le altre finestre si annullano.
    Private Shared Sub Chiudi(ByVal d As Form)
        Dim b As Button = d.Controls.OfType(Of Button).OrderBy(Function(x) If(x.DialogResult = DialogResult.No, 0, If(x.DialogResult = DialogResult.OK, 1, 2))).FirstOrDefault()
        If b Is Nothing OrElse b.DialogResult = DialogResult.None Then b = Pulsante(d, "btnAnnulla")
        If b IsNot Nothing Then b.PerformClick()
        If d.Visible Then d.Close()
    End Sub

    ' Esegue azione sul rito dell'avvio; risposta(form) tratta una finestra modale e dice se l'ha
    ' trattata (Nothing: non ancora), le altre vanno a Chiudi (Programma.ConRito).
    Private Shared Sub ConRito(ByVal azione As Action(Of CubeOffice.rito), ByVal risposta As Func(Of Form, Boolean?))
        Programma.ConRito(azione, risposta, AddressOf Chiudi)
    End Sub

    ' "Importa file DAT" (filedat): la finestra del file, poi il sistema di riferimento del libretto GPS.
    Private Shared Function ImportaDat(ByVal d As Form, ByVal nomeFile As String) As Boolean?
        Select Case d.GetType.Name
            Case "frmImpFileTesto"
                Controllo(Of TextBox)(d, "txt_file").Text = nomeFile
                Controllo(Of Button)(d, "btnAvanti").PerformClick()
            Case "Frm_refDatum"
                For Each scelta As String() In {New String() {"ComboBoxPaese", "Italy"}, New String() {"ComboBoxSistema", "UTM zone 32N / ETRF2000"}}
                    Dim c As ComboBox = Controllo(Of ComboBox)(d, scelta(0))
                    c.SelectedIndex = c.FindStringExact(scelta(1))
                Next
                Pulsante(d, "BtnOk").PerformClick()
            Case Else
                Return False
        End Select
        Return True
    End Function

    <Fact>
    Public Sub FileDatPregeo_LibrettoGpsETopograficoConIPunti()
        Dim nomeFile As String = Path.Combine(Cartella(), "rilievo.dat")
        File.WriteAllLines(nomeFile, DatPregeo)
        Dim primo As Integer
        ConRito(Sub(f)
                    primo = NumeroLibretti() + 1
                    f.InviaComando(Messaggio(2033), True)
                End Sub, Function(d) ImportaDat(d, nomeFile))

        ' due libretti nuovi col nome del file: il GPS coi due vettori, il topografico dalla sua prima stazione
        Assert.Equal(primo + 1, NumeroLibretti())
        Dim gps As Object = Libretti().GetValue(primo), topo As Object = Libretti().GetValue(primo + 1)
        Assert.Equal({"rilievo.dat", "rilievo.dat"}, {Campo(gps, "Titolo"), Campo(topo, "Titolo")})
        Dim stazioneGps As Object = CType(Campo(gps, "PuntiGPS"), Array).GetValue(1)
        Assert.Equal({"G1", "G2"}, CType(Campo(stazioneGps, "gpsNomiP"), String()).Skip(1).ToArray())
        Dim stazione As Object = CType(Campo(topo, "FieldBook"), Array).GetValue(1)
        Assert.Equal("S1", Campo(stazione, "NomeStazione"))
        Assert.Equal("P1", CType(Campo(stazione, "NomePunto"), String())(1))
    End Sub

    <Fact>
    Public Sub EsportaKmz_SoloIlKmlCoiPuntiGps()
        Dim c As String = Cartella()
        Dim dat As String = Path.Combine(c, "gps.dat")
        File.WriteAllLines(dat, DatPregeo.Take(6))
        Dim kmz As String = Path.Combine(c, "uscita.kmz")
        ' la compressione cambia la cartella corrente del processo: si rimette com'era
        Dim corrente As String = Environment.CurrentDirectory
        ConRito(Sub(f)
                    f.InviaComando(Messaggio(2033), True)
                    ' il pulsante "Esporta in Google (file kmz)" del ribbon
                    Clic(f, "RibbonButtonExpGoogle")
                End Sub, Function(d As Form) As Boolean?
                             If d.GetType.Name <> "frmExpGoogle" Then Return ImportaDat(d, dat)
                             d.Controls.Find("txt_file", True)(0).Text = kmz
                             Pulsante(d, "btnAvanti").PerformClick()
                             Return True
                         End Function)
        Environment.CurrentDirectory = corrente

        Using z As New ICSharpCode.SharpZipLib.Zip.ZipFile(kmz)
            Assert.Equal({"uscita.kml"}, z.Cast(Of ICSharpCode.SharpZipLib.Zip.ZipEntry).Select(Function(e) e.Name).ToArray())
            Using r As New StreamReader(z.GetInputStream(z.GetEntry("uscita.kml")))
                Dim kml As String = r.ReadToEnd()
                Assert.Contains("<name>G1</name>", kml)
                Assert.Contains("<name>G2</name>", kml)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EsportaR2Plus_NomeDelJobDalFile()
        ' in una cartella con maiuscole, dove va anche l'indice .inx
        Dim nomeFile As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Cartella(), "Esporta")).FullName, "JOB3.dat")
        ConRito(Sub(f)
                    Dim p As CubeDoc.CubePuntoTopo = Documento().GetPuntiTopo().AddNewPoint("P1")
                    Dim pos = p.Pos : pos.x = 10 : pos.y = 20 : pos.z = 30 : p.Pos = pos
                    f.InviaComando("expr2plus", True)
                End Sub, Function(d As Form) As Boolean?
                             Select Case d.GetType.Name
                                 Case "frm_SelezionaPuntiTopo"
                                     CType(d.Controls.Find("chk_tuttipunti", True)(0), CheckBox).Checked = True
                                     Pulsante(d, "btnAvanti").PerformClick()
                                 Case "Frm_EsportaCoordinateLibretto"
                                     ' è già modale mentre il suo Load chiede il file: si conferma vista l'anteprima
                                     If Not Controllo(Of ListBox)(d, "lst_coordinate").Visible Then Return Nothing
                                     Pulsante(d, "btnAvanti").PerformClick()
                                 Case "DialogForm"
                                     ScegliFile(d, nomeFile)
                                 Case Else
                                     Return False
                             End Select
                             Return True
                         End Function)

        Assert.StartsWith(" JOB3,", File.ReadAllLines(nomeFile)(0))
        Assert.True(File.Exists(Path.ChangeExtension(nomeFile, "inx")))
    End Sub

    <Fact>
    Public Sub ApreRaster_PngEJpgNelLavoro()
        Dim c As String = Cartella()
        Dim immagini() As String = {Path.Combine(c, "mappa.png"), Path.Combine(c, "foto.jpg")}
        Using b As New Bitmap(40, 20)
            b.Save(immagini(0), Imaging.ImageFormat.Png)
            b.Save(immagini(1), Imaging.ImageFormat.Jpeg)
        End Using
        Dim raster As CubeDoc.CubeEntRaster = Nothing, primo As Integer
        Dim prossimo As Integer = 0
        ConRito(Sub(f)
                    raster = Documento().GetEntRaster()
                    primo = raster.GetCount() + 1
                    ' "raster" è dell'edizione manager (a rito già costruito: la cartella dei dati segue l'edizione)
                    DaManager(Sub()
                                  For Each i As String In immagini
                                      f.InviaComando(Messaggio(868), True)
                                      ' punto d'inserimento (apre il file), scala X e Y
                                      f.InviaComando("0,0", False)
                                      f.InviaComando("2", False)
                                      f.InviaComando("3", False)
                                  Next
                              End Sub)
                End Sub, Function(d As Form) As Boolean?
                             If d.GetType.Name <> "DialogForm" Then Return False
                             ScegliFile(d, immagini(prossimo))
                             prossimo += 1
                             Return True
                         End Function)

        Assert.Equal(primo + 1, raster.GetCount())
        For i As Integer = 0 To 1
            Dim r As CubeDoc.Types.RasterImage = raster.EntRasterByIndex(primo + i)
            Assert.Equal(immagini(i), r.FileRaster)
            Assert.Equal(40, r.Bmp.Width)
            Assert.Equal({2.0F, 3.0F}, {CSng(r.FattScalaX), CSng(r.FattScalaY)})
        Next
    End Sub

End Class
