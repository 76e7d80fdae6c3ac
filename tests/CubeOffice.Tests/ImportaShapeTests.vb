Imports System.IO
Imports System.Linq
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports Xunit

' L'import degli shapefile dal ribbon (issue 38): InOutData.ImportaFileShape avvia gis_exe.exe dal PATH (il
' sostituto stubs/gis_exe, che "001_CubeOffice/start.sh --dati" vi collega) e ne legge inpshp.tmp. Il dialogo
' dei file è dell'altro programma: mentre il programma lo aspetta, xdotool vi scrive due shapefile e conferma.
Public Class ImportaShapeTests

    Private Shared Sub Scrivi(ByVal nomeFile As String, ByVal ParamArray g As Geometry())
        NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures(g.Select(Function(x) New Feature(x, New AttributesTable From {{"id", 1}})), nomeFile)
    End Sub

    <Fact>
    Public Sub ImportaShape_PoligonoConForoEPuntiConQuota_UnLayerPerFile()
        Dim cartella As String = Path.Combine(Path.GetTempPath(), "Shape_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(cartella)
        Dim g As New GeometryFactory()
        Dim anello = Function(c As Double()) g.CreateLinearRing(Enumerable.Range(0, c.Length \ 2).Select(Function(i) New Coordinate(c(2 * i), c(2 * i + 1))).ToArray())
        Dim esterno As Double() = {0, 0, 0, 10, 10, 10, 10, 0, 0, 0}
        Dim foro As Double() = {2, 2, 4, 2, 4, 4, 2, 4, 2, 2}
        Scrivi(Path.Combine(cartella, "lotto.shp"), g.CreatePolygon(anello(esterno), {anello(foro)}))
        Scrivi(Path.Combine(cartella, "picchetti.shp"), g.CreatePoint(New CoordinateZ(1.5, 2.5, 100.25)), g.CreatePoint(New CoordinateZ(3, 4, 99.5)))
        ConRito(Sub(f)
                    Dim disegni As CubeDoc.CubeEntDisPianta = Documento().GetEntDisPianta()
                    Dim punti As CubeDoc.CubePuntiTopo = Documento().GetPuntiTopo()
                    Dim layer As CubeDoc.CubeLayers = Documento().GetLayers()
                    Dim prima As Integer() = {disegni.GetCount(), punti.GetCount()}
                    Using xdotool As Process = Process.Start("timeout", "60 xdotool search --sync --onlyvisible --name '^Importa? shapefile$' windowfocus --sync type --args 1 '""" &
                                                             Path.Combine(cartella, "lotto.shp") & """ """ & Path.Combine(cartella, "picchetti.shp") & """' key Return")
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
                End Sub, Function(d) False)
        Directory.Delete(cartella, True)
    End Sub

End Class
