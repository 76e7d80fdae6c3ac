' Converts coordinates between GPS positions (ECEF or latitude, longitude and ellipsoidal height
' in degrees) and the grid coordinates of a configured reference system, and stores that system in
' a small delimited text file. The settings sit in a nested RefSysParams object, and
' SetRefSysParams must be called on it before converting, because it derives the radian projection
' parameters, the Italian grid index, the cadastral origin index and the geoid flag that the
' conversions read. Each public conversion dispatches on the system type to a
' predefined-projection branch or to a local tangent-plane branch. ReadFromFile parses what
' WriteOnFile writes and ends by calling SetRefSysParams.
Imports System.IO

Imports RefSystemDatum
Imports RefSystemDatum.Geodesia
Imports AppSharedCS

''' <summary>
''' Class to convert GPS coordinates to grid coords and vice versa
''' </summary>
Public Class CubeRefSys
    Implements IDisposable

    ''' <summary>
    ''' Only rstPredefined and rstLocal have conversion branches below; any other value makes the
    ''' conversion dispatchers return False without computing anything.
    ''' </summary>
    Enum RefSysTypeEnum
        rstPredefined
        rstCustom
        rstLocal
        ' Tipi che il programma confronta ma che il documento non assume mai (nessun sistema,
        ' sistema da immagine raster, Gauss-Boaga su tutti i fusi).
        NONE
        Immagine_Raster
        SIST_GAUSS_BOAGA_ALL
    End Enum

    ''' <summary>
    ''' Holds both parameter sets side by side, a predefined projection and a local tangent-plane
    ''' origin; refSysType decides which one the conversions use.
    ''' </summary>
    Class RefSysParams
        Public refSysType As RefSysTypeEnum
        Public isDefaultRefSys As Boolean
        Public gps_predef As ReferenceSystem
        Public gps_local As VariabiliSistemaLocaleGPS

        ''' <summary>
        ''' Every new instance starts flagged as default and with both parameter sets filled with
        ''' defaults, so it can convert after SetRefSysParams even if the caller sets nothing else.
        ''' </summary>
        Sub New(rsType As RefSysTypeEnum)
            refSysType = rsType
            isDefaultRefSys = True
            gps_predef = New ReferenceSystem()
            InitPredefinedParams()
            gps_local = New VariabiliSistemaLocaleGPS()
            InitLocalParams()
        End Sub

        ''' <summary>
        ''' Resets the predefined system to UTM zone 32N on WGS 84, angles in degrees. Long0 = 9 is
        ''' the central meridian that EnableAutoZoneUTMWGS84 derives for zone 32: (32 - 31) * 6 + 3
        ''' = 9. SetRefSysParams later copies these angles into ProiezioneRL in radians.
        ''' </summary>
        Public Sub InitPredefinedParams()
            gps_predef.Reset()

            gps_predef.NomePaese = "World"
            gps_predef.Proiezione = "UTM zone 32N"
            gps_predef.Datum = "WGS 84"
            gps_predef.Ellissoide = "WGS 84"
            gps_predef.NomeGeoide = ""
            gps_predef.ProiezioneCatastoItaliano = ""
            gps_predef.GrigliatoPaese = ""
            gps_predef.MisuraDati = 0
            gps_predef.Origine_Destinazione = RefSystemDatum.Geodesia.GridTrasformation.FromETRF2000toETRF89

            gps_predef.ProiezioneR.NomeTrasformazione = "TransversalMercator"
            gps_predef.ProiezioneR.Meridiano = "Greenwich"
            gps_predef.ProiezioneR.NumeroProiezione = 9807
            gps_predef.ProiezioneR.FattoreScala = 0.9996
            gps_predef.ProiezioneR.Est0 = 500000
            gps_predef.ProiezioneR.Nord0 = 0
            gps_predef.ProiezioneR.Long0 = 9
            gps_predef.ProiezioneR.Lat0 = 0
            gps_predef.ProiezioneR.Pnord = 0
            gps_predef.ProiezioneR.Psud = 0
            gps_predef.ProiezioneR.Az = 0
            gps_predef.ProiezioneR.RectG = 0
            gps_predef.ProiezioneR.MeridianoLong = 0
            gps_predef.ProiezioneR.TipoMisura = 9001
            gps_predef.ProiezioneR.StatePlane = 0
        End Sub

        ''' <summary>
        ''' Sets a local origin at 45 N, 9 E with zero false easting, northing and heights, no
        ''' geoid, the WGS 84 semi-axes, and both tangent-plane modes switched off.
        ''' </summary>
        Public Sub InitLocalParams()
            gps_local.NomePunto = ""
            gps_local.EstPt = 0#
            gps_local.NordPt = 0#
            gps_local.QuotaPt = 0#
            gps_local.LatPt = 45.0#
            gps_local.LonPt = 9.0#
            gps_local.hEllPt = 0#
            gps_local.Geoide = "Null"
            gps_local.Elissoide = "WGS 84"
            gps_local.AsseMaggiore = 6378137
            gps_local.AsseMinore = 6356752.3142
            gps_local.QuotaMedia = 0
            gps_local.GeodeticheRettQuotaZero = True
            gps_local.GeodeticheRettInQuota = False
            gps_local.PianoTangPolare = False
            gps_local.PianoTangOrto = False
        End Sub

        ''' <summary>
        ''' The constructor first fills the new object with defaults, which are then replaced by
        ''' clones of this instance's two parameter sets, so the copy shares no parameter objects
        ''' with the source.
        ''' </summary>
        Public Function Clone() As RefSysParams
            Dim cloned As New RefSysParams(Me.refSysType)
            cloned.isDefaultRefSys = Me.isDefaultRefSys
            cloned.gps_predef = Me.gps_predef.Clone()
            cloned.gps_local = Me.gps_local.Clone()
            Return cloned
        End Function

        ''' <summary>
        ''' Replaces the predefined system with the WGS 84 UTM zone containing the given point, but
        ''' only when forced, when the current system is still the default, or when country,
        ''' projection, datum or ellipsoid is empty. Returns True if it replaced the system and
        ''' False if the existing one was kept unchanged.
        ''' </summary>
        Public Function EnableAutoZoneUTMWGS84(ByVal Latitudine As Double, ByVal Longitudine As Double, Optional forceUTM As Boolean = False) As Boolean
            ' Worked example: longitude 9.2 gives Int(1.53) + 31 = zone 32; longitude -3 gives
            ' Int(-0.5) = -1, so zone 30. A latitude of 0 counts as north.
            If forceUTM = True Or Me.isDefaultRefSys Or Me.gps_predef.NomePaese = "" Or Me.gps_predef.Proiezione = "" Or Me.gps_predef.Datum = "" Or Me.gps_predef.Ellissoide = "" Then
                InitPredefinedParams()
                ' Clearing the default flag means a later call without forceUTM keeps the zone
                ' chosen here.
                Me.isDefaultRefSys = False
                gps_predef.NomePaese = "World"
                gps_predef.Datum = "WGS 84"
                ' ricava la zona
                Dim s_zone As String = Trim((Int(Longitudine / 6) + 31).ToString)
                'ricava la proiezione
                Dim p As String = "UTM zone " & s_zone
                ' completa la proiezione 
                If Latitudine >= 0 Then
                    p = p & "N"
                Else
                    p = p & "S"
                End If

                gps_predef.Proiezione = p
                gps_predef.Ellissoide = "WGS 84"

                'inserisce i parametri nella finestra della proiezione
                gps_predef.ProiezioneR.Est0 = 500000
                gps_predef.ProiezioneR.Nord0 = 0
                ' Southern zones use a false northing of 10,000,000 m so that northings stay
                ' positive south of the equator.
                If Latitudine < 0 Then gps_predef.ProiezioneR.Nord0 = 10000000
                ' Central meridian of the zone: zone 32 gives 9 degrees, zone 30 gives (30 - 31) *
                ' 6 + 3 = -3 degrees.
                gps_predef.ProiezioneR.Long0 = (Val(s_zone) - 31) * 6 + 3

                Return True
            Else
                Return False
            End If
        End Function
    End Class

    ''' <summary>
    ''' Defaults to a predefined system, which is UTM 32N on WGS 84 until SetRefSysParams is called.
    ''' </summary>
    Public Sub New()
        Me.New(RefSysTypeEnum.rstPredefined)
    End Sub

    ''' <summary>
    ''' Grid and cadastral indexes start at -1 and the geoid is off, so nothing derived is used
    ''' until SetRefSysParams fills them in.
    ''' </summary>
    Public Sub New(rsType As RefSysTypeEnum)
        Me.mStrDataFolder = AppSharedCS.AppParameterSet.GetDataFolder()
        Me.mParams = New RefSysParams(rsType)
        mUsaGrigliatoItaliano = False
        Me.mGridInd = -1
        Me.mIndCatasto = -1
        Me.mUseGeoid = False
    End Sub

    ''' <summary>
    ''' Copies the parameters by value through Clone and copies the derived state, so the copy
    ''' converts the same way as the source without calling SetRefSysParams again.
    ''' </summary>
    Public Sub New(other As CubeRefSys)
        Me.mParams = other.mParams.Clone()
        Me.mUsaGrigliatoItaliano = other.mUsaGrigliatoItaliano
        Me.mGridInd = other.mGridInd
        Me.mIndCatasto = other.mIndCatasto
        Me.mUseGeoid = other.mUseGeoid
    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Set on the first Dispose so that later calls do nothing more.
    ''' </summary>
    Private disposed As Boolean = False      ' To detect redundant calls.

    ''' <summary>
    ''' Releasing mParams ends the object's use: every conversion and accessor reads mParams.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                Me.mParams = Nothing
            End If
        End If
        Me.disposed = True
    End Sub

#Region " IDisposable Support "

    ''' <summary>
    ''' Standard dispose pattern: the real cleanup goes through Dispose(True), and finalization is
    ''' then suppressed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
