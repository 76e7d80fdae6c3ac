''' <summary>
''' Converts coordinates between geographic latitude/longitude, Earth-centred XYZ and projected
''' east/north grids, and also handles GPS week/second time, degree-minute-second strings, cadastral
''' Gauss-Boaga/Cassini-Soldner coordinates and three-point arcs. A ReferenceSystem is filled from
''' an SQLite database by LeggeDatumProiezioni, which converts the degree values to radians in
''' ProiezioneRL and then calls SceltaProiezione to derive the minor axis, the eccentricity and the
''' constants of the selected projection. Da_Geografiche_a_Cartesiane takes a point on the WGS 84
''' ellipsoid through a seven-parameter Helmert shift onto the local ellipsoid, then dispatches on
''' NumeroProiezione to a Geo projection routine. Da_Cartografiche_a_Geografiche runs the same path
''' backwards. The three shared WGS 84 constants are the fixed global side of every datum shift, and
''' the Active_* axes and eNinCorso set by SceltaProiezione are the local side, so SceltaProiezione
''' must run before either conversion.
''' </summary>
Public Class Geodesia
    '
    '#####################################################################################################################  SEZIONE COSTANTI e VARIABILI GLOBALI
    '
    Private Shared AsseMaggioreWGS As Double = 6378137.0#
    ''' <summary>
    ''' Semi-minor axis of the WGS 84 ellipsoid in metres. Together with AsseMaggioreWGS it is the
    ''' fixed ellipsoid on the global side of every Helmert shift in this class, whatever datum the
    ''' ReferenceSystem describes.
    ''' </summary>
    Private Shared AsseMinoreWGS As Double = 6356752.31424518#
    ''' <summary>
    ''' First eccentricity squared, e² = (a² − b²)/a² ≈ 0.00669438, not e itself; the geocentric
    ''' routines expect e² in their eN argument. Shared field initializers run in declaration order,
    ''' so both axes must stay declared before this field.
    ''' </summary>
    Private Shared eWGS As Double = (AsseMaggioreWGS * AsseMaggioreWGS - AsseMinoreWGS * AsseMinoreWGS) / (AsseMaggioreWGS * AsseMaggioreWGS)

    Public Structure SistemaDatum
        ''' <summary>
        ''' Scale difference in ppm; the conversions use the factor 1 + Fs_ppm/1 000 000, so 2.5 ppm
        ''' becomes 1.0000025.
        ''' </summary>
        Public Fs_ppm As Double
        Public Tx As Double
        Public Ty As Double
        Public Tz As Double
        ''' <summary>
        ''' Rotations are in arc-seconds and are converted with /3600 × π/180, so 1″ ≈ 4.848e-6 rad,
        ''' before they enter the small-angle Helmert formulas.
        ''' </summary>
        Public Rx_arcsec As Double
        Public Ry_arcsec As Double
        Public Rz_arcsec As Double
        ''' <summary>
        ''' Year read from the Epoch_Year column together with the per-year values that follow;
        ''' Reset sets 2000.
        ''' </summary>
        Public Epoca As Integer
        ''' <summary>
        ''' Per-year counterparts of the seven Helmert values, filled from the *_Year columns by the
        ''' database readers.
        ''' </summary>
        Public FsY_ppm As Double
        Public TxY As Double
        Public TyY As Double
        Public TzY As Double
        Public RxY_arcsec As Double
        Public RyY_arcsec As Double
        Public RzY_arcsec As Double
        Public AsseA As Double
        Public Flat As Double ' 298.257223563
        Public AsseB As Double '6.3567523142E+06
        ''' <summary>
        ''' Reset leaves e² here, but SceltaProiezione overwrites it with whatever the selected
        ''' Geo.Get* routine returns. The Geo projection calls read it from here.
        ''' </summary>
        Public Ecc As Double
        ''' <summary>
        ''' Active_AsseMaggiore, Active_AsseMinore and eNinCorso are the local-ellipsoid values the
        ''' Helmert steps use. SceltaProiezione rewrites them on success and recomputes eNinCorso as
        ''' e² from the two axes.
        ''' </summary>
        Public Active_AsseMaggiore As Double
        Public Active_AsseMinore As Double
        Public eNinCorso As Double
        ''' <summary>
        ''' Restores a zero Helmert shift on the WGS 84 ellipsoid. Combined with Ellissoide = "WGS
        ''' 84", the all-zero shift makes both conversion routines skip the datum step.
        ''' </summary>
        Public Sub Reset()

            Fs_ppm = 0.0#
            Tx = 0.0#
            Ty = 0.0#
            Tz = 0.0#
            Rx_arcsec = 0.0#
            Ry_arcsec = 0.0#
            Rz_arcsec = 0.0#
            Epoca = 2000
            FsY_ppm = 0.0#
            TxY = 0.0#
            TyY = 0.0#
            TzY = 0.0#
            RxY_arcsec = 0.0#
            RyY_arcsec = 0.0#
            RzY_arcsec = 0.0#
            AsseA = 6378137.0#
            AsseB = 6356752.3142
            Flat = 298.257223563


            ' b = a(1 − 1/F): 6378137 × (1 − 1/298.257223563) ≈ 6356752.3142 m, so AsseB always
            ' ends up derived from AsseA and Flat.
            AsseB = AsseA * (1.0# - 1 / Flat)

            ' Eccentricity squared, ≈ 0.00669438 for these axes.
            Ecc = (AsseA * AsseA - AsseB * AsseB) / (AsseA * AsseA)

            ' The active values start equal to the base ellipsoid, so a datum that never passes
            ' through SceltaProiezione still has local-side values the Helmert steps can read.
            Active_AsseMaggiore = AsseA
            Active_AsseMinore = AsseB
            eNinCorso = Ecc

        End Sub

    End Structure

    ''' <summary>
    ''' Projection parameters as read from the database: angles in degrees, and false
    ''' easting/northing already divided by the unit factor of TipoMisura. NumeroProiezione picks
    ''' the branch in the conversion Select Case blocks, and 0 means no projection.
    ''' </summary>
    Public Structure SistemaProiezione
        Public NomeTrasformazione As String
        Public Meridiano As String
        Public NumeroProiezione As Integer
        Public FattoreScala As Double
        Public Est0 As Double
        Public Nord0 As Double
        Public Lat0 As Double
        Public Long0 As Double
        Public Pnord As Double
        Public Psud As Double
        Public Az As Double
        Public RectG As Double
        ''' <summary>
        ''' Degrees. It is subtracted from the longitude before projecting and added back after
        ''' inverting, so both directions must see the same value.
        ''' </summary>
        Public MeridianoLong As Double
        ''' <summary>
        ''' MeasureType code that is passed to SelezionaUnitàMisura to get the divisor for Est0 and
        ''' Nord0.
        ''' </summary>
        Public TipoMisura As Integer
        Public StatePlane As Integer
        Public Sub Reset()
            NomeTrasformazione = ""
            Meridiano = ""
            ' The -1 matches no case in SceltaProiezione, so OK stays False there and the code is
            ' rewritten to 0.
            NumeroProiezione = -1
            FattoreScala = 1.0#
            Est0 = 0.0#
            Nord0 = 0.0#
            Lat0 = 0.0#
            Long0 = 0.0#
            Pnord = 0.0#
            Psud = 0.0#
            Az = 0.0#
            RectG = 0.0#
            MeridianoLong = 0.0#
            TipoMisura = 0
            StatePlane = 0
        End Sub
    End Structure

    ''' <summary>
    ''' Radian copies of the angular parameters of SistemaProiezione, filled by LeggeDatumProiezioni
    ''' as degrees × π/180. The Geo routines and SceltaProiezione read their angles from here, not
    ''' from the degree fields.
    ''' </summary>
    Public Structure SistemaProiezione_1
        Public Lat0 As Double
        Public Long0 As Double
        Public Psud As Double
        Public Pnord As Double
        Public Az As Double
        Public RectG As Double
        Public Meridianolong As Double
        Public Sub Reset()
            Lat0 = 0.0#
            Long0 = 0.0#
            Psud = 0.0#
            Pnord = 0.0#
            Az = 0.0#
            RectG = 0.0#
            Meridianolong = 0.0#
        End Sub
    End Structure

    ''' <summary>
    ''' Everything one coordinate reference needs: names from the database, datum and projection
    ''' parameters, one precomputed constant block per projection family, and the cadastral origins
    ''' used by da_Gauss_a_Cassini and Da_Cassini_a_Gauss. SceltaProiezione fills only the block
    ''' belonging to the current NumeroProiezione.
    ''' </summary>
    Public Structure ReferenceSystem
        Public NomePaese As String
        Public Proiezione As String
        Public Datum As String
        Public Ellissoide As String
        Public NomeGeoide As String
        Public ProiezioneCatastoItaliano As String
        Public GrigliatoPaese As String
        Public MisuraDati As Short
        Public DatumR As SistemaDatum
        Public ProiezioneR As SistemaProiezione
        Public ProiezioneRL As SistemaProiezione_1
        Public LambertP2 As Geo.Lambert2sp
        Public LambertP1 As Geo.Lambert1sp
        Public LambertNC As Geo.LambertNC
        Public LambertAEA As Geo.LambertAEA
        Public LambertCAES As Geo.LambertCEAS
        Public Krovak As Geo.Krovak
        Public Mercator2sp As Geo.Mercator2Sp
        Public Cassini As Geo.Cassini
        Public Transverser_Mercator As Geo.Transverser_Mercator
        Public HObliqueMercator As Geo.HObliqueMercator
        Public RosenmundObliqueMercator As Geo.RosenmundObliqueMercator
        Public LObliqueMercator As Geo.LObliqueMercator
        Public OEStereographic As Geo.OEStereographic
        Public AmericanPolyconic As Geo.AmericanPolyConic
        Public PolarStereographic As Geo.PolarStereographic
        Public AlbersEqualArea As Geo.AlbersEqualArea
        Public ModifiedAzimuthalEquidistant As Geo.ModifiedAzimuthalEquidistant
        Public GuamProjection As Geo.GuamProjection
        Public Bonne As Geo.Bonne
        ''' <summary>
        ''' Cadastral origins, indexed by the Ind argument of the Gauss/Cassini routines; Reset
        ''' leaves a single element at index 0.
        ''' </summary>
        Public CatastoItaliano() As Catasto
        Public Origine_Destinazione As GridTrasformation
        Public Sub Reset()
            NomePaese = ""
            Proiezione = ""
            Datum = ""
            Ellissoide = ""
            NomeGeoide = ""
            ProiezioneCatastoItaliano = ""
            GrigliatoPaese = ""
            MisuraDati = 0
            DatumR.Reset()
            ProiezioneR.Reset()
            ProiezioneRL.Reset()
            ' ReDim (0) creates one default element, so index 0 is valid after Reset.
            ReDim CatastoItaliano(0)
            Origine_Destinazione = GridTrasformation.FromETRF2000toETRF89
        End Sub
        ''' <summary>
        ''' Returning Me from a structure copies its fields, but array fields such as
        ''' CatastoItaliano still point at the same array, so element edits made through the clone
        ''' also appear in the original.
        ''' </summary>
        Public Function Clone() As ReferenceSystem
            Return Me
        End Function
    End Structure

    Public Structure RefSystemLocal

        Public NomeTrasformazioneLocale As String
        Public Trf() As Double
        Public MediaLatitudineLocale As Double
        Public MediaLongitudineLocale As Double
        Public MediaAltitudineLocale As Double
        Public MediaEstLocale As Double
        Public MediaNordLocale As Double
        Public MediaQuotaLocale As Double
        Public FattoreTrasf As Double
        Public RotazioneTrasf As Double
        Public TipoQuota As Integer

        ''' <summary>
        ''' As with ReferenceSystem.Clone, the copy shares the Trf array with the source.
        ''' </summary>
        Public Function Clone() As RefSystemLocal
            Return Me
        End Function
    End Structure

    ''' <summary>
    ''' Codes from -1 to 3, each with two names. FromETRF2000toETRF89 and Destinazione_Vel, for
    ''' example, compare equal, so either name can be used when storing or reading the integer.
    ''' </summary>
    Public Enum GridTrasformation
        Invalid = -1
        FromETRF89toETRF2000 = 0
        FromETRF2000toETRF89 = 1
        FromETRF2000toETRF2000 = 2
        FromETRF89toETRF89 = 3
        ' nomi usati da CubeDoc per gli stessi codici (CubeRefSys li scrive e rilegge da -1 a 3)
        Origine_Destinazione_Error = -1
        Origine_Destinazione_Vel = 0
        Destinazione_Vel = 1
        Origine_Destinazione_Vel_ETRF2000 = 2
        Origine_Destinazione_ETRF2000_Vel = 3
    End Enum

    ''' <summary>
    ''' Dim inside a Structure declares Public fields, so every member here can be set by callers.
    ''' </summary>
    Public Structure VariabiliSistemaLocaleGPS
        Dim NomePunto As String
        Dim EstPt As Double
        Dim NordPt As Double
        Dim QuotaPt As Double
        Dim LatPt As Double
        Dim LonPt As Double
        Dim hEllPt As Double
        Dim Geoide As String
        Dim Elissoide As String
        Dim AsseMaggiore As Double
        Dim AsseMinore As Double
        Dim QuotaMedia As Double
        Dim GeodeticheRettQuotaZero As Boolean
        Dim GeodeticheRettInQuota As Boolean
        Dim PianoTangPolare As Boolean
        Dim PianoTangOrto As Boolean

        Public Function Clone() As VariabiliSistemaLocaleGPS
            Return Me
        End Function

    End Structure

    ''' <summary>
    ''' One cadastral origin. Latitudine and Longitudine are in decimal degrees (the Gauss/Cassini
    ''' routines multiply them by π/180). TipoOrigine 0 picks the first constant set in those
    ''' routines and any other value picks the second. Dx/Dy are subtracted from the Cassini result
    ''' and added back to the Gauss-Boaga one.
    ''' </summary>
    Public Structure Catasto
        Dim Nomeorigine As String

        Dim latS As String
        Dim Latitudine As Double
        Dim LonS As String
        Dim Longitudine As Double

        Dim TipoOrigine As Short
        Dim Dx As Double
        Dim Dy As Double
        Dim Delete As Short

    End Structure


    '
    '#####################################################################################################################  SEZIONE DICHIARAZIONE CALCOLI CON DA GAUSS-BOAGA A CASSINI-SOLDNER E VICEVERSA
    '
    Public Shared Function TrasformaTOC(ByVal Anno As Integer, ByVal Mese As Integer, ByVal Giorno As Integer, ByVal Ora As Integer, ByVal Minuti As Integer, ByVal Secondi As Double, ByRef Week As Integer, ByRef Seconds As Double) As Boolean
        ' Algoritmo tratto da Altri algoritmi per il
        ' posizionamento satellitare precisi e affidabili.
        ' Negli anni recenti sono stati proposti nuovi algoritmi per
        ' risoluzioni in tempo piu' lungo, la ricerca del Fixed Integer e altrettanto.
        ' non sono state trovate tecniche che possano essere considerate tanto
        ' veloci e affidabili da essere preferite per essere implementate
        ' in un condizione di bassa potenza di calcolo come in notebooks o palmari
        ' ad uso survey.
        Dim UT As Double
        Dim A As Integer
        Dim B As Integer  'Calcolo data Inverso - TOC
        Dim JD As Double
        Dim Date_Renamed As Double ' variabile intermedia per il calcolo della data GPS
        Dim Day_of_Week As Double ' variabile intermedia per il calcolo della data GPS

        ' Time of day in decimal hours; for example 13:30:36 gives 13 + (30 + 36/60)/60 = 13.51.
        UT = Ora + (Minuti + Secondi / 60.0#) / 60.0#
        ' Julian date subtracted below, so the result counts days from that instant. Changing it
        ' shifts every week number and second of week.
        JD = 2444244.5

        ' January and February count as months 13 and 14 of the previous year, so the 30.6001
        ' month term covers a year that ends with February, as the Julian day formula requires.
        If (Mese <= 2) Then
            B = Mese + 12
            A = Anno - 1
        Else
            A = Anno
            B = Mese
        End If

        ' Julian day in the Int(365.25·A) + Int(30.6001·(B+1)) + day + 1720981.5 form, plus the
        ' time fraction, minus JD, then divided by 7. The whole part is the number of weeks
        ' elapsed and the fraction is the position within the week.
        Date_Renamed = (Int(365.25 * A) + Int(30.6001 * (B + 1)) + Giorno + (UT / 24.0#) + 1720981.5 - JD) / 7.0#
        Day_of_Week = Date_Renamed - Int(Date_Renamed)
        ' Week is the whole part, and the fraction is scaled by 604800 s per week. For example,
        ' 2.5 gives Week 2 and Seconds 0.5 × 604800 = 302400.
        Week = Int(Date_Renamed)
        Seconds = Day_of_Week * 7.0# * 24.0# * 3600

        ' When the input seconds are whole, the result is rounded to the nearest second so that
        ' floating error in the day fraction (such as 302399.9999) does not reach the output.
        ' Fractional inputs keep full precision.
        If Secondi - Int(Secondi) = 0 Then
            Seconds = Int(Seconds + 0.5)
        End If

        Return True


    End Function

    ''' <summary>
    ''' Turns a GPS week and seconds of week into a calendar date and a time of day in whole
    ''' seconds. It computes the Julian day of the fixed start date, adds the whole days from week
    ''' and seconds, and converts the sum back to year/month/day; the time of day comes separately
    ''' from GpsTime modulo one day. It returns True on every path, and because it has no As clause
    ''' the result is an Object.
    ''' </summary>
    Public Shared Function CalcolaData(ByVal Week As Integer, ByVal GpsTime As Double, ByRef Anno As Integer, ByRef Mese As Integer, ByRef Giorno As Integer, ByRef Ora As Integer, ByRef Minuti As Integer, ByRef Secondi As Double)
        ' Algoritmo tratto da Navstar GPS space segment/ Navigation user interface ICD-GPS-200
        ' I dati satellitari nell' utilizzo per i calcoli di posizione vengono estratti
        ' dalle efemeridi che come noto sono composte da file giornalieri.
        ' In queste efemeridi oltre ai parametri orbitali al tempo della Toc

        ' fonte: http://www.ngs.noaa.gov   fornisce informazioni sul Week da considerare e sulla numerazione delle costellazioni GPS
        ' controllo sul Week rollover
        Week = GPSWeekNumberChecker.CheckAndAdjustForRollover(Week)

        '------------------------------------------Inizio del metodo
        'costanti

        Dim GPSbiginning_Year As Integer = 1980
        Dim GPSbiginning_Month As Integer = 1
        Dim GPSbiginning_Day As Integer = 6

        Dim GPSbiginning_Hour As Integer = 0
        Dim GPSbiginning_min As Integer = 0
        Dim GPSbiginning_sec As Integer = 0

        'Calcolo del Juliano

        Dim JD_GPSbiginning_Day As Double = GPSbiginning_Day + ((GPSbiginning_Hour + GPSbiginning_min / 60.0 + GPSbiginning_sec / 3600.0) / 24.0)

        Dim Y As Double
        Dim M As Double
        Dim Date_Renamed As Double 'variabile intermedia per il calcolo della data GPS

        ' Same January/February shift as in TrasformaTOC: the start month 1 becomes month 13 of
        ' 1979.
        If (GPSbiginning_Month <= 2) Then
            Y = GPSbiginning_Year - 1
            M = GPSbiginning_Month + 12
        Else
            Y = GPSbiginning_Year
            M = GPSbiginning_Month
        End If

        ' Century correction for the start date: Beta = Int(1979/100) = 19, and Gamma = 2 − 19 +
        ' Int(19/4) = −13.
        Dim Beta As Integer = Int(Y / 100.0)

        Dim Gamma As Integer = 2 - Beta + Int(Beta / 4)

        ' Julian day of the start date: Int(365.25 × 6695) + Int(30.6 × 14) + 6 − 13 − 1524.5 =
        ' 2445348 + 428 + 6 − 13 − 1524.5 = 2444244.5.
        Dim Delta As Double = Int(365.25 * (Y + 4716)) + Int(30.6 * (M + 1)) + JD_GPSbiginning_Day + Gamma - 1524.5

        ' Whole days inside the week, plus one. The extra day makes up for the 0.5 dropped when
        ' Int(Delta) is taken, so GpsTime 0 lands on the start day itself.
        Dim Epsylon As Integer = Int(GpsTime / 86400) + 1


        ' Date_Renamed is therefore already a whole number, so Zeta equals it and omega is zero,
        ' and no fraction reaches Giorno.
        Date_Renamed = Int(Delta) + ((Week * 7) + Epsylon)
        Dim Zeta As Integer = Int(Date_Renamed + 0.5)

        Dim omega As Double = Date_Renamed - Zeta


        '------------------------------------------------------------

        If (Zeta <= 2299160) Then
            Gamma = Zeta
        Else
            ' Traced for Week 0 and GpsTime 0: Date_Renamed = 2444244 + 0 + 1 = 2444245 = Zeta,
            ' Beta = Int(577028.75/36524.25) = 15, and Gamma = 2444245 + 1 + 15 − 3 = 2444258.
            Beta = Int((Zeta - 1867216.25) / 36524.25)
            Gamma = Zeta + 1 + Beta - Int(Beta / 4)
        End If


        ' Continuing that example: Eta = 2445782, Rho = 6695, Tau = 2445348, Fi = Int(434/30.6001)
        ' = 14, and Giorno = 434 − Int(428.4) = 6.
        Dim Eta As Integer = Gamma + 1524
        'Rho variabile con cui calcolo tau
        Dim Rho As Integer = Int((Eta - 122.1) / 365.25)
        'Tau variabile generica
        Dim Tau As Integer = Int(365.25 * Rho)
        'variabile generica
        Dim Fi As Integer = Int((Eta - Tau) / 30.6001)

        'Calcolo del Giorno
        Giorno = Eta - Tau + omega - Int(30.6001 * Fi)

        ' Because of the month shift, Fi runs up to 15. Fi values 14 and 15 map back to January
        ' and February, so in the example Fi 14 gives Mese 1.
        If (Fi < 14) Then
            'Calcolo del mese
            Mese = Fi - 1
        Else
            'Calcolo del mese
            Mese = Fi - 13
        End If


        ' In the shifted count, January and February belong to the following year, hence 4715
        ' instead of 4716. The example gives 6695 − 4715 = 1980, so Week 0, GpsTime 0 is 6 January
        ' 1980.
        If (Mese < 3) Then
            'Calcolo dell'Anno
            Anno = Rho - 4715
        Else
            'Calcolo dell'Anno
            Anno = Rho - 4716
        End If

        '====================================
        'Calcolo del tempo GPS


        Dim secondiGiorno As Double = 86400
        Dim Lambda As Double
        Dim Tetha As Double
        Dim secondeOra As Double = 3600
        Dim OreDecimali As Double
        Dim minuto As Double = 60

        Try
            Lambda = GpsTime / secondiGiorno
            ' Tetha is the number of seconds elapsed in the current day; GpsTime 90061.7 gives
            ' Lambda ≈ 1.042 and Tetha = 90061.7 − 86400 = 3661.7.
            Tetha = GpsTime - Int(Lambda) * secondiGiorno

            OreDecimali = Tetha / secondeOra
            'Calcolo dell'ora dalla variabile intermedia OreDecimali

            Ora = Int(OreDecimali)

            ' From 3661.7 s: OreDecimali ≈ 1.0171, Ora = 1, and Minuti = Int(0.0171 × 60) =
            ' Int(1.028) = 1.
            Minuti = Int((OreDecimali - Ora) * minuto)
            ' Seconds are floored to whole values: 3661.7 − 3600 − 60 = 1.7 gives 1.
            Secondi = Math.Floor(Tetha - Ora * secondeOra - Minuti * minuto)

            ' Floating error in the minute split could leave 60 here; the value is held at 59 so
            ' the time stays a valid clock time.
            If Secondi >= minuto Then
                Secondi = minuto - 1
            End If

        Catch ex As Exception

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Same date arithmetic as CalcolaData, but Secondi keeps its fractional part (1.7 stays 1.7)
    ''' and is not clamped below 60. It returns True on every path, as an Object since no return
    ''' type is declared.
    ''' </summary>
    Public Shared Function CalcolaDataPrecisaSuiSecondi(ByVal Week As Integer, ByVal GpsTime As Double, ByRef Anno As Integer, ByRef Mese As Integer, ByRef Giorno As Integer, ByRef Ora As Integer, ByRef Minuti As Integer, ByRef Secondi As Double)
        ' Algoritmo tratto da Navstar GPS space segment/ Navigation user interface ICD-GPS-200
        ' I dati satellitari nell' utilizzo per i calcoli di posizione vengono estratti
        ' dalle efemeridi che come noto sono composte da file giornalieri.
        ' In queste efemeridi oltre ai parametri orbitali al tempo della Toc

        ' fonte: http://www.ngs.noaa.gov   fornisce informazioni sul Week da considerare e sulla numerazione delle costellazioni GPS
        ' controllo sul Week rollover
        Week = GPSWeekNumberChecker.CheckAndAdjustForRollover(Week)

        '------------------------------------------Inizio del metodo
        'costanti

        Dim GPSbiginning_Year As Integer = 1980
        Dim GPSbiginning_Month As Integer = 1
        Dim GPSbiginning_Day As Integer = 6

        Dim GPSbiginning_Hour As Integer = 0
        Dim GPSbiginning_min As Integer = 0
        Dim GPSbiginning_sec As Integer = 0

        'Calcolo del Juliano

        Dim JD_GPSbiginning_Day As Double = GPSbiginning_Day + ((GPSbiginning_Hour + GPSbiginning_min / 60.0 + GPSbiginning_sec / 3600.0) / 24.0)

        Dim Y As Double
        Dim M As Double
        Dim Date_Renamed As Double 'variabile intermedia per il calcolo della data GPS

        If (GPSbiginning_Month <= 2) Then
            Y = GPSbiginning_Year - 1
            M = GPSbiginning_Month + 12
        Else
            Y = GPSbiginning_Year
            M = GPSbiginning_Month
        End If

        ' The date steps here repeat CalcolaData step for step, so a change to the calendar
        ' arithmetic in one belongs in the other as well.
        Dim Beta As Integer = Int(Y / 100.0)

        Dim Gamma As Integer = 2 - Beta + Int(Beta / 4)

        Dim Delta As Double = Int(365.25 * (Y + 4716)) + Int(30.6 * (M + 1)) + JD_GPSbiginning_Day + Gamma - 1524.5

        Dim Epsylon As Integer = Int(GpsTime / 86400) + 1


        Date_Renamed = Int(Delta) + ((Week * 7) + Epsylon)
        Dim Zeta As Integer = Int(Date_Renamed + 0.5)

        Dim omega As Double = Date_Renamed - Zeta


        '------------------------------------------------------------

        If (Zeta <= 2299160) Then
            Gamma = Zeta
        Else
            Beta = Int((Zeta - 1867216.25) / 36524.25)
            Gamma = Zeta + 1 + Beta - Int(Beta / 4)
        End If


        Dim Eta As Integer = Gamma + 1524
        'Rho variabile con cui calcolo tau
        Dim Rho As Integer = Int((Eta - 122.1) / 365.25)
        'Tau variabile generica
        Dim Tau As Integer = Int(365.25 * Rho)
        'variabile generica
        Dim Fi As Integer = Int((Eta - Tau) / 30.6001)

        'Calcolo del Giorno
        Giorno = Eta - Tau + omega - Int(30.6001 * Fi)

        If (Fi < 14) Then
            'Calcolo del mese
            Mese = Fi - 1
        Else
            'Calcolo del mese
            Mese = Fi - 13
        End If


        If (Mese < 3) Then
            'Calcolo dell'Anno
            Anno = Rho - 4715
        Else
            'Calcolo dell'Anno
            Anno = Rho - 4716
        End If

        '====================================
        'Calcolo del tempo GPS


        Dim secondiGiorno As Double = 86400
        Dim Lambda As Double
        Dim Tetha As Double
        Dim secondeOra As Double = 3600
        Dim OreDecimali As Double
        Dim minuto As Double = 60

        Try
            Lambda = GpsTime / secondiGiorno
            Tetha = GpsTime - Int(Lambda) * secondiGiorno

            OreDecimali = Tetha / secondeOra
            'Calcolo dell'ora dalla variabile intermedia OreDecimali

            Ora = Int(OreDecimali)

            Minuti = Int((OreDecimali - Ora) * minuto)
            ' The fraction is kept: 3661.7 gives 1.7 here. The DateTimeClass overload relies on it
            ' to fill milliseconds.
            Secondi = Tetha - Ora * secondeOra - Minuti * minuto

        Catch ex As Exception
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Builds outDTC from the fractional-seconds version so that milliseconds survive. It returns
    ''' False if constructing the Date or TimeSpan, or either DateTimeClass setter, throws.
    ''' </summary>
    Public Shared Function CalcolaData(ByVal Week As Integer, ByVal GpsTime As Double, ByRef outDTC As AppShared.DateTimeUtils.DateTimeClass) As Boolean

        Dim Anno As Integer
        Dim Mese As Integer
        Dim Giorno As Integer

        Dim Ora As Integer
        Dim Minuti As Integer
        Dim Secondi As Double

        If (Not CalcolaDataPrecisaSuiSecondi(Week, GpsTime, Anno, Mese, Giorno, Ora, Minuti, Secondi)) Then
            Return False
        End If

        Try
            Dim DateOnly As New Date(Anno, Mese, Giorno)
            outDTC.SetDateOnly(DateOnly)

            ' Whole seconds and milliseconds are split from Secondi: 12.345 gives 12 s and (0.345
            ' × 1000) ≈ 345 ms after the implicit conversion to Integer, which rounds. A fraction
            ' of 0.9996 rounds to 1000 ms, and TimeSpan carries that into the next second.
            Dim TimeOnly As New TimeSpan(0, Ora, Minuti, Math.Floor(Secondi), (Secondi - Math.Floor(Secondi)) * 1000)
            outDTC.SetTimeOnExistingDate(TimeOnly)

        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Bearing of (Dx, Dy) measured from the +Y axis turning toward +X, in [0, 2π). For example,
    ''' (1, 0) gives π/2, (0, −1) gives π, and (−1, 1) gives Atan(−1) + 2π = 7π/4. Axis-aligned
    ''' vectors are handled before Atan so that Dy = 0 is never a divisor, and a zero vector returns
    ''' 0.
    ''' </summary>
    Public Shared Sub ThDir(ByRef Th As Double, ByVal Dx As Double, ByVal Dy As Double)
        Th = 0

        If Not (Dx = 0.0# And Dy = 0.0#) Then
            If (Dy = 0.0# And Dx > 0.0#) Then
                Th = 1.5707963267948966
            Else
                If (Dy = 0.0# And Dx < 0.0#) Then
                    Th = 4.71238898038469
                Else
                    If (Dx = 0.0# And Dy > 0.0#) Then
                        Th = 0.0#
                    Else
                        If (Dx = 0.0# And Dy < 0.0#) Then
                            Th = Math.PI
                        Else
                            Th = Math.Atan(Dx / Dy)
                            ' With Dy < 0 the vector points into the lower half, where the (−π/2,
                            ' π/2) range of Atan is off by π. For example, (1, −1) gives −π/4 + π
                            ' = 3π/4, and (−1, −1) gives π/4 + π = 5π/4.
                            If (((Dx > 0.0#) And (Dy < 0.0#)) Or ((Dx < 0.0#) And (Dy < 0.0#))) Then
                                Th = Math.PI + Th
                            Else
                                ' In the upper-left quadrant Atan is negative, so adding 2π keeps
                                ' the result in [0, 2π).
                                If ((Dx < 0.0#) And (Dy > 0.0#)) Then
                                    Th = 2 * Math.PI + Th
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Small-angle seven-parameter Helmert transform of an Earth-centred point. FacsT is the scale
    ''' factor, Rx/Ry/Rz are rotations in radians and the translations are in metres. It uses the
    ''' linearised rotation matrix, so rotations appear as plain products rather than sines and
    ''' cosines. With FacsT = 1 and zero rotations it reduces to adding Tx, Ty and Tz.
    ''' </summary>
    Public Shared Sub Calcola_con_7Parametri(ByVal Xt As Double, ByVal Yt As Double, ByVal Zt As Double, ByRef Xtr As Double, ByRef Ytr As Double, ByRef Ztr As Double, ByVal FacsT As Double, ByVal Tx As Double, ByVal Ty As Double, ByVal Tz As Double, ByVal Rx As Double, ByVal Ry As Double, ByVal Rz As Double)
        ' queste  espressioni sono tratte da ITRF2000.pdf  pag 40
        Xtr = Xt * FacsT - Zt * Ry + Yt * Rz + Tx
        Ytr = Yt * FacsT + Zt * Rx - Xt * Rz + Ty
        Ztr = Zt * FacsT - Yt * Rx + Xt * Ry + Tz

    End Sub

    ''' <summary>
    ''' Same formula as Calcola_con_7Parametri. Da_Cartografiche_a_Geografiche makes it undo that
    ''' transform by passing the reciprocal scale and negated rotations and translations, not by
    ''' using a different formula here.
    ''' </summary>
    Public Shared Sub Calcola_con_7Parametri_Inverso(ByVal Xt As Double, ByVal Yt As Double, ByVal Zt As Double, ByRef Xtr As Double, ByRef Ytr As Double, ByRef Ztr As Double, ByVal FacsTi As Double, ByVal Txi As Double, ByVal Tyi As Double, ByVal Tzi As Double, ByVal Rxi As Double, ByVal Ryi As Double, ByVal Rzi As Double)
        ' queste  espressioni sono tratte da ITRF2000.pdf  pag 40
        Xtr = Xt * FacsTi - Zt * Ryi + Yt * Rzi + Txi
        Ytr = Yt * FacsTi + Zt * Rxi - Xt * Rzi + Tyi
        Ztr = Zt * FacsTi - Yt * Rxi + Xt * Ryi + Tzi

    End Sub

    ''' <summary>
    ''' Projects a point given on the WGS 84 ellipsoid (radians, ellipsoidal height) to the
    ''' east/north of rsParams. Unless the shift is skipped, it first applies a Helmert shift onto
    ''' the local datum, then the projection picked by NumeroProiezione. LatitudineRad and
    ''' LongitudineRad are ByRef and are overwritten with the local-datum values, and Quota receives
    ''' the local ellipsoidal height. SceltaProiezione must already have run for rsParams so that
    ''' the Active_* axes, Ecc and the projection block are set.
    ''' </summary>
    Public Shared Sub Da_Geografiche_a_Cartesiane(ByRef rsParams As ReferenceSystem,
                                                ByVal NomePaese As String,
                                                ByRef LatitudineRad As Double, ByRef LongitudineRad As Double, ByRef Altitudine As Double,
                                                ByRef Est As Double, ByRef Nord As Double, ByRef Quota As Double,
                                                Optional ByVal no7param As Boolean = False)
        Dim DLambda As Double, DPhi As Double
        Dim AppoEst As Double, AppoNord As Double
        '
        ' questo passaggio serve per trasformare i dati geografici su ellisoide internazionale
        Dim calcolo7parametri As Boolean = True

        ' The datum step is skipped only when the ellipsoid name is exactly "WGS 84" (case and
        ' spacing matter) and all seven parameters are zero. Any other ellipsoid goes through the
        ' Helmert path even with zero parameters, which still moves the point from the WGS 84 axes
        ' to the local ones.
        If rsParams.Ellissoide = "WGS 84" And rsParams.DatumR.Tx = 0.0 And rsParams.DatumR.Ty = 0.0 And rsParams.DatumR.Tz = 0.0 And
           rsParams.DatumR.Rx_arcsec = 0.0 And rsParams.DatumR.Ry_arcsec = 0.0 And rsParams.DatumR.Rz_arcsec = 0.0 And rsParams.DatumR.Fs_ppm = 0.0 Then
            calcolo7parametri = False
        End If

        If calcolo7parametri And Not no7param Then
            Dim Txi As Double
            Dim Tyi As Double
            Dim Tzi As Double
            Dim Rxi As Double
            Dim Ryi As Double
            Dim Rzi As Double
            Dim FsTi As Double
            '
            Txi = rsParams.DatumR.Tx : Tyi = rsParams.DatumR.Ty : Tzi = rsParams.DatumR.Tz
            ' Arc-seconds to radians: dividing by 3600 gives degrees, and × π/180 gives radians.
            Rxi = rsParams.DatumR.Rx_arcsec / 3600 * Math.PI / 180
            Ryi = rsParams.DatumR.Ry_arcsec / 3600 * Math.PI / 180
            Rzi = rsParams.DatumR.Rz_arcsec / 3600 * Math.PI / 180
            ' Scale from ppm: 4.5 ppm gives 1.0000045.
            FsTi = (1 + (rsParams.DatumR.Fs_ppm / (1000 * 1000)))
            Dim AsseMaggiore_i As Double = rsParams.DatumR.Active_AsseMaggiore
            Dim AsseMinore_i As Double = rsParams.DatumR.Active_AsseMinore
            Dim eNin As Double = rsParams.DatumR.eNinCorso
            ' il cambio di datum non è lineare e non
            ' è rappresentabile in questa forma. il passaggio da un datum all'altro necessita di
            ' un passaggio in coordinate spaziali. inoltre anche per i datum con presunta variabilita
            ' le Helmert si riferiscono sempre a un anno

            'trasformazione da ellissoidiche a cartesiane  effettuo solo se ho differenze nei datum
            Dim TmpX As Double, TmpY As Double, TmpZ As Double
            ' The input is read on the shared WGS 84 constants, while the result is rebuilt on the
            ' local active ellipsoid prepared by SceltaProiezione.
            Da_Geografiche_a_Geocentriche(LatitudineRad, LongitudineRad, Altitudine, TmpX, TmpY, TmpZ, AsseMaggioreWGS, eWGS)
            Dim xtr As Double, ytr As Double, ztr As Double
            Calcola_con_7Parametri(TmpX, TmpY, TmpZ, xtr, ytr, ztr, FsTi, Txi, Tyi, Tzi, Rxi, Ryi, Rzi)
            ' The argument order here is e², minor axis, major axis, unlike
            ' Da_Geografiche_a_Geocentriche. This call writes local-datum latitude and longitude
            ' back into the caller's variables and the local height into Quota.
            Da_Geocentriche_a_Geografiche(xtr, ytr, ztr, LatitudineRad, LongitudineRad, Quota, eNin, AsseMinore_i, AsseMaggiore_i)
        Else
            'senza parametri Helmert, la quota ellissoidica coincide con la quota topografica
            'CAUTELATIVO in quanto la quota è diversa tra ETRF2000 e RDN2008 (WGS84)
            Quota = Altitudine
        End If

        ' Longitude is taken relative to MeridianoLong, converted from degrees here.
        ' Da_Cartografiche_a_Geografiche adds the same offset back, so the two routines must agree
        ' on it.
        DLambda = LongitudineRad - rsParams.ProiezioneR.MeridianoLong * Math.PI / 180.0#
        DPhi = LatitudineRad

        Try
            ' The case codes are the projection numbers stored in the database. Each Geo call
            ' takes its parameters in its own order (some take Nord0 before Est0, others the
            ' reverse) and writes Nord and Est, so a new case must match its target signature
            ' exactly.
            Select Case rsParams.ProiezioneR.NumeroProiezione
                ' Code 0 means no projection or a failed SceltaProiezione; the routine returns
                ' with Est and Nord unchanged.
                Case 0
                    Exit Sub
                Case 9802
                    Geo.Lambert2sp_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Nord0, rsParams.ProiezioneR.Est0, DPhi, DLambda, Nord, Est, rsParams.LambertP2)
                Case 9801 'Lambert 1SP
                    Geo.Lambert1sp_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneR.Nord0, rsParams.ProiezioneR.Est0, DPhi, DLambda, Nord, Est, rsParams.LambertP1)
                Case 9826
                    ' In this case and the others that write into AppoEst/AppoNord, the result is
                    ' copied only after the call returns, so Est and Nord change only on
                    ' completion.
                    Geo.LambertWO_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneR.Nord0, rsParams.ProiezioneR.Est0, DPhi, DLambda, Nord, AppoEst, rsParams.LambertP1)
                    Est = AppoEst
                Case 9817
                    Geo.LambertNC_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneR.Nord0, rsParams.ProiezioneR.Est0, DPhi, DLambda, Nord, Est, rsParams.LambertNC)
                Case 9819
                    'Krovak non restituisce coordinate ellissoidiche, restituisce direttamente coordinate cartografiche Est Nord
                    Geo.Krovak_From_Geographic_To_Cartesian(rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneRL.Az, rsParams.ProiezioneRL.Psud, Math.Abs(rsParams.ProiezioneR.FattoreScala), rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, AppoNord, AppoEst, rsParams.Krovak)

                    ' Krovak takes no major-axis argument from here; its prepared constants travel
                    ' in rsParams.Krovak.
                    Est = AppoEst
                    Nord = AppoNord

                    'correzione polinomiale della Krovak
                    Dim Vps0 As Double = 0.02946529277
                    ' These coefficients drive a polynomial correction in the offsets from
                    ' (654000, 1089000). The inverse in Da_Cartografiche_a_Geografiche adds the
                    ' same polynomial back, so both coefficient sets must stay identical.
                    Dim Uds0 As Double = 0.02515965696
                    Dim a4 As Double = 0.0000001193845912
                    Dim a5 As Double = -0.0000004668270147
                    Dim a6 As Double = 0.000000000009233980362
                    Dim a7 As Double = 0.000000000001523735715
                    Dim a8 As Double = 1.696780024E-18
                    Dim a9 As Double = 4.408314235E-18
                    Dim a10 As Double = -8.331083518E-24
                    Dim a11 As Double = -3.689471323E-24
                    Dim delta_Nord As Double
                    ' Offsets are taken from the uncorrected projected coordinates. Est 654000 and
                    ' Nord 1089000 give zero offsets, so only the constant terms Uds0 ≈ 0.0252 and
                    ' Vps0 ≈ 0.0295 are subtracted.
                    Dim delta_Est As Double = Est - 654000.0#
                    delta_Nord = Nord - 1089000.0#
                    ' Vps and Uds use the same coefficients in swapped roles (a4/a5, a6/a7, a8/a9,
                    ' a10/a11), with terms up to fourth order in the offsets.
                    Dim Vps As Double = Vps0 + a4 * delta_Nord - a5 * delta_Est - 2.0# * a7 * delta_Nord * delta_Est + a6 * (delta_Nord ^ 2 - delta_Est ^ 2) + a8 * delta_Nord * (delta_Nord ^ 2 - 3 * delta_Est ^ 2) - a9 * delta_Est * (3 * delta_Nord ^ 2 - delta_Est ^ 2) + 4 * a10 * delta_Nord * delta_Est * (delta_Nord ^ 2 - delta_Est ^ 2) + a11 * (delta_Nord ^ 4 + delta_Est ^ 4 - 6 * delta_Nord ^ 2 * delta_Est ^ 2)
                    Dim Uds As Double = Uds0 + a4 * delta_Est + a5 * delta_Nord + 2.0# * a6 * delta_Nord * delta_Est + a7 * (delta_Nord ^ 2 - delta_Est ^ 2) + a9 * delta_Nord * (delta_Nord ^ 2 - 3 * delta_Est ^ 2) + a8 * delta_Est * (3 * delta_Nord ^ 2 - delta_Est ^ 2) - 4 * a11 * delta_Nord * delta_Est * (delta_Nord ^ 2 - delta_Est ^ 2) + a10 * (delta_Nord ^ 4 + delta_Est ^ 4 - 6 * delta_Nord ^ 2 * delta_Est ^ 2)

                    Est = Est - Uds
                    Nord = Nord - Vps

                    ' The sign flip is matched case-insensitively and applied after the
                    ' correction, and the inverse undoes it first. Here the country comes from the
                    ' NomePaese argument, while the inverse reads rsParams.NomePaese, so callers
                    ' should pass the same name.
                    If String.Compare(NomePaese, "Czech Republic", True) = 0 Then
                        Est = Est * -1
                        Nord = Nord * -1
                    End If
                Case 9804
                    ' Mercator 1SP
                    Geo.Mercator1sp_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est)
                Case 9805
                    Geo.Mercator2sp_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.Mercator2sp)
                Case 9807
                    ' il caso in cui la longitudine è uguale a quella fondamentale è una discontinuità e genera
                    ' un errore.
                    If DLambda - rsParams.ProiezioneRL.Long0 = 0 Then
                        ' Shifts the longitude by 1e-8 rad, about 6 cm along the equator, only
                        ' when it equals Long0 exactly.
                        DLambda = DLambda + 0.00000001
                    End If
                    Geo.Transverser_Mercator_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.Transverser_Mercator)
                Case 9808
                    ' cambiano gli assi
                    Geo.Transverser_MercatorSO_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, AppoNord, AppoEst, rsParams.Transverser_Mercator)
                    Est = AppoEst
                    Nord = AppoNord

                Case 9812
                    Geo.HOblique_MercatorVA_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneRL.Az, rsParams.ProiezioneRL.RectG, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.HObliqueMercator)
                Case 9815
                    Geo.HOblique_MercatorVB_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneRL.Az, rsParams.ProiezioneRL.RectG, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.HObliqueMercator)

                Case 9813
                    Geo.LOblique_MercatorVB_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneRL.Az, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.LObliqueMercator)
                Case 9806
                    'Out values: projNorth , ProjEast
                    Geo.Cassini_Soldner_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.Cassini)
                Case 9833
                    'Out values: projNorth , ProjEast
                    Geo.HCassini_Soldner_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.Cassini)
                Case 9809
                    Geo.OEStereographic_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneR.Nord0, rsParams.ProiezioneR.Est0, DPhi, DLambda, Nord, Est, rsParams.OEStereographic)
                Case 9818
                    Geo.AmericanPolyconic_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.AmericanPolyconic)
                Case 9820
                    Geo.LambertAEA_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.LambertAEA)
                Case 9829
                    Geo.PolarStereographicVB_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.PolarStereographic)
                Case 9822
                    Geo.AlbersEqualArea_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.AlbersEqualArea)
                Case 9834
                    Geo.LambertCEAS_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.LambertCAES)
                Case 9828
                    Geo.BonneSO_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, AppoNord, AppoEst, rsParams.Bonne)
                    Est = AppoEst
                    Nord = AppoNord
                Case 9832
                    Geo.ModifiedAzimuthalEquidistant_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.ModifiedAzimuthalEquidistant)
                Case 9831
                    Geo.GuamProjection_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.GuamProjection)
                Case 9814
                    Geo.RosenmundObliqueMercator_From_Geographic_To_Cartesian(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneRL.Az, rsParams.ProiezioneRL.RectG, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, Nord, Est, rsParams.RosenmundObliqueMercator)
                    'DA QUI LE PROIEZIONI NON SUPPORTATE

                Case 9803

                ' Codes listed without a call are accepted but leave Est and Nord as they were. An
                ' exception from any Geo call is caught and dropped the same way.
                Case 9810, 9811, 9816, 9821, 9823, 9824, 9825, 9827, 9830

            End Select
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Parses degree-minute-second strings into signed decimal degrees. Each component is found by
    ''' its marker (°, ', quote), with l counting the characters since the previous marker. For
    ''' 35°22'17.34"N it reads 35, 22 and 17.34 and returns 35 + (22 + 17.34/60)/60 ≈ 35.3714833.
    ''' </summary>
    Public Shared Sub EstraeLatLonDec(ByVal Slat As String, ByRef Latitudine As Double, ByVal Slon As String, ByRef Longitudine As Double)
        'trasforma stringhe in gradi minuti secondi
        ' le stringhe in ingresso devono ovviamente essere ben formattate nella forma
        '  35°22'17.34"N oppure -3°12'22.12345"W
        'sempre nello stesso ordine di apparizione
        '  prima la latitudine e poi la longitudine
        '
        'per le latitudini cercare gli identificativi S (negativo) e N (positivo)
        'per le longitudine cercare gli identificativi E (Est) e W (West N.B.negativo andrà ricercato il segno - anteposto)
        Dim i As Integer, Gradi As Integer, Primi As Integer, Secondi As Double, Ini As Integer
        Dim l As Integer, OK As Boolean, Segni As String

        l = 0
        Segni = ""
        For i = 1 To Slat.Length
            l = l + 1
            ' Degrees are everything before the degree sign. l is reset so that it next counts the
            ' following digits plus the marker itself, hence the l − 1 lengths in the Mid calls.
            If Mid(Slat, i, 1) = "°" Then
                Gradi = Val(Mid(Slat, 1, i - 1))
                Ini = i + 1
                l = 0
            End If
            If Mid(Slat, i, 1) = "'" Then
                Primi = Val(Mid(Slat, Ini, l - 1))
                Ini = i + 1
                l = 0
            End If
            If Mid(Slat, i, 1) = Chr(34) Then
                ' A comma decimal separator is turned into a point because Val reads only the
                ' point.
                Secondi = Val(Replace(Mid(Slat, Ini, l - 1), ",", "."))
                ' Segni is the rest of the string after the closing quote. Only an exact "S", with
                ' no trailing space, makes the latitude negative.
                Segni = Mid(Slat, i + 1)
                Exit For
            End If
        Next
        Latitudine = Gradi + (Primi + Secondi / 60) / 60
        If Segni = "S" Then Latitudine = Latitudine * -1
        OK = False
        ' A leading minus on the longitude is stripped before parsing so that it does not reach
        ' Val, and it is remembered in OK.
        If Slon.StartsWith("-") Then
            OK = True
            Slon = Mid(Slon, 2, Slon.Length)
        End If
        For i = 1 To Slon.Length
            l = l + 1
            If Mid(Slon, i, 1) = "°" Then
                Gradi = Val(Mid(Slon, 1, i - 1))
                Ini = i + 1
                l = 0
            End If
            If Mid(Slon, i, 1) = "'" Then
                Primi = Val(Mid(Slon, Ini, l - 1))
                Ini = i + 1
                l = 0
            End If
            If Mid(Slon, i, 1) = Chr(34) Then
                Secondi = Val(Replace(Mid(Slon, Ini, l - 1), ",", "."))
                Segni = Mid(Slon, i + 1)
                Exit For
            End If
        Next
        Longitudine = Gradi + (Primi + Secondi / 60) / 60
        ' Either the minus sign or a trailing "W" negates the longitude; having both still gives a
        ' single negation.
        If OK Or Segni = "W" Then Longitudine = Longitudine * -1
    End Sub

    ''' <summary>
    ''' Formats decimal degrees as degree-minute-second strings with five decimals on the seconds.
    ''' For example, 45.5 and −3.25 become 45°30'00.00000"N and 3°15'00.00000"W.
    ''' </summary>
    Public Shared Sub EstraeStringheLatLong(ByVal Latitudine As Double, ByRef Slat As String, ByVal Longitudine As Double, ByRef Slon As String)
        'dati due valori di latitudine e longitudine in valore decimale grado vengono creati due valori di latitudine e longitudine stringa
        'nel formato grado minuti e secondi es: 35°22'17.34"N - 3°12'22.12345"W
        'funzione inversa di EstraeLatLonDec
        Dim OnlyInOutFormat As Object = System.Globalization.CultureInfo.CurrentUICulture.NumberFormat.Clone()
        OnlyInOutFormat.NumberDecimalSeparator = "."
        OnlyInOutFormat.NumberDecimalDigits = 5

        Dim Gradi As Double, Primi As Double, Secondi As Double
        Dim Dire As String
        Dire = "N"
        If Latitudine < 0 Then
            Latitudine = Math.Abs(Latitudine)
            Dire = "S"
        End If

        Dim GradiDec As Double = Latitudine
        Gradi = Int(GradiDec)
        Dim PrimiDec As Double = (GradiDec - Gradi) * 60
        Primi = Int(PrimiDec)
        Secondi = (PrimiDec - Primi) * 60

        ' Rounding to five decimals can produce 60.00000 (for example from 59.999996). The carry
        ' checks then roll it into the next minute and, if needed, the next degree.
        Secondi = Math.Round(Secondi, 5, MidpointRounding.AwayFromZero)
        If Secondi >= 59.9999999 Then
            Secondi = 0
            Primi = Primi + 1
        End If
        If Primi >= 60 Then
            Gradi = Gradi + 1
            Primi = 0
        End If

        Dim Sec As String
        Sec = Secondi.ToString("F", OnlyInOutFormat)
        ' Seconds below 10 get a leading zero so the field always has two integer digits; for
        ' example, 7.5 becomes "07.50000".
        If Secondi < 10 Then Sec = "0" + Sec

        Slat = Gradi.ToString + "°" + Primi.ToString.PadLeft(2, "0") + "'" + Sec + ChrW(34) + Dire

        Dire = "E"
        ' Longitudes above 180 are brought below it by one subtraction; for example, 350 becomes
        ' −10, which is written as 10°00'00.00000"W.
        If Longitudine > 180 Then
            Longitudine = Longitudine - 360.0#
        End If
        If Longitudine < 0 Then
            Longitudine = Math.Abs(Longitudine)
            Dire = "W"
        End If

        GradiDec = Longitudine
        Gradi = Int(GradiDec)
        PrimiDec = (GradiDec - Gradi) * 60
        Primi = Int(PrimiDec)
        Secondi = (PrimiDec - Primi) * 60

        Secondi = Math.Round(Secondi, 5, MidpointRounding.AwayFromZero)
        If Secondi >= 59.9999999 Then
            Secondi = 0
            Primi = Primi + 1
        End If
        ' Primi is at most 59 plus one carry, so it can only reach exactly 60, and the equality
        ' test is enough.
        If Primi = 60 Then
            Gradi = Gradi + 1
            Primi = 0
        End If

        Dim Lon As String
        Lon = Secondi.ToString("F", OnlyInOutFormat)
        If Secondi < 10 Then Lon = "0" + Lon

        Slon = Gradi.ToString + "°" + Primi.ToString.PadLeft(2, "0") + "'" + Lon + ChrW(34) + Dire
    End Sub

    ''' <summary>
    ''' Geodetic to Earth-centred XYZ. n is the prime-vertical radius a/√(1 − e² sin²φ), eN must be
    ''' e² and not e, and angles are in radians. At φ = 0, λ = 0, h = 0 the result is (a, 0, 0).
    ''' </summary>
    Public Shared Sub Da_Geografiche_a_Geocentriche(ByVal LatiRad As Double, ByVal LongRad As Double, ByVal Altitudine As Double, ByRef Xt As Double, ByRef Yt As Double, ByRef Zt As Double, ByVal AsseM As Double, ByVal eN As Double)
        Dim n As Double
        n = AsseM / Math.Sqrt(1 - eN * Math.Sin(LatiRad) * Math.Sin(LatiRad))

        Xt = (n + Altitudine) * Math.Cos(LatiRad) * Math.Cos(LongRad)
        Yt = (n + Altitudine) * Math.Cos(LatiRad) * Math.Sin(LongRad)
        ' Z uses n(1 − e²) rather than n; at the pole this makes Z equal the minor axis b plus the
        ' height.
        Zt = (n * (1 - eN) + Altitudine) * Math.Sin(LatiRad)
    End Sub


    ''' <summary>
    ''' Earth-centred XYZ back to geodetic latitude, longitude (radians) and ellipsoidal height,
    ''' using Bowring's one-step closed form with no iteration. The parameter order is e², minor
    ''' axis, major axis.
    ''' </summary>
    Public Shared Sub Da_Geocentriche_a_Geografiche(ByVal Xt As Double, ByVal Yt As Double, ByVal Zt As Double, ByRef LatitudineRad As Double, ByRef LongitudineRad As Double, ByRef Quota As Double, ByVal eN As Double, ByVal AsseMin As Double, ByVal AsseMax As Double)
        '
        Dim eNb As Double
        Dim a As Double, r As Double, vari As Double
        Dim c As Double, s As Double, cq As Double, sq As Double
        '
        LongitudineRad = Math.Atan(Yt / Xt)
        If Yt >= 0 And Xt < 0 Then LongitudineRad = LongitudineRad + Math.PI
        If Yt < 0 And Xt < 0 Then LongitudineRad = LongitudineRad - Math.PI

        '###########################################################################################################################

        eNb = eN / (1.0# - eN)

        r = Math.Sqrt(Xt * Xt + Yt * Yt)
        ' vari is the parametric-latitude estimate from Z and the horizontal distance r, scaled by
        ' a/b. Its cubed sine and cosine feed Bowring's correction.
        vari = Math.Atan(Zt * AsseMax / (r * AsseMin))

        s = Math.Sin(vari)
        sq = s * s * s
        c = Math.Cos(vari)
        cq = c * c * c

        ' Bowring's latitude: the numerator is raised by e′²·b·sin³ and the denominator lowered by
        ' e²·a·cos³.
        LatitudineRad = Math.Atan((Zt + eNb * AsseMin * sq) / (r - eN * AsseMax * cq))

        a = AsseMax / Math.Sqrt(1 - eN * Math.Sin(LatitudineRad) * Math.Sin(LatitudineRad))
        ' Height is r/cos φ minus the prime-vertical radius at the computed latitude; for the
        ' point (a, 0, 0) this gives a − a = 0.
        Quota = (r / Math.Cos(LatitudineRad)) - a

    End Sub

    ''' <summary>
    ''' Inverse of Da_Geografiche_a_Cartesiane. It inverts the projection chosen by NumeroProiezione
    ''' to local-datum latitude/longitude and adds the MeridianoLong offset back. Then, unless
    ''' no7Param is set or the datum is a zero-shift "WGS 84", it runs the Helmert shift backwards
    ''' onto the WGS 84 constants. It returns False and sets LatiRad and LongRad to NaN when the
    ''' code is 0, has no call, or the Geo routine reports failure; QtEll is then left untouched.
    ''' </summary>
    Public Shared Function Da_Cartografiche_a_Geografiche(ByRef rsParams As ReferenceSystem, ByVal est As Double, ByVal nord As Double, ByVal Quota As Double, ByRef LatiRad As Double, ByRef LongRad As Double, ByRef QtEll As Double, Optional ByVal no7Param As Boolean = False) As Boolean
        Dim DLambda As Double, DPhi As Double
        Dim Outres As Boolean = False
        Try
            Select Case rsParams.ProiezioneR.NumeroProiezione
                Case 0
                    Outres = False
                Case 9802
                    Outres = Geo.Lambert2sp_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Nord0, rsParams.ProiezioneR.Est0, nord, est, DPhi, DLambda, rsParams.LambertP2)
                Case 9801
                    Outres = Geo.Lambert1sp_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneR.Nord0, rsParams.ProiezioneR.Est0, nord, est, DPhi, DLambda, rsParams.LambertP1)

                Case 9826
                    Outres = Geo.LambertWO_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneR.Nord0, rsParams.ProiezioneR.Est0, nord, est, DPhi, DLambda, rsParams.LambertP1)
                Case 9817
                    Outres = Geo.LambertNC_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneR.Nord0, rsParams.ProiezioneR.Est0, nord, est, DPhi, DLambda, rsParams.LambertNC)
                Case 9819
                    ' The forward Krovak steps are undone in reverse order: the sign flip first
                    ' (here read from rsParams.NomePaese), then the polynomial added back. est and
                    ' nord are ByVal, so these changes stay local.
                    If String.Compare(rsParams.NomePaese, "Czech Republic", True) = 0 Then
                        est = est * -1
                        nord = nord * -1
                    End If

                    'correzione polinomiale della Krovak
                    Dim Vps0 As Double = 0.02946529277
                    Dim Uds0 As Double = 0.02515965696
                    Dim a4 As Double = 0.0000001193845912
                    Dim a5 As Double = -0.0000004668270147
                    Dim a6 As Double = 0.000000000009233980362
                    Dim a7 As Double = 0.000000000001523735715
                    Dim a8 As Double = 1.696780024E-18
                    Dim a9 As Double = 4.408314235E-18
                    Dim a10 As Double = -8.331083518E-24
                    Dim a11 As Double = -3.689471323E-24
                    ' The correction is evaluated at the incoming projected coordinates; at
                    ' (654000, 1089000) only Uds0 and Vps0 are added.
                    Dim delta_Est As Double = est - 654000.0#
                    Dim delta_Nord As Double = nord - 1089000.0#
                    Dim Vps As Double = Vps0 + a4 * delta_Nord - a5 * delta_Est - 2.0# * a7 * delta_Nord * delta_Est + a6 * (delta_Nord ^ 2 - delta_Est ^ 2) + a8 * delta_Nord * (delta_Nord ^ 2 - 3 * delta_Est ^ 2) - a9 * delta_Est * (3 * delta_Nord ^ 2 - delta_Est ^ 2) + 4 * a10 * delta_Nord * delta_Est * (delta_Nord ^ 2 - delta_Est ^ 2) + a11 * (delta_Nord ^ 4 + delta_Est ^ 4 - 6 * delta_Nord ^ 2 * delta_Est ^ 2)
                    Dim Uds As Double = Uds0 + a4 * delta_Est + a5 * delta_Nord + 2.0# * a6 * delta_Nord * delta_Est + a7 * (delta_Nord ^ 2 - delta_Est ^ 2) + a9 * delta_Nord * (delta_Nord ^ 2 - 3 * delta_Est ^ 2) + a8 * delta_Est * (3 * delta_Nord ^ 2 - delta_Est ^ 2) - 4 * a11 * delta_Nord * delta_Est * (delta_Nord ^ 2 - delta_Est ^ 2) + a10 * (delta_Nord ^ 4 + delta_Est ^ 4 - 6 * delta_Nord ^ 2 * delta_Est ^ 2)

                    est = est + Uds
                    nord = nord + Vps

                    Outres = Geo.Krovak_From_Cartesian_To_Geographic(rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneRL.Az, rsParams.ProiezioneRL.Psud, Math.Abs(rsParams.ProiezioneR.FattoreScala), rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.Krovak)

                Case 9804
                    ' Mercator 1SP
                    Outres = Geo.Mercator1sp_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda)
                Case 9805
                    ' This call takes DPhi and DLambda before nord and est, the same order as the
                    ' forward Mercator2sp call.
                    Outres = Geo.Mercator2sp_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, DPhi, DLambda, nord, est, rsParams.Mercator2sp)
                Case 9807
                    Outres = Geo.Transverser_Mercator_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.Transverser_Mercator)
                Case 9808
                    Outres = Geo.Transverser_MercatorSO_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.Transverser_Mercator)
                Case 9812
                    Outres = Geo.HOblique_MercatorVA_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneRL.Az, rsParams.ProiezioneRL.RectG, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.HObliqueMercator)
                Case 9815
                    Outres = Geo.HOblique_MercatorVB_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneRL.Az, rsParams.ProiezioneRL.RectG, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.HObliqueMercator)
                Case 9814
                    Outres = Geo.RosenmundObliqueMercator_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneRL.Az, rsParams.ProiezioneRL.RectG, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.RosenmundObliqueMercator)
                Case 9813
                    Outres = Geo.LOblique_MercatorVB_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneRL.Az, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.LObliqueMercator)
                Case 9806
                    Outres = Geo.Cassini_Soldner_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.Cassini)
                Case 9833
                    Outres = Geo.HCassini_Soldner_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.Cassini)
                Case 9809
                    Outres = Geo.OEStereographic_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.FattoreScala, rsParams.ProiezioneR.Nord0, rsParams.ProiezioneR.Est0, nord, est, DPhi, DLambda, rsParams.OEStereographic)
                Case 9818
                    Outres = Geo.AmericanPolyconic_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.AmericanPolyconic)
                Case 9820
                    Outres = Geo.LambertAEA_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.LambertAEA)
                Case 9829
                    Outres = Geo.PolarStereographicVB_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.PolarStereographic)
                Case 9822
                    Outres = Geo.AlbersEqualArea_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.AlbersEqualArea)
                Case 9834
                    Outres = Geo.LambertCEAS_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.LambertCAES)
                Case 9828
                    Outres = Geo.BonneSO_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.Bonne)
                Case 9832
                    Outres = Geo.ModifiedAzimuthalEquidistant_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.ModifiedAzimuthalEquidistant)
                Case 9831
                    Outres = Geo.GuamProjection_From_Cartesian_To_Geographic(rsParams.DatumR.AsseA, rsParams.DatumR.Ecc, rsParams.ProiezioneRL.Lat0, rsParams.ProiezioneRL.Long0, rsParams.ProiezioneR.Est0, rsParams.ProiezioneR.Nord0, nord, est, DPhi, DLambda, rsParams.GuamProjection)
                    '
                    '#####################################################################################################################   NON  SUPPORTATE
                    '#####################################################################################################################

                Case 9803


                ' Codes listed without a call leave Outres False, so the NaN branch runs.
                Case 9810, 9811, 9816, 9821, 9823, 9824, 9825, 9827, 9830

            End Select

            ' On failure only latitude and longitude become NaN; QtEll keeps whatever the caller
            ' passed in.
            If Not Outres Then

                LatiRad = Double.NaN
                LongRad = Double.NaN

            Else

                LatiRad = DPhi
                ' MeridianoLong, in degrees, is added back, matching the subtraction in the
                ' forward routine.
                LongRad = DLambda + rsParams.ProiezioneR.MeridianoLong * Math.PI / 180
                ' Default result when no datum shift follows: the input Quota passes through
                ' unchanged.
                QtEll = Quota

                'il passaggio all'ellissoide GRS80 o WGS84 NON deve essere effettuato se nei parametri Helmert il livello di accuratezza
                ' riportato indica il valore inferiore a 1  con valore E-06
                If Not no7Param Then

                    'variabili per il 7 parametri helmert

                    Dim calcolo7parametri As Boolean = True

                    ' Same skip rule as the forward routine, so a round trip through both routines
                    ' either shifts in both directions or in neither.
                    If rsParams.Ellissoide = "WGS 84" And rsParams.DatumR.Tx = 0.0 And rsParams.DatumR.Ty = 0.0 And rsParams.DatumR.Tz = 0.0 And
                       rsParams.DatumR.Rx_arcsec = 0.0 And rsParams.DatumR.Ry_arcsec = 0.0 And rsParams.DatumR.Rz_arcsec = 0.0 And rsParams.DatumR.Fs_ppm = 0.0 Then
                        calcolo7parametri = False
                    End If

                    If calcolo7parametri Then
                        Dim Tx As Double, Ty As Double, Tz As Double
                        Dim Rx As Double, Ry As Double, Rz As Double
                        Dim FsT As Double
                        Dim Txi As Double, Tyi As Double, Tzi As Double
                        Dim Rxi As Double, Ryi As Double, Rzi As Double
                        Dim FsTi As Double

                        Tx = rsParams.DatumR.Tx : Ty = rsParams.DatumR.Ty : Tz = rsParams.DatumR.Tz
                        Rx = rsParams.DatumR.Rx_arcsec / 3600 * Math.PI / 180
                        Ry = rsParams.DatumR.Ry_arcsec / 3600 * Math.PI / 180
                        Rz = rsParams.DatumR.Rz_arcsec / 3600 * Math.PI / 180
                        FsT = (1 + (rsParams.DatumR.Fs_ppm / (1000 * 1000)))
                        ' The forward shift is undone with the reciprocal scale and negated
                        ' rotations and translations. For example, 4.5 ppm gives FsT 1.0000045 and
                        ' FsTi ≈ 0.9999955.
                        FsTi = 1 / FsT
                        Rxi = -Rx : Ryi = -Ry : Rzi = -Rz
                        Txi = -Tx : Tyi = -Ty : Tzi = -Tz

                        ' inverto i segni quando vado in wgs84
                        Dim AsseMaggiore_i As Double = rsParams.DatumR.Active_AsseMaggiore
                        Dim eNin As Double = rsParams.DatumR.eNinCorso
                        Dim xt As Double, yt As Double, zt As Double
                        Dim xtr As Double, ytr As Double, ztr As Double
                        ' The source side is the local active ellipsoid set by SceltaProiezione,
                        ' and the destination is the shared WGS 84 constants, exactly reversing
                        ' the forward routine.
                        Da_Geografiche_a_Geocentriche(LatiRad, LongRad, Quota, xt, yt, zt, AsseMaggiore_i, eNin)
                        Calcola_con_7Parametri_Inverso(xt, yt, zt, xtr, ytr, ztr, FsTi, Txi, Tyi, Tzi, Rxi, Ryi, Rzi)
                        ' LatiRad and LongRad are overwritten with WGS 84 values, and QtEll
                        ' receives the WGS 84 ellipsoidal height.
                        Da_Geocentriche_a_Geografiche(xtr, ytr, ztr, LatiRad, LongRad, QtEll, eWGS, AsseMinoreWGS, AsseMaggioreWGS)

                    End If

                End If

            End If

        Catch e As Exception
            ' An exception makes the result False, but LatiRad and LongRad may already hold values
            ' assigned before it was thrown.
            Outres = False
        End Try

        Return Outres

    End Function

    ''' <summary>
    ''' Prepares rsParams for conversion. From AsseA, the inverse flattening Flat and the radian
    ''' parameters in ProiezioneRL, it calls the Geo.Get* routine for NumeroProiezione. That routine
    ''' fills the projection's constant block and hands back the minor axis and eccentricity through
    ''' its AsseMinore and ecc arguments. On success these become AsseB, Ecc and the Active_*
    ''' values. Codes with no case (0, -1, the unsupported ones) or a failing call set
    ''' NumeroProiezione to 0.
    ''' </summary>
    Public Shared Sub SceltaProiezione(ByRef rsParams As ReferenceSystem)

        Dim AsseMaggiore As Double
        Dim Flat As Double
        Dim Lat0 As Double
        Dim Long0 As Double
        Dim az As Double
        Dim Psud As Double
        Dim Pnord As Double
        Dim Scale As Double

        Dim AsseMinore As Double
        Dim ecc As Double
        Dim OK As Boolean = False

        AsseMaggiore = rsParams.DatumR.AsseA
        Flat = rsParams.DatumR.Flat

        Lat0 = rsParams.ProiezioneRL.Lat0
        Long0 = rsParams.ProiezioneRL.Long0
        az = rsParams.ProiezioneRL.Az
        Psud = rsParams.ProiezioneRL.Psud
        Pnord = rsParams.ProiezioneRL.Pnord
        ' The absolute value of the scale is used here, and the same Math.Abs is applied to the
        ' Krovak scale in both conversions.
        Scale = Math.Abs(rsParams.ProiezioneR.FattoreScala)

        Try
            Select Case rsParams.ProiezioneR.NumeroProiezione
                Case 9802
                    Try
                        OK = Geo.GetLambert2p(AsseMaggiore, Flat, Psud, Pnord, Lat0, AsseMinore, ecc, rsParams.LambertP2)
                    Catch ex As Exception
                    End Try
                Case 9801
                    Try
                        OK = Geo.GetLambert1p(AsseMaggiore, Flat, Scale, Lat0, AsseMinore, ecc, rsParams.LambertP1)
                    Catch ex As Exception
                    End Try
                Case 9826
                    ' 9826 shares GetLambert1p and the LambertP1 block with 9801.
                    Try
                        OK = Geo.GetLambert1p(AsseMaggiore, Flat, Scale, Lat0, AsseMinore, ecc, rsParams.LambertP1)
                    Catch ex As Exception
                    End Try
                Case 9817
                    Try
                        OK = Geo.GetLambertNC(AsseMaggiore, Flat, Scale, Lat0, AsseMinore, ecc, rsParams.LambertNC)
                    Catch ex As Exception
                    End Try
                Case 9834
                    Try
                        OK = Geo.GetLambertCEAS(AsseMaggiore, Flat, AsseMinore, ecc, rsParams.LambertCAES)
                    Catch ex As Exception
                    End Try
                Case 9819
                    Try
                        OK = Geo.GetKrovak(AsseMaggiore, Flat, Lat0, Long0, az, Psud, Scale, AsseMinore, ecc, rsParams.Krovak)
                    Catch ex As Exception
                    End Try
                Case 9804
                    ' Mercator 1SP needs no precomputed block; only the axes are derived here.
                    ' Flat = 0 is taken as a sphere (b = a); otherwise b = a(F − 1)/F, for example
                    ' 6378137 × 297.257223563/298.257223563 ≈ 6356752.314.
                    OK = True
                    If Flat = 0.0# Then
                        AsseMinore = AsseMaggiore
                    Else
                        AsseMinore = AsseMaggiore * (Flat - 1.0#) / Flat
                    End If
                    ' This case stores e itself, the square root, ≈ 0.0818192 for WGS 84, in ecc.
                    ecc = Math.Sqrt(1.0# - ((AsseMinore * AsseMinore) / (AsseMaggiore * AsseMaggiore)))

                Case 9805
                    Try
                        OK = Geo.GetMercator2sp(AsseMaggiore, Flat, Lat0, Psud, AsseMinore, ecc, rsParams.Mercator2sp)
                    Catch ex As Exception
                    End Try
                Case 9806
                    Try
                        OK = Geo.GetCassini(AsseMaggiore, Flat, Lat0, AsseMinore, ecc, rsParams.Cassini)
                    Catch ex As Exception
                    End Try
                Case 9833
                    Try
                        ' 9833 reuses the Cassini setup and block of 9806.
                        OK = Geo.GetCassini(AsseMaggiore, Flat, Lat0, AsseMinore, ecc, rsParams.Cassini)
                    Catch ex As Exception
                    End Try
                Case 9807
                    Try
                        OK = Geo.GetTransverser_Mercator(AsseMaggiore, Flat, Lat0, Scale, AsseMinore, ecc, rsParams.Transverser_Mercator)
                    Catch ex As Exception
                    End Try
                Case 9808
                    Try
                        OK = Geo.GetTransverser_Mercator(AsseMaggiore, Flat, Lat0, Scale, AsseMinore, ecc, rsParams.Transverser_Mercator)
                    Catch ex As Exception
                    End Try
                Case 9812
                    Try
                        OK = Geo.GetHOblique_Mercator(AsseMaggiore, Flat, Lat0, Long0, AsseMinore, ecc, az, Scale, rsParams.HObliqueMercator)
                    Catch ex As Exception
                    End Try
                Case 9815
                    Try
                        OK = Geo.GetHOblique_Mercator(AsseMaggiore, Flat, Lat0, Long0, AsseMinore, ecc, az, Scale, rsParams.HObliqueMercator)
                    Catch ex As Exception
                    End Try
                Case 9814
                    Try
                        OK = Geo.GetRosenmundObliqueMercator(AsseMaggiore, Flat, Lat0, Long0, AsseMinore, ecc, az, Scale, rsParams.RosenmundObliqueMercator)
                    Catch ex As Exception
                    End Try
                Case 9813
                    Try
                        OK = Geo.GetLOblique_Mercator(AsseMaggiore, Flat, Lat0, Long0, AsseMinore, ecc, az, Scale, rsParams.LObliqueMercator)
                    Catch ex As Exception
                    End Try
                Case 9809
                    Try
                        OK = Geo.GetOEStereographic(AsseMaggiore, Flat, Lat0, Long0, AsseMinore, ecc, rsParams.OEStereographic)
                    Catch ex As Exception
                    End Try
                Case 9818
                    Try
                        OK = Geo.GetAmericanPolyconic(AsseMaggiore, Flat, Lat0, AsseMinore, ecc, rsParams.AmericanPolyconic)
                    Catch ex As Exception
                    End Try
                Case 9820
                    Try
                        OK = Geo.GetlambertAEA(AsseMaggiore, Flat, Lat0, AsseMinore, ecc, rsParams.LambertAEA)
                    Catch ex As Exception
                    End Try
                Case 9829
                    Try
                        OK = Geo.GetPolarStereographicVB(AsseMaggiore, Flat, Lat0, AsseMinore, ecc, rsParams.PolarStereographic)
                    Catch ex As Exception
                    End Try
                Case 9822
                    Try
                        OK = Geo.GetAlbersEqualArea(AsseMaggiore, Flat, Lat0, Psud, Pnord, AsseMinore, ecc, rsParams.AlbersEqualArea)
                    Catch ex As Exception
                    End Try
                Case 9828
                    Try
                        OK = Geo.GetBonne(AsseMaggiore, Flat, Lat0, AsseMinore, ecc, rsParams.Bonne)
                    Catch ex As Exception
                    End Try
                Case 9832
                    Try
                        OK = Geo.GetModifiedAzimuthalEquidistant(AsseMaggiore, Flat, Lat0, AsseMinore, ecc, rsParams.ModifiedAzimuthalEquidistant)
                    Catch ex As Exception
                    End Try
                Case 9831
                    Try
                        OK = Geo.GetGuamProjection(AsseMaggiore, Flat, Lat0, AsseMinore, ecc, rsParams.GuamProjection)
                    Catch ex As Exception
                    End Try

            End Select
        Catch ex As Exception
        End Try

        ' OK stays False when the code has no case, or when its Get call throws or returns False.
        If Not OK Then
            ' errore caricamento Datum o Proiezione
            AppShared.MsgLoader.GetMsg(15518)
            ' Forcing code 0 makes later forward calls return without touching Est/Nord, and makes
            ' inverse calls return False with NaN results.
            rsParams.ProiezioneR.NumeroProiezione = 0
        Else
            rsParams.DatumR.AsseB = AsseMinore
            rsParams.DatumR.Ecc = ecc
            rsParams.DatumR.Active_AsseMaggiore = AsseMaggiore
            rsParams.DatumR.Active_AsseMinore = AsseMinore
            ' eNinCorso is recomputed from the axes as e² even where ecc holds e, so the Helmert
            ' steps receive e² on every successful setup.
            rsParams.DatumR.eNinCorso = (AsseMaggiore * AsseMaggiore - AsseMinore * AsseMinore) / (AsseMaggiore * AsseMaggiore)
        End If

    End Sub

    ''' <summary>
    ''' Maps the MeasureType code to ConvM, which both database readers use as the divisor for false
    ''' easting and northing. Codes in the metre list and any code not listed leave 1.0. For code
    ''' 9002, a false easting of 1640416.67 becomes 1640416.67 / 3.280839895 ≈ 500000.
    ''' </summary>
    Public Shared Sub SelezionaUnitàMisura(ByVal ppmm As Integer, ByRef ConvM As Double)
        '
        ConvM = 1.0#
        Select Case ppmm
            Case 9002
                ConvM = 3.280839895013123
            Case 9003
                ConvM = 3.2808333327061976
            Case 9014
                ConvM = 0.5468066491688539
            Case 9004, 9032, 9044, 9045, 9046, 9047, 9048, 9049, 9054, 9055, 9056, 9057, 9058, 9059, 9064, 9065, 9066, 9067, 9068, 9069, 9071, 9072, 9073, 9074, 9075, 9076, 9077, 9078, 9079, 9096, 9097
                ' metri
            Case 9005
                ConvM = 3.2808693345722775
            Case 9098
                ConvM = 4.97096954312472
            Case 9030
                ConvM = 0.0005399568034557236
            Case 9031
                ConvM = 0.9999864041848486
            Case 9033
                ConvM = 0.049709595959595954
            Case 9034
                ConvM = 4.970959595959596
            Case 9035
                ConvM = 0.0006213699494949494
            Case 9036
                ConvM = 0.001
            Case 9037
                ConvM = 1.093623110328081
            Case 9038
                ConvM = 0.04971014136866474
            Case 9039
                ConvM = 4.971014140820231
            Case 9040
                ConvM = 1.0936151944444445
            Case 9041
                ConvM = 3.2808455833333334
            Case 9042
                ConvM = 0.04970978156565657
            Case 9043
                ConvM = 4.970978156565657
            Case 9050
                ConvM = 1.0936142551305819
            Case 9051
                ConvM = 3.280842765391746
            Case 9052
                ConvM = 0.049709738869571904
            Case 9053
                ConvM = 4.97097388695719
            Case 9070
                ConvM = 3.2808309251123
            Case 9060
                ConvM = 1.0936142500000001
            Case 9061
                ConvM = 3.28084275
            Case 9062
                ConvM = 0.04970973863636364
            Case 9063
                ConvM = 4.970973863636364
            Case 9080
                ConvM = 3.280845166666667
            Case 9081
                ConvM = 3.2808570097199654
            Case 9082
                ConvM = 3.2808442005829406
            Case 9083
                ConvM = 3.2808452769771606
            Case 9084
                ConvM = 1.0936150555555555
            Case 9085
                ConvM = 1.0936190032399884
            Case 9086
                ConvM = 1.093614733527647
            Case 9087
                ConvM = 1.0936150923257202
            Case 9093
                ConvM = 0.0006213711922373339
            Case 9094
                ConvM = 3.280843014596366
            Case 9095
                ConvM = 3.280831832864033
        End Select
    End Sub

    ''' <summary>
    ''' Converts Gauss-Boaga east/north (international ellipsoid, scale 0.9996, false east Est0)
    ''' into cadastral Cassini-Soldner coordinates for origin CatastoItaliano(Ind), overwriting Est
    ''' and Nord. The steps are: footpoint latitude from Nord by series; inverse transverse-Mercator
    ''' series to latitude and a longitude term; the Fa/La/Fb/Lb correction polynomials;
    ''' Cassini-Soldner forward on the Bessel ellipsoid about the origin; finally the origin's Dx/Dy
    ''' are subtracted. Ind must be a valid index, and after Reset only 0 exists.
    ''' </summary>
    Public Shared Sub da_Gauss_a_Cassini(ByRef rsParams As ReferenceSystem, ByRef Est As Double, ByRef Nord As Double, ByVal Ind As Integer)
        Dim Sinq As Double, Cosq As Double, Tg As Double
        Dim AsseMagB As Double, AsseMin As Double, AsseMagI As Double
        Dim E2B As Double, E2I As Double, EccSec2 As Double
        Dim e1 As Double, Nt As Double, Q As Double, Asseb As Double, Nc As Double
        Dim Fa0 As Double, Fa1 As Double, Fa2 As Double, Fa3 As Double, Fa4 As Double
        Dim La0 As Double, La1 As Double, La2 As Double, La3 As Double, La4 As Double, La5 As Double
        Dim Fb1 As Double, Fb2 As Double, Fb3 As Double
        Dim Lb1 As Double, Lb2 As Double, Lb3 As Double
        Dim RaggioQ As Double, ri As Double, r2 As Double, r4 As Double, r6 As Double
        Dim Fi As Double, Nt2 As Double, Nc2 As Double, Est2 As Double, Tg2 As Double, Eseconq As Double, Qt As Double
        Dim VC As Double, b3 As Double, b5 As Double
        Dim etayo As Double, rhoyo As Double, Mfio As Double
        Dim AppfyO As Double, AppVyO As Double, AppFi2 As Double, AppLam2 As Double
        Dim DLam As Double, DLam2 As Double, Sin2Fi As Double, Kk As Double, Fatt As Double, DFi As Double
        Dim DfO As Double, D4 As Double
        Dim CkO As Double, LambdaOrig As Double, FiInit As Double
        '
        ' origine del sistema catastale
        If rsParams.CatastoItaliano(Ind).TipoOrigine = 0 Then
            ' TipoOrigine 0 selects this constant set and any other value the second.
            ' Da_Cassini_a_Gauss uses the same two sets, so they must change together.
            CkO = -0.0602545835
            LambdaOrig = 0.7317021345
            FiInit = 0.0616253021
        Else
            CkO = 0.0444651716
            LambdaOrig = 0.7317022750803113
            FiInit = -0.05355327067656506
        End If

        Dim Cx As Double = rsParams.CatastoItaliano(Ind).Dx
        Dim Cy As Double = rsParams.CatastoItaliano(Ind).Dy

        ' The origin latitude and longitude are stored in degrees and converted to radians here.
        Dim finit As Double = rsParams.CatastoItaliano(Ind).Latitudine * Math.PI / 180
        Dim lambdainit As Double = rsParams.CatastoItaliano(Ind).Longitudine * Math.PI / 180

        Sinq = Math.Sin(finit)
        Cosq = Math.Cos(finit)

        'ellissoide di Bessel
        AsseMagB = 6377397.155
        AsseMin = 6356078.963
        E2B = (AsseMagB * AsseMagB - AsseMin * AsseMin) / (AsseMagB * AsseMagB)
        e1 = Math.Sqrt(1 - E2B * Sinq * Sinq)
        Nt = AsseMagB / e1
        Q = e1 * e1 * e1
        Asseb = AsseMagB * (1 - E2B) / Q
        Nc = Cosq * Cosq - Sinq * Sinq

        'coefficienti di correzione
        Fa0 = 0.000005386
        La0 = 0.0
        Fa1 = -5.36614E-08
        Fa2 = 1.47717E-05
        Fa3 = -1.32161E-05
        Fa4 = -1.30566E-11
        La1 = -2.64868E-05
        La2 = 4.81892E-06
        La3 = -2.3873E-05
        La4 = 9.73E-09
        La5 = 6.68E-06
        Fb1 = -0.000106903
        Fb2 = -7.26875E-05
        Fb3 = 4.1306E-05
        Lb1 = -0.000155367
        Lb2 = -8.04748E-06
        Lb3 = -0.00014923

        'ellissoide internazionale
        AsseMagI = 6378388.0#
        AsseMin = 6356911.946
        E2I = (AsseMagI * AsseMagI - AsseMin * AsseMin) / (AsseMagI * AsseMagI)
        EccSec2 = 0.006768170197
        ' The major axis is scaled by 0.9996 for the grid series that follow. EccSec2 matches
        ' e²/(1 − e²) for these axes, ≈ 0.0067682.
        AsseMagI = AsseMagI * 0.9996
        RaggioQ = 6365107.438
        ri = 0.1449300713
        r2 = 0.0002138508
        r4 = 0.0000004322
        r6 = 0.001674185

        ' Distance from the false-east line; every easting series below uses this reduced value.
        Dim EstRid As Double = Est - rsParams.ProiezioneR.Est0

        'latitudine al piede espressa in radianti
        Fi = Nord / RaggioQ
        Sinq = Math.Sin(Fi)
        Cosq = Math.Cos(Fi)
        ' The correction bracket is in degrees, hence × π/180. Since 2·sin·cos equals sin 2Fi, the
        ' terms are in 2Fi, 4Fi and 6Fi around the first guess Nord/RaggioQ.
        Fi = Fi + (2.0# * ri * Sinq * Cosq + r2 * Math.Sin(4.0# * Fi) + r4 * Math.Sin(6.0# * Fi)) * Math.PI / 180

        Tg = Math.Tan(Fi)
        Sinq = Math.Sin(Fi)
        Cosq = Math.Cos(Fi)

        e1 = Math.Sqrt(1 - E2I * Sinq * Sinq)
        Nt = AsseMagI / e1
        Q = e1 * e1 * e1
        Asseb = AsseMagI * (1 - E2I) / Q

        Nt2 = Nt * Nt
        Nc2 = EccSec2 * Cosq * Cosq
        Est2 = EstRid * EstRid
        Tg2 = Tg * Tg
        ' Eseconq and the Qt term are the second- and fourth-order easting corrections of the
        ' inverse transverse-Mercator series; they take the footpoint latitude to the point's
        ' latitude.
        Eseconq = Tg * (1 + Nc2) * Est2 / (2 * Nt2)
        Qt = 5 + 3 * Tg2 + 6 * Nc2 - 6 * Nc2 * Tg2 - 3 * Nc2 * Nc2 - 9 * Nc2 * Nc2 * Tg2

        Fi = Fi - Eseconq + Tg * Est2 * Est2 * Qt / (24 * Nt2 * Nt2)

        '
        '###################################################################  NORD E I PRIMI TERMINI
        '
        VC = EstRid / Nt
        ' B − b3 + b5 is the longitude series in powers of EstRid/Nt. CkO is added to it, and fyo
        ' keeps that sum before FiInit is added.
        Dim B As Double = VC / Cosq
        b3 = VC * VC * VC * (1 + 2 * Tg2 + Nc2) / (6 * Cosq)
        b5 = VC * VC * VC * VC * VC * (5 + 28 * Tg2 + 24 * Tg2 * Tg2 + 6 * Nc2 + 8 * Nc2 * Tg2) / (120 * Cosq)

        VC = B - b3 + CkO + b5

        Dim fyo As Double = VC

        VC = VC + FiInit

        etayo = Fi - LambdaOrig
        ' rhoyo equals fyo, because FiInit was just added to VC. etayo and rhoyo are the two
        ' variables of the correction polynomials, and Mfio is the mean of Fi and LambdaOrig used
        ' by the sine and cosine terms.
        rhoyo = VC - FiInit
        Mfio = (Fi + LambdaOrig) / 2
        AppfyO = Fa0 + Fa1 * etayo + Fa2 * rhoyo + Fa3 * etayo * rhoyo + Fa4 * rhoyo * rhoyo
        AppVyO = La0 + La1 * etayo + La2 * rhoyo + La3 * etayo * etayo + La4 * etayo * rhoyo + La5 * rhoyo * rhoyo
        AppFi2 = Fb1 * etayo + Fb2 * etayo * Math.Sin(Mfio) * Math.Sin(Mfio) + Fb3 * rhoyo * rhoyo
        AppLam2 = Lb1 * rhoyo + Lb2 * rhoyo / Math.Cos(Mfio) + Lb3 * etayo * rhoyo

        ' The corrections are subtracted here; Da_Cassini_a_Gauss adds the same polynomials,
        ' evaluated on its own offsets.
        Fi = Fi - AppfyO - AppFi2
        VC = fyo + FiInit - AppVyO - AppLam2
        Dim Lambda As Double = VC

        'ritorno sull'ellissoide di Bessel
        Sinq = Math.Sin(Fi)
        Cosq = Math.Cos(Fi)
        e1 = Math.Sqrt(1 - E2B * Sinq * Sinq)
        Nt = AsseMagB / e1
        Q = e1 * e1 * e1
        Asseb = AsseMagB * (1 - E2B) / Q

        ' Cassini-Soldner forward series on Bessel: DLam is the longitude difference from the
        ' origin meridian.
        DLam = Lambda - lambdainit
        Sin2Fi = 2 * Sinq * Cosq
        Kk = Sinq * Sinq
        DLam2 = DLam * DLam

        Fatt = 1 - DLam2 / 12 + 0.5 * DLam2 * Kk

        ' The latitude is shifted by a DLam² term scaled by N/ρ and Fatt, and DFi then measures it
        ' from the origin latitude.
        Fi = Fi + DLam2 * Sin2Fi * Nt / (4 * Asseb) * Fatt
        Sinq = Math.Sin(Fi)
        Cosq = Math.Cos(Fi)
        DFi = Fi - finit

        e1 = Math.Sqrt(1 - E2B * Sinq * Sinq)
        Nt = AsseMagB / e1
        Q = e1 * e1 * e1
        Asseb = AsseMagB * (1 - E2B) / Q

        ' DfO, the easting-like term, is N·cos φ·DLam with a DLam²·sin² correction.
        DfO = DLam * Nt * Cosq * (1 + DLam2 * Sinq * Sinq / 3)

        ' The mean of the shifted latitude and the origin latitude gives the radius of curvature
        ' Asseb used for the northing.
        Fi = (Fi + finit) / 2
        Sinq = Math.Sin(Fi)
        Cosq = Math.Cos(Fi)
        Nc = Cosq * Cosq - Sinq * Sinq

        e1 = Math.Sqrt(1 - E2B * Sinq * Sinq)
        Nt = AsseMagB / e1
        Q = e1 * e1 * e1
        Asseb = AsseMagB * (1 - E2B) / Q

        D4 = (Nc + r6 * (5 - 7 * Nc * Nc)) * DLam2 * r6 / 2

        ' The northing is Asseb·DFi scaled by (1 + correction), where the correction is the D4
        ' value computed from DLam² just before.
        D4 = Asseb * DFi * (1 + D4)

        ' The origin's Dy and Dx are subtracted last; Da_Cassini_a_Gauss adds them back at its
        ' end.
        Nord = D4 - Cy
        Est = DfO - Cx

    End Sub

    ''' <summary>
    ''' Reverse of da_Gauss_a_Cassini. It applies Cassini-Soldner inverse on Bessel about
    ''' CatastoItaliano(ind), adds the correction polynomials, then runs transverse-Mercator forward
    ''' on the 0.9996-scaled international ellipsoid with a meridian arc series. Est0 is added to
    ''' the easting and the origin's Dx/Dy to the result. Est and Nord are overwritten, and ind must
    ''' index an existing origin.
    ''' </summary>
    Public Shared Sub Da_Cassini_a_Gauss(ByRef rsParams As ReferenceSystem, ByRef Est As Double, ByRef Nord As Double, ByVal ind As Integer)
        Dim Sinq As Double, Cosq As Double, Tg As Double
        Dim AsseMagB As Double, AsseMin As Double, AsseMagI As Double
        Dim E2B As Double, E2I As Double, EccB As Double, EccSec2 As Double
        Dim e1 As Double, Nt As Double, Q As Double, Asseb As Double
        Dim znseconq As Double, Eq2 As Double
        Dim Fa0 As Double, Fa1 As Double, Fa2 As Double, Fa3 As Double, Fa4 As Double
        Dim La0 As Double, La1 As Double, La2 As Double, La3 As Double, La4 As Double, La5 As Double
        Dim Fb1 As Double, Fb2 As Double, Fb3 As Double
        Dim Lb1 As Double, Lb2 As Double, Lb3 As Double
        Dim RaggioQ As Double, ArcK2 As Double, ArcK4 As Double, ArcK6 As Double, Et2 As Double
        Dim Eta As Double, Fi As Double, NtF As Double, AssebF As Double, Kv As Double
        Dim DFi As Double, DLam As Double, Mfi As Double
        Dim CorrFi1 As Double, CorrLam1 As Double, CorrFi2 As Double, CorrLam2 As Double
        Dim Nc2 As Double, DLam2 As Double, N2 As Double, N4 As Double, Tg2 As Double, Cos2 As Double
        Dim NordG As Double, EstG As Double, E1t As Double, E3t As Double, E5t As Double, DLam5 As Double, Cos5 As Double
        Dim CkO As Double, LambdaOrig As Double, FiInit As Double
        '
        ' origine del sistema catastale
        If rsParams.CatastoItaliano(ind).TipoOrigine = 0 Then
            CkO = -0.0602545835
            LambdaOrig = 0.7317021345
            FiInit = 0.0616253021
        Else
            CkO = 0.0444651716
            LambdaOrig = 0.7317022750803113
            FiInit = -0.05355327067656506
        End If

        Dim Cx As Double = rsParams.CatastoItaliano(ind).Dx
        Dim Cy As Double = rsParams.CatastoItaliano(ind).Dy


        Dim finit As Double = rsParams.CatastoItaliano(ind).Latitudine * Math.PI / 180
        Dim lambdainit As Double = rsParams.CatastoItaliano(ind).Longitudine * Math.PI / 180

        Sinq = Math.Sin(finit)
        Cosq = Math.Cos(finit)

        'ellissoide di Bessel
        AsseMagB = 6377397.155
        AsseMin = 6356078.963
        E2B = (AsseMagB * AsseMagB - AsseMin * AsseMin) / (AsseMagB * AsseMagB)
        e1 = Math.Sqrt(1 - E2B * Sinq * Sinq)
        Nt = AsseMagB / e1

        Q = e1 * e1 * e1

        Asseb = AsseMagB * (1 - E2B) / Q

        znseconq = Sinq * Cosq

        ' EccB equals e²/(1 − e²) for the Bessel axes, ≈ 0.006719, and is used in the footpoint
        ' series.
        EccB = 0.006719218

        Eq2 = Cosq * Cosq - Sinq * Sinq

        'coefficienti di correzione
        Fa0 = 0.000005386
        La0 = 0.0
        Fa1 = -5.36614E-08
        Fa2 = 1.47717E-05
        Fa3 = -1.32161E-05
        Fa4 = -1.30566E-11
        La1 = -2.64868E-05
        La2 = 4.81892E-06
        La3 = -2.3873E-05
        La4 = 9.73E-09
        La5 = 6.68E-06
        Fb1 = -0.000106903
        Fb2 = -7.26875E-05
        Fb3 = 4.1306E-05
        Lb1 = -0.000155367
        Lb2 = -8.04748E-06
        Lb3 = -0.00014923

        'ellissoide internazionale
        AsseMagI = 6378388.0#
        AsseMin = 6356911.946
        E2I = (AsseMagI * AsseMagI - AsseMin * AsseMin) / (AsseMagI * AsseMagI)
        EccSec2 = 0.006768170197
        AsseMagI = AsseMagI * 0.9996
        RaggioQ = 6365107.438
        ArcK2 = 16100.592
        ArcK4 = 16.9694
        ArcK6 = 0.0223
        Et2 = 0.0000004322

        ' latitudine del punto sull'ellissoide di Bessel
        Eta = Nord / Nt
        ' Footpoint latitude from the cadastral northing: Nord/ρ at the origin plus a second-order
        ' term in Eta = Nord/N, using znseconq (sin·cos) and Eq2 (cos² − sin²) at the origin.
        Fi = finit + Nord / Asseb * (1 - 0.5 * EccB * Eta * (3 * znseconq + Eta * Eq2))

        Tg = Math.Tan(Fi)
        Sinq = Math.Sin(Fi)
        Cosq = Math.Cos(Fi)
        e1 = Math.Sqrt(1 - E2B * Sinq * Sinq)
        NtF = AsseMagB / e1
        Q = e1 * e1 * e1
        AssebF = AsseMagB * (1 - E2B) / Q

        ' Et2 is Est²/N at the footpoint latitude; it drives both the latitude reduction and the
        ' longitude term.
        Et2 = Est * Est / NtF
        Kv = (1 + 3 * Tg) / (12 * NtF * NtF)
        Fi = Fi - Et2 * Tg / (2 * AssebF) * (1 - Kv * Est * Est)
        ' Longitude is the origin meridian plus Est/(N cos φ), with a tan² correction.
        Dim Lambda As Double = lambdainit + Est / (NtF * Cosq) * (1 - Tg * Tg * Et2 / (3 * NtF))

        ' The polynomial variables come from the same constant pair as in da_Gauss_a_Cassini, and
        ' the corrections are added here where that routine subtracts them.
        DFi = Fi - LambdaOrig
        DLam = Lambda - FiInit
        Mfi = (Fi + LambdaOrig) / 2
        CorrFi1 = Fa0 + Fa1 * DFi + Fa2 * DLam + Fa3 * DFi * DLam + Fa4 * DLam * DLam
        CorrLam1 = La0 + La1 * DFi + La2 * DLam + La3 * DFi * DFi + La4 * DFi * DLam + La5 * DLam * DLam
        CorrFi2 = Fb1 * DFi + Fb2 * DFi * Math.Sin(Mfi) * Math.Sin(Mfi) + Fb3 * DLam * DLam
        CorrLam2 = Lb1 * DLam + Lb2 * DLam / Math.Cos(Mfi) + Lb3 * DFi * DLam

        Fi = Fi + CorrFi1 + CorrFi2
        ' LambdaCorr is measured from FiInit; CkO is removed next to give the longitude difference
        ' for the Gauss-Boaga series.
        Dim LambdaCorr As Double = Lambda - FiInit + CorrLam1 + CorrLam2

        ' passaggio sull'ellissoide internazionale
        Tg = Math.Tan(Fi)
        Sinq = Math.Sin(Fi)
        Cosq = Math.Cos(Fi)
        e1 = Math.Sqrt(1 - E2I * Sinq * Sinq)
        NtF = AsseMagI / e1
        Q = e1 * e1 * e1
        AssebF = AsseMagI * (1 - E2I) / Q

        Nc2 = EccSec2 * Cosq * Cosq
        DLam = LambdaCorr - CkO
        DLam2 = DLam * DLam

        ' arco di meridiano
        Dim ArcMer As Double = RaggioQ * Fi - 2 * ArcK2 * Sinq * Cosq + ArcK4 * Math.Sin(4 * Fi) - ArcK6 * Math.Sin(6 * Fi)

        ' ArcMer is the meridian arc, RaggioQ·Fi with sine terms in 2Fi, 4Fi and 6Fi. N2 and N4
        ' add the DLam² and DLam⁴ terms that complete the northing.
        N2 = NtF * Sinq * Cosq * DLam2 / 2
        Tg2 = Tg * Tg
        Cos2 = Cosq * Cosq
        N4 = NtF * Sinq * Cos2 * Cosq * (5 - Tg2 + 9 * Nc2 + 4 * Nc2 * Nc2) * DLam2 * DLam2 / 24
        NordG = ArcMer + N2 + N4

        E1t = NtF * Cosq * DLam
        E3t = NtF * Cos2 * Cosq * (1 - Tg2 + Nc2) * DLam2 * DLam / 6
        DLam5 = DLam * DLam * DLam * DLam * DLam
        Cos5 = Cosq * Cosq * Cosq * Cosq * Cosq
        E5t = NtF * DLam5 * Cos5 * (5 - 18 * Tg2 + Tg2 * Tg2 + 14 * Nc2 - 58 * Tg2 * Nc2) / 120
        ' The easting is odd in DLam, built from first-, third- and fifth-order terms, plus the
        ' false east Est0 that da_Gauss_a_Cassini subtracted.
        EstG = rsParams.ProiezioneR.Est0 + E1t + E3t + E5t

        ' The origin offsets are added last, undoing the subtraction at the end of
        ' da_Gauss_a_Cassini.
        Nord = NordG + Cy
        Est = EstG + Cx

    End Sub

    ''' <summary>
    ''' Takes ThDir's bearing back a quarter turn and wraps it into [0, 2π), giving the angle of
    ''' (Dx, Dy) from +X turning toward −Y. So (1, 0) gives 0, (0, −1) gives π/2, (−1, 0) gives π
    ''' and (0, 1) gives 3π/2. CreaArco measures all its angles this way.
    ''' </summary>
    Public Shared Sub ThDire(ByRef Th As Double, ByVal Dx As Double, ByVal Dy As Double)

        ThDir(Th, Dx, Dy)
        Th = Th - Math.PI / 2

        If Th < 0 Then
            Th = Th + 2 * Math.PI
        End If
    End Sub

    ''' <summary>
    ''' Fits the circle through three points and returns its centre, radius, start angle Ths and
    ''' sweep Thf. The start and sweep are chosen so that the arc from point 1 to point 3 passes
    ''' through point 2. Angles are ThDire angles, which grow clockwise with X to the right and Y
    ''' up. For (1, 0), (0, 1), (−1, 0) the centre is (0, 0), the radius 1, Ths = π and Thf = π.
    ''' </summary>
    Public Shared Sub CreaArco(ByRef Raggio As Double, ByVal Ux1 As Double, ByVal Uy1 As Double, ByVal Ux2 As Double, ByVal Uy2 As Double, ByVal Ux3 As Double, ByVal Uy3 As Double, ByVal ArcoVero As Boolean, ByRef Orario As Boolean, ByRef Ths As Double, ByRef Thf As Double, ByRef ArcXcentro As Double, ByRef ArcYCentro As Double)

        ' The centre equations are written relative to point 1: K1 and K2 are |P2|² − |P1|² and
        ' |P3|² − |P1|².
        Dim radq As Double = -Ux1 * Ux1 - Uy1 * Uy1
        Dim K1 As Double = Ux2 * Ux2 + Uy2 * Uy2 + radq
        Dim K2 As Double = Ux3 * Ux3 + Uy3 * Uy3 + radq
        Dim Dx1 As Double, Dy1 As Double
        Dim Dx2 As Double = Ux2 - Ux1
        Dim Dy2 As Double = Uy2 - Uy1
        Dim Dx3 As Double = Ux3 - Ux1
        Dim Dy3 As Double = Uy3 - Uy1

        ' R is twice the cross product of P2 − P1 and P3 − P1. It is zero for collinear or
        ' coincident points, which leave Raggio at 0 and the other outputs unchanged.
        Dim R As Double = 2 * Dx2 * Dy3 - 2 * Dx3 * Dy2

        Raggio = 0.0#

        Dim TH1 As Double, TH2 As Double, TH3 As Double

        If R = 0.0# Then Exit Sub

        ' Cramer's rule on 2Dx·cx + 2Dy·cy = K for the two chords. In the example K1 = K2 = 0 and
        ' R = 4, so the centre is the origin.
        ArcYCentro = (Dx2 * K2 - Dx3 * K1) / R
        ArcXcentro = (Dy3 * K1 - Dy2 * K2) / R

        Dx1 = Ux1 - ArcXcentro
        Dy1 = Uy1 - ArcYCentro
        Dx2 = Ux2 - ArcXcentro
        Dy2 = Uy2 - ArcYCentro
        Dx3 = Ux3 - ArcXcentro
        Dy3 = Uy3 - ArcYCentro

        ' The radius is the distance from the centre to point 1; points 2 and 3 lie at the same
        ' distance up to rounding.
        Raggio = Math.Sqrt(Dx1 * Dx1 + Dy1 * Dy1)

        Call ThDire(TH1, Dx1, Dy1)
        Call ThDire(TH2, Dx2, Dy2)
        Call ThDire(TH3, Dx3, Dy3)

        Ths = TH1

        ' Sweep from point 1 to point 3 in increasing angle, wrapped into [0, 2π); in the example
        ' TH1 = 0 and TH3 = π give π.
        Dim Arco As Double = TH3 - TH1
        If (Arco < 0.0#) Then Arco = 2.0# * Math.PI + Arco

        Thf = Arco

        TH2 = TH2 - TH1
        If (TH2 < 0.0#) Then TH2 = 2.0# * Math.PI + TH2

        ' If point 2 lies beyond that sweep, the arc runs the other way: it starts at point 3 and
        ' covers the complement. In the example TH2 − TH1 = 3π/2 > π, so Ths becomes π and Thf
        ' becomes 2π − π = π, an arc that passes through 3π/2.
        If (TH2 > Arco) Then
            Ths = TH3
            Thf = 2.0# * Math.PI - Arco
        End If

    End Sub

    ''' <summary>
    ''' Splits a decimal longitude into direction, degree, minute and second strings. Values above
    ''' 180 are wrapped once by −360, and negatives become W. decSecondi sets the rounding of the
    ''' seconds: non-positive values mean 4, and Math.Round is capped at its maximum of 15 digits.
    ''' Rounding up to 60 seconds carries into minutes and degrees; for example, −10.5 gives "W",
    ''' "10", "30" and seconds formatted from 0.
    ''' </summary>
    Public Shared Sub EstraeStringheLongitudine(ByVal Longitudine As Double, ByRef LongitudineDirezione As String, ByRef LongitudineGradi As String, ByRef LongitudinePrimi As String, ByRef LongitudineSecondi As String, Optional ByVal decSecondi As Integer = 4)
        Dim Gi As Short, Pi As Short
        LongitudineDirezione = "E"
        If Longitudine > 180.0# Then
            Longitudine = Longitudine - 360.0#
        End If
        If Longitudine < 0 Then
            Longitudine = Math.Abs(Longitudine)
            LongitudineDirezione = "W"
        End If

        Dim Gradi As Double = Longitudine
        ' Gi and Pi are Short. CType rounds rather than truncates, but Int has already removed the
        ' fraction.
        Gi = CType(Int(Gradi), Short)
        Dim Primi As Double = (Gradi - Int(Gradi)) * 60
        Pi = CType(Int(Primi), Short)
        Dim Secondi As Double = (Primi - Pi) * 60

        Secondi = Math.Round(Secondi, Math.Min(If(decSecondi > 0, decSecondi, 4), 15), MidpointRounding.AwayFromZero)
        If Secondi >= 59.9999999 Then
            Secondi = 0
            Pi = Pi + 1
        End If
        If Pi = 60 Then
            Gi = Gi + 1
            Pi = 0
        End If
        LongitudineGradi = Convert.ToString(Gi)
        LongitudinePrimi = Convert.ToString(Pi)
        LongitudineSecondi = AppSharedCS.NumFormat.UnitlessMyOutFormat(Secondi, If(decSecondi > 0, decSecondi, 4), 0)
    End Sub

    ''' <summary>
    ''' Latitude counterpart of EstraeStringheLongitudine: no wrapping, negatives become S, and the
    ''' same rounding and carry rules apply. Degrees and minutes are written as plain integers
    ''' without padding.
    ''' </summary>
    Public Shared Sub EstraeStringheLatitudine(ByVal Latitudine As Double, ByRef LatitudineDirezione As String, ByRef LatitudineGradi As String, ByRef LatitudinePrimi As String, ByRef LatitudineSecondi As String, Optional ByVal decSecondi As Integer = 4)
        LatitudineDirezione = "N"
        Dim Gi As Short, Pi As Short
        If Latitudine < 0 Then
            Latitudine = Math.Abs(Latitudine)
            LatitudineDirezione = "S"
        End If

        Dim Gradi As Double = Math.Abs(Latitudine)
        Gi = CType(Int(Gradi), Short)
        Dim Primi As Double = (Gradi - Int(Gradi)) * 60
        Pi = CType(Int(Primi), Short)
        Dim Secondi As Double = (Primi - Pi) * 60


        Secondi = Math.Round(Secondi, Math.Min(If(decSecondi > 0, decSecondi, 4), 15), MidpointRounding.AwayFromZero)
        If Secondi >= 59.9999999 Then
            Secondi = 0
            Pi = Pi + 1
        End If
        If Pi >= 60 Then
            Gi = Gi + 1
            Pi = 0
        End If
        LatitudineGradi = Convert.ToString(Gi)
        LatitudinePrimi = Convert.ToString(Pi)
        LatitudineSecondi = AppSharedCS.NumFormat.UnitlessMyOutFormat(Secondi, If(decSecondi > 0, decSecondi, 4), 0)

    End Sub

    ''' <summary>
    ''' Loads one datum/projection row from the SQLite file db3. The Countries table maps
    ''' SelectedCountry to the name of a per-country table, whose rows are scanned for an exact
    ''' DatumName and ProjectionName match. Angles are stored in degrees as read, and the false
    ''' east/north are divided by the MeasureType factor. Unlike LeggeDatumProiezioni, it neither
    ''' sets NomePaese, fills ProiezioneRL nor calls SceltaProiezione, so a caller must do those
    ''' before converting. A missing file or no match leaves rsParams unchanged.
    ''' </summary>
    Public Shared Sub LeggeDBSistemi(ByRef rsParams As ReferenceSystem, ByVal db3 As String, ByVal SelectedCountry As String, ByVal Datum As String, ByVal Proiezione As String)

        Dim db3Used As String = db3
        Dim connSQLite As SQLite.SQLiteConnection
        Dim rdrSQL As SQLite.SQLiteDataReader
        Dim cmdSQL As SQLite.SQLiteCommand
        Dim IDNazione As String = ""

        If Not System.IO.File.Exists(db3Used) Then
            Exit Sub
        Else

            'leggi il database di CartographicRef system...
            Dim ConnStringSQLite As String
            Dim projTrasf As String
            ConnStringSQLite = "Data Source=" & db3Used & ";Version=3"
            connSQLite = New SQLite.SQLiteConnection
            cmdSQL = New SQLite.SQLiteCommand
            connSQLite.ConnectionString = ConnStringSQLite
            connSQLite.Open()
            cmdSQL.Connection = connSQLite

            'il paese è nella tabella Countries
            'e la tabella (con un nome in genere uguale al codice stato) che va cercata poi internamente
            'è la tabella associata al paese per ricercare la proiezione e il datum

            Dim sql As String

            sql = "Select * FROM Countries;"
            cmdSQL.CommandText = sql
            rdrSQL = cmdSQL.ExecuteReader
            ' Read's return value is not checked. After the last row the column access throws and
            ' the Catch ends the loop; an empty ID or a matching NAME also ends it.
            Do Until False
                Try
                    rdrSQL.Read()
                    If CStr(rdrSQL(rdrSQL.GetOrdinal("ID"))) = "" Then
                        Exit Do
                    End If
                    ' NAME is compared with = against the whole SelectedCountry string, with no
                    ' trimming.
                    If CStr(rdrSQL(rdrSQL.GetOrdinal("NAME"))) = SelectedCountry Then
                        IDNazione = CType(rdrSQL(rdrSQL.GetOrdinal("IDNAME")), String)
                        Exit Do
                    End If
                Catch ex As Exception
                    Exit Do
                End Try
            Loop
            rdrSQL.Close()

            If IDNazione.Length > 0 Then
            ' The table name comes from the database, so it is bracket-quoted with any ] doubled.
            ' An empty IDNazione skips this second query altogether.
            sql = "Select * FROM [" & IDNazione.Replace("]", "]]") & "];"  '   rs(iso)
            cmdSQL.CommandText = sql
            rdrSQL = cmdSQL.ExecuteReader
            Do Until False
                Try
                    rdrSQL.Read()
                    If CStr(rdrSQL(rdrSQL.GetOrdinal("ID"))) = "" Then
                        Exit Do
                    End If
                    Dim DatumDEF As String = CType(rdrSQL(rdrSQL.GetOrdinal("DatumName")), String)
                    projTrasf = CType(rdrSQL(rdrSQL.GetOrdinal("ProjectionName")), String)
                    If (DatumDEF = Datum And Proiezione = projTrasf) Then
                        rsParams.ProiezioneR.NomeTrasformazione = CType(rdrSQL(rdrSQL.GetOrdinal("TransformationName")), String)
                        rsParams.Proiezione = CType(rdrSQL(rdrSQL.GetOrdinal("ProjectionName")), String)
                        rsParams.Datum = CType(rdrSQL(rdrSQL.GetOrdinal("DatumName")), String)
                        rsParams.Ellissoide = CType(rdrSQL(rdrSQL.GetOrdinal("EllipsoidName")), String)
                        rsParams.ProiezioneR.Meridiano = CType(rdrSQL(rdrSQL.GetOrdinal("MeridianName")), String)
                        rsParams.ProiezioneR.NumeroProiezione = CInt(Val(rdrSQL(rdrSQL.GetOrdinal("ProjectionNumber"))))
                        ' Numeric columns go through Val, which reads the leading number and gives
                        ' 0 when there is none. Flat uses CType to Double, which throws on a value
                        ' it cannot convert; the Catch then ends the loop with the row only partly
                        ' copied.
                        rsParams.ProiezioneR.FattoreScala = Val(rdrSQL(rdrSQL.GetOrdinal("Scale")))

                        rsParams.ProiezioneR.Est0 = Val(rdrSQL(rdrSQL.GetOrdinal("FalseEast")))
                        rsParams.ProiezioneR.Nord0 = Val(rdrSQL(rdrSQL.GetOrdinal("FalseNorth")))
                        rsParams.ProiezioneR.Long0 = Val(rdrSQL(rdrSQL.GetOrdinal("CentralMeridian")))
                        rsParams.ProiezioneR.Lat0 = Val(rdrSQL(rdrSQL.GetOrdinal("LatitudeOrigin")))
                        rsParams.ProiezioneR.Pnord = Val(rdrSQL(rdrSQL.GetOrdinal("ParallelNorth")))
                        rsParams.ProiezioneR.Psud = Val(rdrSQL(rdrSQL.GetOrdinal("ParallelSouth")))
                        rsParams.ProiezioneR.Az = Val(rdrSQL(rdrSQL.GetOrdinal("Azimut")))
                        rsParams.ProiezioneR.RectG = Val(rdrSQL(rdrSQL.GetOrdinal("RectG")))
                        rsParams.ProiezioneR.MeridianoLong = Val(rdrSQL(rdrSQL.GetOrdinal("MeridianOrigin")))
                        rsParams.DatumR.Fs_ppm = Val(rdrSQL(rdrSQL.GetOrdinal("ScaleFactor")))

                        rsParams.DatumR.Tx = Val(rdrSQL(rdrSQL.GetOrdinal("Tx")))
                        rsParams.DatumR.Ty = Val(rdrSQL(rdrSQL.GetOrdinal("Ty")))
                        rsParams.DatumR.Tz = Val(rdrSQL(rdrSQL.GetOrdinal("Tz")))

                        rsParams.DatumR.Rx_arcsec = Val(rdrSQL(rdrSQL.GetOrdinal("Rx")))
                        rsParams.DatumR.Ry_arcsec = Val(rdrSQL(rdrSQL.GetOrdinal("Ry")))
                        rsParams.DatumR.Rz_arcsec = Val(rdrSQL(rdrSQL.GetOrdinal("Rz")))
                        rsParams.DatumR.Epoca = CInt(Val(rdrSQL(rdrSQL.GetOrdinal("Epoch_Year"))))
                        rsParams.DatumR.FsY_ppm = Val(rdrSQL(rdrSQL.GetOrdinal("ScaleFactor_Year")))

                        rsParams.DatumR.TxY = Val(rdrSQL(rdrSQL.GetOrdinal("Tx_Year")))
                        rsParams.DatumR.TyY = Val(rdrSQL(rdrSQL.GetOrdinal("Ty_Year")))
                        rsParams.DatumR.TzY = Val(rdrSQL(rdrSQL.GetOrdinal("Tz_Year")))
                        rsParams.DatumR.RxY_arcsec = Val(rdrSQL(rdrSQL.GetOrdinal("Rx_Year")))
                        rsParams.DatumR.RyY_arcsec = Val(rdrSQL(rdrSQL.GetOrdinal("Ry_Year")))
                        rsParams.DatumR.RzY_arcsec = Val(rdrSQL(rdrSQL.GetOrdinal("Rz_Year")))

                        rsParams.DatumR.AsseA = Val(rdrSQL(rdrSQL.GetOrdinal("MajorAxis")))
                        rsParams.DatumR.Flat = CType(rdrSQL(rdrSQL.GetOrdinal("Flat")), Double)

                        rsParams.ProiezioneR.TipoMisura = CInt(Val(rdrSQL(rdrSQL.GetOrdinal("MeasureType"))))
                        rsParams.ProiezioneR.StatePlane = CInt(Val(rdrSQL(rdrSQL.GetOrdinal("StatePlane"))))

                        Dim ConvM As Double = 1.0
                        ' The factor divides only the false origin; Lat0, Long0 and the other
                        ' angles are unaffected.
                        SelezionaUnitàMisura(rsParams.ProiezioneR.TipoMisura, ConvM)

                        rsParams.ProiezioneR.Est0 /= ConvM
                        rsParams.ProiezioneR.Nord0 /= ConvM

                        Exit Do

                    End If

                Catch ex As Exception
                    Exit Do

                End Try
            Loop
            rdrSQL.Close()
            End If
            connSQLite.Close()

        End If
    End Sub

    ''' <summary>
    ''' Fills rsParams for one country, projection and datum from ReferenceSystemsData.db3 in the
    ''' data folder, then prepares it for conversion. Rows with a negative Cancel value are passed
    ''' over in both tables. A row matches when "ProjectionName / DatumName" equals "NomeProiezione
    ''' / NomeDatum"; for rows with both names blank, TransformationName is compared with that
    ''' joined text instead. On a match it copies the degree values, unit-converts the false
    ''' origins, puts radian copies in ProiezioneRL and runs SceltaProiezione. Without a match,
    ''' rsParams stays as it was.
    ''' </summary>
    Public Shared Sub LeggeDatumProiezioni(ByVal Paese As String, ByVal NomeProiezione As String, ByVal NomeDatum As String, ByRef rsParams As ReferenceSystem)

        Dim db3 As String = AppSharedCS.AppParameterSet.GetDataFolder() & "ReferenceSystemsData.db3"

        If Not System.IO.File.Exists(db3) Then
            Exit Sub
        Else
            'leggi il database di CartographicRef system...
            Dim connSQLite As SQLite.SQLiteConnection
            Dim ConnStringSQLite As String
            Dim rdrSQL As SQLite.SQLiteDataReader
            Dim cmdSQL As SQLite.SQLiteCommand
            Dim IDNazione As String = ""
            ConnStringSQLite = "Data Source=" & db3 & ";Version=3"
            connSQLite = New SQLite.SQLiteConnection
            cmdSQL = New SQLite.SQLiteCommand
            connSQLite.ConnectionString = ConnStringSQLite
            connSQLite.Open()
            cmdSQL.Connection = connSQLite

            'il paese è nella tabella Countries
            'e la tabella (con un nome in genere uguale al codice stato) che va cercata poi internamente
            'è la tabella associata al paese per ricercare la proiezione e il datum

            Dim sql As String

            sql = "Select * FROM Countries;"
            cmdSQL.CommandText = sql
            rdrSQL = cmdSQL.ExecuteReader
            Do Until False
                Try
                    rdrSQL.Read()
                    If CStr(rdrSQL(rdrSQL.GetOrdinal("ID"))) = "" Then
                        Exit Do
                    End If

                    ' Cancel is compared with >= 0 through late binding on the column value, so
                    ' only countries with a non-negative Cancel can match.
                    If rdrSQL(rdrSQL.GetOrdinal("Cancel")) >= 0 AndAlso CStr(rdrSQL(rdrSQL.GetOrdinal("NAME"))) = Paese Then
                        IDNazione = CStr(rdrSQL(rdrSQL.GetOrdinal("IDNAME")))
                        Exit Do
                    End If

                Catch ex As Exception
                    Exit Do
                End Try
            Loop
            rdrSQL.Close()
            If IDNazione.Length > 0 Then

                sql = "Select * FROM [" & IDNazione.Replace("]", "]]") & "];"  '   rs(iso)
                cmdSQL.CommandText = sql
                rdrSQL = cmdSQL.ExecuteReader
                Dim ProiezioneDEF As String
                Dim DatumDEF As String
                ' For NomeProiezione "UTM zone 32N" and NomeDatum "ETRS89", the text sought is
                ' "UTM zone 32N / ETRS89".
                Dim NomeProiez As String = NomeProiezione & " / " & NomeDatum
                ' The first row is read before the loop, and each iteration reads the next one at
                ' its end, so skipped rows still advance. Past the last row the column access
                ' throws and the Catch ends the loop.
                rdrSQL.Read()
                Do Until False
                    Try


                        ' In VB, comparing a String with Nothing is also true for "", so an empty
                        ' ID ends the scan.
                        If CStr(rdrSQL(rdrSQL.GetOrdinal("ID"))) = Nothing Then Exit Do
                        If rdrSQL(rdrSQL.GetOrdinal("Cancel")) >= 0 Then
                            ProiezioneDEF = CType(rdrSQL(rdrSQL.GetOrdinal("ProjectionName")), String)
                            DatumDEF = CType(rdrSQL(rdrSQL.GetOrdinal("DatumName")), String)

                            ' Rows with no projection name and no datum name are matched by their
                            ' TransformationName alone.
                            If Trim(ProiezioneDEF) = "" And Trim(DatumDEF) = "" Then
                                ProiezioneDEF = CType(rdrSQL(rdrSQL.GetOrdinal("TransformationName")), String)
                            Else
                                ProiezioneDEF = ProiezioneDEF & " / " & DatumDEF
                            End If


                            If ProiezioneDEF = NomeProiez Then
                                ' NomePaese, Proiezione and Datum take the caller's arguments, not
                                ' the row's columns.
                                rsParams.NomePaese = (Paese)
                                rsParams.Proiezione = (NomeProiezione)
                                rsParams.Datum = (NomeDatum)
                                rsParams.Ellissoide = CType(rdrSQL(rdrSQL.GetOrdinal("EllipsoidName")), String)
                                rsParams.ProiezioneR.NomeTrasformazione = CType(rdrSQL(rdrSQL.GetOrdinal("TransformationName")), String)
                                rsParams.ProiezioneR.Meridiano = CType(rdrSQL(rdrSQL.GetOrdinal("MeridianName")), String)
                                rsParams.ProiezioneR.NumeroProiezione = CInt(Val(rdrSQL(rdrSQL.GetOrdinal("ProjectionNumber"))))
                                rsParams.ProiezioneR.FattoreScala = Val(rdrSQL(rdrSQL.GetOrdinal("Scale")))

                                rsParams.ProiezioneR.Est0 = Val(rdrSQL(rdrSQL.GetOrdinal("FalseEast")))
                                rsParams.ProiezioneR.Nord0 = Val(rdrSQL(rdrSQL.GetOrdinal("FalseNorth")))
                                rsParams.ProiezioneR.Long0 = Val(rdrSQL(rdrSQL.GetOrdinal("CentralMeridian")))
                                rsParams.ProiezioneR.Lat0 = Val(rdrSQL(rdrSQL.GetOrdinal("LatitudeOrigin")))
                                rsParams.ProiezioneR.Pnord = Val(rdrSQL(rdrSQL.GetOrdinal("ParallelNorth")))
                                rsParams.ProiezioneR.Psud = Val(rdrSQL(rdrSQL.GetOrdinal("ParallelSouth")))
                                rsParams.ProiezioneR.Az = Val(rdrSQL(rdrSQL.GetOrdinal("Azimut")))
                                rsParams.ProiezioneR.RectG = Val(rdrSQL(rdrSQL.GetOrdinal("RectG")))
                                rsParams.ProiezioneR.MeridianoLong = Val(rdrSQL(rdrSQL.GetOrdinal("MeridianOrigin")))
                                rsParams.DatumR.Fs_ppm = Val(rdrSQL(rdrSQL.GetOrdinal("ScaleFactor")))

                                rsParams.DatumR.Tx = Val(rdrSQL(rdrSQL.GetOrdinal("Tx")))
                                rsParams.DatumR.Ty = Val(rdrSQL(rdrSQL.GetOrdinal("Ty")))
                                rsParams.DatumR.Tz = Val(rdrSQL(rdrSQL.GetOrdinal("Tz")))

                                rsParams.DatumR.Rx_arcsec = Val(rdrSQL(rdrSQL.GetOrdinal("Rx")))
                                rsParams.DatumR.Ry_arcsec = Val(rdrSQL(rdrSQL.GetOrdinal("Ry")))
                                rsParams.DatumR.Rz_arcsec = Val(rdrSQL(rdrSQL.GetOrdinal("Rz")))
                                rsParams.DatumR.Epoca = CInt(Val(rdrSQL(rdrSQL.GetOrdinal("Epoch_Year"))))
                                rsParams.DatumR.FsY_ppm = Val(rdrSQL(rdrSQL.GetOrdinal("ScaleFactor_Year")))

                                rsParams.DatumR.TxY = Val(rdrSQL(rdrSQL.GetOrdinal("Tx_Year")))
                                rsParams.DatumR.TyY = Val(rdrSQL(rdrSQL.GetOrdinal("Ty_Year")))
                                rsParams.DatumR.TzY = Val(rdrSQL(rdrSQL.GetOrdinal("Tz_Year")))
                                rsParams.DatumR.RxY_arcsec = Val(rdrSQL(rdrSQL.GetOrdinal("Rx_Year")))
                                rsParams.DatumR.RyY_arcsec = Val(rdrSQL(rdrSQL.GetOrdinal("Ry_Year")))
                                rsParams.DatumR.RzY_arcsec = Val(rdrSQL(rdrSQL.GetOrdinal("Rz_Year")))

                                rsParams.DatumR.AsseA = Val(rdrSQL(rdrSQL.GetOrdinal("MajorAxis")))
                                rsParams.DatumR.Flat = CType(rdrSQL(rdrSQL.GetOrdinal("Flat")), Double)

                                rsParams.ProiezioneR.TipoMisura = CInt(Val(rdrSQL(rdrSQL.GetOrdinal("MeasureType"))))
                                rsParams.ProiezioneR.StatePlane = CInt(Val(rdrSQL(rdrSQL.GetOrdinal("StatePlane"))))

                                Dim ConvM As Double = 1.0
                                SelezionaUnitàMisura(rsParams.ProiezioneR.TipoMisura, ConvM)

                                rsParams.ProiezioneR.Est0 /= ConvM
                                rsParams.ProiezioneR.Nord0 /= ConvM
                                '
                                '----------------------------------------inizio  conversione per uso----------------------------------------
                                ' trasformazione da gradi in radianti
                                rsParams.ProiezioneRL.Lat0 = rsParams.ProiezioneR.Lat0 * Math.PI / 180.0#
                                rsParams.ProiezioneRL.Long0 = rsParams.ProiezioneR.Long0 * Math.PI / 180.0#
                                rsParams.ProiezioneRL.Psud = rsParams.ProiezioneR.Psud * Math.PI / 180.0#
                                rsParams.ProiezioneRL.Pnord = rsParams.ProiezioneR.Pnord * Math.PI / 180.0#
                                rsParams.ProiezioneRL.Az = rsParams.ProiezioneR.Az * Math.PI / 180.0#
                                rsParams.ProiezioneRL.RectG = rsParams.ProiezioneR.RectG * Math.PI / 180.0#

                                ' SceltaProiezione needs the radian values just set and the
                                ' AsseA/Flat read above. It completes AsseB, Ecc, the Active_*
                                ' values and the projection block, or resets NumeroProiezione to
                                ' 0.
                                SceltaProiezione(rsParams)

                                Exit Do

                            End If
                        End If
                        rdrSQL.Read()
                    Catch ex As Exception
                        Exit Do

                    End Try
                Loop
                rdrSQL.Close()
            End If

            connSQLite.Close()

        End If

    End Sub

End Class
