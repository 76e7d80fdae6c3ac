' Stand-in for the maker's GIS tool gis_exe.exe, written from its callers (InOutData.ImportaFileShape and
' InOutData.ImportaFileRasterGIS), which run it with fields split on "~":
'   " 2~<temp>\inpshp.tmp"~<product>~<language>   the shapefiles chosen in its dialog, written to inpshp.tmp
'   " 1~<temp>\impgis.bmp~<temp>\propras.tmp"     a raster with its world file: the picture as BMP, and the
'                                                 origin x, origin y and scale, one a line
' Cancel in its dialog writes nothing. Shapefiles are read through NetTopologySuite.IO.Esri.Shapefile.
Imports System.Globalization
Imports System.IO
Imports NetTopologySuite.Geometries

Module GisExe
    <STAThread>
    Sub Main(ByVal args() As String)
        Dim campi() As String = String.Join(" ", args).Replace("""", "").Replace("\"c, Path.DirectorySeparatorChar).Split("~"c)
        Select Case campi(0).Trim
            Case "2" : Shape(campi(1), campi.Length > 3 AndAlso campi(3) = "1")
            Case "1" : Raster(campi(1), campi(2))
        End Select
    End Sub

    ' The program reads inpshp.tmp whenever it exists, so one left by an earlier import goes first.
    ' Layout (InOutData.ImportaFileShape): Int32 layer count and the layer names, Int32 record count, Int32 ABG
    ' (unused), then the arrays Tipi (Int16), ID_Obj, IdLayer (Int32), X, Y, Z (Double), each an Int32 upper
    ' bound and its values from index 0. Records from
    ' index 1: 1 open polyline, 2 closed polyline (a polygon ring), with ID_Obj vertices, 5 a point; the
    ' coordinates follow the records in order, from index 1.
    Private Sub Shape(ByVal fileOut As String, ByVal inglese As Boolean)
        File.Delete(fileOut)
        Using d As New OpenFileDialog With {.Multiselect = True, .Filter = "Shapefile (*.shp)|*.shp", .Title = If(inglese, "Import shapefile", "Importa shapefile")}
            If d.ShowDialog() <> DialogResult.OK Then Return
            Dim layer As New List(Of String)
            Dim tipi As New List(Of Short) From {0}
            Dim idObj As New List(Of Integer) From {0}
            Dim idLayer As New List(Of Integer) From {0}
            Dim coord As New List(Of Coordinate) From {New Coordinate()}
            For Each nome As String In d.FileNames
                ' one layer for each file, named after it
                layer.Add(Path.GetFileNameWithoutExtension(nome))
                For Each g As Geometry In NetTopologySuite.IO.Esri.Shapefile.ReadAllGeometries(nome)
                    For k As Integer = 0 To g.NumGeometries - 1
                        Dim parte As Geometry = g.GetGeometryN(k)
                        Dim pezzi As IEnumerable(Of Geometry) = {parte}
                        If TypeOf parte Is Polygon Then pezzi = {CType(parte, Polygon).Shell}.Concat(CType(parte, Polygon).Holes)
                        For Each pezzo As Geometry In pezzi.Where(Function(p) Not p.IsEmpty)
                            tipi.Add(If(TypeOf parte Is Point, 5S, If(TypeOf parte Is Polygon, 2S, 1S)))
                            idObj.Add(pezzo.NumPoints)
                            idLayer.Add(layer.Count)
                            coord.AddRange(pezzo.Coordinates)
                        Next
                    Next
                Next
            Next
            Using w As New BinaryWriter(File.Create(fileOut))
                w.Write(layer.Count)
                layer.ForEach(Sub(l) w.Write(l))
                w.Write(tipi.Count - 1)
                w.Write(0)
                w.Write(tipi.Count - 1) : tipi.ForEach(Sub(v) w.Write(v))
                w.Write(idObj.Count - 1) : idObj.ForEach(Sub(v) w.Write(v))
                w.Write(idLayer.Count - 1) : idLayer.ForEach(Sub(v) w.Write(v))
                w.Write(coord.Count - 1) : coord.ForEach(Sub(c) w.Write(c.X))
                w.Write(coord.Count - 1) : coord.ForEach(Sub(c) w.Write(c.Y))
                ' Z is NaN where the file has none
                w.Write(coord.Count - 1) : coord.ForEach(Sub(c) w.Write(If(Double.IsNaN(c.Z), 0.0, c.Z)))
            End Using
        End Using
    End Sub

    ' The program reads propras.tmp whenever it exists, so one left by an earlier import goes first.
    Private Sub Raster(ByVal fileBmp As String, ByVal fileProp As String)
        File.Delete(fileProp)
        Using d As New OpenFileDialog With {.Filter = "Raster (*.tif;*.jpg;*.png;*.bmp;*.gif)|*.tif;*.tiff;*.jpg;*.jpeg;*.png;*.bmp;*.gif", .Title = "Raster GIS"}
            If d.ShowDialog() <> DialogResult.OK Then Return
            ' the world file: the extension's first and last letters and "w" (.tfw, .jgw, .pgw, .bpw, .gfw), or .wld
            ' (its name matched ignoring case, as on Windows)
            Dim est As String = Path.GetExtension(d.FileName)
            Dim trova = Function(n As String) If(Directory.GetFiles(Path.GetDirectoryName(n)).FirstOrDefault(Function(f) f.Equals(n, StringComparison.OrdinalIgnoreCase)), n)
            Dim mondo As String = trova(Path.ChangeExtension(d.FileName, est.Substring(1, 1) & est.Substring(est.Length - 1) & "w"))
            If Not File.Exists(mondo) Then mondo = trova(Path.ChangeExtension(d.FileName, "wld"))
            If Not File.Exists(mondo) Then
                MessageBox.Show("No world file (.tfw, .jgw, .pgw, .bpw, .gfw, .wld) for " & d.FileName, "gis_exe", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            ' six lines: pixel size in x, two rotations, pixel size in y (negative when rows go down), x and y of the top left pixel
            Dim w() As Double = File.ReadAllLines(mondo).Where(Function(l) l.Trim <> "").Select(Function(l) Double.Parse(l, CultureInfo.InvariantCulture)).ToArray
            Using b As New Bitmap(d.FileName)
                b.Save(fileBmp, Imaging.ImageFormat.Bmp)
                ' placed as the program places a raster with its world file (rito.ArchiRaster.vb): the first size for both
                ' axes, the origin at the lower left corner
                Dim y As Double = If(w(3) < 0, w(5) - b.Height * w(0), w(5))
                File.WriteAllLines(fileProp, {w(4), y, w(0)}.Select(Function(v) v.ToString(CultureInfo.InvariantCulture)))
            End Using
        End Using
    End Sub
End Module
