' Builds the KML content for a survey export and packs it into a compressed KMZ archive.
' InsertPuntiTopoKML first writes a Placemark for each GPS-measured point, with a description and
' optional receiver data, database fields and photos. It then writes the remaining named topo
' points, projected to geographic coordinates, fills the photo list and returns through Qsep the
' mean difference between GPS altitude and local height. InsertCADToKML converts visible CAD faces
' and lines the same way and adds that Qsep to each vertex height, so InsertPuntiTopoKML has to
' run first for the heights to be shifted. Comprimi then zips the KML file, a default point icon
' and the listed photos, and deletes the plain KML.
Imports System.IO
Imports CubeDoc
Imports CubeDoc.Types

Imports CubeOffice.var_global
Imports CaratteristichePuntiGPS
Imports System.Data.SQLite
Imports LibrettoMisure
Imports CubeOffice.var_globalGPS
Imports RefSystemDatum.RefSysNET
Imports RefSystemDatum

Partial Public Class InOutData


    ''' <summary>
    ''' Writes one Placemark for each visible CAD face or line of the active document, converting
    ''' every vertex from map coordinates to degrees through the document's reference system.
    ''' Nothing is written when that system is NONE. Qsep is added to each vertex height before
    ''' projection.
    ''' </summary>
    Private Sub InsertCADToKML(ByVal Writer As StreamWriter, ByVal idxLib As Short, ByVal TipoAlti As Short, ByVal Solo2D As Boolean, ByVal SiETRF2000 As Boolean, ByVal fGPS As CalcGPS, ByVal Qsep As Double)
        Dim curDoc As CubeDocument = getActiveDocument()
        Dim cgls As CubeDoc.CubeLayers = curDoc.GetLayers()
        Dim CADpl As CubeDoc.CubeEntDisPianta
        CADpl = curDoc.GetEntDisPianta()
        Dim cr As CubeRefSys
        cr = curDoc.GetRefSys
        Dim refSys As CubeRefSys.RefSysParams
        Dim i As Integer, m As Integer, Ci As String


        ' Both the document's system type and the returned parameters must differ from NONE,
        ' otherwise the method writes nothing.
        If cr.GetRefSysType <> CubeRefSys.RefSysTypeEnum.NONE Then
            refSys = cr.GetRefSysParams(True)
            If refSys.refSysType <> CubeRefSys.RefSysTypeEnum.NONE Then

                Dim tx, ty, tz, rx, ry, rz, ds, dm, rxDM, ryDM, rzDM, txDM, tyDM, tzDM As Double

                ' Seven-parameter datum values come from the shared Geodesia.DatumR; translations
                ' are used as they are.
                tx = Geodesia.DatumR.Tx
                ty = Geodesia.DatumR.Ty
                tz = Geodesia.DatumR.Tz
                ' Arc-seconds to radians: 1" is 1/3600 of a degree, about 4.85e-6 rad.
                rx = Geodesia.DatumR.Rx / 3600 * Math.PI / 180 '"->rad
                ry = Geodesia.DatumR.Ry / 3600 * Math.PI / 180
                rz = Geodesia.DatumR.Rz / 3600 * Math.PI / 180
                ' Fs is in parts per million: Fs = 2.5 gives dm = 1.0000025 and ds = 1/dm, about
                ' 0.9999975, the factor passed to the inverse transformation.
                dm = 1 + Geodesia.DatumR.Fs / 1000000
                ds = 1 / dm

                ' All seven parameters are negated and handed to Calcola_con_7Parametri_Inverso;
                ' its geocentric result is converted back to latitude and longitude with the WGS
                ' 84 constants eWGS, AsseMinoreWGS and AsseMaggioreWGS.
                rxDM = -rx
                ryDM = -ry
                rzDM = -rz
                txDM = -tx
                tyDM = -ty
                tzDM = -tz


                Dim active As Boolean = True

                Dim aMagg, aMin As Double

                ' Semi-major axis and eccentricity of the current ellipsoid, used for the
                ' geographic to geocentric step before the datum shift.
                aMagg = Geodesia.AsseMaggiore
                aMin = Geodesia.AsseMinore
                Dim ecc As Double
                ecc = Geodesia.eNinCorso

                ' When the projection is already on the WGS 84 ellipsoid, the datum shift is
                ' skipped and the geographic values from the first conversion are written
                ' directly.
                If refSys.gps_predef.Ellissoide = "WGS 84" Then active = False

                Dim LL0 As Double = 0.0
                Dim LAT0 As Double = 0.0
                Dim Q0 As Double = 0.0

                Dim xg As Double = 0.0
                Dim yg As Double = 0.0
                Dim zg As Double = 0.0

                Dim xg7P As Double = 0.0
                Dim yg7P As Double = 0.0
                Dim zg7P As Double = 0.0

                With CADpl
                    ' Entities are indexed from 1, and each entity's Layer field indexes the
                    ' document's layer list.
                    For i = 1 To .GetCount
                        Dim cDis As Types.Disegno = .EntDisPiantaByIndex(i)
                        Dim cLay As Types.Layer = cgls.LayerByIndex(cDis.Layer)

                        ' Entities on hidden layers and entities whose Tipo is 0 or less are not
                        ' exported.
                        If cLay.visibile And cDis.Tipo > 0 Then

                            ' A colour of -1 means the entity takes its layer's colour. The style
                            ' id is built from the number, so colour 3 gives "color3".
                            If cDis.Colore = -1 Then
                                Ci = "color" & cLay.colore.ToString.Trim
                            Else
                                Ci = "color" & cDis.Colore.ToString.Trim
                            End If

                            ' Only 3D faces and line-type entities produce output; any other type
                            ' falls through the Select without writing anything.
                            Select Case cDis.Tipo
                                Case CubeDoc.Types.EntityTypeEnum.Face3D
                                    Writer.WriteLine("<Placemark>")
                                    Writer.WriteLine("<name>Triangolo " & i.ToString.Trim & "</name>")
                                    Writer.WriteLine("<styleUrl>" & Ci & "</styleUrl>")
                                    Writer.WriteLine(" <Polygon>")
                                    Writer.WriteLine("  <extrude>0</extrude>")
                                    Writer.WriteLine("  <tessellate>0</tessellate>")
                                    Writer.WriteLine("  " & AltitudeMode(TipoAlti))
                                    Writer.WriteLine("   <outerBoundaryIs>")
                                    Writer.WriteLine("    <LinearRing>")
                                    Writer.WriteLine("     <coordinates>")

                                    With cDis
                                        ' Each vertex follows the same pipeline: add Qsep, convert
                                        ' from map coordinates to geographic, then apply the datum
                                        ' shift when active is True.
                                        For m = 1 To .Num
                                            xg = .Vertex(m).x
                                            yg = .Vertex(m).y
                                            Q0 = .Vertex(m).z + Qsep
                                            ' Q0 is both the input height and the output argument
                                            ' of the conversion, so the height written is whatever
                                            ' the conversion leaves in it.
                                            Geodesia.Da_Cartografiche_a_Geografiche(refSys.gps_predef, xg, yg, Q0, LL0, LAT0, Q0, True)
                                            If active Then
                                                Geodesia.Da_Geografiche_a_Geocentriche(LL0, LAT0, Q0, xg7P, yg7P, zg7P, aMagg, ecc)
                                                Geodesia.Calcola_con_7Parametri_Inverso(xg7P, yg7P, zg7P, xg, yg, zg, ds, txDM, tyDM, tzDM, rxDM, ryDM, rzDM)
                                                Geodesia.Da_Geocentriche_a_Geografiche(xg, yg, zg, LL0, LAT0, Q0, eWGS, AsseMinoreWGS, AsseMaggioreWGS)
                                            End If

                                            ' Radians are turned into degrees, and any comma
                                            ' produced by the current culture is replaced with a
                                            ' dot, because KML needs dot decimals and commas
                                            ' between values.
                                            Writer.WriteLine("       " & (LAT0 * 180 / Math.PI).ToString.Trim.Replace(",", ".") & "," & (LL0 * 180 / Math.PI).ToString.Trim.Replace(",", ".") & "," & Q0.ToString.Trim.Replace(",", "."))
                                        Next
                                        ' The first vertex is converted and written again after
                                        ' the loop, so the LinearRing ends where it starts.
                                        xg = .Vertex(1).x
                                        yg = .Vertex(1).y
                                        Q0 = .Vertex(1).z + Qsep

                                        Geodesia.Da_Cartografiche_a_Geografiche(refSys.gps_predef, xg, yg, Q0, LL0, LAT0, Q0, True)
                                        If active Then
                                            Geodesia.Da_Geografiche_a_Geocentriche(LL0, LAT0, Q0, xg7P, yg7P, zg7P, aMagg, ecc)
                                            Geodesia.Calcola_con_7Parametri_Inverso(xg7P, yg7P, zg7P, xg, yg, zg, ds, txDM, tyDM, tzDM, rxDM, ryDM, rzDM)
                                            Geodesia.Da_Geocentriche_a_Geografiche(xg, yg, zg, LL0, LAT0, Q0, eWGS, AsseMinoreWGS, AsseMaggioreWGS)
                                        End If

                                        Writer.WriteLine("       " & (LAT0 * 180 / Math.PI).ToString.Trim.Replace(",", ".") & "," & (LL0 * 180 / Math.PI).ToString.Trim.Replace(",", ".") & "," & Q0.ToString.Trim.Replace(",", "."))
                                    End With
                                    Writer.WriteLine("    </coordinates>")
                                    Writer.WriteLine("   </LinearRing>")
                                    Writer.WriteLine("  </outerBoundaryIs>")
                                    Writer.WriteLine(" </Polygon>")
                                    Writer.WriteLine("</Placemark>")

                                ' Lines, polylines and isolines all become a single open
                                ' LineString, with no closing vertex added.
                                Case CubeDoc.Types.EntityTypeEnum.Line, CubeDoc.Types.EntityTypeEnum.Line, CubeDoc.Types.EntityTypeEnum.Polyline, _
                                 CubeDoc.Types.EntityTypeEnum.Polyline, CubeDoc.Types.EntityTypeEnum.IsoLine, CubeDoc.Types.EntityTypeEnum.Polyline
                                    Writer.WriteLine("    <Placemark>")
                                    Writer.WriteLine("      <name>linea</name>")
                                    Writer.WriteLine("      <styleUrl>" & Ci & "</styleUrl>")
                                    Writer.WriteLine("      <LineString>")
                                    Writer.WriteLine("        " & AltitudeMode(TipoAlti))

                                    Writer.WriteLine("        <coordinates>")
                                    With cDis
                                        For m = 1 To .Num
                                            xg = .Vertex(m).x
                                            yg = .Vertex(m).y
                                            Q0 = .Vertex(m).z + Qsep
                                            Geodesia.Da_Cartografiche_a_Geografiche(refSys.gps_predef, xg, yg, Q0, LL0, LAT0, Q0, True)
                                            If active Then
                                                Geodesia.Da_Geografiche_a_Geocentriche(LL0, LAT0, Q0, xg7P, yg7P, zg7P, aMagg, ecc)
                                                Geodesia.Calcola_con_7Parametri_Inverso(xg7P, yg7P, zg7P, xg, yg, zg, ds, txDM, tyDM, tzDM, rxDM, ryDM, rzDM)
                                                Geodesia.Da_Geocentriche_a_Geografiche(xg, yg, zg, LL0, LAT0, Q0, eWGS, AsseMinoreWGS, AsseMaggioreWGS)
                                            End If
                                            Writer.WriteLine("          " & (LAT0 * 180 / Math.PI).ToString.Trim.Replace(",", ".") & "," & (LL0 * 180 / Math.PI).ToString.Trim.Replace(",", ".") & "," & Q0.ToString.Trim.Replace(",", "."))
                                        Next
                                    End With
                                    Writer.WriteLine("        </coordinates>")
                                    Writer.WriteLine("      </LineString>")
                                    Writer.WriteLine("    </Placemark>")

                            End Select

                        End If

                    Next
                End With

            End If
            fGPS = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Packs the KML file strFile, the default icon point1.png and each photo named in ListaFoto
    ''' into a zip at targetName, then deletes strFile. Every read is inside a Try whose Catch is
    ''' empty, so an unreadable file is just left out of the archive.
    ''' </summary>
    Public Sub Comprimi(ByVal cartellalavoro As String, ByVal strFile As String, ByRef targetName As String, ByVal ListaFoto() As String)
        ' Changes the working directory so that relative names such as point1.png and the photo
        ' names in ListaFoto resolve inside cartellalavoro.
        ChDir(cartellalavoro)

        ' File.Create overwrites any existing archive with the same name.
        Dim s As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(File.Create(targetName))
        s.SetLevel(9) ' 0-9, 9 being the highest level of compression
        Dim fs As FileStream
        Dim Buf() As Byte
        Dim entry As ICSharpCode.SharpZipLib.Zip.ZipEntry

        Try
            fs = File.OpenRead(strFile)
            ' The buffer's upper bound is Length - 1, so it holds exactly Length bytes. A file
            ' over Int32 range makes Convert throw, and the entry is skipped.
            ReDim Buf(Convert.ToInt32(fs.Length - 1))
            fs.Read(Buf, 0, Buf.Length)
            ' The KML is stored at the archive root under its bare file name, without folders.
            entry = New ICSharpCode.SharpZipLib.Zip.ZipEntry(IO.Path.GetFileName(strFile))
            entry.DateTime = DateTime.Now
            entry.Size = fs.Length
            fs.Close()
            ' PutNextEntry must come before Write, because the stream writes data into the entry
            ' opened last.
            s.PutNextEntry(entry)
            s.Write(Buf, 0, Buf.Length)
        Catch ex As Exception
        End Try


        Try 'immagine per i placemark senza foto
            ' A missing icon is silently skipped and the archive is still produced.
            fs = File.OpenRead("point1.png")
            ReDim Buf(Convert.ToInt32(fs.Length - 1))
            fs.Read(Buf, 0, Buf.Length)
            entry = New ICSharpCode.SharpZipLib.Zip.ZipEntry("point1.png")
            entry.DateTime = DateTime.Now
            entry.Size = fs.Length
            fs.Close()
            s.PutNextEntry(entry)
            s.Write(Buf, 0, Buf.Length)
        Catch ex As Exception
        End Try


        Try
            Dim strFoto As String

            ' ListaFoto is 0-based, hence i - 1. If the list is Nothing, or any photo fails, the
            ' outer Catch stops all remaining photos, but the archive is still finished.
            For i As Integer = 1 To ListaFoto.Length
                strFoto = ListaFoto(i - 1)

                If File.Exists(strFoto) Then
                    fs = File.OpenRead(strFoto)
                    ReDim Buf(Convert.ToInt32(fs.Length - 1))
                    fs.Read(Buf, 0, Buf.Length)
                    ' The entry name is the list name unchanged, which matches the lowercase img
                    ' src that InsertPuntiTopoKML writes for the same photo.
                    entry = New ICSharpCode.SharpZipLib.Zip.ZipEntry(strFoto)
                    entry.DateTime = DateTime.Now
                    entry.Size = fs.Length
                    fs.Close()
                    s.PutNextEntry(entry)
                    s.Write(Buf, 0, Buf.Length)
                    ' When the photo folder differs from the working folder, the file zipped here
                    ' is a copy made by InsertPuntiTopoKML, so it is removed once packed.
                    If CartellaFoto <> cartellalavoro Then
                        Try
                            File.Delete(strFoto)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

        ' Finish writes the zip directory; Close then releases the file created for targetName.
        s.Finish()
        s.Close()
        ' Restores the working directory to the application folder, undoing the ChDir at the
        ' start.
        ChDir(Application.StartupPath)
        Try
            ' Only the compressed archive is kept; the plain KML is deleted.
            File.Delete(strFile)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Writes Placemarks in two passes. The first covers GPS points stored in the field books, with
    ''' their WGS coordinates written as recorded. The second covers the other named topo points,
    ''' projected through the reference system. Qsep is ByRef: it gathers the GPS-minus-local height
    ''' differences, is averaged, and is then added to the heights of the second pass.
    ''' </summary>
    Private Sub InsertPuntiTopoKML(ByVal CartellaKMZ As String, ByVal Writer As StreamWriter, ByVal expGPSDATA As Boolean, ByVal expDB As Boolean, _
                                   ByVal expFoto As Boolean, ByRef Listafoto() As String, ByVal idxLib As Short, _
                                   ByVal TipoAlti As Short, ByVal Solo2D As Boolean, ByVal SiETRF2000 As Boolean, ByVal fGPS As CalcGPS, ByRef Qsep As Double)

        Dim curDoc As CubeDocument = getActiveDocument()
        Dim cgls As CubeDoc.CubeLayers = curDoc.GetLayers()
        Dim CPTpl As CubeDoc.CubePuntiTopo
        CPTpl = curDoc.GetPuntiTopo()
        Dim cr As CubeRefSys
        cr = curDoc.GetRefSys

        Dim refSys As CubeRefSys.RefSysParams

        refSys = cr.GetRefSysParams(True)

        Dim lat As Double
        Dim lon As Double
        Dim Altitudine As Double
        Dim ChiaveA As String
        Dim gradA As String
        Dim primiA As String
        Dim secondiA As String
        Dim ChiaveO As String
        Dim gradO As String
        Dim primiO As String
        Dim secondiO As String
        Dim n1 As Integer, n2 As Integer

        Dim i As Integer
        Dim infp As DB

        Dim risp As String
        Dim Titolo As String

        Dim NomeImg As String
        Dim n As Integer
        Dim nVal As Integer
        Dim i1 As Integer
        Dim StrValori() As String
        Dim StrCampi() As String

        Dim dbPR, dbPC, dbPD, dbPX, dbPY, dbPZ, dbQUOTA, dbCODE, dbHSTA, dbGPS, dbPS As String
        Dim btnPhoto As String
        Dim imgw, imgh As Integer

        ChiaveA = ""
        gradA = ""
        primiA = ""
        secondiA = ""
        ChiaveO = ""
        gradO = ""
        primiO = ""
        secondiO = ""
        ' Alternate text and fixed pixel size used for every photo img tag in the descriptions.
        btnPhoto = "picture"
        imgw = 400
        imgh = 280

        ' Localised labels for the description lines, loaded once before the loops.
        dbPR = MsgLoader.GetMsg(604)
        dbPC = MsgLoader.GetMsg(10154)
        dbPD = MsgLoader.GetMsg(10155)
        dbPX = MsgLoader.GetMsg(10182)
        dbPY = MsgLoader.GetMsg(10156)
        dbPZ = MsgLoader.GetMsg(10157)
        dbQUOTA = MsgLoader.GetMsg(10158)
        dbCODE = MsgLoader.GetMsg(10159)
        dbHSTA = MsgLoader.GetMsg(10160)
        dbGPS = MsgLoader.GetMsg(10166)
        dbPS = MsgLoader.GetMsg(10163)

        Dim nPGPS As Integer = 0
        Dim nFoto As Integer = 0

        Dim Ptrans As CubeDoc.CubePuntoTopo

        Dim numAlfa As String
        Dim stringaPG As String

        Dim ok As Boolean

        Dim tx, ty, tz, rx, ry, rz, ds, dm, rxDM, ryDM, rzDM, txDM, tyDM, tzDM As Double

        Dim active As Boolean = True

        Dim aMagg, aMin As Double
        Dim ecc As Double

        Dim LL0 As Double
        Dim LAT0 As Double
        Dim Q0 As Double

        Dim xg As Double
        Dim yg As Double
        Dim zg As Double

        Dim xg7P As Double
        Dim yg7P As Double
        Dim zg7P As Double

        Dim nPunti As Integer


        ' Field books and their GPS bases are indexed from 1, with slot 0 unused. A book whose
        ' PuntiGPS array is missing gives nPunti = 0 and is skipped.
        For i1 = 1 To LibrettiMisure.GetUpperBound(0)
            Try
                nPunti = LibrettiMisure(i1).PuntiGPS.GetUpperBound(0)
            Catch ex As Exception
                nPunti = 0
            End Try

            For n = 1 To nPunti
                'INSERIMENTO PuntiGPS
                For n1 = 1 To LibrettiMisure(i1).PuntiGPS(n).gpsNomiP.GetUpperBound(0)
                    ' GpsValido(n1) is the index of the linked topo point; only GPS points whose
                    ' topo point has a name are exported.
                    If CPTpl.PointByIndex(LibrettiMisure(i1).PuntiGPS(n).GpsValido(n1)).Nome <> "" Then

                        lat = LibrettiMisure(i1).PuntiGPS(n).gpsCoordg(n1).Lat
                        lon = LibrettiMisure(i1).PuntiGPS(n).gpsCoordg(n1).Lon
                        Altitudine = LibrettiMisure(i1).PuntiGPS(n).gpsCoordg(n1).Alt


                        Writer.WriteLine("  <Placemark>")
                        Writer.WriteLine("    <name>" & LibrettiMisure(i1).PuntiGPS(n).gpsNomiP(n1) & "</name>")
                        Writer.WriteLine("    <description>")

                        Writer.WriteLine("    <p>" & dbPR & ": " & LibrettiMisure(i1).PuntiGPS(n).gpsNomiP(n1) & "</p>")
                        If LibrettiMisure(i1).PuntiGPS(n).gpsCodeP(n1) <> "" Then
                            Writer.WriteLine("    <p>" & dbPC & ": " & LibrettiMisure(i1).PuntiGPS(n).gpsCodeP(n1) & "</p>")
                        End If

                        ' Latitude and longitude are split into degree, minute, second and
                        ' hemisphere strings and joined, for example 45°12'30.5"N.
                        Call Geodesia.EstraeStringheLatitudine(lat, ChiaveA, gradA, primiA, secondiA)
                        numAlfa = gradA + "°" + primiA + "'" + secondiA + """" + ChiaveA
                        'PARENTESI SUL RISULTATO
                        Call Geodesia.EstraeStringheLongitudine(lon, ChiaveO, gradO, primiO, secondiO)
                        stringaPG = gradO + "°" + primiO + "'" + secondiO + """" + ChiaveO
                        'PARENTESI SUL RISULTATO
                        Writer.WriteLine("    <p>" & dbPD & ": " & numAlfa & "</p>")
                        Writer.WriteLine("    <p>" & dbPX & ": " & stringaPG & "</p>")
                        Writer.WriteLine("    <p>" & dbPY & ": " & MyOutFormat(Altitudine, dec_quota, 0) & "</p>")
                        Writer.WriteLine("    <p>" & dbPZ & ": " & MyOutFormat(LibrettiMisure(i1).PuntiGPS(n).gpsCoord(n1).x, var_global.dec_coord, 0) & "</p>")
                        Writer.WriteLine("    <p>" & dbQUOTA & ": " & MyOutFormat(LibrettiMisure(i1).PuntiGPS(n).gpsCoord(n1).y, var_global.dec_coord, 0) & "</p>")
                        Writer.WriteLine("    <p>" & dbCODE & ": " & MyOutFormat(LibrettiMisure(i1).PuntiGPS(n).gpsCoord(n1).z, var_global.dec_quota, 0) & "</p>")

                        ' Sums GPS altitude minus local height. For example, 150.30 - 102.10 and
                        ' 148.90 - 100.90 add 48.20 and 48.00, which averages to 48.10 after the
                        ' loop.
                        Qsep += Altitudine - LibrettiMisure(i1).PuntiGPS(n).gpsCoord(n1).z
                        nPGPS += 1
                        If expGPSDATA Then
                            Writer.WriteLine("    <p>" & MsgLoader.GetMsg(15116) & "</p>")
                            Writer.WriteLine("    <p>" & dbHSTA & ": " & MyOutFormat(LibrettiMisure(i1).PuntiGPS(n).gpsHantenna(n1), "0.000", 0) & "</p>")
                            Writer.WriteLine("    <p>Status: " & LibrettiMisure(i1).PuntiGPS(n).gpsStatus(n1) & "</p>")
                            Writer.WriteLine("    <p>" & dbPS & ": " & LibrettiMisure(i1).PuntiGPS(n).gpsSat(n1).ToString & "</p>")
                            Writer.WriteLine("    <p>PDOP: " & MyOutFormat(LibrettiMisure(i1).PuntiGPS(n).gpsPdop(n1), "0.0", 0) & "</p>")
                            Writer.WriteLine("    <p>HDOP: " & MyOutFormat(LibrettiMisure(i1).PuntiGPS(n).gpsHdop(n1), "0.0", 0) & "</p>")
                            Writer.WriteLine("    <p>VDOP: " & MyOutFormat(LibrettiMisure(i1).PuntiGPS(n).gpsVdop(n1), "0.0", 0) & "</p>")
                            Writer.WriteLine("    <p>StandardDeviationLat: " & MyOutFormat(LibrettiMisure(i1).PuntiGPS(n).GpsErr(n1).x, var_global.dec_coord, 0) & "</p>")
                            Writer.WriteLine("    <p>StandardDeviationLon: " & MyOutFormat(LibrettiMisure(i1).PuntiGPS(n).GpsErr(n1).y, var_global.dec_coord, 0) & "</p>")
                            Writer.WriteLine("    <p>StandardDeviationAlt: " & MyOutFormat(LibrettiMisure(i1).PuntiGPS(n).GpsErr(n1).z, var_global.dec_coord, 0) & "</p>")
                            Writer.WriteLine("    <p>" & dbGPS & ": " & LibrettiMisure(i1).PuntiGPS(n).gpsLocalTime(n1) & "</p>")
                            Writer.WriteLine("    <p>StarWeek: " & LibrettiMisure(i1).PuntiGPS(n).gpsStartWeek(n1).ToString & "</p>")
                            Writer.WriteLine("    <p>StartSeconds: " & MyOutFormat(LibrettiMisure(i1).PuntiGPS(n).gpsStartSeconds(n1), "0.000", 0) & "</p>")
                            Writer.WriteLine("    <p>EndWeek: " & LibrettiMisure(i1).PuntiGPS(n).gpsEndWeek(n1).ToString & "</p>")
                            Writer.WriteLine("    <p>EndSeconds: " & MyOutFormat(LibrettiMisure(i1).PuntiGPS(n).gpsEndSeconds(n1), "0.000", 0) & "</p>")
                        End If

                        ' Database fields are appended only for points flagged with a record
                        ' (gpsScheda > 0).
                        If expDB Then
                            If LibrettiMisure(i1).PuntiGPS(n).gpsScheda(n1) > 0 Then
                                Try
                                    ' A missing GPSDataBase array makes GetUpperBound throw; nVal
                                    ' = 0 then skips the loop.
                                    nVal = GPSDataBase.GetUpperBound(0)
                                Catch ex As Exception
                                    nVal = 0
                                End Try

                                For nVar As Integer = 1 To nVal
                                    ' A record belongs to this point when field book, base and
                                    ' point indices all match and Tipo is 0; records with Delete
                                    ' set are ignored.
                                    If i1 = GPSDataBase(nVar).IndLibretto And n = GPSDataBase(nVar).IndBase And _
                                    n1 = GPSDataBase(nVar).IndPunto And GPSDataBase(nVar).Tipo = 0 Then
                                        If GPSDataBase(nVar).Delete = 0 Then
                                            infp = GPSDataBase(nVar)
                                            risp = GPSDataBase(nVar).Risposta

                                            ' estrai returns the count of "|"-separated parts and
                                            ' fills the shared StrEstr array. The values must be
                                            ' copied before Titolo is split, because the second
                                            ' call overwrites StrEstr.
                                            n2 = estrai("|", risp)
                                            If n2 > 0 Then
                                                ReDim StrValori(n2 - 1)
                                                For i = 1 To n2
                                                    StrValori(i - 1) = StrEstr(i - 1)
                                                Next i

                                                Titolo = GPSDataBase(nVar).Titolo
                                                n2 = estrai("|", Titolo)
                                                ReDim StrCampi(n2 - 1)
                                                For i = 1 To n2
                                                    StrCampi(i - 1) = StrEstr(i - 1)
                                                Next i

                                                Writer.WriteLine("    <p>*** DATABASE ***</p>")
                                                ' Field names and values are paired by position, and
                                                ' the number of titles sets how many lines are
                                                ' written.
                                                For i = 1 To n2
                                                    Writer.WriteLine("    <p>" & StrCampi(i - 1) & ": " & StrValori(i - 1) & "</p>")
                                                Next i

                                            End If
                                        End If
                                    End If
                                Next

                            End If

                        End If


                        ' Photos are attached only when the point is flagged with one (gpsPhoto >
                        ' 0); the heading line is written even when no GPSPhoto entry matches.
                        If expFoto Then
                            If LibrettiMisure(i1).PuntiGPS(n).gpsPhoto(n1) > 0 Then
                                Try
                                    nVal = GPSPhoto.GetUpperBound(0)
                                Catch ex As Exception
                                    nVal = 0
                                End Try
                                Writer.WriteLine("    <p>" & MsgLoader.GetMsg(15114) & "</p>")
                                For nVar As Integer = 1 To nVal
                                    If GPSPhoto(nVar).IndLibretto = i1 And GPSPhoto(nVar).IndBase = n And GPSPhoto(nVar).IndPunto = n1 Then
                                        If GPSPhoto(nVar).Delete = 0 Then
                                            ' Lowercases the path and strips the photo folder with
                                            ' either slash. For example, D:\Foto\IMG_01.JPG with
                                            ' folder D:\Foto gives img_01.jpg.
                                            NomeImg = Replace(Replace(GPSPhoto(nVar).Photo.ToLower, CartellaFoto.ToLower & "\", ""), CartellaFoto.ToLower & "/", "")
                                            Dim strFoto As String = GPSPhoto(nVar).Photo
                                            ' When the KMZ folder differs from the photo folder
                                            ' (ignoring case), the photo is copied there under its
                                            ' short name, replacing any older copy, so Comprimi
                                            ' can find it by that name.
                                            If CartellaKMZ.ToLower <> CartellaFoto.ToLower Then
                                                strFoto = IO.Path.Combine(CartellaKMZ, NomeImg)
                                                If File.Exists(strFoto) Then File.Delete(strFoto)
                                                File.Copy(GPSPhoto(nVar).Photo, strFoto)
                                            End If

                                            Writer.WriteLine("    <p>" & NomeImg & "</p>")
                                            ' The src is the bare lowercase name, so it resolves
                                            ' against the photo stored at the root of the KMZ.
                                            Writer.WriteLine("<img src=""" & LCase(NomeImg) & """ alt=""" & btnPhoto & """ width=""" & imgw.ToString & """ height=""" & imgh.ToString & """ />")

                                            nFoto += 1

                                            ' Listafoto is rebuilt from index 0 on each call and
                                            ' grown one slot per photo; Comprimi reads it to add
                                            ' the photos to the archive.
                                            ReDim Preserve Listafoto(nFoto - 1)
                                            Listafoto(nFoto - 1) = NomeImg
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        Writer.WriteLine("    </description>")
                        Writer.WriteLine("     <Point>")
                        Writer.WriteLine("       " & AltitudeMode(TipoAlti))
                        ' GPS points are written as longitude, latitude, altitude straight from
                        ' the stored record, with no reprojection.
                        Writer.WriteLine("      <coordinates>" & lon.ToString.Trim.Replace(",", ".") & "," & lat.ToString.Trim.Replace(",", ".") & "," & MyOutFormat(Altitudine, dec_coord, 0) & "</coordinates>")
                        Writer.WriteLine("    </Point>")
                        Writer.WriteLine("  </Placemark>")
                    End If
                Next
            Next
        Next

        ' Turns the sum into a mean. With no GPS points, Qsep keeps the value it came in with, so
        ' there is no division by zero.
        If nPGPS > 0 Then
            Qsep /= nPGPS
        End If

        ok = False
        ' The second pass runs only when the document has a reference system, because the
        ' remaining points are in map coordinates and must be projected.
        If refSys.refSysType <> CubeRefSys.RefSysTypeEnum.NONE Then
            tx = Geodesia.DatumR.Tx
            ty = Geodesia.DatumR.Ty
            tz = Geodesia.DatumR.Tz
            ' Same datum set-up as in InsertCADToKML: rotations from arc-seconds to radians, the
            ' ppm scale inverted, and all parameters negated.
            rx = Geodesia.DatumR.Rx / 3600 * Math.PI / 180 '"->rad
            ry = Geodesia.DatumR.Ry / 3600 * Math.PI / 180
            rz = Geodesia.DatumR.Rz / 3600 * Math.PI / 180
            dm = 1 + Geodesia.DatumR.Fs / 1000000
            ds = 1 / dm

            rxDM = -rx
            ryDM = -ry
            rzDM = -rz
            txDM = -tx
            tyDM = -ty
            tzDM = -tz

            aMagg = Geodesia.AsseMaggiore
            aMin = Geodesia.AsseMinore
            ecc = Geodesia.eNinCorso

            If refSys.gps_predef.Ellissoide = "WGS 84" Then active = False

            LL0 = 0.0
            LAT0 = 0.0
            Q0 = 0.0

            xg = 0.0
            yg = 0.0
            zg = 0.0

            xg7P = 0.0
            yg7P = 0.0
            zg7P = 0.0

            For i = 1 To CPTpl.GetCount
                Ptrans = CPTpl.PointByIndex(i)

                ' Only named points on visible layers are considered.
                If cgls.LayerByIndex(Ptrans.Layer).visibile And Ptrans.Nome <> "" Then
                    ok = False
                    ' A point whose idLibretto equals any field-book index from 1 up is skipped,
                    ' so only points not tied to a field book are written here.
                    For nLib As Integer = 1 To LibrettiMisure.GetUpperBound(0)
                        If Ptrans.idLibretto = nLib Then
                            ok = True
                            Exit For
                        End If
                    Next
                    If ok = False Then
                        xg = Ptrans.Pos.x
                        yg = Ptrans.Pos.y
                        Altitudine = Ptrans.Pos.z

                        ' The height is converted first and Qsep is added afterwards;
                        ' InsertCADToKML adds Qsep before the conversion instead.
                        Geodesia.Da_Cartografiche_a_Geografiche(refSys.gps_predef, xg, yg, Altitudine, LL0, LAT0, Altitudine, True)
                        Q0 = Altitudine + Qsep

                        If active Then
                            Geodesia.Da_Geografiche_a_Geocentriche(LL0, LAT0, Q0, xg7P, yg7P, zg7P, aMagg, ecc)
                            Geodesia.Calcola_con_7Parametri_Inverso(xg7P, yg7P, zg7P, xg, yg, zg, ds, txDM, tyDM, tzDM, rxDM, ryDM, rzDM)
                            Geodesia.Da_Geocentriche_a_Geografiche(xg, yg, zg, LL0, LAT0, Q0, eWGS, AsseMinoreWGS, AsseMaggioreWGS)
                        End If

                        Writer.WriteLine("  <Placemark>")
                        Writer.WriteLine("    <name>" & Ptrans.Nome & "</name>")
                        Writer.WriteLine("    <description>" & Ptrans.Descrizione & "</description>")
                        Writer.WriteLine("     <Point>")
                        Writer.WriteLine("       " & AltitudeMode(TipoAlti))
                        ' Radians become degrees with dot decimals, written as LAT0, LL0 and then
                        ' the height Q0 formatted with dec_coord decimals.
                        Writer.WriteLine("      <coordinates>" & (LAT0 * 180 / Math.PI).ToString.Trim.Replace(",", ".") & "," & (LL0 * 180 / Math.PI).ToString.Trim.Replace(",", ".") & "," & MyOutFormat(Q0, dec_coord, 0) & "</coordinates>")
                        Writer.WriteLine("    </Point>")
                        Writer.WriteLine("  </Placemark>")
                    End If
                End If
            Next
        End If


        fGPS = Nothing

    End Sub

End Class
