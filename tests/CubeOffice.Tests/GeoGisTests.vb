Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit

' "Importa GeoGIS" dal ribbon: rito.ImportaFileGeogis apre FrmImpGeoGis; l'utente sceglie il file e
' preme Avanti, conferma le caratteristiche dei punti GPS, e i punti del nuovo libretto GPS vanno nel
' lavoro come punti topografici (importaGpsComePuntiTopo sul libretto AttualeTotLib).
Public Class GeoGisTests

    ' Due punti GPS (elemento 2, modo 4) nel tracciato che legge FrmImpGeoGis.LeggeSimbolo; nel file
    ' la covarianza è nell'ordine xx,yy,zz,xy,xz,yz (qui xx=p1, yy=p2, ... yz=p6, in decimillesimi).
    Private Shared Sub ScriveGps(ByVal nomeFile As String)
        Using w As New BinaryWriter(File.Create(nomeFile))
            Dim testo = Sub(s As String)
                            w.Write(CShort(s.Length + 1))
                            w.Write((s & vbNullChar).ToCharArray())
                        End Sub
            w.Write(2) : w.Write(15100)
            For Each v As Double In {1000, 2000, 100, 1010, 2010, 101} : w.Write(v) : Next
            ' simboli, layer, disegni
            w.Write(0S) : w.Write(1S) : testo("GPS") : w.Write(0S)
            For p As Integer = 1 To 2
                w.Write(2S)
                For Each v As Double In {990 + 10 * p, 1990 + 10 * p, 99 + p} : w.Write(v) : Next
                w.Write(4S) : w.Write(0S)
                ' latitudine, longitudine, altezza, h antenna, centro di fase (non usato), pdop, hdop, vdop, tdop
                For Each v As Double In {45, 11, 150, 2, 0} : w.Write(v) : Next
                w.Write(CByte(0))
                For Each v As Double In {1.5, 0.8, 1.2, 0.9} : w.Write(v) : Next
                ' fix, satelliti, epoche, tempi, base, RTCM e coordinate della base, settimane e secondi
                w.Write(4S) : w.Write(12) : w.Write(5)
                testo("2024-05-01 10:00:00") : testo("2024-05-01 10:00:05") : testo("BASE1") : testo("RTCM3")
                For Each v As Double In {4000000, 900000, 4900000} : w.Write(v) : Next
                w.Write(2300S) : w.Write(36000.0) : w.Write(2300S) : w.Write(36005.0)
                For c As Integer = 1 To 6 : w.Write((p * 10 + c) / 10000) : Next
                For Each v As Double In {0.01, 0.02, 0.03} : w.Write(v) : Next
                ' simbolo, dimensione, colore, layer, immagine, nome, info, nessuna scheda
                w.Write(1S) : w.Write(1000) : w.Write(3S) : w.Write(1S) : w.Write(0S) : testo("G" & p) : testo("") : w.Write(0S)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ImportaGeoGis_PuntiGpsNelLibrettoENelLavoro()
        Dim nomeFile As String = Path.Combine(Path.GetTempPath(), "geogis_" & Guid.NewGuid.ToString("N") & ".gps")
        ScriveGps(nomeFile)
        ' l'istanza predefinita di rito, nuova come all'avvio (vedi LibrettoDalProgrammaTests)
        Using f As CubeOffice.rito = NuovoRitoPredefinito()
            Dim punti As CubeDoc.CubePuntiTopo = Documento().GetPuntiTopo()
            Dim puntiPrima As Integer = punti.GetCount()
            Dim aperto As Boolean
            Dim inizio As Date = Date.Now
            ' FrmImpGeoGis: file e Avanti (fuori dal Tick); le altre finestre modali si confermano, e
            ' dopo 20 s si chiude qualunque finestra rimasta aperta
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If Not d.Modal Then Continue For
                                       If TypeOf d Is CubeOffice.FrmImpGeoGis AndAlso Not aperto Then
                                           aperto = True
                                           d.BeginInvoke(Sub()
                                                             d.Controls.Find("txt_file", True).Cast(Of TextBox).First.Text = nomeFile
                                                             d.Controls.Find("btnAvanti", True).Cast(Of Button).First.PerformClick()
                                                         End Sub)
                                       ElseIf Not TypeOf d Is CubeOffice.FrmImpGeoGis OrElse (Date.Now - inizio).TotalSeconds > 20 Then
                                           If d.AcceptButton IsNot Nothing Then d.AcceptButton.PerformClick() Else d.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            Clic(f, "RibbonButtonImportaGeoGis")
            t.Dispose()
            File.Delete(nomeFile)
            Assert.True(aperto)

            ' un nuovo libretto col nome del file, e i suoi due punti nel lavoro con le loro coordinate
            Dim libretti As Array = CType(Globali.GetField("LibrettiMisure", Privato).GetValue(Nothing), Array)
            Dim libretto As Object = libretti.GetValue(libretti.GetUpperBound(0))
            Assert.Equal(Path.GetFileName(nomeFile), CStr(libretto.GetType.GetField("Titolo").GetValue(libretto)))
            Dim nuovi = Enumerable.Range(puntiPrima + 1, punti.GetCount() - puntiPrima).Select(Function(i) punti.PointByIndex(i)).ToList()
            Assert.Equal({"G1", "G2"}, nuovi.Select(Function(p) p.Nome).ToArray())
            Assert.Equal({1000.0, 2000.0, 100.0}, {nuovi(0).Pos.x, nuovi(0).Pos.y, nuovi(0).Pos.z})
            Assert.Equal({1010.0, 2010.0, 101.0}, {nuovi(1).Pos.x, nuovi(1).Pos.y, nuovi(1).Pos.z})
            Assert.All(nuovi, Sub(p) Assert.Equal(libretti.GetUpperBound(0), p.idLibretto))
            ' la covarianza nell'ordine del programma: xx,xy,xz,yy,yz,zz
            Dim stazione As Object = CType(libretto.GetType.GetField("PuntiGPS").GetValue(libretto), Array).GetValue(1)
            Dim matrici As Array = CType(stazione.GetType.GetField("gpsMat").GetValue(stazione), Array)
            Assert.Equal("0.001100,0.001400,0.001500,0.001200,0.001600,0.001300", CStr(matrici.GetValue(1)))
        End Using
        TogliRito()
    End Sub

    ' Lo stesso file importato due volte: i suoi nomi sono già nel lavoro e vanno nella tabella dei punti
    ' comuni, come per i file RW5; dopo la media ogni punto resta una volta.
    <Fact>
    Public Sub SecondaImportazione_NomiGiaNelLavoro_TabellaDeiPuntiComuni()
        Dim nomeFile As String = Path.Combine(Path.GetTempPath(), "geogis_" & Guid.NewGuid.ToString("N") & ".gps")
        ScriveGps(nomeFile)
        Dim tabella As Integer, nomi As String() = Nothing
        ConRito(Sub(f)
                    Clic(f, "RibbonButtonImportaGeoGis")
                    Clic(f, "RibbonButtonImportaGeoGis")
                    nomi = Documento().GetPuntiTopo().ListOfPoints.Where(Function(p) p.Nome <> "").Select(Function(p) p.Nome).ToArray()
                End Sub, Function(d)
                             If TypeOf d Is CubeOffice.FrmImpGeoGis Then
                                 d.Controls.Find("txt_file", True).Cast(Of TextBox).First.Text = nomeFile
                                 Pulsante(d, "btnAvanti").PerformClick()
                             ElseIf TypeOf d Is CubeOffice.frm_TabellaPuntiComuni Then
                                 tabella += 1
                                 CType(d.GetType.GetProperty("MediaTuttoMenuItem", Privato).GetValue(d, Nothing), ToolStripMenuItem).PerformClick()
                                 Pulsante(d, "btnAvanti").PerformClick()
                             ElseIf d.AcceptButton IsNot Nothing Then
                                 d.AcceptButton.PerformClick()
                             Else
                                 Return False
                             End If
                             Return True
                         End Function)
        File.Delete(nomeFile)
        Assert.Equal(1, tabella)
        Assert.Equal({"G1", "G2"}, nomi)
    End Sub

    ' var_globalGPS.TrasformaCoordinate, che gli import chiamano dopo la scelta del sistema: la riserva
    ' geografica di una polilinea a cui poi si è aggiunto un vertice ferma la trasformazione a metà, e
    ' il risultato è False (l'import si annulla), non True
    <Fact>
    Public Sub TrasformaCoordinate_FermataAMeta_False()
        Dim gps As Type = Globali.Assembly.GetType("CubeOffice.var_globalGPS")
        Dim campo As FieldInfo = gps.GetField("RiseravaGeografiche", Privato)
        Dim esito As Object = Nothing
        ConRito(Sub(f)
                    ' il sistema come lo lascia il dialogo, senza geoide
                    Dim sistema As CubeDoc.CubeRefSys.RefSysParams = Documento().GetRefSys().GetRefSysParams(True)
                    sistema.gps_predef.NomeGeoide = "Null"
                    Documento().GetRefSys().SetRefSysParams(sistema)
                    Dim linea As CubeDoc.Types.Disegno = Documento().GetEntDisPianta().AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
                    linea.Num = 3 : ReDim linea.Vertex(3)
                    Dim riserva As Array = Array.CreateInstance(campo.FieldType.GetElementType(), 2)
                    ' (come ValueType: in un Object VB copierebbe la struttura a ogni SetValue)
                    Dim r As ValueType = CType(riserva.GetValue(1), ValueType)
                    r.GetType.GetField("Tipo").SetValue(r, 1S)
                    r.GetType.GetField("NumeroStruttura").SetValue(r, Documento().GetEntDisPianta().GetCount())
                    r.GetType.GetField("CoordG").SetValue(r, New CubeDoc.Types.co3g(2) {})
                    riserva.SetValue(r, 1)
                    campo.SetValue(Nothing, riserva)
                    esito = gps.GetMethod("TrasformaCoordinate").Invoke(Nothing, {0})
                End Sub)
        Assert.False(CBool(esito))
    End Sub

    ' "Esporta GeoGIS" (ExportGPS "geogisout") dopo l'importazione: il primo punto porta nel file la
    ' sua altezza dell'antenna (2 m).
    <Fact>
    Public Sub EsportazioneGeoGis_AltezzaAntennaNelFile()
        Dim nomeFile As String = Path.Combine(Path.GetTempPath(), "geogis_" & Guid.NewGuid.ToString("N") & ".gps")
        Dim uscita As String = Path.Combine(Path.GetTempPath(), "geogis_" & Guid.NewGuid.ToString("N") & ".gps")
        ScriveGps(nomeFile)
        ConRito(Sub(f)
                    Clic(f, "RibbonButtonImportaGeoGis")
                    f.EsportaFileGPS("geogisout")
                End Sub, Function(d)
                             If TypeOf d Is CubeOffice.FrmImpGeoGis OrElse TypeOf d Is CubeOffice.frmExportGPS Then
                                 d.Controls.Find("txt_file", True).Cast(Of TextBox).First.Text = If(TypeOf d Is CubeOffice.FrmImpGeoGis, nomeFile, uscita)
                                 Pulsante(d, "btnAvanti").PerformClick()
                             ElseIf d.AcceptButton IsNot Nothing Then
                                 d.AcceptButton.PerformClick()
                             Else
                                 Return False
                             End If
                             Return True
                         End Function)
        File.Delete(nomeFile)
        ' intestazione, simboli e layer contati da un Int16, nessun disegno; poi il punto: tipo, x, y,
        ' z, modo 4, blocco 10, latitudine, longitudine, altezza e l'altezza dell'antenna
        Using r As New BinaryReader(File.OpenRead(uscita))
            r.ReadBytes(56)
            For n As Integer = 1 To 2
                For k As Integer = 1 To r.ReadInt16() : r.ReadBytes(r.ReadInt16()) : Next
            Next
            r.ReadBytes(56)
            Assert.Equal(2.0, r.ReadDouble())
        End Using
        File.Delete(uscita)
    End Sub

    ' Importa GeoGIS col sistema scelto (Italia, UTM 32N su ED50) e poi il comando di esportazione
    ' (2028 Google Earth, 2029 SHAPE); le finestre del nome file e le altre si trattano in esporta.
    Private Shared Sub ImportaInED50EdEsporta(ByVal comando As Integer, ByVal prima As Action, ByVal esporta As Func(Of Form, Boolean?))
        Dim nomeFile As String = Path.Combine(Path.GetTempPath(), "geogis_" & Guid.NewGuid.ToString("N") & ".gps")
        ScriveGps(nomeFile)
        ConRito(Sub(f)
                    Clic(f, "RibbonButtonImportaGeoGis")
                    prima()
                    f.InviaComando(Messaggio(comando), True)
                End Sub, Function(d)
                             If TypeOf d Is CubeOffice.FrmImpGeoGis Then
                                 d.Controls.Find("txt_file", True).Cast(Of TextBox).First.Text = nomeFile
                                 d.Controls.Find("RadioButtonDatumProiezione", True).Cast(Of RadioButton).First.Checked = True
                                 Pulsante(d, "btnAvanti").PerformClick()
                             ElseIf TypeOf d Is RefSystemDatum.Frm_refDatum Then
                                 If Not d.Visible Then Return Nothing
                                 Dim paese As ComboBox = d.Controls.Find("ComboBoxPaese", True).Cast(Of ComboBox).First
                                 paese.SelectedIndex = paese.FindStringExact("Italy")
                                 Dim sistema As ComboBox = d.Controls.Find("ComboBoxSistema", True).Cast(Of ComboBox).First
                                 sistema.SelectedIndex = sistema.FindStringExact("UTM zone 32N / ED50")
                                 Pulsante(d, "BtnOk").PerformClick()
                             Else
                                 Dim r As Boolean? = esporta(d)
                                 If r.HasValue AndAlso r.Value Then Return True
                                 If d.AcceptButton IsNot Nothing Then d.AcceptButton.PerformClick() Else Return False
                             End If
                             Return True
                         End Function)
        File.Delete(nomeFile)
    End Sub

    ' Google Earth con i punti GPS in ED50: un punto topografico fuori dai libretti e il vertice di un
    ' triangolo nello stesso posto finiscono nel KML con la stessa posizione e la stessa altezza (la
    ' separazione media dei punti GPS si aggiunge una volta sola)
    <Fact>
    Public Sub EsportazioneKML_PuntoFuoriLibrettoComeIlDisegno()
        Dim kmz As String = Path.Combine(Path.GetTempPath(), "kml_" & Guid.NewGuid.ToString("N") & ".kmz")
        Dim corrente As String = Environment.CurrentDirectory
        ImportaInED50EdEsporta(2028, Sub()
                                         Dim p As CubeDoc.CubePuntoTopo = Documento().GetPuntiTopo().AddNewPoint()
                                         p.Nome = "P9" : p.Layer = 1
                                         p.Pos = New CubeDoc.Types.co3d(657000, 4985000, 100)
                                         Dim t As CubeDoc.Types.Disegno = Documento().GetEntDisPianta().AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Face3D)
                                         t.Num = 3 : t.Layer = 1
                                         ReDim t.Vertex(3)
                                         t.Vertex(1) = p.Pos : t.Vertex(2).x = 657100 : t.Vertex(2).y = 4985000 : t.Vertex(3).x = 657000 : t.Vertex(3).y = 4985100
                                     End Sub, Function(d)
                                                  If TypeOf d Is CubeOffice.frmExpGoogle Then
                                                      d.Controls.Find("txt_file", True).Cast(Of TextBox).First.Text = kmz
                                                      d.Controls.Find("CheckBoxCAD", True).Cast(Of CheckBox).First.Checked = True
                                                      Pulsante(d, "btnAvanti").PerformClick()
                                                      Return True
                                                  End If
                                                  ' non apre il browser
                                                  If d.Text = Messaggio(15113) Then d.Controls.OfType(Of Button).Last().PerformClick() : Return True
                                                  Return Nothing
                                              End Function)
        Environment.CurrentDirectory = corrente
        Dim righe As String()
        Using z As New ICSharpCode.SharpZipLib.Zip.ZipFile(kmz), r As New StreamReader(z.GetInputStream(z.GetEntry(Path.GetFileName(Path.ChangeExtension(kmz, "kml")))))
            righe = r.ReadToEnd.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
        File.Delete(kmz)
        Dim coordinate = Function(testo As String) testo.Replace("<coordinates>", "").Replace("</coordinates>", "").Trim.Split(","c).Select(Function(v) Double.Parse(v, Globalization.CultureInfo.InvariantCulture)).ToArray()
        Dim punto As Double() = coordinate(righe.SkipWhile(Function(r) r.Trim <> "<name>P9</name>").First(Function(r) r.Contains("<coordinates>")))
        Dim vertice As Double() = coordinate(righe.SkipWhile(Function(r) Not r.Contains("<name>Triangolo")).SkipWhile(Function(r) r.Trim <> "<coordinates>").ElementAt(1))
        Assert.Equal(vertice(2), punto(2), 2)
        Assert.Equal(vertice(0), punto(0), 9)
        Assert.Equal(vertice(1), punto(1), 9)
    End Sub

    ' SHAPE dei punti GPS in latitudine e longitudine: la X del punto è la longitudine (11), la Y la
    ' latitudine (45)
    <Fact>
    Public Sub EsportazioneShapeLatLon_XELaLongitudine()
        Dim c As String = Path.Combine(Path.GetTempPath(), "shape_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(c)
        ImportaInED50EdEsporta(2029, Sub()
                                     End Sub, Function(d)
                                                  If d.GetType.Name = "DialogForm" Then Return ScegliFile(d, Path.Combine(c, "rilievo.shp"))
                                                  If Not TypeOf d Is CubeOffice.frmExpShape Then Return Nothing
                                                  Pulsante(d, "ButtonFile").PerformClick()
                                                  d.Controls.Find("CheckBoxLatLon", True).Cast(Of CheckBox).First.Checked = True
                                                  Pulsante(d, "btnAvanti").PerformClick()
                                                  Return True
                                              End Function)
        Dim punti = NetTopologySuite.IO.Esri.Shapefile.ReadAllGeometries(Path.Combine(c, "rilievo_" & Messaggio(15964) & ".shp"))
        Assert.Equal({"11 45", "11 45"}, punti.Select(Function(p) p.Coordinate.X & " " & p.Coordinate.Y).ToArray())
        Directory.Delete(c, True)
    End Sub

End Class
