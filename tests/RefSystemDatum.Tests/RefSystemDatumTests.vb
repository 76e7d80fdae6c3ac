' Tests the geodesy library against worked examples, each checking the library's results against
' expected values. The examples cover seven-parameter datum shifts, geographic and geocentric
' conversion, three map projections, a datum read from the database, geoid interpolation and the
' datum selection dialog. The shared Cartella field is initialised once, before the first test
' instance is built. Its initialiser copies the built database and a small geoid grid into a
' per-process temporary folder and registers that folder as the library's data folder. Projection
' tests build a ReferenceSystem with Sistema, convert forward, compare with the expected grid
' coordinates, then convert back and require the starting point. The geoid and dialog tests change
' state kept in GeoidesOffice and Geodesia, so each sets what it needs itself.
Imports System.IO
Imports System.Windows.Forms
Imports RefSystemDatum
Imports Xunit

' Valori attesi: esempi svolti della EPSG Guidance Note 7-2.
Public Class RefSystemDatumTests

    ''' <summary>
    ''' As a shared field initialiser this runs before any test calls the library, including tests
    ''' that never read Cartella.
    ''' </summary>
    Private Shared ReadOnly Cartella As String = CreaCartellaDati()

    ''' <summary>Cartella dei dati del test: il database costruito dalla build e un geoide di prova.</summary>
    Private Shared Function CreaCartellaDati() As String
        ' The process id keeps concurrent test runs apart. The trailing separator lets later paths
        ' be built by plain concatenation, as in d & "Geoids".
        Dim d As String = Path.Combine(Path.GetTempPath(), "RefSystemDatumTests_" & Process.GetCurrentProcess().Id) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(d & "Geoids")
        ' Overwrite is true, so a leftover folder from an earlier run with the same id does not
        ' make the copy fail.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ReferenceSystemsData.db3"), d & "ReferenceSystemsData.db3", True)
        ' griglia 3 x 3 nodi da 44N 10E a 46N 12E, passo 1 grado, righe da sud
        File.WriteAllLines(d & "Geoids" & Path.DirectorySeparatorChar & "prova.gsf",
                           {"44", "10", "46", "12", "2", "2", "40", "41", "42", "43", "44", "45", "46", "47", "48"})
        ' The closure captures d, so each data-folder lookup by the library returns this folder
        ' for the rest of the process.
        AppShared.FolderSetter.setExternalGetDataFolder(Function() d)
        Return d
    End Function

    ''' <summary>
    ''' A negative sign on any part makes the whole angle negative, so Rad(0, 0, -0.554) gives
    ''' -0.554/3600 degrees, about -2.686e-6 rad.
    ''' </summary>
    Private Shared Function Rad(g As Double, Optional m As Double = 0, Optional s As Double = 0) As Double
        Dim segno As Integer = If(g < 0 Or m < 0 Or s < 0, -1, 1)
        Return segno * (Math.Abs(g) + Math.Abs(m) / 60 + Math.Abs(s) / 3600) * Math.PI / 180
    End Function

    ''' <summary>Sistema con la sola proiezione, impostato come lo legge LeggeDatumProiezioni.</summary>
    Private Shared Function Sistema(a As Double, flat As Double, numero As Integer, k As Double, est0 As Double, nord0 As Double,
                                    long0 As Double, lat0 As Double, Optional psud As Double = 0, Optional pnord As Double = 0) As Geodesia.ReferenceSystem
        ' Reset clears the system before the datum and projection fields are filled. The standard
        ' parallels default to zero for projections that do not use them.
        Dim rs As New Geodesia.ReferenceSystem
        rs.Reset()
        rs.DatumR.AsseA = a
        rs.DatumR.Flat = flat
        rs.ProiezioneR.NumeroProiezione = numero
        rs.ProiezioneR.FattoreScala = k
        rs.ProiezioneR.Est0 = est0
        rs.ProiezioneR.Nord0 = nord0
        rs.ProiezioneRL.Long0 = long0
        rs.ProiezioneRL.Lat0 = lat0
        rs.ProiezioneRL.Psud = psud
        rs.ProiezioneRL.Pnord = pnord
        Geodesia.SceltaProiezione(rs)
        Return rs
    End Function

    <Fact>
    Public Sub Helmert7ParametriEInverso()
        ' WGS 72 -> WGS 84, convenzione coordinate frame: tz 4.5 m, rz -0.554", scala 0.219 ppm
        Dim rz As Double = Rad(0, 0, -0.554), s As Double = 1 + 0.219 / 1000000.0
        Dim x As Double, y As Double, z As Double
        ' Only tz and rz are non-zero among the translations and rotations, matching the example
        ' in the comment above.
        Geodesia.Calcola_con_7Parametri(3657660.66, 255768.55, 5201382.11, x, y, z, s, 0, 0, 4.5, 0, 0, rz)
        Assert.InRange(x - 3657660.78, -0.01, 0.01)
        Assert.InRange(y - 255778.43, -0.01, 0.01)
        Assert.InRange(z - 5201387.75, -0.01, 0.01)
        Dim x0 As Double, y0 As Double, z0 As Double
        ' The inverse gets the reciprocal scale and the negated translation and rotation. The
        ' round trip must close within 2 mm summed over the three axes.
        Geodesia.Calcola_con_7Parametri_Inverso(x, y, z, x0, y0, z0, 1 / s, 0, 0, -4.5, 0, 0, -rz)
        Assert.InRange(Math.Abs(x0 - 3657660.66) + Math.Abs(y0 - 255768.55) + Math.Abs(z0 - 5201382.11), 0, 0.002)
    End Sub

    <Fact>
    Public Sub GeograficheGeocentricheEViceversa()
        ' Squared eccentricity from the flattening: e² = 1 − (1 − f)², about 0.00669438.
        Dim e2 As Double = 1 - (1 - 1 / 298.257223563) ^ 2
        Dim x As Double, y As Double, z As Double
        Geodesia.Da_Geografiche_a_Geocentriche(Rad(53, 48, 33.82), Rad(2, 7, 46.38), 73.0, x, y, z, 6378137.0, e2)
        ' The third argument is the number of decimal places compared, so each coordinate must
        ' match to the millimetre.
        Assert.Equal(3771793.968, x, 3)
        Assert.Equal(140253.342, y, 3)
        Assert.Equal(5124304.349, z, 3)
        Dim lat As Double, lon As Double, h As Double
        ' The reverse call takes the semi-minor axis b = a(1 − f) before the semi-major axis a.
        Geodesia.Da_Geocentriche_a_Geografiche(x, y, z, lat, lon, h, e2, 6378137.0 * (1 - 1 / 298.257223563), 6378137.0)
        Assert.Equal(Rad(53, 48, 33.82), lat, 10)
        Assert.Equal(Rad(2, 7, 46.38), lon, 10)
        Assert.Equal(73.0, h, 3)
    End Sub

    <Fact>
    Public Sub TrasversaDiMercatoreDirettaEInversa()
        ' OSGB 1936 / British National Grid
        Dim rs = Sistema(6377563.396, 299.3249646, 9807, 0.9996012717, 400000, -100000, Rad(-2), Rad(49))
        Dim est As Double, nord As Double, q As Double
        Geodesia.Da_Geografiche_a_Cartesiane(rs, "", Rad(50, 30), Rad(0, 30), 0, est, nord, q, True)
        Assert.Equal(577274.98, est, 2)
        Assert.Equal(69740.49, nord, 2)
        Dim lat As Double, lon As Double
        ' The inverse reports success as a Boolean. The recovered angles must agree to nine
        ' decimals of a radian, a few millimetres on the ground.
        Assert.True(Geodesia.Da_Cartografiche_a_Geografiche(rs, est, nord, 0, lat, lon, q, True))
        Assert.Equal(Rad(50, 30), lat, 9)
        Assert.Equal(Rad(0, 30), lon, 9)
    End Sub

    <Fact>
    Public Sub LambertConformeDueParalleliDirettaEInversa()
        ' NAD27 / Texas South Central, in piedi US survey
        Dim ft As Double = 1200 / 3937
        Dim rs = Sistema(6378206.4, 294.9786982, 9802, 1, 2000000 * ft, 0, Rad(-99), Rad(27, 50), Rad(28, 23), Rad(30, 17))
        Dim est As Double, nord As Double, q As Double
        Geodesia.Da_Geografiche_a_Cartesiane(rs, "", Rad(28, 30), Rad(-96), 0, est, nord, q, True)
        Assert.Equal(2963503.91, est / ft, 1)
        Assert.Equal(254759.8, nord / ft, 1)
        Dim lat As Double, lon As Double
        Assert.True(Geodesia.Da_Cartografiche_a_Geografiche(rs, est, nord, 0, lat, lon, q, True))
        Assert.Equal(Rad(28, 30), lat, 9)
        Assert.Equal(Rad(-96), lon, 9)
    End Sub

    <Fact>
    Public Sub AlbersEquivalenteDirettaEInversa()
        ' Clarke 1866, paralleli standard 29.5N e 45.5N, origine 23N 96W (esempio di Snyder)
        Dim rs = Sistema(6378206.4, 294.9786982, 9822, 1, 0, 0, Rad(-96), Rad(23), Rad(29.5), Rad(45.5))
        Dim est As Double, nord As Double, q As Double
        Geodesia.Da_Geografiche_a_Cartesiane(rs, "", Rad(35), Rad(-75), 0, est, nord, q, True)
        Assert.Equal(1885472.7, est, 1)
        Assert.Equal(1535925.0, nord, 1)
        Dim lat As Double, lon As Double
        Assert.True(Geodesia.Da_Cartografiche_a_Geografiche(rs, est, nord, 0, lat, lon, q, True))
        Assert.Equal(Rad(35), lat, 9)
        Assert.Equal(Rad(-75), lon, 9)
    End Sub

    <Fact>
    Public Sub DatumLettoDalDatabaseETrasformazioneEAndata()
        Dim rs As New Geodesia.ReferenceSystem
        rs.Reset()
        ' Fills rs from the copied database by country, projection name and datum name. The
        ' asserts check the projection number, false easting, Roma40 shift parameters and
        ' ellipsoid it loaded.
        Geodesia.LeggeDatumProiezioni("Italy", "Gauss-Boaga Fuso Ovest", "Roma40", rs)
        Assert.Equal(9807, rs.ProiezioneR.NumeroProiezione)
        Assert.Equal(1500000.0, rs.ProiezioneR.Est0)
        Assert.Equal(104.1, rs.DatumR.Tx)
        Assert.Equal(-2.917, rs.DatumR.Ry_arcsec)
        Assert.Equal(6378388.0, rs.DatumR.Active_AsseMaggiore)
        ' WGS 84 -> Roma40 / Gauss-Boaga e ritorno: l'inversa lineare dei 7 parametri lascia qualche millimetro
        Dim lat As Double = Rad(45, 28), lon As Double = Rad(9, 11), h As Double = 150
        Dim est As Double, nord As Double, q As Double
        ' lat e lon tornano spostate sul datum Roma40
        Geodesia.Da_Geografiche_a_Cartesiane(rs, "Italy", lat, lon, h, est, nord, q)
        ' lat comes back changed through its ByRef parameter. Multiplying the change in radians by
        ' 6378137 gives a rough shift in metres, which must lie between -80 and -70.
        Assert.InRange((lat - Rad(45, 28)) * 6378137, -80, -70)
        Assert.InRange(est, 1510000, 1520000)
        Assert.InRange(nord, 5030000, 5040000)
        Dim lat2 As Double, lon2 As Double, h2 As Double
        ' The height q from the forward call is passed back in. The point must return within 1 cm
        ' horizontally, with h2 at 150 m to two decimals.
        Assert.True(Geodesia.Da_Cartografiche_a_Geografiche(rs, est, nord, q, lat2, lon2, h2))
        Assert.InRange(Math.Abs(lat2 - Rad(45, 28)) * 6378137, 0, 0.01)
        Assert.InRange(Math.Abs(lon2 - Rad(9, 11)) * 6378137, 0, 0.01)
        Assert.Equal(150, h2, 2)
    End Sub

    <Fact>
    Public Sub OndulazioneGeoideInterpolataDallaGriglia()
        ' The grid is picked by file name from the Geoids subfolder of the data folder and stays
        ' selected for later LetturaGeoide calls.
        Assert.True(GeoidesOffice.SetGeoide("prova.gsf"))
        Dim quota As Double
        ' angoli 40, 41 (est), 43 (nord), 44: a 44.25N 10.5E l'ondulazione è 41.25
        Assert.True(GeoidesOffice.LetturaGeoide(44.25, 10.5, 100, quota))
        ' Trace: at 44.25N the south row gives 40.5 (between 40 and 41) and the north row gives
        ' 43.5 (between 43 and 44). A quarter of the way north this is 41.25, and 100 − 41.25 =
        ' 58.75.
        Assert.Equal(58.75, quota, 4)
        ' 50N lies outside the grid's 44N–46N, so the read fails.
        Assert.False(GeoidesOffice.LetturaGeoide(50, 10.5, 100, quota))
    End Sub

    <Fact>
    Public Sub FinestraDatumImpostaIlSistemaScelto()
        Dim rs As New Geodesia.ReferenceSystem
        rs.Reset()
        ' Longitude -3.7 falls in UTM zone 30, which spans 6°W to 0°, and latitude 40.4 is north,
        ' giving zone 30N.
        Geodesia.VerificaSistemaRiferimento(rs, 40.4, -3.7)
        Assert.Equal("UTM zone 30N", rs.Proiezione)

        Dim params As New Frm_refDatum.RefDatumDlgParams With {.SistemaRiferimento = rs}
        ' la finestra prende i suoi testi dai messaggi del programma
        AppShared.MsgLoader.setExternalGetMsg(Function(id) "msg" & id)
        Using f As New Frm_refDatum(params)
            ' Showing the form fills the combos, whose starting texts must reflect the system
            ' chosen above.
            f.Show()
            Dim paese = CType(f.Controls("ComboBoxPaese"), ComboBox)
            Dim sistema = CType(f.Controls("ComboBoxSistema"), ComboBox)
            Assert.Equal("World", paese.Text)
            Assert.Equal("UTM zone 30N / WGS 84", sistema.Text)
            paese.SelectedIndex = paese.FindStringExact("Italy")
            sistema.SelectedIndex = sistema.FindStringExact("UTM zone 33N / ED50")
            ' Clicking OK writes the chosen system into params and into Geodesia's shared datum.
            ' The asserts after Using read both: ED50 with Tx 87 and semi-major axis 6378388.
            CType(f.Controls("BtnOk"), Button).PerformClick()
            Assert.False(f.Annulla)
        End Using
        Assert.Equal("ED50", params.SistemaRiferimento.Datum)
        Assert.Equal(87.0, Geodesia.DatumR.Tx)
        Assert.Equal(6378388.0, Geodesia.AsseMaggiore)
    End Sub

    <Fact>
    Public Sub OndulazioneGeoide_PuntoNellaRigaANordDellaCellaLetta()
        ' griglia 4 x 3 nodi da 44N 10E a 47N 12E, righe da sud: dopo 45.5N la cella a 46.5N
        ' (nodi 46, 47, 49, 50) viene dalla cache e non dalla riga a sud (nodi 40, 41, 43, 44)
        File.WriteAllLines(Cartella & "Geoids" & Path.DirectorySeparatorChar & "prova4.gsf",
                           {"44", "10", "47", "12", "2", "3", "40", "41", "42", "43", "44", "45", "46", "47", "48", "49", "50", "51"})
        ' The grid goes into a second file, so the three-row grid of the other geoid test stays as
        ' it is.
        Assert.True(GeoidesOffice.SetGeoide("prova4.gsf"))
        Dim quota As Double
        Assert.True(GeoidesOffice.LetturaGeoide(45.5, 10.5, 100, quota))
        ' Trace: the cell lies between rows 45N (43, 44) and 46N (46, 47). Midway these give 43.5
        ' and 46.5, averaging 45, so 100 − 45 = 55.
        Assert.Equal(55.0, quota, 4)
        Assert.True(GeoidesOffice.LetturaGeoide(46.5, 10.5, 100, quota))
        ' Here the cell rows are 46N (46, 47) and 47N (49, 50), giving 46.5 and 49.5. Midway this
        ' is 48, so 100 − 48 = 52.
        Assert.Equal(52.0, quota, 4)
    End Sub

End Class
