Imports System.IO
Imports System.Linq
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports Xunit

' Gli import che passano per lo strumento GIS: InOutData.ImportaFileShape e ImportaFileRasterGIS
' avviano gis_exe.exe dal PATH (il sostituto stubs/gis_exe, che "001_CubeOffice/start.sh --dati" vi collega) e ne
' leggono i file. Il dialogo dei file è dell'altro programma: mentre il programma lo aspetta, xdotool vi scrive
' i file e conferma.
Public Class GisExeTests

    ' scrive testo nel dialogo di gis_exe dal titolo dato, e conferma
    Private Shared Function Rispondi(ByVal titolo As String, ByVal testo As String) As Process
        Return Process.Start("timeout", "60 xdotool search --sync --onlyvisible --name '" & titolo & "' windowfocus --sync type --args 1 '" & testo & "' key Return")
    End Function

    Private Shared Sub Scrivi(ByVal nomeFile As String, ByVal ParamArray g As Geometry())
        NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures(g.Select(Function(x) New Feature(x, New AttributesTable From {{"id", 1}})), nomeFile)
    End Sub

    <Fact>
    Public Sub ImportaShape_PoligonoConForoEPuntiConQuota_UnLayerPerFile()
        Dim c As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "GisExe_" & Guid.NewGuid.ToString("N"))).FullName
        Dim g As New GeometryFactory()
        Dim anello = Function(v As Double()) g.CreateLinearRing(Enumerable.Range(0, v.Length \ 2).Select(Function(i) New Coordinate(v(2 * i), v(2 * i + 1))).ToArray())
        Dim esterno As Double() = {0, 0, 0, 10, 10, 10, 10, 0, 0, 0}
        Dim foro As Double() = {2, 2, 4, 2, 4, 4, 2, 4, 2, 2}
        Scrivi(Path.Combine(c, "lotto.shp"), g.CreatePolygon(anello(esterno), {anello(foro)}))
        Scrivi(Path.Combine(c, "picchetti.shp"), g.CreatePoint(New CoordinateZ(1.5, 2.5, 100.25)), g.CreatePoint(New CoordinateZ(3, 4, 99.5)))
        ConRito(Sub(f)
                    Dim disegni As CubeDoc.CubeEntDisPianta = Documento().GetEntDisPianta()
                    Dim punti As CubeDoc.CubePuntiTopo = Documento().GetPuntiTopo()
                    Dim layer As CubeDoc.CubeLayers = Documento().GetLayers()
                    Dim prima As Integer() = {disegni.GetCount(), punti.GetCount()}
                    Using xdotool As Process = Rispondi("^Importa? shapefile$", """" & Path.Combine(c, "lotto.shp") & """ """ & Path.Combine(c, "picchetti.shp") & """")
                        Clic(f, "RibbonButtonImpShape")
                        xdotool.WaitForExit()
                    End Using
                    ' il contorno e il foro come polilinee chiuse, i punti con la quota, ciascuno sul layer del suo file
                    Dim anelli = Enumerable.Range(prima(0) + 1, disegni.GetCount() - prima(0)).Select(Function(i) disegni.EntDisPiantaByIndex(i)).ToList()
                    Assert.Equal({esterno, foro}, anelli.Select(Function(a) Enumerable.Range(1, a.Num).SelectMany(Function(j) {a.Vertex(j).x, a.Vertex(j).y}).ToArray()))
                    Assert.All(anelli, Sub(a) Assert.Equal(1, CInt(a.Flag)))
                    Assert.All(anelli, Sub(a) Assert.Equal("lotto", layer.LayerByIndex(a.Layer).Nome))
                    Dim nuovi = Enumerable.Range(prima(1) + 1, punti.GetCount() - prima(1)).Select(Function(i) punti.PointByIndex(i)).ToList()
                    Assert.Equal({New Double() {1.5, 2.5, 100.25}, New Double() {3, 4, 99.5}}, nuovi.Select(Function(p) New Double() {p.Pos.x, p.Pos.y, p.Pos.z}))
                    Assert.All(nuovi, Sub(p) Assert.Equal("picchetti", layer.LayerByIndex(p.Layer).Nome))
                    ' i nuovi layer subito nell'elenco della barra dei layer
                    Assert.Contains("lotto", CType(GetType(CubeOffice.rito).GetField("ListLayer", Privato).GetValue(f), ComboBox).Items.Cast(Of String)())
                End Sub, Function(d) False)
        Directory.Delete(c, True)
    End Sub

    ' l'annulla dell'import (codice 106) toglie polilinee, punti e layer che l'import ha aggiunto
    <Fact>
    Public Sub ImportaShape_Annulla_TogliePolilineePuntiELayer()
        Dim c As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "GisExe_" & Guid.NewGuid.ToString("N"))).FullName
        Dim g As New GeometryFactory()
        Scrivi(Path.Combine(c, "strada.shp"), g.CreateLineString({New Coordinate(7, 1), New Coordinate(8, 3), New Coordinate(9, 2)}))
        Scrivi(Path.Combine(c, "termini.shp"), g.CreatePoint(New CoordinateZ(6.5, 1.5, 12)))
        ConRito(Sub(f)
                    Dim d As CubeDoc.CubeDocument = Documento()
                    Dim conta = Function() {d.GetEntDisPianta().GetCount(), d.GetPuntiTopo().GetCount(), d.GetLayers().GetCount()}
                    Dim prima As Integer() = conta()
                    Using xdotool As Process = Rispondi("^Importa? shapefile$", """" & Path.Combine(c, "strada.shp") & """ """ & Path.Combine(c, "termini.shp") & """")
                        Clic(f, "RibbonButtonImpShape")
                        xdotool.WaitForExit()
                    End Using
                    Assert.Equal({prima(0) + 1, prima(1) + 1, prima(2) + 2}, conta())
                    Clic(f, "RibbonButtonUndo")
                    Assert.Equal(prima, conta())
                End Sub, Function(d) False)
        Directory.Delete(c, True)
    End Sub

    ' Sotto Mono l'argomento senza virgolette perdeva le "\" dei percorsi, e System.Drawing non apriva impgis.bmp:
    ' un PNG col suo .pgw (pixel di 0,5, angolo in alto a sinistra in 5000, 3000) va al posto del file world, in
    ' basso a sinistra in 5000, 2995; il programma chiede poi dove salvare l'immagine (edizione manager).
    <Fact>
    Public Sub ImportaRasterGIS_AlPostoEAllaScalaDelFileWorld()
        Dim c As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "GisExe_" & Guid.NewGuid.ToString("N"))).FullName
        Dim png As String = Path.Combine(c, "mappa.png")
        Using b As New Bitmap(20, 10)
            b.Save(png, Imaging.ImageFormat.Png)
        End Using
        File.WriteAllLines(Path.ChangeExtension(png, "pgw"), {"0.5", "0", "0", "-0.5", "5000", "3000"})
        ConRito(Sub(f)
                    Dim raster As CubeDoc.CubeEntRaster = Documento().GetEntRaster()
                    Dim prima As Integer = raster.GetCount()
                    DaManager(Sub()
                                  Using xdotool As Process = Rispondi("^Raster GIS$", png)
                                      Clic(f, "RibbonButtonImpGIS")
                                      xdotool.WaitForExit()
                                  End Using
                              End Sub)
                    Assert.Equal(prima + 1, raster.GetCount())
                    Dim r As CubeDoc.Types.RasterImage = raster.EntRasterByIndex(raster.GetCount())
                    Assert.Equal({5000, 2995, 0.5, 0.5, 20}, {r.Origine.x, r.Origine.y, r.FattScalaX, r.FattScalaY, r.Bmp.Width})
                End Sub, Function(d) ScegliFile(d, Path.Combine(c, "salvata.bmp")))
        Directory.Delete(c, True)
    End Sub

End Class
