Imports System.IO
Imports CubeDoc
Imports CubeDoc.Types
Imports Xunit

Public Class CubeDocTests

    Public Sub New()
        ' the program registers its data folder and its messages at start-up
        AppShared.FolderSetter.setExternalGetDataFolder(Function() Path.GetTempPath())
        AppShared.MsgLoader.setExternalGetMsg(Function(id) "Layer " & id)
    End Sub

    Private Shared Function NewDoc() As CubeDocument
        Return New CubeDocument(New CubeDocument.CreateCubeDocumentOptions())
    End Function

    Private Shared Function P(x As Double, y As Double) As co2d
        Return New co2d(x, y)
    End Function

    <Fact>
    Public Sub DocumentWithLayersPointsAndEntities_LimitsCoverAllOfThem()
        Dim doc = NewDoc()
        Assert.True(doc.IsEmpty())
        Dim lay As Short = CShort(doc.GetLayers().AddNewLayerAndGetIndex("Rilievo"))
        doc.SetActiveLayerIndex(lay)

        Dim pt = doc.GetPuntiTopo().AddNewPoint("P1")
        pt.AddFixedCoords(False, 400, 100, 50)
        pt.Layer = lay

        Dim ln = doc.GetEntDisPianta().AddNewLineEntity_AutoUID()
        ln.SetVertexCount(2)
        ln.SetVertexCoords(1, 50, 250, 5)
        ln.SetVertexCoords(2, 300, 150, 30)

        Dim lim = doc.Get3DLimits()
        ' a lone point's box is widened by 0.1 on each side
        Assert.Equal(50.0, lim.min.x) : Assert.Equal(99.9, lim.min.y, 9) : Assert.Equal(5.0, lim.min.z)
        Assert.Equal(400.1, lim.max.x, 9) : Assert.Equal(250.0, lim.max.y) : Assert.Equal(50.0, lim.max.z)
        Assert.False(doc.IsEmpty())

        ' a hidden layer takes its points out of the limits
        doc.GetLayers().LayerByIndex(lay).Visibile = False
        Assert.True(Double.IsNaN(doc.GetPuntiTopoLimits().min.x))
    End Sub

    <Fact>
    Public Sub ReferenceSystem_WrittenToFileAndReadBack_IsEqual()
        Dim file = Path.GetTempFileName()
        Try
            Dim rs As New CubeRefSys(CubeRefSys.RefSysTypeEnum.rstLocal)
            Dim prm = rs.GetRefSysParams(True)
            prm.gps_local.NomePunto = "Base 1"
            prm.gps_local.EstPt = 1500123.456
            prm.gps_local.NordPt = 5012345.678
            prm.gps_local.QuotaPt = 123.25
            prm.gps_local.LatPt = 45.123456789
            prm.gps_local.LonPt = 9.987654321
            prm.gps_local.PianoTangOrto = True
            rs.SetRefSysParams(prm)
            rs.WriteOnFile(file)

            Dim back As New CubeRefSys()
            Assert.True(back.ReadFromFile(file))
            Assert.Equal(CubeRefSys.RefSysTypeEnum.rstLocal, back.GetRefSysType())
            Dim a = rs.GetRefSysParams(False).gps_local
            Dim b = back.GetRefSysParams(False).gps_local
            Assert.Equal(a.NomePunto, b.NomePunto)
            Assert.Equal(a.EstPt, b.EstPt, 6)
            Assert.Equal(a.NordPt, b.NordPt, 6)
            Assert.Equal(a.QuotaPt, b.QuotaPt, 6)
            Assert.Equal(a.LatPt, b.LatPt, 9)
            Assert.Equal(a.LonPt, b.LonPt, 9)
            Assert.Equal(a.Elissoide, b.Elissoide)
            Assert.Equal(a.AsseMinore, b.AsseMinore, 6)
            Assert.True(b.PianoTangOrto)
            Assert.False(b.PianoTangPolare)

            Assert.False(back.ReadFromFile(file & ".none"))

            ' predefined system: names and the ETRF grid direction come back
            Dim pre As New CubeRefSys()
            Dim pp = pre.GetRefSysParams(True)
            pp.gps_predef.Proiezione = "UTM zone 33N"
            pp.gps_predef.Origine_Destinazione = RefSystemDatum.Geodesia.GridTrasformation.FromETRF89toETRF89
            pre.SetRefSysParams(pp)
            pre.WriteOnFile(file)
            Assert.True(back.ReadFromFile(file))
            Assert.Equal(CubeRefSys.RefSysTypeEnum.rstPredefined, back.GetRefSysType())
            Dim bp = back.GetRefSysParams(False).gps_predef
            Assert.Equal("UTM zone 33N", bp.Proiezione)
            Assert.Equal("WGS 84", bp.Datum)
            Assert.Equal(RefSystemDatum.Geodesia.GridTrasformation.FromETRF89toETRF89, bp.Origine_Destinazione)
            pp.gps_predef.Origine_Destinazione = RefSystemDatum.Geodesia.GridTrasformation.FromETRF2000toETRF2000
            pre.SetRefSysParams(pp)
            pre.WriteOnFile(file)
            Assert.True(back.ReadFromFile(file))
            Assert.Equal(RefSystemDatum.Geodesia.GridTrasformation.FromETRF2000toETRF2000, back.GetRefSysParams(False).gps_predef.Origine_Destinazione)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub AffineRemapping_SolvedFromPointPairs_AppliesBothWays()
        ' dst = [1.5 -0.2; 0.3 0.9] * src + (1000, -50)
        Dim fn = Function(s As co2d) P(1.5 * s.x - 0.2 * s.y + 1000, 0.3 * s.x + 0.9 * s.y - 50)
        Dim solver As New CubeAffineRemappingSolver()
        For Each s In {P(0, 0), P(100, 10), P(30, 80), P(90, 120)}
            Dim d = fn(s)
            solver.Add(New CubeAffineRemappingSolver.PointCouple(s.x, s.y, d.x, d.y, 1), False)
        Next
        Assert.Equal(CubeAffineRemappingSolver.SolveResult.Success, solver.Solve())
        Dim map = solver.GetSolutionMapper()
        Dim src = P(55.5, -20.25)
        Dim dst = map.ApplyDirect(src)
        Assert.Equal(fn(src).x, dst.x, 6) : Assert.Equal(fn(src).y, dst.y, 6)
        Dim inv = map.ApplyInverse(dst)
        Assert.Equal(src.x, inv.x, 6) : Assert.Equal(src.y, inv.y, 6)

        ' two couples: rotation and scale, the second source point lands on its destination
        Dim two As New CubeAffineRemappingSolver()
        two.Add(New CubeAffineRemappingSolver.PointCouple(10, 10, 0, 0, 1), False)
        two.Add(New CubeAffineRemappingSolver.PointCouple(20, 10, 0, 20, 1), False)
        Assert.Equal(CubeAffineRemappingSolver.SolveResult.Success, two.Solve())
        Dim m2 = two.GetSolutionMapper()
        Dim q = m2.ApplyDirect(P(20, 10))
        Assert.Equal(0.0, q.x, 9) : Assert.Equal(20.0, q.y, 9)
        q = m2.ApplyInverse(P(0, 0))
        Assert.Equal(10.0, q.x, 9) : Assert.Equal(10.0, q.y, 9)

        ' aligned points give no solution
        Dim bad As New CubeAffineRemappingSolver()
        For i = 0 To 2
            bad.Add(New CubeAffineRemappingSolver.PointCouple(i, i, i, i, 1), False)
        Next
        Assert.Equal(CubeAffineRemappingSolver.SolveResult.NoSolution, bad.Solve())
        Assert.Null(bad.GetSolutionMapper())
    End Sub

    <Fact>
    Public Sub EcefAndGeographic_KnownValues()
        Dim e = ECEFvsGeog.GeogDeg2ECEF(0, 0, 0)
        Assert.Equal(6378137.0, e.x, 3) : Assert.Equal(0.0, e.y, 3) : Assert.Equal(0.0, e.z, 3)
        e = ECEFvsGeog.GeogDeg2ECEF(45, 9, 100)
        Assert.Equal(4462041.6787, e.x, 3) : Assert.Equal(706717.974, e.y, 3) : Assert.Equal(4487419.1195, e.z, 3)
        Dim g = ECEFvsGeog.ECEF2GeogDeg(e)
        Assert.Equal(45.0, g.Lat, 8) : Assert.Equal(9.0, g.Lon, 8) : Assert.Equal(100.0, g.Alt, 3)
        ' negative x: longitude in the other half
        g = ECEFvsGeog.ECEF2GeogDeg(ECEFvsGeog.GeogDeg2ECEF(-30, 150, 0))
        Assert.Equal(-30.0, g.Lat, 8) : Assert.Equal(150.0, g.Lon, 8)
    End Sub

    <Fact>
    Public Sub IgmGrid_LoadedFromFile_ShiftsPositionAndHeight()
        ' FOGLIO grid from 45N 9E: 6 x 6 nodes of 5' x 0.125°, geoid 14 x 10 nodes of 2'
        Dim file = Path.Combine(Path.GetTempPath(), "cubedoc_test_" & Guid.NewGuid().ToString("N") & ".gr1")
        Dim lines As New List(Of String) From {"""FOGLIO""", "6 6"}
        For i = 1 To 72 : lines.Add("0") : Next                 'ED50-Roma40
        lines.Add("6 6")
        For i = 1 To 36 : lines.Add("1.8") : Next               'ETRF89-Roma40 lat ('')
        For i = 0 To 35 : lines.Add(((i Mod 6) * 3.6).ToString(Globalization.CultureInfo.InvariantCulture)) : Next   'lon ('') grows eastward
        lines.Add("45") : lines.Add("9")
        lines.Add("14 10")
        For i = 1 To 140 : lines.Add("40,5") : Next             'geoid
        lines.Add("45") : lines.Add("9")
        IO.File.WriteAllLines(file, lines)
        Try
            Dim idx As Integer
            Dim grid = CubeRefSysItaly.CaricaGrigliatoItaliano(file, idx)
            Assert.NotNull(grid)
            Assert.Same(grid, CubeRefSysItaly.GetGrigliatoIGMByIndex(idx))

            Dim lat, lon, q As Double
            Assert.True(grid.TrasformaWGS84_Roma40(45.11, 9.3125, 100, 45.11, 9.3125, 100, idx, "WGS 84", False, lat, lon, q))
            Assert.Equal(45.11 - 1.8 / 3600, lat, 9)
            Assert.Equal(9.3125 - 9.0 / 3600, lon, 9)       'half way between 7.2'' and 10.8''
            Assert.Equal(59.5, q, 6)
            Assert.True(grid.TrasformaWGS84_Roma40(lat, lon, 0, 45.11, 9.3125, 59.5, idx, "WGS 84", False, lat, lon, q, Inverso:=True))
            Assert.Equal(100.0, q, 6)

            Assert.False(grid.TrasformaWGS84_Roma40(44.9, 9.3, 0, 44.9, 9.3, 0, idx, "WGS 84", False, lat, lon, q))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub TopoPointFromCadPoint_ReadsBackThroughProgramNames()
        Dim doc = NewDoc()
        Dim cad = doc.GetEntDisPianta().AddNewPointEntity_AutoUID()
        cad.SetVertexCount(1)
        cad.SetVertexCoords(1, 12.5, -3, 7)
        Dim pt As CubePuntoTopo = doc.TopoPtFromCADPt(cad, "100", 1, "spigolo", "EDF")

        Assert.Equal("100", pt.Nome)
        Assert.Equal(12.5, pt.Pos.x) : Assert.Equal(-3.0, pt.Pos.y) : Assert.Equal(7.0, pt.Pos.z)
        Assert.Equal("spigolo", pt.Descrizione) : Assert.Equal("EDF", pt.Code)
        Assert.Equal(1S, pt.Layer) : Assert.Equal(2.0F, pt.DimSimb) : Assert.Equal("[nome]", pt.Etichetta)
        Assert.False(pt.checkFieldbookLinks())
        pt.idLibretto = 2 : pt.idStaz = 1 : pt.idPoint = 4      'point read from a fieldbook
        Assert.True(pt.checkFieldbookLinks())
        Assert.Same(pt, doc.GetPuntiTopo().PointByName("100"))
    End Sub

    <Fact>
    Public Sub ContourVerticesAndDemGrid_GiveDocumentLimits()
        Dim doc = NewDoc()
        Dim c = doc.GetContorni().AddNewContorno_AutoUID()
        c.Tipo = 1
        ReDim c.vertex(3)
        c.vertex(0) = New co3d(-999, -999, -999)           'slot 0 is not a vertex
        c.vertex(1) = New co3d(0, 0, 1)
        c.vertex(2) = New co3d(10, 0, 2)
        c.vertex(3) = New co3d(10, 5, 3)
        c.NumV = 3
        Dim lim = doc.GetContorniLimits()
        Assert.Equal(0.0, lim.min.x) : Assert.Equal(10.0, lim.max.x) : Assert.Equal(5.0, lim.max.y)

        Dim d As DEM
        d.Nome = "dtm" : d.Layer = 1
        d.NColonne = 3 : d.NRighe = 2 : d.magliaX = 2 : d.magliaY = 4
        d.Origine = P(100, 200)
        ReDim d.quotaM(3, 2)
        d.quotaM(0, 0) = -500                                  'row/column 0 unused
        For col = 1 To 3
            For r = 1 To 2
                d.quotaM(col, r) = CSng(10 * col + r)
            Next
        Next
        doc.GetDEMs().AddDEM(d)
        Dim dl = doc.GetDEMsLimits()
        Assert.Equal(100.0, dl.min.x) : Assert.Equal(200.0, dl.min.y) : Assert.Equal(11.0, dl.min.z)
        Assert.Equal(106.0, dl.max.x) : Assert.Equal(208.0, dl.max.y) : Assert.Equal(32.0, dl.max.z)
        Assert.Equal(1, doc.GetDEMs().GetCount())
        Dim all = doc.Get3DLimits()
        Assert.Equal(0.0, all.min.x) : Assert.Equal(208.0, all.max.y)
    End Sub

    <Fact>
    Public Sub CadEntityFilledAsTheProgramDoes_DocumentReadsItsVertices()
        ' the program asks for a type by number, sizes Vertex with ReDim and writes the fields
        Dim doc = NewDoc()
        Dim ent As Disegno = doc.GetEntDisPianta().AddNewEntityOfType(8)
        Assert.IsType(Of PolylineEntity)(ent)
        ent.Num = 3
        ReDim Preserve ent.Vertex(3)
        ent.Vertex(1).x = 1 : ent.Vertex(1).y = 2 : ent.Vertex(1).z = 3
        ent.Vertex(2) = New co3d(-4, 8, 0)
        ent.Vertex(3).x = 6 : ent.Vertex(3).y = -1
        ent.Flag = 5
        Assert.Equal(5S, ent.Flags)
        Assert.Equal(3, ent.GetVertexCount())
        Assert.Equal(-4.0, ent.VertexCoords(2).x) : Assert.Equal(3.0, ent.GetVertexZ(1))
        Dim lim = doc.Get3DLimits()
        Assert.Equal(-4.0, lim.min.x) : Assert.Equal(-1.0, lim.min.y) : Assert.Equal(8.0, lim.max.y)

        ' the document's own sizing keeps the vertices below the new count, new ones are zero
        ent.SetVertexCount(4)
        Assert.Equal(4, ent.Vertex.GetUpperBound(0))
        Assert.Equal(6.0, ent.Vertex(3).x) : Assert.Equal(0.0, ent.Vertex(4).x)
        ent.Num = 2
        Assert.Equal(2, ent.Vertex.GetUpperBound(0)) : Assert.Equal(8.0, ent.Vertex(2).y)

        ' a copy made off the list has its own vertex array
        Dim copy = ent.CloneExNoAddToEntityList(ent.EntityType)
        copy.Vertex(1).x = 99
        Assert.Equal(1.0, ent.Vertex(1).x) : Assert.Equal(2, copy.Num) : Assert.Equal(5S, copy.Flag)

        Dim c As Contorno = doc.GetContorni().AddNewContorno()
        Assert.Same(c, doc.GetContorni().ContornoByIndex(doc.GetContorni().ContornoIndexByContornoRef(c)))
    End Sub

    <Fact>
    Public Sub TopoPointAddedUnnamed_PositionAssignedAsTheProgramDoes_BecomesFixed()
        Dim doc = NewDoc()
        Dim pt = doc.GetPuntiTopo().AddNewPoint()
        pt.Nome = "P7"
        pt.Pos = New co3d(1000.5, 2000.25, 12)
        pt.Pos = New co3d(pt.Pos.x, pt.Pos.y, 15)             'one coordinate changed, as the program writes .Pos.z
        Assert.True(pt.HasONLYFixedCoords())
        Assert.Equal(1000.5, pt.Pos.x) : Assert.Equal(2000.25, pt.Pos.y) : Assert.Equal(15.0, pt.Pos.z)
        Assert.Equal(1, pt.GetCoordSourcesCount())
        pt.sqmX = 0.02F : pt.sqmY = 0.03F
        Assert.Equal(0.02F, pt.sqmE) : Assert.Equal(0.03F, pt.sqmN)
        Assert.Same(pt, doc.GetPuntiTopo().PointByName("P7"))
    End Sub

    <Fact>
    Public Sub TopoPointWithLongName_GetsItsNameAndThenADuplicate()
        ' a booklet point with a long name, added as the importers do
        Dim pts = NewDoc().GetPuntiTopo()
        Dim nome = "Spigolo_fabbricato_nord_12"
        Dim pt = pts.AddNewPoint()
        pt.Nome = pts.FindUniqueDuplicateName(nome)
        Assert.Equal(nome, pt.Nome)
        Assert.NotEqual(nome, pts.FindUniqueDuplicateName(nome))
    End Sub

    <Fact>
    Public Sub PolygonAsVertexList_ClosingEdgeCounts()
        ' (-1, 5) lies outside the triangle, beside its closing edge from (0, 10) back to (0, 0)
        Dim tri As New List(Of co3d) From {New co3d(0, 0, 0), New co3d(10, 0, 0), New co3d(0, 10, 0)}
        Assert.Equal(1S, CubeGeomUtils.PtoInside(tri, -1, 5, 0.001))
        tri.Add(tri(0))
        Assert.Equal(1S, CubeGeomUtils.PtoInside(tri, -1, 5, 0.001))
        Assert.Equal(4S, CubeGeomUtils.PtoInside(tri, 2, 2, 0.001))
    End Sub

    <Fact>
    Public Sub PointMidwayOnAnEastwardEdge_IsOnTheEdge()
        ' (5, 0) lies halfway along the edge from (0, 0) to (10, 0), which runs toward +x;
        ' the array is read from index 1 and repeats its first vertex at the end
        Dim arr() As co2d = {P(0, 0), P(0, 0), P(10, 0), P(0, 10), P(0, 0)}
        Assert.Equal(3S, CubeGeomUtils.PtoInside(arr, 4, 5, 0, 0.001))
        Dim tri As New List(Of co3d) From {New co3d(0, 0, 0), New co3d(10, 0, 0), New co3d(0, 10, 0)}
        Assert.Equal(3S, CubeGeomUtils.PtoInside(tri, 5, 0, 0.001))
    End Sub

    <Fact>
    Public Sub LocalReferenceSystem_HeightsInPlane_GridComesBackToTheSamePoint()
        ' the plane on the ellipsoid raised by a 2000 m mean height; the origin at 50 m
        ' ellipsoidal and 100 m local height, so a point at 300 m lies at 350 m on the grid
        Dim rs As New CubeRefSys(CubeRefSys.RefSysTypeEnum.rstLocal)
        Dim prm = rs.GetRefSysParams(True)
        prm.gps_local.EstPt = 1000
        prm.gps_local.NordPt = 2000
        prm.gps_local.GeodeticheRettInQuota = True
        prm.gps_local.hEllPt = 50
        prm.gps_local.QuotaMedia = 2000
        prm.gps_local.QuotaPt = 100
        rs.SetRefSysParams(prm)
        Dim grid As New co3d
        Assert.True(rs.ConvertGPSLLHToGrid(45.045, 9.0636, 300, grid))
        Assert.Equal(350.0, grid.z, 6)
        Dim back As New co3g
        Assert.True(rs.ConvertGridToGPSLLH(grid, back))
        Assert.InRange(Math.Abs(back.Lon - 9.0636) * 78600, 0, 0.01)
        Assert.InRange(Math.Abs(back.Lat - 45.045) * 111000, 0, 0.01)
        Assert.Equal(300.0, back.Alt, 6)
    End Sub

    <Fact>
    Public Sub LocalReferenceSystem_PointNorthWestOfTheOrigin_ComesBackAsItsNorthEastMirror()
        ' origin 45N 9E at grid (1000, 2000); points about 5 km north and 5 km east or west of it.
        ' The grid is symmetric about the origin's meridian, so the west point's round trip
        ' must miss by what the east point's misses, mirrored, and neither by a centimetre.
        Dim rs As New CubeRefSys(CubeRefSys.RefSysTypeEnum.rstLocal)
        Dim prm = rs.GetRefSysParams(True)
        prm.gps_local.EstPt = 1000
        prm.gps_local.NordPt = 2000
        rs.SetRefSysParams(prm)
        Dim miss(1) As co2d
        For k = 0 To 1
            Dim lon = If(k = 0, 9.0636, 8.9364)
            Dim grid As New co3d
            Assert.True(rs.ConvertGPSLLHToGrid(45.045, lon, 0, grid))
            Dim back As New co3g
            Assert.True(rs.ConvertGridToGPSLLH(grid, back))
            ' in metres, about 111 km a degree of latitude and 78.6 km a degree of longitude here
            miss(k) = P((back.Lon - lon) * 78600, (back.Lat - 45.045) * 111000)
        Next
        Assert.InRange(Math.Abs(miss(0).y), 0, 0.01)
        Assert.InRange(Math.Abs(miss(1).x + miss(0).x), 0, 0.0001)
        Assert.InRange(Math.Abs(miss(1).y - miss(0).y), 0, 0.0001)
    End Sub

    <Fact>
    Public Sub HalfCircleArc_LimitsTakeInItsBulge()
        ' centre (100, 200), radius 10, from 0 through pi: drawn at x = r cos a, y = -r sin a
        Dim arc As Disegno = NewDoc().GetEntDisPianta().AddNewEntityOfType(EntityTypeEnum.Arc)
        ReDim arc.Vertex(2)
        arc.Vertex(1) = New co3d(100, 200, 5)
        arc.Vertex(2) = New co3d(10, 0, Math.PI)
        Dim lim = arc.Get3DLimits()
        Assert.Equal(90.0, lim.min.x, 9) : Assert.Equal(110.0, lim.max.x, 9)
        Assert.Equal(190.0, lim.min.y, 9) : Assert.Equal(200.0, lim.max.y, 9)
    End Sub

    <Fact>
    Public Sub IgmGrid_PointsOutsideTheGridsEastOrNorthEdge_AreRefused()
        ' the FOGLIO grid from 45N 9E: ETRF89-Roma40 up to 9.625E, geoid up to 45.3N
        Dim file = Path.Combine(Path.GetTempPath(), "cubedoc_test_" & Guid.NewGuid().ToString("N") & ".gr1")
        Dim lines As New List(Of String) From {"""FOGLIO""", "6 6"}
        For i = 1 To 72 : lines.Add("0") : Next
        lines.Add("6 6")
        For i = 1 To 36 : lines.Add("0") : Next
        For i = 1 To 36 : lines.Add("360") : Next             '0.1° west: a point just east of the grid lands inside it
        lines.Add("45") : lines.Add("9")
        lines.Add("14 10")
        For i = 1 To 140 : lines.Add((i Mod 5).ToString()) : Next
        lines.Add("45") : lines.Add("9")
        IO.File.WriteAllLines(file, lines)
        Try
            Dim idx As Integer
            Dim grid = CubeRefSysItaly.CaricaGrigliatoItaliano(file, idx)
            Dim lat, lon, q As Double
            Assert.True(grid.TrasformaWGS84_Roma40(45.11, 9.3, 100, 45.11, 9.3, 100, idx, "WGS 84", False, lat, lon, q))
            ' east of the last column, inside the rows (the columns would wrap into the next row)
            Assert.False(grid.TrasformaWGS84_Roma40(45.11, 9.7, 100, 45.11, 9.3, 100, idx, "WGS 84", False, lat, lon, q))
            ' east of the geoid's last column, north of its top row
            Assert.False(grid.TrasformaWGS84_Roma40(45.11, 9.3, 100, 45.11, 9.45, 100, idx, "WGS 84", False, lat, lon, q))
            Assert.False(grid.TrasformaWGS84_Roma40(45.11, 9.3, 100, 45.32, 9.3, 100, idx, "WGS 84", False, lat, lon, q))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