#End Region

    ''' <summary>
    ''' Default location of the settings file under the machine-wide application data folder;
    ''' ReadFromFile and WriteOnFile overwrite iniRefSys with the path they are given.
    ''' </summary>
    Public programDataFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
    Public iniRefSys As String = programDataFolder & "\ObsatoSrl\CubeMgrRefSys.ini"

    ''' <summary>
    ''' Data folder taken at construction; SetRefSysParams reads the cadastral origin list from it.
    ''' </summary>
    Private mStrDataFolder As String

    ''' <summary>
    ''' Live parameter set. SetRefSysParams stores its own clone here, so a caller's object never
    ''' becomes this field through that method.
    ''' </summary>
    Private mParams As RefSysParams
    ''' <summary>
    ''' True when a country grid is named, which sends conversions through the Italian IGM grid
    ''' instead of the plain projection.
    ''' </summary>
    Private mUsaGrigliatoItaliano As Boolean
    ''' <summary>
    ''' Index of the loaded country grid, used to look the grid up again during conversions; -1
    ''' until a grid is loaded.
    ''' </summary>
    Private mGridInd As Integer
    ''' <summary>
    ''' One-based index into CatastoItaliano of the chosen cadastral origin; stays unchanged when no
    ''' origin name matches.
    ''' </summary>
    Private mIndCatasto As Integer
    ''' <summary>
    ''' True only when SetGeoide accepted the configured geoid file; when it is False, heights are
    ''' left without geoid undulation.
    ''' </summary>
    Private mUseGeoid As Boolean

    Function GetRefSysType() As RefSysTypeEnum
        Return Me.mParams.refSysType
    End Function

    ''' <summary>
    ''' With getClone False the live object is returned, and edits to it skip the radian parameters,
    ''' grid and geoid that SetRefSysParams derives; pass the edited object back through
    ''' SetRefSysParams to bring them up to date.
    ''' </summary>
    Function GetRefSysParams(Optional ByRef getClone As Boolean = True) As RefSysParams
        If getClone = False Then
            Return Me.mParams
        Else
            Return Me.mParams.Clone()
        End If
    End Function

    ''' <summary>
    ''' Installs a new system and derives everything the conversions need from it. The passed object
    ''' is cloned, so later edits by the caller have no effect here.
    ''' </summary>
    Sub SetRefSysParams(ByVal params As RefSysParams)
        mParams = params.Clone()
        ' A system set explicitly is no longer the default, so EnableAutoZoneUTMWGS84 will leave
        ' it alone unless forced.
        mParams.isDefaultRefSys = False

        ' Reset first so that a geoid from the previous system does not stay active when the new
        ' one names none or fails to load it.
        mUseGeoid = False
        'qui popola i campi del coefficiente di scala per le proiezioni TM e UTM
        Select Case mParams.refSysType
            Case RefSysTypeEnum.rstPredefined
                ' Fills ellipsoid and projection details from the named country, projection and
                ' datum; when either name is empty, the values already in gps_predef are kept as
                ' they are.
                If mParams.gps_predef.Proiezione <> "" And mParams.gps_predef.Datum <> "" Then
                    'qui si va a trovare i parametri di ellissoide, proiezione, eccetera
                    Geodesia.LeggeDatumProiezioni(mParams.gps_predef.NomePaese, mParams.gps_predef.Proiezione, mParams.gps_predef.Datum, mParams.gps_predef)

                End If
                ' The projection code reads radians from ProiezioneRL, while ProiezioneR keeps
                ' degrees; for example, Long0 = 9 becomes 0.15708 rad.
                mParams.gps_predef.ProiezioneRL.Lat0 = mParams.gps_predef.ProiezioneR.Lat0 * Math.PI / 180
                mParams.gps_predef.ProiezioneRL.Long0 = mParams.gps_predef.ProiezioneR.Long0 * Math.PI / 180
                mParams.gps_predef.ProiezioneRL.Psud = mParams.gps_predef.ProiezioneR.Psud * Math.PI / 180
                mParams.gps_predef.ProiezioneRL.Pnord = mParams.gps_predef.ProiezioneR.Pnord * Math.PI / 180
                mParams.gps_predef.ProiezioneRL.Az = mParams.gps_predef.ProiezioneR.Az * Math.PI / 180
                mParams.gps_predef.ProiezioneRL.RectG = mParams.gps_predef.ProiezioneR.RectG * Math.PI / 180

                ' Run after the radian fields are set, since it works from the completed
                ' gps_predef.
                Geodesia.SceltaProiezione(mParams.gps_predef)

                If mParams.gps_predef.GrigliatoPaese <> "" Then
                    ' mGridInd is handed to the loader and then used later by
                    ' GetGrigliatoIGMByIndex to fetch the same grid.
                    CubeRefSysItaly.CaricaGrigliatoItaliano(mParams.gps_predef.GrigliatoPaese, Me.mGridInd)
                    mUsaGrigliatoItaliano = True
                Else
                    mUsaGrigliatoItaliano = False
                End If

                ' A cadastral projection is resolved by name to an origin in CatastoItaliano, and
                ' that list is loaded from disk if it is empty.
                If mParams.gps_predef.ProiezioneCatastoItaliano <> "" Then
                    Dim ub As Integer
                    Try
                        ' GetUpperBound throws when the array was never allocated; that case is
                        ' treated as empty (ub = 0).
                        ub = mParams.gps_predef.CatastoItaliano.GetUpperBound(0)
                    Catch ex As Exception
                        ub = 0
                    End Try
                    If ub = 0 Then
                        Dim c As Integer = 0
                        'e cerca comunque nella lista delle origini catasto
                        Dim fileName = mStrDataFolder & "ListaOriginiBessel.fg1"
                        ' Each record in the origin list takes five lines: name, latitude text,
                        ' longitude text, origin type, and "dx,dy".
                        Dim reader As New StreamReader(fileName, System.Text.Encoding.Default)
                        While reader.EndOfStream = False
                            ' c is incremented before ReDim, so records start at index 1 and
                            ' element 0 stays unused; the search below also starts at 1.
                            c = c + 1

                            ReDim Preserve mParams.gps_predef.CatastoItaliano(c)
                            mParams.gps_predef.CatastoItaliano(c).Nomeorigine = reader.ReadLine()
                            mParams.gps_predef.CatastoItaliano(c).latS = reader.ReadLine()
                            mParams.gps_predef.CatastoItaliano(c).LonS = reader.ReadLine()
                            Dim lat As Double, lon As Double
                            ' The hemisphere letters N and E are appended before parsing, so the
                            ' file's latitudes and longitudes are read as north and east.
                            Geodesia.EstraeLatLonDec(mParams.gps_predef.CatastoItaliano(c).latS & "N", lat, mParams.gps_predef.CatastoItaliano(c).LonS & "E", lon)
                            mParams.gps_predef.CatastoItaliano(c).Latitudine = lat
                            mParams.gps_predef.CatastoItaliano(c).Longitudine = lon
                            mParams.gps_predef.CatastoItaliano(c).TipoOrigine = Short.Parse(reader.ReadLine())
                            ' Val reads each part up to the first character it cannot parse, so
                            ' "12.5,-3" gives Dx = 12.5 and Dy = -3.
                            Dim dx_dy As String() = Split(reader.ReadLine(), ",")
                            mParams.gps_predef.CatastoItaliano(c).Dx = Val(dx_dy(0))
                            mParams.gps_predef.CatastoItaliano(c).Dy = Val(dx_dy(1))

                            mParams.gps_predef.CatastoItaliano(c).Delete = 0
                        End While
                        ' Taken again after loading, so the search below covers the records just
                        ' read; it stays 0 if the file was empty.
                        ub = mParams.gps_predef.CatastoItaliano.GetUpperBound(0)
                        reader.Close()
                        reader.Dispose()
                    End If

                    ' The first exact name match wins; when nothing matches, mIndCatasto keeps its
                    ' previous value.
                    For k = 1 To ub
                        If mParams.gps_predef.CatastoItaliano(k).Nomeorigine = mParams.gps_predef.ProiezioneCatastoItaliano Then
                            mIndCatasto = k
                            Exit For
                        End If
                    Next
                End If

                ' An empty name and the literal "Null" both mean no geoid.
                If mParams.gps_predef.NomeGeoide <> "" And mParams.gps_predef.NomeGeoide <> "Null" Then
                    'lettura geoide
                    If String.IsNullOrEmpty(IO.Path.GetDirectoryName(mParams.gps_predef.NomeGeoide)) Then
                        ' A bare file name with no directory is looked up in the Geoids subfolder
                        ' of the data folder, and the stored name is replaced with the full path.
                        Dim folder As String = AppSharedCS.AppParameterSet.GetDataFolder() & "Geoids\"
                        mParams.gps_predef.NomeGeoide = folder & mParams.gps_predef.NomeGeoide
                    End If
                    mUseGeoid = GeoidesOffice.SetGeoide(mParams.gps_predef.NomeGeoide)

                End If

            ' The local system needs only its geoid resolved here; its ellipsoid and origin values
            ' are read directly each time a point is converted.
            Case RefSysTypeEnum.rstLocal
                If mParams.gps_local.Geoide <> "" And mParams.gps_local.Geoide <> "Null" Then
                    If String.IsNullOrEmpty(IO.Path.GetDirectoryName(mParams.gps_local.Geoide)) Then
                        Dim folder As String = AppSharedCS.AppParameterSet.GetDataFolder() & "Geoids\"
                        mParams.gps_local.Geoide = folder & mParams.gps_local.Geoide
                    End If
                    mUseGeoid = GeoidesOffice.SetGeoide(mParams.gps_local.Geoide)
                End If

            ' No derivation for custom systems; the conversions return False for them.
            Case RefSysTypeEnum.rstCustom

        End Select

    End Sub

    Function Clone() As CubeRefSys
        Return New CubeRefSys(Me)
    End Function

    ''' <summary>
    ''' Turns ECEF into geodetic latitude, longitude and height on fixed ellipsoid constants that do
    ''' not depend on mParams, converts the angles to degrees, and then runs the normal LLH path.
    ''' </summary>
    Function ConvertGPSECEFToGrid(ByRef ecefCoords As Types.co3d, ByRef gridCoords As Types.co3d) As Boolean
        Dim llhCoords As New Types.co3g

        Da_Geocentriche_a_Geografiche(ecefCoords.x, ecefCoords.y, ecefCoords.z, llhCoords.Lat, llhCoords.Lon, llhCoords.Alt, 0.006694379990141124, 6356752.31424518, 6378137.0)
        ' The geodetic routine returns radians, while ConvertGPSLLHToGrid expects degrees.
        llhCoords.toDegrees()

        Return ConvertGPSLLHToGrid(llhCoords, gridCoords, False)
    End Function

    ''' <summary>
    ''' Writes x, y and z only on success; on failure the caller's values stay as they were.
    ''' </summary>
    Function ConvertGPSECEFToGrid(ByRef ecefCoords As Types.co3d, ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean
        Dim gridCoords As New Types.co3d

        If ConvertGPSECEFToGrid(ecefCoords, gridCoords) Then
            x = gridCoords.x
            y = gridCoords.y
            z = gridCoords.z
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Projects degree LLH into the predefined grid, either through the plain projection or through
    ''' the Italian IGM grid, with an optional cadastral step at the end. The output starts as all
    ''' NaN and keeps NaN in any branch that does not compute it.
    ''' </summary>
    Private Function ConvertGPSLLHToGrid_Predef(ByRef llhCoords As Types.co3g, ByRef gridCoords As Types.co3d, Optional no7param As Boolean = False) As Boolean
        Dim res As Boolean = False
        Dim lat As Double = llhCoords.Lat * Math.PI / 180.0
        Dim lon As Double = llhCoords.Lon * Math.PI / 180.0
        Dim Alti As Double = llhCoords.Alt

        gridCoords.SetAllNaNs()

        'qui lancia la conversione di sistema di riferimento
        If mParams.gps_predef.NomePaese <> "Netherlands" Or mParams.gps_predef.Proiezione <> "RDNAPTRANS2008" Then
            If Not mUsaGrigliatoItaliano Then
                ' lat and lon are passed ByRef and copied back into llhCoords afterwards, so
                ' whatever the projection call leaves in them reaches the caller.
                Geodesia.Da_Geografiche_a_Cartesiane(mParams.gps_predef, mParams.gps_predef.NomePaese, lat, lon, Alti, gridCoords.x, gridCoords.y, gridCoords.z, no7param)
                'applica l'ondulazione del geoide
                If mUseGeoid Then
                    ' Uses the original degree coordinates and passes the grid height so the geoid
                    ' correction can be applied to it.
                    GeoidesOffice.LetturaGeoide(llhCoords.Lat, llhCoords.Lon, Alti, gridCoords.z)
                End If

                llhCoords.Lat = lat * 180 / Math.PI
                llhCoords.Lon = lon * 180 / Math.PI
                res = True

            Else
                ' When no grid is found at mGridInd, res stays False and the grid coordinates stay
                ' NaN.
                Dim grigliato As CubeRefSysIGMGrid = CubeRefSysItaly.GetGrigliatoIGMByIndex(mGridInd)
                If Not IsNothing(grigliato) Then
                    'prima trasformo in Wgs84_Etfr89

                    Dim ellWgs As Boolean = False
                    ' For an ED50 datum the flag is set before the Roma40 step; any datum whose
                    ' upper-cased name contains "ED50" matches.
                    If InStr(UCase(mParams.gps_predef.Datum), "ED50") <> 0 Then ellWgs = True

                    Dim x1 As Double, y1 As Double, z1 As Double
                    ' The original position is kept in x1, y1, z1 because the ETRF steps below
                    ' change llhCoords in place.
                    x1 = llhCoords.Lat
                    y1 = llhCoords.Lon
                    z1 = llhCoords.Alt

                    ' The forward direction uses the False flag; the inverse in
                    ' ConvertGridToGPSLLH_Predef uses True for this same setting.
                    If mParams.gps_predef.Origine_Destinazione = Geodesia.GridTrasformation.FromETRF2000toETRF89 Then
                        grigliato.TrasformaETRF2000_ETRF89(llhCoords.Lat, llhCoords.Lon, llhCoords.Alt, mGridInd, False)
                        z1 = llhCoords.Alt
                    End If
                    ' Only the height from the ETRF shift is kept: latitude and longitude go back
                    ' to the values saved in x1 and y1.
                    If mParams.gps_predef.Origine_Destinazione = Geodesia.GridTrasformation.FromETRF2000toETRF2000 Then
                        grigliato.TrasformaETRF2000_ETRF89(llhCoords.Lat, llhCoords.Lon, llhCoords.Alt, mGridInd, False)
                        z1 = llhCoords.Alt
                        llhCoords.Lat = x1
                        llhCoords.Lon = y1
                    End If
                    ' This direction also depends on the global Types.ConversionediCosa; when it
                    ' is False, the position passes to the Roma40 step without a shift.
                    If mParams.gps_predef.Origine_Destinazione = Geodesia.GridTrasformation.FromETRF89toETRF2000 Then
                        If Types.ConversionediCosa Then
                            grigliato.TrasformaETRF2000_ETRF89(llhCoords.Lat, llhCoords.Lon, llhCoords.Alt, mGridInd, True)
                            z1 = llhCoords.Alt
                        End If
                    End If

                    Dim tx As Double, ty As Double
                    ' Produces the grid-datum position in tx, ty (degrees) and writes the height
                    ' straight into gridCoords.z.
                    grigliato.TrasformaWGS84_Roma40(llhCoords.Lat, llhCoords.Lon, llhCoords.Alt, x1, y1, z1, mGridInd, mParams.gps_predef.Datum, ellWgs, tx, ty, gridCoords.z, False)
                    'ora però è etrf89 per cui passo alla cartesiana riproiettando, la ellissoidica rimane etrf89
                    lat = tx * Math.PI / 180.0
                    ' The radians are for the projection call, and the degrees written back to
                    ' llhCoords let the caller see the transformed position.
                    lon = ty * Math.PI / 180.0
                    llhCoords.Lat = tx
                    llhCoords.Lon = ty

                    Dim Ell As Double = 0
                    ' no7param is forced True because the grid has already changed the datum, and
                    ' the height from this call goes into a discarded local so the grid height set
                    ' above is kept.
                    Geodesia.Da_Geografiche_a_Cartesiane(mParams.gps_predef, mParams.gps_predef.NomePaese, lat, lon, Alti, gridCoords.x, gridCoords.y, Ell, True)
                    res = True
                End If
            End If 'modello standar o grigliato italiano

            ' Converts the Gauss result to Cassini-Soldner around the origin chosen in
            ' SetRefSysParams, in either branch.
            If mParams.gps_predef.ProiezioneCatastoItaliano <> "" Then
                Geodesia.da_Gauss_a_Cassini(mParams.gps_predef, gridCoords.x, gridCoords.y, mIndCatasto)

            End If
        End If
        Return res

    End Function

    ''' <summary>
    ''' Projects degree LLH onto a local plane centred on the configured origin point, with optional
    ''' polar or orthographic tangent-plane corrections, and then adds the false origin. Returns
    ''' False only for an invalid latitude or longitude.
    ''' </summary>
    Private Function ConvertGPSLLHToGrid_Local(ByRef llhCoords As Types.co3g, ByRef gridCoords As Types.co3d) As Boolean
        Dim res As Boolean = False
        If Not llhCoords.IsValidLL Then
            Return res
        End If

        Dim hEllPt As Double
        Dim LonPt As Double
        Dim LatPt As Double
        Dim Pest As Double
        Dim Pnord As Double
        Dim quotapt As Double
        Dim AsseMaggioreLoc As Double
        Dim AsseMinoreLoc As Double
        Dim R0 As Double = 0
        Dim Cosf0 As Double = 0
        Dim SinF0 As Double = 0
        Dim E02 As Double = 0
        Dim EE0 As Double = 0
        Dim K05 As Double = 0
        Dim K10 As Double = 0

        Dim Cosf12 As Double = 0
        Dim d1 As Double = 0
        Dim DE1 As Double = 0
        Dim DN1 As Double = 0
        Dim R1 As Double = 0
        Dim D1H As Double = 0
        Dim D2H As Double = 0
        Dim DE As Double = 0
        Dim DN As Double = 0
        Dim F5 As Double = 0
        Dim gflHeading As Double = 0
        Dim gflHeadingOrto As Double = 0
        Dim F12 As Double = 0
        Dim DF As Double = 0
        Dim DH As Double = 0
        Dim aQuotaPt As Double = 0
        Dim RK As Double = 0

        ' The origin's latitude and longitude go to radians; EstPt and NordPt are the grid values
        ' assigned to that origin.
        hEllPt = mParams.gps_local.hEllPt
        LonPt = mParams.gps_local.LonPt * Math.PI / 180
        LatPt = mParams.gps_local.LatPt * Math.PI / 180

        Pest = mParams.gps_local.EstPt
        Pnord = mParams.gps_local.NordPt
        ' Offset between local and ellipsoidal heights at the origin, taken before hEllPt may be
        ' replaced below. Example: QuotaPt 100 and hEllPt 148 give -48, so a point at ellipsoidal
        ' height 150 gets local height 102.
        quotapt = mParams.gps_local.QuotaPt - hEllPt

        ' In heights-in-plane mode the mean height replaces the origin height and raises the
        ' ellipsoid below.
        If mParams.gps_local.GeodeticheRettInQuota Then
            hEllPt = mParams.gps_local.QuotaMedia
        End If

        Dim AsseMaggioreB As Double = mParams.gps_local.AsseMaggiore
        Dim diffAssi As Double = mParams.gps_local.AsseMaggiore - mParams.gps_local.AsseMinore
        ' Inverse flattening a / (a - b); for the default axes, 6378137 / 21384.6858 is about
        ' 298.257. Equal axes give 0, which is treated as a sphere.
        Dim invSchiacciamento As Double = If(diffAssi <> 0, mParams.gps_local.AsseMaggiore / diffAssi, 0.0)
        ' Rebuilds the minor axis from the flattening, so raising the major axis keeps the same
        ' shape.
        Dim AsseMinoreB As Double = If(invSchiacciamento <> 0, AsseMaggioreB * (1 - 1 / invSchiacciamento), AsseMaggioreB)

        ' The raised ellipsoid keeps the base flattening with a semi-major axis of a + QuotaMedia.
        If mParams.gps_local.GeodeticheRettInQuota Then
            AsseMaggioreLoc = AsseMaggioreB + hEllPt
            AsseMinoreLoc = If(invSchiacciamento <> 0, AsseMaggioreLoc * (1 - 1 / invSchiacciamento), AsseMaggioreLoc)
        Else
            AsseMaggioreLoc = AsseMaggioreB
            AsseMinoreLoc = AsseMinoreB
        End If

        ' First eccentricity squared, (a² - b²) / a², of the ellipsoid that is actually used.
        E02 = (AsseMaggioreLoc * AsseMaggioreLoc - AsseMinoreLoc * AsseMinoreLoc) / (AsseMaggioreLoc * AsseMaggioreLoc)

        SinF0 = Math.Sin(LatPt)
        ' Despite its name, Cosf0 is W = sqrt(1 - e² sin²φ0), the common denominator of the radii
        ' below.
        Cosf0 = Math.Sqrt(1 - E02 * SinF0 * SinF0)

        ' Meridian radius of curvature at the origin, a(1 - e²) / W³.
        R0 = AsseMaggioreLoc * (1 - E02) / (Cosf0 * Cosf0 * Cosf0)

        ' Prime-vertical radius of curvature at the origin, a / W.
        EE0 = AsseMaggioreLoc / (Cosf0)

        ' Coefficient of the second-order term of the northing series DN below.
        K05 = (3 * Math.Sin(2 * LatPt) * E02) / (4 * Cosf0 * Cosf0)
        ' Gaussian mean radius at the origin, sqrt(M·N) = a·sqrt(1 - e²) / W²; the tangent-plane
        ' corrections use it as the sphere radius.
        K10 = AsseMaggioreLoc * (Math.Sqrt(1 - E02)) / (Cosf0 * Cosf0)

        Dim lat As Double
        Dim lon As Double
        Dim Quota As Double

        ' A missing altitude is treated as 0 instead of failing, so points with only latitude and
        ' longitude still project.
        If llhCoords.IsValidAlt Then
            Quota = llhCoords.Alt
        Else
            Quota = 0
        End If

        Dim latIn As Double = llhCoords.Lat
        Dim lonIn As Double = llhCoords.Lon

        lat = latIn * Math.PI / 180
        lon = lonIn * Math.PI / 180

        ' Same W, M and N as above, now evaluated at the point's own latitude.
        F5 = Math.Sin(lat)
        Cosf12 = Math.Sqrt(1 - E02 * F5 * F5)
        D1H = AsseMaggioreLoc / Cosf12
        D2H = AsseMaggioreLoc * (1 - E02) / (Cosf12 * Cosf12 * Cosf12)

        ' Easting from the longitude difference along the point's parallel, Δλ·N·cosφ.
        DE = (lon - LonPt) * D1H * Math.Cos(lat)
        ' Latitude difference plus a Δλ² term for the curvature of the parallel, measured from the
        ' origin latitude.
        Dim dLat As Double = lat + (lon - LonPt) * (lon - LonPt) * D1H * Math.Sin(2 * lat) / (4 * D2H) - LatPt
        ' Northing is the meridian arc over dLat with a second-order correction, R0·dLat·(1 +
        ' K05·dLat).
        DN = R0 * dLat * (1 + K05 * dLat)

        ' Local height is the input height shifted by the origin offset computed above.
        Dim QuotaLoc As Double = Quota + quotapt

        ' The polar and orthographic blocks are independent ifs; with both flags set, the
        ' orthographic one works on the DE and DN the polar one left.
        If mParams.gps_local.PianoTangPolare Then

            ' Same second-order correction as in the inverse conversion, which applies it the same
            ' way before taking the azimuth.
            d1 = DE * DN / (6 * R0 * EE0)

            DE1 = DE + d1 * DN
            DN1 = DN - 2 * d1 * DE

            R1 = Math.Sqrt(DE1 * DE1 + DN1 * DN1)

            ' ThDir computes the heading of the corrected offset from DE1 and DN1, and the
            ' distance is then laid back along it.
            ThDir(gflHeading, DE1, DN1)

            ' Angle the arc distance subtends at the centre of a sphere with the Gaussian mean
            ' radius.
            F12 = R1 / K10

            ' Distance along the tangent plane for that angle; for small angles it is close to R1.
            DF = K10 * Math.Tan(F12)

            ' How far the sphere drops below the tangent plane at that distance.
            DH = Math.Sqrt(K10 * K10 + DF * DF) - K10

            ' Splits the height above the dropped sphere surface into a horizontal part, added to
            ' DF, and a vertical part that becomes the local height.
            aQuotaPt = (QuotaLoc - DH) * Math.Sin(F12)
            QuotaLoc = (QuotaLoc - DH) * Math.Cos(F12)

            DF = DF + aQuotaPt

            ' Rebuilds the components from the new plane distance along the same heading.
            DE = DF * Math.Sin(gflHeading)

            DN = DF * Math.Cos(gflHeading)

        End If


        ' Orthographic mode rewrites DE, DN and the height with series in R1, using the
        ' directional radius RK for the heading.
        If mParams.gps_local.PianoTangOrto Then

            'Esegue trasformazione strumentale MG

            d1 = DE * DN / (6 * R0 * EE0)

            DE1 = DE + d1 * DN
            DN1 = DN - 2 * d1 * DE

            R1 = Math.Sqrt(DE1 * DE1 + DN1 * DN1)

            ThDir(gflHeadingOrto, DE1, DN1)

            ' Radius of curvature in the direction of the heading, derived from N and e².
            RK = EE0 / (1 + E02 * Math.Cos(lat) * Math.Cos(lat) * Math.Cos(gflHeadingOrto) * Math.Cos(gflHeadingOrto))

            DE = R1 * Math.Sin(gflHeadingOrto) * (1 - R1 * R1 / (6 * EE0 * RK) + R1 * R1 * R1 / (3 * EE0 * EE0 * RK) * E02 * Math.Sin(lat) * Math.Cos(lat) * Math.Cos(gflHeadingOrto) / (1 - E02))

            ' At 90 and 270 degrees the next formula divides by cos(heading), which is zero there,
            ' so northing is set to 0 directly.
            If (gflHeadingOrto = Math.PI / 2 Or gflHeadingOrto = 3 * Math.PI / 2) Then
                DN = 0
            Else
                DN = R1 * Math.Cos(gflHeadingOrto) * (1 - R1 * R1 / (6 * R0 * RK) + R1 * R1 * R1 / (24 * R0 * RK) * E02 / (1 - E02) * Math.Sin(lat) * Math.Cos(lat) / Math.Cos(gflHeadingOrto) * (9 * Math.Cos(gflHeadingOrto) * Math.Cos(gflHeadingOrto) / R0 + Math.Sin(gflHeadingOrto) * Math.Sin(gflHeadingOrto) / EE0))
            End If

            QuotaLoc = QuotaLoc - R1 * (R1 / (2 * RK) - R1 * R1 / (2 * EE0 * RK) * E02 / (1 - E02) * Math.Sin(lat) * Math.Cos(lat) * Math.Cos(gflHeadingOrto))

        End If

        'Applica entro servizio geoide
        Dim ondulazioneGeoide As Double
        ' When the geoid is read, its output replaces the local height computed above, including
        ' the plane corrections; when the reading fails, that height stays.
        If mUseGeoid Then
            If GeoidesOffice.LetturaGeoide(latIn, lonIn, Quota, ondulazioneGeoide) Then
                QuotaLoc = ondulazioneGeoide
            End If
        End If

        'Trasforma in coordinate reali qui
        DE = DE + Pest
        ' The false origin is added last, so all corrections work on offsets relative to the
        ' origin.
        DN = DN + Pnord

        ' gridCoords is written only on this path; an invalid input returns earlier with it
        ' unchanged.
        gridCoords.x = DE
        gridCoords.y = DN
        gridCoords.z = QuotaLoc

        res = True
        Return res
    End Function

    ''' <summary>
    ''' Dispatches by system type. The predefined branch sets the grid to NaN before converting,
    ''' while other types leave gridCoords as the caller passed it and return False.
    ''' </summary>
    Function ConvertGPSLLHToGrid(ByRef llhCoords As Types.co3g, ByRef gridCoords As Types.co3d, Optional no7param As Boolean = False) As Boolean
        Dim res As Boolean = False

        Select Case mParams.refSysType
            Case RefSysTypeEnum.rstPredefined
                res = ConvertGPSLLHToGrid_Predef(llhCoords, gridCoords, no7param)

            Case RefSysTypeEnum.rstLocal
                res = ConvertGPSLLHToGrid_Local(llhCoords, gridCoords)

            ' Custom and any other type do no conversion.
            Case Else
        End Select

        Return res
    End Function

    ''' <summary>
    ''' Forwards to the ByRef overload with the same result; only llhCoords is declared ByVal.
    ''' </summary>
    Function SafeConvertGPSLLHToGrid(llhCoords As Types.co3g, ByRef gridCoords As Types.co3d, Optional no7param As Boolean = False) As Boolean
        Return ConvertGPSLLHToGrid(llhCoords, gridCoords, no7param)
    End Function

    ''' <summary>
    ''' Writes x, y and z only when the conversion succeeds, so on failure the caller's values stay.
    ''' </summary>
    Function ConvertGPSLLHToGrid(ByRef llhCoords As Types.co3g, ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean
        Dim gridCoords As New Types.co3d

        If ConvertGPSLLHToGrid(llhCoords, gridCoords, False) Then
            x = gridCoords.x
            y = gridCoords.y
            z = gridCoords.z
            Return True
        End If

        Return False
    End Function

    Function SafeConvertGPSLLHToGrid(llhCoords As Types.co3g, ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean
        Return ConvertGPSLLHToGrid(llhCoords, x, y, z)
    End Function

    ''' <summary>
    ''' Wraps plain degree latitude, longitude and ellipsoidal height in a co3g before converting.
    ''' </summary>
    Function ConvertGPSLLHToGrid(ByVal lat As Double, ByVal lon As Double, ByVal hEll As Double, ByRef gridCoords As Types.co3d) As Boolean
        Dim llhCoords As New Types.co3g

        llhCoords.setllh(lat, lon, hEll)

        Return ConvertGPSLLHToGrid(llhCoords, gridCoords, False)
    End Function

    ''' <summary>
    ''' Same as the overload above, with the grid result split into three ByRef doubles that are
    ''' written only on success.
    ''' </summary>
    Function ConvertGPSLLHToGrid(ByVal lat As Double, ByVal lon As Double, ByVal hEll As Double, ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean
        Dim llhCoords As New Types.co3g

        llhCoords.setllh(lat, lon, hEll)

        Dim gridCoords As New Types.co3d
        If ConvertGPSLLHToGrid(llhCoords, gridCoords, False) Then
            x = gridCoords.x
            y = gridCoords.y
            z = gridCoords.z

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Inverse of the predefined forward path: it undoes the cadastral step, projects back to
    ''' geographic coordinates, and then either applies the geoid or reverses the IGM grid and the
    ''' ETRF shift. Returns False for invalid grid input, a failed projection, or a missing grid.
    ''' </summary>
    Private Function ConvertGridToGPSLLH_Predef(ByRef gridCoords As Types.co3d, ByRef llhCoords As Types.co3g, Optional no7Param As Boolean = False) As Boolean
        Dim result As Boolean = False

        Dim Ond As Double
        Dim qoi, NEst, NNord As Double
        Dim sWgs84 As Boolean
        Dim grigliato As CubeRefSysIGMGrid
        ' An invalid input leaves llhCoords untouched and result False.
        If gridCoords.IsValid Then

            'trasformo eventualmente in gauss
            'la dll rvor ritorna in localizzata non gauss
            If mParams.gps_predef.ProiezioneCatastoItaliano <> "" Then
                ' Cassini is converted back to Gauss before the inverse projection, mirroring the
                ' last forward step.
                Geodesia.Da_Cassini_a_Gauss(mParams.gps_predef, gridCoords.x, gridCoords.y, Me.mIndCatasto)
            End If

            ' Chooses the branch by whether a country grid is named, which is the same test
            ' SetRefSysParams uses to set mUsaGrigliatoItaliano.
            If mParams.gps_predef.GrigliatoPaese = "" Then 'o non mUsaGrigliatoItaliano
                ' The inverse projection returns radians, which are turned into degrees below only
                ' on success.
                result = Geodesia.Da_Cartografiche_a_Geografiche(mParams.gps_predef, gridCoords.x, gridCoords.y, gridCoords.z, llhCoords.Lat, llhCoords.Lon, llhCoords.Alt, no7Param)
                If result Then
                    llhCoords.Lat *= 180 / Math.PI
                    llhCoords.Lon *= 180 / Math.PI
                    ' Only in this case does the height come from the grid height; otherwise Alt
                    ' keeps whatever the projection wrote.
                    If mUseGeoid Then
                        ' The undulation is read at height 0; a failed reading counts as 0 so that
                        ' a height is still produced.
                        If Not GeoidesOffice.LetturaGeoide(llhCoords.Lat, llhCoords.Lon, 0.0, Ond) Then
                            Ond = 0.0
                        End If
                        ' Ellipsoidal height = grid height - undulation; for example, 100 m with
                        ' an undulation of 47 m gives 53 m.
                        llhCoords.Alt = gridCoords.z - Ond
                    End If
                End If

            Else
                ' The grid values are copied to locals so the calls below never write into
                ' gridCoords.
                qoi = gridCoords.z
                NEst = gridCoords.x
                NNord = gridCoords.y
                grigliato = CubeRefSysItaly.GetGrigliatoIGMByIndex(Me.mGridInd)
                If Not IsNothing(grigliato) Then
                    ' no7param is forced True, as in the forward grid path, because the grid
                    ' handles the datum change.
                    result = Geodesia.Da_Cartografiche_a_Geografiche(mParams.gps_predef, NEst, NNord, qoi, llhCoords.Lat, llhCoords.Lon, llhCoords.Alt, True)

                    If result Then
                        sWgs84 = False

                        Dim x1 As Double = llhCoords.Lat * 180.0 / Math.PI
                        Dim y1 As Double = llhCoords.Lon * 180.0 / Math.PI
                        Dim z1 As Double = qoi
                        Dim lat As Double = x1
                        Dim lon As Double = y1
                        Dim tx, ty As Double
                        ' The last argument True runs the Roma40 step in reverse, returning the
                        ' position in tx, ty (degrees) and the height in qoi.
                        grigliato.TrasformaWGS84_Roma40(x1, y1, qoi, lat, lon, qoi, Me.mGridInd, Me.mParams.gps_predef.Datum, sWgs84, tx, ty, qoi, True)
                        ' The ETRF flags are the opposite of the forward path for each setting, so
                        ' each direction undoes the other; for the other two settings no shift is
                        ' applied.
                        If mParams.gps_predef.Origine_Destinazione = Geodesia.GridTrasformation.FromETRF2000toETRF89 Then
                            grigliato.TrasformaETRF2000_ETRF89(tx, ty, qoi, Me.mGridInd, True)
                            z1 = qoi
                        End If
                        If mParams.gps_predef.Origine_Destinazione = Geodesia.GridTrasformation.FromETRF89toETRF2000 Then
                            grigliato.TrasformaETRF2000_ETRF89(tx, ty, qoi, Me.mGridInd, False)
                            z1 = qoi
                        End If

                        ' The result is in degrees with the height from the grid steps; the geoid
                        ' is not applied in this branch.
                        llhCoords.Lat = tx
                        llhCoords.Lon = ty
                        llhCoords.Alt = qoi
                    End If

                End If
            End If

        End If
        Return result
    End Function

    ''' <summary>
    ''' Runs the local inverse on a valid grid point and copies the degree result into llhCoords; an
    ''' invalid point returns False and leaves llhCoords unchanged.
    ''' </summary>
    Private Function ConvertGridToGPSLLH_Local(ByRef gridCoords As Types.co3d, ByRef llhCoords As Types.co3g) As Boolean
        Dim result As Boolean = False
        If gridCoords.IsValid Then
            Dim EstLoc As Double = gridCoords.x
            Dim NordLoc As Double = gridCoords.y
            Dim QuotaLoc As Double = gridCoords.z
            Dim lat, lon, alt As Double

            ' ConversioneLocaleGeografiche always reports success, so here the result depends only
            ' on the validity check.
            If Me.ConversioneLocaleGeografiche(EstLoc, NordLoc, QuotaLoc, lat, lon, alt) Then
                result = True
                llhCoords.Lat = lat
                llhCoords.Lon = lon
                llhCoords.Alt = alt
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Inverse of the local projection: it removes the false origin, undoes the second-order
    ''' correction, and sums latitude and longitude series in distance and azimuth from the origin.
    ''' The polar and orthographic flags are not read here. It always returns True.
    ''' </summary>
    Function ConversioneLocaleGeografiche(ByVal Est As Double, ByVal Nord As Double, ByVal Quota As Double, ByRef Latitudine As Double, _
    ByRef Longitudine As Double, ByRef QuotaEll As Double) As Boolean
        Dim hEllPt As Double
        Dim LonPt As Double
        Dim LatPt As Double

        Dim AsseMaggioreLoc As Double
        Dim AsseMinoreLoc As Double
        Dim R0 As Double = 0
        Dim Cosf0 As Double = 0
        Dim SinF0 As Double = 0
        Dim E02 As Double = 0
        Dim EE0 As Double = 0

        hEllPt = mParams.gps_local.hEllPt
        LonPt = mParams.gps_local.LonPt * Math.PI / 180
        LatPt = mParams.gps_local.LatPt * Math.PI / 180

        Dim AsseMaggioreB As Double = mParams.gps_local.AsseMaggiore
        Dim diffAssi As Double = mParams.gps_local.AsseMaggiore - mParams.gps_local.AsseMinore
        ' Same flattening and sphere handling as in the forward conversion; equal axes give 0 and
        ' a minor axis equal to the major one.
        Dim invSchiacciamento As Double = If(diffAssi <> 0, mParams.gps_local.AsseMaggiore / diffAssi, 0.0)
        Dim AsseMinoreB As Double = If(invSchiacciamento <> 0, AsseMaggioreB * (1 - 1 / invSchiacciamento), AsseMaggioreB)
        ' Eccentricity of the base ellipsoid, replaced below by that of the raised ellipsoid in
        ' heights-in-plane mode.
        E02 = (AsseMaggioreB * AsseMaggioreB - AsseMinoreB * AsseMinoreB) / (AsseMaggioreB * AsseMaggioreB)

        If mParams.gps_local.GeodeticheRettInQuota Then
            AsseMaggioreLoc = AsseMaggioreB + mParams.gps_local.QuotaMedia
            AsseMinoreLoc = If(invSchiacciamento <> 0, AsseMaggioreLoc * (1 - 1 / invSchiacciamento), AsseMaggioreLoc)
            ' Raising a while keeping the flattening leaves e² unchanged apart from rounding.
            E02 = (AsseMaggioreLoc * AsseMaggioreLoc - AsseMinoreLoc * AsseMinoreLoc) / (AsseMaggioreLoc * AsseMaggioreLoc)
        Else
            AsseMaggioreLoc = AsseMaggioreB
            AsseMinoreLoc = AsseMinoreB
        End If

        SinF0 = Math.Sin(LatPt)
        Cosf0 = Math.Sqrt(1 - E02 * SinF0 * SinF0)

        ' The radii here use the base semi-major axis; the distance is scaled to that ellipsoid
        ' below.
        R0 = AsseMaggioreB * (1 - E02) / (Cosf0 * Cosf0 * Cosf0)

        EE0 = AsseMaggioreB / (Cosf0)

        Dim Pest As Double
        Dim Pnord As Double
        Dim quotapt As Double
        Dim DE1 As Double
        Dim Dn1 As Double
        Dim cosf As Double
        Dim cos2F As Double
        Dim tanF As Double

        Pest = mParams.gps_local.EstPt
        Pnord = mParams.gps_local.NordPt
        If mParams.gps_local.GeodeticheRettInQuota Then
            ' The height offset undoes the forward one, which takes the origin's stored
            ' ellipsoidal height in either mode; the mean height only raises the ellipsoid.
            quotapt = hEllPt - mParams.gps_local.QuotaPt
        Else
            ' Opposite sign to the forward offset, so the two height shifts cancel. Example:
            ' QuotaPt 100 and hEllPt 148 give +48, so local height 102 returns to 150.
            quotapt = hEllPt - mParams.gps_local.QuotaPt

        End If

        cosf = Math.Cos(LatPt)
        cos2F = cosf * cosf
        tanF = Math.Tan(LatPt)

        ' Offsets from the origin, the reverse of the forward step that adds EstPt and NordPt
        ' last.
        Est = Est - Pest
        Nord = Nord - Pnord

        Dim azimut As Double
        ' Second-order term that matches the forward correction d1 = DE·DN / (6·R0·EE0).
        Dim corr As Double = Est * Nord / (6 * EE0 * R0)
        DE1 = Est + corr * Nord
        Dn1 = Nord - 2 * corr * Est
        ' Computes the same distance as sqrt(DE1² + Dn1²), written out in full.
        Dim r1 As Double = Math.Sqrt((Est + corr * Nord) ^ 2 + (Nord - 2 * corr * Est) ^ 2)
        ThDir(azimut, DE1, Dn1)

        Dim sinAz As Double = Math.Sin(azimut)
        Dim sinAzQ As Double = sinAz * sinAz
        Dim cosAz As Double = Math.Cos(azimut)
        Dim sin2Az As Double = Math.Sin(azimut * 2)
        Dim sin3Az As Double = Math.Sin(azimut * 3)

        If mParams.gps_local.GeodeticheRettInQuota Then
            ' In heights-in-plane mode, distances were measured on the ellipsoid raised by
            ' QuotaMedia, so they are scaled back by a / (a + QuotaMedia) before the series,
            ' whose radii are those of the base ellipsoid.
            r1 *= AsseMaggioreB / AsseMaggioreLoc
        End If

        ' Latitude series in distance r1 and azimuth, up to third order, about the origin
        ' latitude, using M (R0), N (EE0), e² and tanφ0.
        Latitudine = LatPt + r1 * cosAz / R0 - r1 * r1 * SinF0 / (2 * R0) * (sinAzQ / (EE0 * cosf) + 3 * E02 * cosf * cosAz * cosAz / (R0 * (1 - E02 * SinF0 * SinF0))) - r1 * r1 * r1 * sinAzQ * cosf / (6 * R0 * R0 * R0) * (1 + 3 * tanF * tanF)
        ' Longitude series to third order, divided by N·cosφ0 so that distance along the parallel
        ' becomes an angle.
        Longitudine = LonPt + r1 * sinAz / (EE0 * cosf) + r1 * r1 * SinF0 * sin2Az / (2 * EE0 * EE0 * cos2F) + r1 * r1 * r1 / (6 * EE0 * EE0 * cosf) * (sin2Az * cosAz / R0 + 2 * tanF * tanF * sin3Az / EE0)
        Latitudine *= 180 / Math.PI
        Longitudine *= 180 / Math.PI

        'applica entro servizio geoide
        Dim ondulazioneGeoide As Double
        ' When the geoid is enabled but the reading fails, the undulation is taken as 0 and the
        ' height is still produced.
        If mUseGeoid Then
            If GeoidesOffice.LetturaGeoide(Latitudine, Longitudine, 0.0, ondulazioneGeoide) Then
            Else
                ondulazioneGeoide = 0.0
            End If
            ' Ellipsoidal height = local height + origin offset - undulation read at the computed
            ' position with height 0.
            QuotaEll = Quota + quotapt - ondulazioneGeoide
        Else
            QuotaEll = Quota + quotapt
        End If

        Return True
    End Function

    ''' <summary>
    ''' Dispatches by system type; custom and any other type return False and leave llhCoords
    ''' unchanged.
    ''' </summary>
    Function ConvertGridToGPSLLH(gridCoords As Types.co3d, ByRef llhCoords As Types.co3g, Optional no7Param As Boolean = False) As Boolean
        Dim result As Boolean = False
        Select Case (Me.mParams.refSysType)
            Case RefSysTypeEnum.rstPredefined
                result = ConvertGridToGPSLLH_Predef(gridCoords, llhCoords, no7Param)
            Case RefSysTypeEnum.rstLocal
                result = ConvertGridToGPSLLH_Local(gridCoords, llhCoords)
            ' No inverse exists for custom systems.
            Case Else
        End Select

        Return result

    End Function

    ''' <summary>
    ''' Wraps plain x, y and z in a co3d before converting.
    ''' </summary>
    Function ConvertGridToGPSLLH(x As Double, y As Double, z As Double, ByRef llhCoords As Types.co3g) As Boolean
        Dim gridCoords As New Types.co3d

        gridCoords.setxyz(x, y, z)

        Return ConvertGridToGPSLLH(gridCoords, llhCoords, False)
    End Function


#Region "file ini"

    ''' <summary>
    ''' Loads a system from the file written by WriteOnFile and remembers the path in iniRefSys.
    ''' Only the first three lines are read, which cover the header, the "co" line and the "eob"
    ''' line. The result is True whenever the file exists, even if no "co" line was usable.
    ''' </summary>
    Public Function ReadFromFile(FilePath As String) As Boolean
        iniRefSys = FilePath
        ' Fields are separated by the control character Chr(1), the same one WriteOnFile uses.
        Dim sep As String = Chr(1)
        If IO.File.Exists(iniRefSys) Then
            Dim t As New IO.StreamReader(iniRefSys, System.Text.Encoding.Default)
            Dim i As Integer
            For i = 0 To 2
                Dim lineRead As String
                lineRead = t.ReadLine()
                If Not IsNothing(lineRead) AndAlso lineRead.StartsWith("co") Then
                    Dim splitter As New StringSplitter(sep, lineRead)
                    'qui controlla che i parametri siano almeno 6 (senza proiez di catasto italiano!)
                    If splitter.fields.Count < 6 Then
                        ' A "co" line with fewer than six fields aborts the whole read with False
                        ' and leaves the current settings unchanged.
                        t.Close()
                        t.Dispose()
                        Return False
                    End If

                    Try
                        ' Field 1 holds either the country name of a predefined system or the
                        ' literal "Locale" for a local one.
                        If splitter.fields(1) <> "Locale" Then
                            Dim getClone As Boolean = True
                            ' A clone is taken, so a parse failure part way through leaves the
                            ' live settings as they were.
                            Dim refSeys As CubeRefSys.RefSysParams = GetRefSysParams(getClone)
                            refSeys.refSysType = RefSysTypeEnum.rstPredefined
                            refSeys.InitPredefinedParams()
                            refSeys.gps_predef.NomePaese = splitter.fields(1)
                            refSeys.gps_predef.Proiezione = splitter.fields(2)
                            refSeys.gps_predef.Datum = splitter.fields(3)
                            refSeys.gps_predef.Ellissoide = splitter.fields(4)
                            refSeys.gps_predef.NomeGeoide = splitter.fields(5)
                            refSeys.gps_predef.ProiezioneCatastoItaliano = splitter.fields(6)
                            refSeys.gps_predef.GrigliatoPaese = splitter.fields(7)
                            ' Fields 6 to 8 must be present; if one is missing, the exception is
                            ' caught by the outer handler, the line is skipped, and the settings
                            ' are not changed.
                            refSeys.gps_predef.MisuraDati = Short.Parse(splitter.fields(8))
                            Try

                                ' Maps the stored number to a transformation: -1 invalid, 0 ETRF89
                                ' to ETRF2000, 1 ETRF2000 to ETRF89, 2 ETRF2000 to ETRF2000, 3
                                ' ETRF89 to ETRF89. Any other number, or a missing or non-numeric
                                ' field, gives Invalid.
                                Dim k As Short = Short.Parse(splitter.fields(9))
                                refSeys.gps_predef.Origine_Destinazione = GridTrasformation.Invalid
                                Select Case k
                                    Case -1
                                        refSeys.gps_predef.Origine_Destinazione = GridTrasformation.Invalid

                                    Case 0
                                        refSeys.gps_predef.Origine_Destinazione = GridTrasformation.FromETRF89toETRF2000
                                    Case 1
                                        refSeys.gps_predef.Origine_Destinazione = GridTrasformation.FromETRF2000toETRF89
                                    Case 2
                                        refSeys.gps_predef.Origine_Destinazione = GridTrasformation.FromETRF2000toETRF2000
                                    Case 3
                                        refSeys.gps_predef.Origine_Destinazione = GridTrasformation.FromETRF89toETRF89


                                End Select
                            Catch ex As Exception
                                refSeys.gps_predef.Origine_Destinazione = GridTrasformation.Invalid
                            End Try

                            ' Installs the parsed system and derives everything the conversions
                            ' need from it.
                            SetRefSysParams(refSeys)
                        Else
                            ' gps_locale
                            Dim getClone As Boolean = True
                            Dim refSeys As CubeRefSys.RefSysParams = GetRefSysParams(getClone)
                            refSeys.refSysType = RefSysTypeEnum.rstLocal
                            refSeys.InitLocalParams()
                            ' Local fields start after "co" and "Locale", in the order WriteOnFile
                            ' writes them.
                            Dim index As Integer = 2
                            refSeys.gps_local.NomePunto = splitter.fields(index)
                            index += 1
                            refSeys.gps_local.EstPt = s2d(splitter.fields(index))
                            index += 1
                            refSeys.gps_local.NordPt = s2d(splitter.fields(index))
                            index += 1
                            refSeys.gps_local.QuotaPt = s2d(splitter.fields(index))
                            index += 1
                            refSeys.gps_local.LatPt = s2d(splitter.fields(index))
                            index += 1
                            refSeys.gps_local.LonPt = s2d(splitter.fields(index))
                            index += 1
                            refSeys.gps_local.hEllPt = s2d(splitter.fields(index))
                            index += 1
                            refSeys.gps_local.Geoide = splitter.fields(index)
                            index += 1
                            refSeys.gps_local.Elissoide = splitter.fields(index)
                            index += 1
                            refSeys.gps_local.AsseMaggiore = s2d(splitter.fields(index))
                            index += 1
                            refSeys.gps_local.AsseMinore = s2d(splitter.fields(index))
                            index += 1
                            refSeys.gps_local.QuotaMedia = s2d(splitter.fields(index))
                            index += 1
                            ' Booleans are read back from the "True" and "False" text that VB
                            ' writes when a Boolean is joined to a string.
                            refSeys.gps_local.GeodeticheRettQuotaZero = Convert.ToBoolean(splitter.fields(index))
                            index += 1
                            refSeys.gps_local.GeodeticheRettInQuota = Convert.ToBoolean(splitter.fields(index))
                            index += 1
                            refSeys.gps_local.PianoTangPolare = Convert.ToBoolean(splitter.fields(index))
                            index += 1
                            refSeys.gps_local.PianoTangOrto = Convert.ToBoolean(splitter.fields(index))
                            index += 1
                            ' Any missing or unparsable field throws before this point and the
                            ' exception is swallowed, so a local line is installed either
                            ' completely or not at all.
                            SetRefSysParams(refSeys)
                        End If
                    Catch ex As Exception
                    End Try

                End If
            Next
            t.Close()
            t.Dispose()
            ' Reached even when no "co" line was found in the first three lines, in which case the
            ' settings are unchanged.
            Return True
        End If
        ' Returns False when the file does not exist, without changing any settings.
        Return False
    End Function

    ''' <summary>
    ''' Formats with the current culture, then turns a decimal comma into a dot; for example, "45,5"
    ''' becomes "45.5".
    ''' </summary>
    Private Function d2s(ByVal d As Double) As String
        Return d.ToString().Replace(",", ".").Trim()
    End Function

    ''' <summary>
    ''' Val accepts only a dot as the decimal mark, so commas are swapped first; "45,5" is read as
    ''' 45.5.
    ''' </summary>
    Private Function s2d(ByVal s As String) As Double
        Return Val(s.Replace(",", "."))
    End Function

    ''' <summary>
    ''' Overwrites the file with a header line, one "co" line for the current system and an "eob"
    ''' terminator. For a custom type only the header is written, and any exception is swallowed.
    ''' </summary>
    Public Sub WriteOnFile(PathFile As String)

        iniRefSys = PathFile

        Dim sep As String = Chr(1)

        ' The False argument truncates an existing file instead of appending to it.
        Dim t As New IO.StreamWriter(iniRefSys, False, System.Text.Encoding.Default)
        Try

            t.WriteLine("[sistemariferimento]")
            Select Case GetRefSysType()
                Case RefSysTypeEnum.rstPredefined
                    Dim param As ReferenceSystem = GetRefSysParams(False).gps_predef
                    ' Reverse of the mapping in ReadFromFile; -1 stands for any value outside the
                    ' four named transformations.
                    Dim iOriginDest As Short = -1
                    If param.Origine_Destinazione = GridTrasformation.FromETRF89toETRF2000 Then iOriginDest = 0
                    If param.Origine_Destinazione = GridTrasformation.FromETRF2000toETRF89 Then iOriginDest = 1
                    If param.Origine_Destinazione = GridTrasformation.FromETRF2000toETRF2000 Then iOriginDest = 2
                    If param.Origine_Destinazione = GridTrasformation.FromETRF89toETRF89 Then iOriginDest = 3

                    ' Field order matches the indexes ReadFromFile reads, 1 to 9 after the "co"
                    ' marker.
                    t.WriteLine("co" & sep &
                                param.NomePaese & sep &
                                param.Proiezione & sep &
                                param.Datum & sep &
                                param.Ellissoide & sep &
                                param.NomeGeoide & sep &
                                param.ProiezioneCatastoItaliano & sep &
                                param.GrigliatoPaese & sep &
                                param.MisuraDati.ToString() & sep &
                                iOriginDest.ToString()
                                )
                    ' Terminator line; ReadFromFile reads it as its third line and ignores it.
                    t.WriteLine("eob" & sep & "0")
                Case RefSysTypeEnum.rstLocal
                    Dim param As VariabiliSistemaLocaleGPS = GetRefSysParams(False).gps_local
                    ' Numbers go through d2s so that s2d can read them back under any culture.
                    t.WriteLine("co" & sep &
                                "Locale" & sep &
                                param.NomePunto & sep &
                                Me.d2s(param.EstPt) & sep &
                                Me.d2s(param.NordPt) & sep &
                                Me.d2s(param.QuotaPt) & sep &
                                Me.d2s(param.LatPt) & sep &
                                Me.d2s(param.LonPt) & sep &
                                Me.d2s(param.hEllPt) & sep &
                                param.Geoide & sep &
                                param.Elissoide & sep &
                                Me.d2s(param.AsseMaggiore) & sep &
                                Me.d2s(param.AsseMinore) & sep &
                                Me.d2s(param.QuotaMedia) & sep &
                                param.GeodeticheRettQuotaZero & sep &
                                param.GeodeticheRettInQuota & sep &
                                param.PianoTangPolare & sep &
                                param.PianoTangOrto
                                )
                    t.WriteLine("eob" & sep & "0")
                ' Custom systems are not persisted, so reading the file back gives no "co" line
                ' and leaves the settings unchanged.
                Case Else

            End Select

            ' Closing flushes the written lines to disk; if an exception occurs earlier, these
            ' calls are skipped.
            t.Close()
            t.Dispose()
        Catch ex As Exception

        End Try
    End Sub

#End Region
End Class
