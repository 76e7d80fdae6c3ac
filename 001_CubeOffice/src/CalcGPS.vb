Imports System.IO

''' <summary>
''' Converts between geographic coordinates in radians, UTM or Gauss-Boaga plane coordinates, and
''' angle strings. It also interpolates geoid undulations. The EGM96 and EGM2008 grids live in
''' instance fields, so each instance must load its own grids before interpolating.
''' </summary>
Public Class CalcGPS

    'Costanti WGS84
    Private Const OrigSistGB As Double = 0.217334216222507    'Origine longitudini Gauss Boaga in radianti
    Private Const SaWgs84 As Double = 6378137                'Semiasse maggiore ellissoide WGS84
    Private Const SbWgs84 As Double = 6356752.314            'Semiasse minore ellissoide WGS84
    Private Const E2Wgs84 As Double = 0.00669437999015       'Eccentricità al quadrato WGS84
    Private Const FlattWgs84 As Double = 0.00335281066475    'Flattening WGS84

    'Costanti Internazionale 1924
    Private Const SaInt As Double = 6378388                  'Semiasse maggiore ellissoide Internazionale-Hayford
    Private Const SbInt As Double = 6356911.946              'Semiasse minore ellissoide Internazionale-Hayford
    Private Const E2Int As Double = 0.00672267006219         'Eccentricità al quadrato internazionale
    Private Const FlattInt As Double = 0.003367003387        'Flattening ellissoide internazionale

    'Costanti Bessel
    Private Const SaBess As Double = 6377397.155             'Semiasse maggiore ellissoide Bessel
    Private Const SbBess As Double = 6356078.963             'Semiasse minore ellissoide Bessel
    Private Const PnBess As Double = 0.0016741697            'Prima notazione Bessel
    Private Const E2sBess As Double = 0.0067192187415815365  'Seconda eccentricità al quadrato Bessel
    Private Const FlattBess As Double = 0.003342773182174806 'Flattening ellissoide Bessel
    Private Const E2Bess As Double = 0.006674372174975153    'Eccentricità al quadrato Bessel
    Private Const RSferaLoc As Double = 6367444              'Raggio sfera locale Bessel

    'Passo delle griglie in radianti
    Private Const DistGridEGM96 As Double = 0.004363323129985824    'Passo della griglia EGM96
    Private Const DistGridEGM2008 As Double = 0.0005817764173314432 'Passo della griglia EGM08

    ''' <summary>
    ''' Filled from index 1 in both dimensions, so row 0 and column 0 stay unused. The first index
    ''' is latitude and the second is longitude.
    ''' </summary>
    Private GridEGM96 As Single(,)                           'Griglia degli scostamenti EGM96
    ''' <summary>
    ''' CaricaGrigliaEGM96 treats both origins being nonzero as meaning the grid is already loaded.
    ''' </summary>
    Private OrigLatEGM96 As Double                          'Origine latitudini EGM96
    Private OrigLongEGM96 As Double                         'Origine longitudini EGM96

    Private GridEGM2008 As Single(,)                        'Griglia degli scostameni EGM08
    Private OrigLatEGM2008 As Double                        'Origine latitudini EGM08
    Private OrigLongEGM2008 As Double                       'Origine longitudini EGM08


    'Parametri per il Grid Best Fit Parameters
    Private GeoByPF As Short                                'Indice della geometria selezionata
    Private dxGeoPF As Double                               'Spostamento assi X
    Private dyGeoPF As Double                               'Spostamento assi Y
    Private dzGeoPF As Double                               'Spostamento assi Z
    Private ScalaGeoPF As Single                            'Scala
    Private RotGeoPF As Double                              'Angolo rotazione assi
    Private fusoGeoPF As Short                              'Indice Fuso della geometria selezionata

    'Correzioni in latitudine e longitudine
    Private Structure CorLatLong
        Public dLat As Single
        Public dLong As Single
    End Structure

    'Determina la gran normale
    Private Function GranNormale(ByVal fi As Double, ByVal Datum As Short) As Double
        ' Prime vertical radius N = a / sqrt(1 - e² sin²fi), with fi in radians. Datums 1 and 2
        ' share the International ellipsoid, 3 is WGS84 and 4 is Bessel. Any other code returns 0.
        Select Case Datum
            Case 1, 2
                GranNormale = SaInt / Math.Sqrt(1 - E2Int * (Math.Sin(fi) ^ 2))
            Case 3
                GranNormale = SaWgs84 / Math.Sqrt(1 - E2Wgs84 * (Math.Sin(fi) ^ 2))
            Case 4
                GranNormale = SaBess / Math.Sqrt(1 - E2Bess * (Math.Sin(fi) ^ 2))
            Case Else
                GranNormale = 0
        End Select
    End Function

    'Determina il raggio di curvatura del meridiano
    Private Function RaggioMinimo(ByVal fi As Double, ByVal Datum As Short) As Double
        ' Meridian radius M = a(1 - e²) / (1 - e² sin²fi)^1.5. Each numerator is a(1 - e²) from
        ' the constants above, for example 6378388 × (1 - 0.00672267006219) ≈ 6335508.2. Recompute
        ' them if an ellipsoid constant changes. Other datum codes return 0.
        Select Case Datum
            Case 1, 2
                RaggioMinimo = 6335508.201947369 / (1 - E2Int * (Math.Sin(fi) ^ 2)) ^ (1.5)
            Case 3
                RaggioMinimo = 6335439.327292765 / (1 - E2Wgs84 * (Math.Sin(fi) ^ 2)) ^ (1.5)
            Case 4
                RaggioMinimo = 6334832.032879903 / (1 - E2Bess * (Math.Sin(fi) ^ 2)) ^ (1.5)
            Case Else
                RaggioMinimo = 0
        End Select
    End Function

    'Funzione iperbolica arcotangente
    Private Function HAtn(ByVal Valore As Double) As Double
        ' Inverse hyperbolic tangent, defined for -1 < Valore < 1. At ±1 the division gives
        ' infinity, and beyond that the logarithm gives NaN.
        HAtn = Math.Log((1 + Valore) / (1 - Valore)) / 2
    End Function

    Public Function FromCADToWGS84(ByVal PtoGenX As Double, ByVal PtoGenY As Double, ByVal PtoGenZ As Double, ByVal idxLib As Short, ByVal Solo2D As Boolean, ByRef Latit As Double, ByRef Longit As Double, ByVal SiETRF2000 As Boolean, ByVal usaPF As Boolean, Optional ByRef QtEll As Double = 0) As Boolean

        Return False

    End Function

    Public Function FromWGS84ToCAD(ByVal Lat As Double, ByVal Lon As Double, ByVal HEll As Double,
                                   ByVal Solo2D As Boolean, ByVal idxLib As Short,
                                   ByRef CoordX As Double, ByRef CoordY As Double, ByRef CoordZ As Double) As Boolean

        Return False

    End Function

    'Determina l'indice del fuso UTM a partire dalla longitudine in radianti
    Public Function DeterminaFuso(ByVal LongRad As Double) As Short

        'Determina l'indice codificato del fuso
        DeterminaFuso = Int((LongRad * 180 / Math.PI + 180) / 6) + 1
        ' Zone = floor((degrees + 180) / 6) + 1, so 12° east gives 192 / 6 = 32 and then zone 33.
        ' Anything outside 1..60, including exactly 180°, which gives 61, is returned as 0.
        If DeterminaFuso < 1 Or DeterminaFuso > 60 Then DeterminaFuso = 0

    End Function

    'Restituisce le coordinate UTM a partire da long e lat
    Public Sub GeograficheToUTM(ByVal LatRad As Double, ByVal LongRad As Double, ByRef CoEst As Double, ByRef CoNord As Double, ByVal Datum As Short, ByVal fuso As Short)

        ' Transverse Mercator series with scale factor 0.9996, taking latitude and longitude in
        ' radians. A datum code outside 1..4 leaves the ellipsoid values at zero, so both outputs
        ' come out 0.
        Dim E2 As Double 'Eccentricità al quadrato
        Dim E22 As Double 'Seconda eccentricità al quadrato
        Dim SaEll As Double 'Valore del semiasse dell'ellissoide considerato
        Dim Nu As Double 'Grande normale
        Dim T2 As Double 'Tangente al quadrato della latitudine
        Dim C2 As Double 'Prodotto eccentricità E22 con cos quadrato latitudine
        Dim A As Double 'Variabile temporanea
        Dim LongRefRad As Double 'Longitudine del meridiano centrale rispetto al Greenwich
        Dim FEst As Integer 'False easting
        Dim S0 As Double 'Distanza di meridiano a partire dall'equatore

        Select Case Datum
            Case 1 'Sistema Internazionale
                'Vede se si tratta del fuso Ovest o del fuso Est
                If fuso = 32 Then
                    ' For datum 1 only zones 32 and 33 set a central meridian and false easting.
                    ' Any other zone leaves both at 0.
                    LongRefRad = -0.0602545835430175
                    FEst = 1500000
                ElseIf fuso = 33 Then
                    LongRefRad = 0.0444651715766421
                    FEst = 2520000
                End If
                'Inizializza i valori del sistema Internazionale
                E2 = E2Int
                SaEll = SaInt
                ' After this shift the longitude is relative to OrigSistGB, which is why the
                ' central meridians above are small offsets rather than Greenwich longitudes.
                LongRad = LongRad - OrigSistGB
            Case 2 'Sistema Gauss-Boaga e sue derivazioni
                ' Central meridian in degrees, at the middle of the 6° zone: zone 32 gives 9 and
                ' zone 33 gives 15.
                LongRefRad = (fuso - 1) * 6 - 180 + 3
                LongRefRad = LongRefRad * Math.PI / 180
                'Inizializza i valori del sistema Internazionale
                E2 = E2Int
                SaEll = SaInt
                FEst = 500000
            Case 3 'WGS84
                LongRefRad = (fuso - 1) * 6 - 180 + 3
                LongRefRad = LongRefRad * Math.PI / 180
                'Inizializza i valori del sistema WGS84
                E2 = E2Wgs84
                SaEll = SaWgs84
                FEst = 500000
            Case 4 'Sistema Bessel
                LongRefRad = (fuso - 1) * 6 - 180 + 3
                LongRefRad = LongRefRad * Math.PI / 180
                'Inizializza i valori del sistema Bessel
                E2 = E2Bess
                SaEll = SaBess
                FEst = 500000
        End Select

        'Inizializza le formule di calcolo
        E22 = E2 / (1 - E2)
        Nu = SaEll / Math.Sqrt(1 - E2 * Math.Sin(LatRad) * Math.Sin(LatRad))
        T2 = Math.Tan(LatRad) * Math.Tan(LatRad)
        C2 = E22 * Math.Cos(LatRad) * Math.Cos(LatRad)
        A = Math.Cos(LatRad) * (LongRad - LongRefRad)
        ' Meridian arc length from the equator, with the series truncated after the e^6 terms.
        S0 = SaEll * ((1 - E2 / 4 - 3 * E2 * E2 / 64 - 5 * E2 * E2 * E2 / 256) * LatRad _
                - (3 * E2 / 8 + 3 * E2 * E2 / 32 + 45 * E2 * E2 * E2 / 1024) * Math.Sin(2 * LatRad) _
                + (15 * E2 * E2 / 256 + 45 * E2 * E2 * E2 / 1024) * Math.Sin(4 * LatRad) _
                - (35 * E2 * E2 * E2 / 3072) * Math.Sin(6 * LatRad))
        ' The scale factor applies only to the series. The false easting is added unscaled
        ' afterwards.
        CoEst = 0.9996 * Nu * (A + (1 - T2 + C2) * A * A * A / 6 _
                + (5 - 18 * T2 + T2 * T2 + 72 * C2 - 58 * E22) * A * A * A * A * A / 120) _
                + FEst
        ' No false northing is added, so points south of the equator get negative northings.
        CoNord = 0.9996 * (S0 + Nu * Math.Tan(LatRad) * (A * A / 2 _
                + (5 - T2 + 9 * C2 + 4 * C2 * C2) * A * A * A * A / 24 _
                + (61 - 58 * T2 + T2 * T2 + 600 * C2 - 330 * E22) * A * A * A * A * A * A / 720))

    End Sub

    'Restituisce la longitudine e la latitudine a partire dalle coordinate UTM
    Public Sub UTMToGeografiche(ByVal CoEst As Double,
                                ByVal CoNord As Double,
                                ByRef Latitudine As Double,
                                ByRef Longitudine As Double,
                                ByVal Datum As Short, ByVal fuso As Short)

        ' Inverse of GeograficheToUTM, with the same datum and zone rules, including the
        ' OrigSistGB shift for datum 1. Here E2 holds the second eccentricity and SaEll the polar
        ' radius of curvature a / sqrt(1 - e²), not the semi-axis used in the forward direction. A
        ' datum code outside 1..4 leaves SaEll at 0, which makes the divisions for VettDati(7) and
        ' VettDati(8) non-finite.
        Dim E2 As Double                'Seconda eccentricità al quadrato
        Dim SaEll As Double             'Raggio polare dell'ellissoide
        Dim VettDati(15) As Double      'Vettore dati
        Dim VettCal(16) As Double       'Vettore calcoli intermedi

        VettDati(1) = CoNord
        VettDati(2) = CoEst
        'Controlla se si tratta del nuovo sistema Gauss-Boaga o del vecchio
        Select Case Datum
            Case 1 'Sistema Internazionale
                'Determina il fuso
                If fuso = 32 Then
                    VettDati(3) = 1500000 'False easting
                    VettDati(15) = -0.0602545835430175 'Origine Gauss-Boaga
                ElseIf fuso = 33 Then
                    VettDati(3) = 2520000 'False easting
                    VettDati(15) = 0.0444651715766421 'Origine Gauss-Boaga
                End If
                'Inizializza i dati caso Sistema Internazionale
                E2 = 0.006768170237622268 'Seconda eccentricità al quadrato Int.
                ' For example 6378388 / sqrt(1 - 0.00672267006219) ≈ 6399936.6.
                SaEll = 6399936.60823692 'Raggio polare Internazionale

            Case 2 'Sistema Internazionale con fusi UTM
                VettDati(3) = 500000 'False easting
                VettDati(15) = (fuso - 1) * 6 - 180 + 3
                VettDati(15) = VettDati(15) * Math.PI / 180
                'Inizializza i dati caso Sistema Internazionale
                E2 = 0.006768170237622268 'Seconda eccentricità al quadrato Int.
                SaEll = 6399936.60823692 'Raggio polare Internazionale

            Case 3 'WGS84
                VettDati(3) = 500000 'False easting
                VettDati(15) = (fuso - 1) * 6 - 180 + 3
                VettDati(15) = VettDati(15) * Math.PI / 180
                'Inizializza i dati caso WGS84
                E2 = 0.006739496742285235 'Seconda eccentricità al quadrato WGS84
                SaEll = 6399593.626005325 'Raggio polare WGS84

            Case 4 'Bessel
                VettDati(3) = 500000 'False easting
                VettDati(15) = (fuso - 1) * 6 - 180 + 3
                VettDati(15) = VettDati(15) * Math.PI / 180
                'Inizializza i dati caso Bessel
                E2 = E2sBess 'Seconda eccentricità al quadrato Bessel
                SaEll = 6398786.847891161 'Raggio polare Bessel

        End Select

        ' Easting relative to the false easting. Points west of the central meridian give a
        ' negative value.
        VettDati(4) = VettDati(2) - VettDati(3)
        VettDati(5) = VettDati(1) / 6363651.2449104 'Prima latitudine piede
        VettDati(6) = (0.9996 * SaEll) / _
            Math.Sqrt(1 + E2 * (Math.Cos(VettDati(5))) ^ 2)
        VettDati(7) = VettDati(4) / VettDati(6)
        VettCal(9) = Math.Sin(2 * VettDati(5))
        VettCal(10) = VettCal(9) * (Math.Cos(VettDati(5))) ^ 2
        VettCal(11) = VettDati(5) + VettCal(9) / 2
        VettCal(12) = (3 * VettCal(11) + VettCal(10)) / 4
        VettCal(13) = (5 * VettCal(12) + VettCal(10) * _
            (Math.Cos(VettDati(5))) ^ 2) / 3
        VettCal(14) = 0.75 * E2
        VettCal(15) = (5 / 3) * VettCal(14) ^ 2
        VettCal(16) = (35 / 27) * VettCal(14) ^ 3
        VettDati(9) = 0.9996 * SaEll * (VettDati(5) - VettCal(14) * _
            VettCal(11) + VettCal(15) * VettCal(12) - VettCal(16) * _
            VettCal(13))
        VettDati(8) = (VettDati(1) - VettDati(9)) / VettDati(6)

        VettDati(10) = E2 * (VettDati(7) ^ 2) * (Math.Cos(VettDati(5))) ^ 2 / 2
        VettDati(11) = VettDati(7) * (1 - VettDati(10) / 3)
        VettDati(12) = VettDati(8) * (1 - VettDati(10)) + VettDati(5)
        VettDati(13) = Math.Atan(Math.Sinh(VettDati(11)) / Math.Cos(VettDati(12)))
        VettDati(14) = Math.Atan(Math.Cos(VettDati(13)) * Math.Tan(VettDati(12)))

        Latitudine = VettDati(5) + (1 + E2 * (Math.Cos(VettDati(5))) ^ 2 - _
            1.5 * E2 * Math.Sin(VettDati(5)) * Math.Cos(VettDati(5)) * (VettDati(14) _
            - VettDati(5))) * (VettDati(14) - VettDati(5))
        ' Adds the central meridian back to the offset. Datum 1 then restores the OrigSistGB shift
        ' removed in the forward direction.
        Longitudine = VettDati(13) + VettDati(15)
        If Datum = 1 Then Longitudine = Longitudine + OrigSistGB
        Erase VettDati
        Erase VettCal

    End Sub

    'Riceve in ingresso un angolo in radianti e restituisce una stringa che lo esprime in
    'gradi, primi e secondi. Con Prec 2 o 3 aggiunge i decimali dei secondi
    Public Function RadToDeg(ByVal AngRad As Double, ByVal Prec As Short) As String

        ' Seconds are rounded to whole numbers unless Prec is 2 (three decimals) or 3 (six
        ' decimals). For example, 1 rad = 57.2957795° gives 57° 17' 45" with Prec 0 or 1, 57° 17'
        ' 44.806" with Prec 2 and 57° 17' 44.806247" with Prec 3. The sign is stripped first and
        ' added back as a leading "-".
        Dim secAng As Double    'Valore espresso in secondi
        Dim MinAng As Short     'Minuti dell'angolo considerato
        Dim GrAng As Short      'Gradi dell'angolo considerato
        Dim StringMin As String 'Valore dei minuti
        Dim StringSec As String 'Valore dei secondi
        Dim TmpString As String 'Stringa temporanea per la conversione
        Dim NegAng As Boolean   'Angolo negativo

        'Vede se l'angolo è negativo
        If AngRad < 0 Then
            NegAng = True
            AngRad = AngRad * -1
        End If

        AngRad = AngRad * 180 / Math.PI
        'Determina i gradi
        GrAng = Int(AngRad)
        'Determina i minuti
        Dim tMinAng As Double = (AngRad - GrAng) * 60
        MinAng = Int(tMinAng)
        'Determina i secondi
        secAng = (tMinAng - MinAng) * 60
        If Prec = 2 Or Prec = 3 Then
            ' Only the fractional part is formatted. Substring(2) drops its first two characters
            ' so TmpString keeps the six decimal digits, and the whole seconds are truncated to
            ' match.
            TmpString = MyOutFormat(CSng(secAng - Int(secAng)), "0.000000", 0)
            TmpString = TmpString.Substring(2)
            secAng = Int(secAng)
        Else
            TmpString = ""
            ' CInt rounds half to even, so 44.5 seconds becomes 44 and 45.5 becomes 46.
            secAng = CInt(secAng)
        End If

        'Corregge gradi, minuti e secondi
        ' Rounding can produce 60 seconds, which are carried into the minutes.
        If secAng >= 60 Then
            MinAng = MinAng + 1
            secAng = secAng - 60
        End If
        If MinAng >= 60 Then
            GrAng = GrAng + 1
            MinAng = MinAng - 60
        End If
        StringMin = MinAng.ToString.Trim
        StringSec = secAng.ToString.Trim
        ' Minutes and seconds are padded to two digits, so "5" becomes "05".
        If StringMin.Length = 1 Then StringMin = "0" + StringMin
        If StringSec.Length = 1 Then StringSec = "0" + StringSec
        If Prec = 2 Then StringSec = StringSec + "." + TmpString.Substring(0, 3)
        If Prec = 3 Then StringSec = StringSec + "." + TmpString
        If NegAng Then
            RadToDeg = "-" + GrAng.ToString.Trim + "° " + StringMin + "' " + StringSec + Chr(34)
        Else
            RadToDeg = GrAng.ToString.Trim + "° " + StringMin + "' " + StringSec + Chr(34)
        End If

    End Function

    'Controlla una stringa in ingresso che deve essere nel formato gradi° primi' secondi"
    'e restituisce il valore in radianti
    Public Function DegToRad(ByVal StriAng As String) As Double

        ' Accepts degrees, minutes and seconds separated by °, ' or the typographic apostrophe, a
        ' comma as decimal mark and an optional leading minus. Anything that does not yield three
        ' fields returns 0. For example, "12° 30' 36"" gives 12 + 30/60 + 36/3600 = 12.51°, about
        ' 0.218341 rad.
        Dim MinAng As Double    'Gradi decimali
        Dim SecDec As Double    'Decimali di secondo
        Dim NegAng As Boolean   'Angolo negativo
        Dim NumSepar As Short   'Numero dei campi della stringa di separazione

        ' The sign is read before every "-" is removed and is applied to the whole sum, so "-0°
        ' 30' 00"" yields -0.5°.
        NegAng = StriAng.StartsWith("-")
        StriAng = StriAng.Replace("°", "|")
        StriAng = StriAng.Replace("'", "|")
        StriAng = StriAng.Replace(Chr(34), "")
        StriAng = StriAng.Replace("-", "")
        ' Val only reads "." as the decimal mark, hence the comma replacement.
        StriAng = StriAng.Replace(",", ".")
        StriAng = StriAng.Replace(ChrW(8217), "|")  'Carattere apostrofo
        StriAng = StriAng.Trim
        ' A string starting with a separator gets 0 degrees in front so the field count still
        ' holds.
        If StriAng.StartsWith("|") Then StriAng = "0" + StriAng
        'Determina gradi e primi
        NumSepar = estrai("|", StriAng)
        ' Returning 0 above this value keeps the conversion to the Int16 iGradi in range.
        If Val(StrEstr(0).Trim) > 32700 Then
            DegToRad = 0
            Exit Function
        End If

        If NumSepar = 3 Then
            Dim iGradi As Int16     'Gradi degli angolo
            iGradi = CInt(StrEstr(0).Trim)
            MinAng = Val(StrEstr(1).Trim)
            SecDec = Val(StrEstr(2).Trim)
            MinAng = MinAng / 60
            SecDec = SecDec / (60 * 60)
            DegToRad = (iGradi + MinAng + SecDec) / (180 / Math.PI)
            If NegAng Then DegToRad = -DegToRad
        Else
            DegToRad = 0
        End If

    End Function

    'Carica in memoria la griglia delle ondulazioni geoidiche EGM96
    Public Function CaricaGrigliaEGM96(ByVal ForceLoad As Boolean) As Boolean

        ' Grid file layout, one value per line: latitude point count, longitude point count,
        ' origin latitude and origin longitude in radians, then the values with latitude in the
        ' outer loop and longitude in the inner one. Without ForceLoad, nonzero origins mean the
        ' grid is already in memory and the file is not read again.
        If Not ForceLoad Then
            If OrigLatEGM96 <> 0 And OrigLongEGM96 <> 0 Then Return True
        End If

        Dim NumPtoLat As Int16      'Numero di punti sull'asse delle latitudini
        Dim NumPtoLong As Int16     'Numero di punti sull'asse delle longitudini

        'Carica le informazioni relative all'area di studio
        Dim PathGridEGM96 As String = ThpResDir + "\Grigliati\grid_it.e96"
        If Not FileReady(PathGridEGM96) Then
            MessageBox.Show(MsgLoader.GetMsg(2075), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Using SrGrid As New StreamReader(PathGridEGM96, System.Text.Encoding.Default)
            ' A malformed count line throws from Convert.ToInt16 outside the Try, so the exception
            ' reaches the caller instead of the message box.
            NumPtoLat = Convert.ToInt16(SrGrid.ReadLine())
            NumPtoLong = Convert.ToInt16(SrGrid.ReadLine())
            ' The ReDim bounds are the point counts, so indexes 1..N are filled and index 0 stays
            ' 0.
            ReDim GridEGM96(NumPtoLat, NumPtoLong)
            OrigLatEGM96 = Val(SrGrid.ReadLine())
            OrigLongEGM96 = Val(SrGrid.ReadLine())

            'Carica la griglia
            Try
                For ILat As Int16 = 1 To GridEGM96.GetUpperBound(0)
                    For ILong As Int16 = 1 To GridEGM96.GetUpperBound(1)
                        GridEGM96(ILat, ILong) = Val(SrGrid.ReadLine())
                    Next
                Next
            Catch ex As Exception
                MessageBox.Show(MsgLoader.GetMsg(2076), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                SrGrid.Dispose()
                Return False
            End Try
        End Using

        Return True

    End Function

    'Determina la ondulazione geoide tramite interpolazione bilineare
    Public Function OndulazioneEGM96(ByVal LatRad As Double, ByVal LongRad As Double, ByRef OutGrid As Boolean) As Single

        ' The grid must have been loaded first, because with GridEGM96 still Nothing the bound
        ' lookup throws. OutGrid is only ever set to True, so the caller must reset it before each
        ' call. Cells are scanned linearly, and each covers the half-open range [start, start +
        ' step).
        Dim ILat As Int16          'Indice di latitudine
        Dim ILong As Int16         'Indice di longitudine
        Dim Latit As Int16 = -1    'Latitudine del quadrato di spagio
        Dim Longi As Int16 = -1    'Longitudine del quadrato di spagio

        'Determina il quadrato in cui è contenuto punto(latitudine e longitudine)
        For ILat = 1 To GridEGM96.GetUpperBound(0) - 1
            If LatRad >= OrigLatEGM96 + (ILat - 1) * DistGridEGM96 And LatRad < OrigLatEGM96 + ILat * DistGridEGM96 Then Latit = ILat : Exit For
        Next
        For ILong = 1 To GridEGM96.GetUpperBound(1) - 1
            If LongRad >= OrigLongEGM96 + (ILong - 1) * DistGridEGM96 And LongRad < OrigLongEGM96 + ILong * DistGridEGM96 Then Longi = ILong : Exit For
        Next

        'Se punto non trovato esce con valore nullo e comando di uscita
        If Latit = -1 Or Longi = -1 Then
            OndulazioneEGM96 = 0
            OutGrid = True
            Exit Function
        End If

        'Effettua l'interpolazione bilineare
        Dim m, n, o, p As Double
        ' Bilinear surface p + m·dx + n·dy + o·dx·dy, with dx and dy the offsets in radians from
        ' the cell corner (Latit, Longi). Example with corners 40 (p), 42 east, 41 north and 44
        ' diagonal: at the cell centre this gives 40 + 1 + 0.5 + 0.25 = 41.75, the mean of the
        ' four corners.
        m = (GridEGM96(Latit, Longi + 1) - GridEGM96(Latit, Longi)) / DistGridEGM96
        n = (GridEGM96(Latit + 1, Longi) - GridEGM96(Latit, Longi)) / DistGridEGM96
        o = (GridEGM96(Latit + 1, Longi + 1) - GridEGM96(Latit + 1, _
            Longi) - GridEGM96(Latit, Longi + 1) + GridEGM96(Latit, Longi)) / _
            (DistGridEGM96 ^ 2)
        p = GridEGM96(Latit, Longi)
        ' The Double result is narrowed to Single on return.
        OndulazioneEGM96 = m * (LongRad - (OrigLongEGM96 + (Longi - 1) * DistGridEGM96)) + _
            n * (LatRad - (OrigLatEGM96 + (Latit - 1) * DistGridEGM96)) + _
            o * (LongRad - (OrigLongEGM96 + (Longi - 1) * DistGridEGM96)) * _
            (LatRad - (OrigLatEGM96 + (Latit - 1) * DistGridEGM96)) + p

    End Function

    'Esegue le stesse operazioni di CaricaGrigliaEGM96 per il modello EGM2008
    Public Function CaricaGrigliaEGM2008(ByVal ForceLoad As Boolean) As Boolean

        ' Same file layout and loaded test as EGM96, but with separate fields and a separate file,
        ' so the two models load independently.
        If Not ForceLoad Then
            If OrigLatEGM2008 <> 0 And OrigLongEGM2008 <> 0 Then Return True
        End If

        Dim NumPtoLat As Int16      'Numero di punti sull'asse delle latitudini
        Dim NumPtoLong As Int16     'Numero di punti sull'asse delle longitudini

        'Carica le informazioni relative all'area di studio
        Dim PathGridEGM2008 As String = ThpResDir + "\Grigliati\grid_it.e08"
        If Not FileReady(PathGridEGM2008) Then
            MessageBox.Show(MsgLoader.GetMsg(2077), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Using SrGrid As New StreamReader(PathGridEGM2008, System.Text.Encoding.Default)
            NumPtoLat = Convert.ToInt16(SrGrid.ReadLine())
            NumPtoLong = Convert.ToInt16(SrGrid.ReadLine())
            ReDim GridEGM2008(NumPtoLat, NumPtoLong)
            OrigLatEGM2008 = Val(SrGrid.ReadLine())
            OrigLongEGM2008 = Val(SrGrid.ReadLine())

            'Carica la griglia
            Try
                For ILat As Int16 = 1 To GridEGM2008.GetUpperBound(0)
                    For ILong As Int16 = 1 To GridEGM2008.GetUpperBound(1)
                        GridEGM2008(ILat, ILong) = Val(SrGrid.ReadLine())
                    Next
                Next
            Catch ex As Exception
                MessageBox.Show(MsgLoader.GetMsg(2078), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                SrGrid.Dispose()
                Return False
            End Try
        End Using

        Return True

    End Function

    'Determina la ondulazione geoide tramite interpolazione bilineare
    'all'interno della griglia EGM2008
    Public Function OndulazioneEGM2008(ByVal LatRad As Double, ByVal LongRad As Double, ByRef OutGrid As Boolean) As Single

        ' Same rules as OndulazioneEGM96, using the EGM2008 grid and step. The caller must reset
        ' OutGrid before each call.
        Dim ILat As Int16          'Indice di latitudine
        Dim ILong As Int16         'Indice di longitudine
        Dim Latit As Int16 = -1    'Latitudine del quadrato di spagio
        Dim Longi As Int16 = -1    'Longitudine del quadrato di spagio

        'Determina il quadrato in cui è contenuto punto(latitudine e longitudine)
        For ILat = 1 To GridEGM2008.GetUpperBound(0) - 1
            If LatRad >= OrigLatEGM2008 + (ILat - 1) * DistGridEGM2008 And LatRad < OrigLatEGM2008 + ILat * DistGridEGM2008 Then Latit = ILat : Exit For
        Next
        For ILong = 1 To GridEGM2008.GetUpperBound(1) - 1
            If LongRad >= OrigLongEGM2008 + (ILong - 1) * DistGridEGM2008 And LongRad < OrigLongEGM2008 + ILong * DistGridEGM2008 Then Longi = ILong : Exit For
        Next

        'Se punto non trovato esce con valore nullo e comando di uscita
        If Latit = -1 Or Longi = -1 Then
            OndulazioneEGM2008 = 0
            OutGrid = True
            Exit Function
        End If

        'Effettua l'interpolazione bilineare
        Dim m, n, o, p As Double
        m = (GridEGM2008(Latit, Longi + 1) - GridEGM2008(Latit, Longi)) / DistGridEGM2008
        n = (GridEGM2008(Latit + 1, Longi) - GridEGM2008(Latit, Longi)) / DistGridEGM2008
        o = (GridEGM2008(Latit + 1, Longi + 1) - GridEGM2008(Latit + 1, _
            Longi) - GridEGM2008(Latit, Longi + 1) + GridEGM2008(Latit, Longi)) / _
            (DistGridEGM2008 ^ 2)
        p = GridEGM2008(Latit, Longi)
        OndulazioneEGM2008 = m * (LongRad - (OrigLongEGM2008 + (Longi - 1) * DistGridEGM2008)) + _
            n * (LatRad - (OrigLatEGM2008 + (Latit - 1) * DistGridEGM2008)) + _
            o * (LongRad - (OrigLongEGM2008 + (Longi - 1) * DistGridEGM2008)) * _
            (LatRad - (OrigLatEGM2008 + (Latit - 1) * DistGridEGM2008)) + p

    End Function

End Class
