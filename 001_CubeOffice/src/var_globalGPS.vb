' Holds shared GPS survey state and the routines that turn surveyed geographic coordinates into
' the active document's plane coordinates, then fit the drawing view around them.
' TrasformaCoordinate drives the work. It prepares the datum, projection, grid, cadastral and
' geoid settings once from the document's reference system. It then calls
' CalcolaCoordinateTrasformate for every GPS point of one field book and for pending reserve
' points of drawing entities and contours, tracking MinX/MaxX/MinY/MaxY as it goes.
' FattoreScalaPixel turns that extent into the scale FattScreen and the centring margins
' MgSx/MgSy, and FattoMinMax records that the extent is valid. The module also supplies layer
' lookup, point-name incrementing, data-folder and localized-file helpers, settings persistence,
' and the record structures shared with the rest of the program.
Imports System.Math
Imports System.IO
Imports RefSystemDatum
Imports CaratteristichePuntiGPS

Module var_globalGPS


    ''' <summary>
    ''' Module-level GPS point set, separate from the LibrettiMisure(...).PuntiGPS arrays that
    ''' TrasformaCoordinate reads and rewrites.
    ''' </summary>
    Public PuntiGPS() As PuntoGPS
    Public FieldBook() As PuntoLib
    Public GPSDataBase() As DB
    Public GPSPhoto() As PH
    Public Carea() As Area
    ''' <summary>
    ''' Fixed size of 18 slots, indices 0 through 17.
    ''' </summary>
    Public LocalVarStringNewPoint(17) As String
    ''' <summary>
    ''' Pending geographic vertices for drawing entities and contours. TrasformaCoordinate treats
    ''' Nothing as empty and only uses entries from index 1.
    ''' </summary>
    Public RiseravaGeografiche() As RiservaGeographics
    Public PuntiComuni() As CommonPoint
    Public ContaPuntiComuni As Short
    Public ContaRiserva As Integer
    Public AttualeTotLib As Integer
    Public IdLibrettoGlobal As Short
    Public IdSelGlobal As Integer
    Public RappresentazioneAngolare As String
    Public ComeRappresento As Short
    ''' <summary>
    ''' Fits the current extent into the picture box with a 10% reserve per axis, keeping one scale
    ''' for both axes. Example: box 1000 x 500 and extent 100 x 100 give reserves of 100 and 50 and
    ''' ratios 900/100 = 9 and 450/100 = 4.5. FattScreen is the smaller, 4.5, so both axes fit. Then
    ''' MgSx = (1000 - 450) / 2 = 275 and MgSy = (500 - 450) / 2 = 25.
    ''' </summary>
    Public Sub FattoreScalaPixel()
        ' A zero width or height would divide by zero below, so a single point or a straight line
        ' is widened to 20 units. Both statements after Then belong to the If.
        If MaxX = MinX Then MaxX += 10 : MinX -= 10
        If MaxY = MinY Then MinY -= 10 : MaxY += 10

        FinX = rito.PicCADPianta.Width
        FinY = rito.PicCADPianta.Height

        Dim vRapoX, vRapoY As Integer
        vRapoX = Int(FinX * 0.1)
        vRapoY = Int(FinY * 0.1)
        If (FinX - vRapoX) / (MaxX - MinX) >= (FinY - vRapoY) / (MaxY - MinY) Then
            FattScreen = (FinY - vRapoY) / (MaxY - MinY)
        Else
            FattScreen = (FinX - vRapoX) / (MaxX - MinX)
        End If

        MgSx = (FinX - Int((MaxX - MinX) * FattScreen)) / 2
        MgSy = (FinY - Int((MaxY - MinY) * FattScreen)) / 2

        ' Marks the extent as computed, including when it was reached through the widening above.
        FattoMinMax = True
    End Sub




    ''' <summary>
    ''' Gives the east (Xtr) and north (Ytr) distance, in metres on the WGS84 ellipsoid, from the
    ''' point Latid/longi in degrees to the point shifted by dLatid/dLongi degrees; the shift
    ''' arrives longitude first. ell4 is the meridian radius of curvature at the start and Ln the
    ''' prime-vertical radius at the end. Xtr is the longitude difference times the radius of the
    ''' end parallel, and Ytr is the latitude difference plus a second-order longitude term, scaled
    ''' by ell4 with the (1 + ell6 * Ytr) correction. With both shifts zero, Xtr and Ytr are 0.
    ''' </summary>
    Public Sub CalcolaArcoSecondo(ByVal Latid As Double, ByVal longi As Double, ByVal dLongi As Double, ByVal dLatid As Double, ByRef Xtr As Double, ByRef Ytr As Double)

        'area di calcolo
        Dim lat0, lon0, ellP, ell2, ell4, ell6, Ln, ellM As Double

        ' lat0 holds the start latitude and lon0 the start longitude, both in radians. Both must
        ' be taken before Latid and longi are shifted below.
        lat0 = (Latid * Pi / 180)
        lon0 = (longi * Pi / 180)
        ellP = Sin(lat0)
        ell2 = Sqrt(1 - eWGS * ellP * ellP)
        ell4 = AsseMaggioreWGS * (1 - eWGS) / (ell2 * ell2 * ell2)
        ell6 = (3 * Sin(2 * lat0) * eWGS) / (4 * ell2 * ell2)

        ' From here Latid and longi describe the target point; being ByVal, the caller's values
        ' stay untouched.
        Latid = Latid + dLatid
        longi = longi + dLongi
        ' conversione in radianti
        Latid = Latid * (Pi / 180)
        longi = longi * (Pi / 180)
        ellP = Sin(Latid)
        ell2 = Sqrt(1 - eWGS * ellP * ellP)
        Ln = AsseMaggioreWGS / ell2
        ellM = AsseMaggioreWGS * (1 - eWGS) / (ell2 * ell2 * ell2)
        Xtr = (longi - lon0) * Ln * Cos(Latid)
        ' At this point Ytr is a latitude difference in radians, which the next line turns into
        ' metres.
        Ytr = Latid + (longi - lon0) * (longi - lon0) * Ln * Sin(2 * Latid) / (4 * ellM) - lat0
        Ytr = ell4 * Ytr * (1 + ell6 * Ytr)
    End Sub

    ''' <summary>
    ''' Returns the index of the named layer in the active document, or the negative value from
    ''' LayerIndexByName when the layer is missing and Nuovo is False. With Nuovo True, a missing
    ''' layer is created visible, printable and unlocked, with width 1, line type 0 and type scale
    ''' 1, and its colour depends on SfondoGrafica. Its index is then looked up again through the
    ''' new reference. The Integer index is narrowed to Short on return.
    ''' </summary>
    Public Function LayerByName(ByVal NomeLayer As String, ByVal Nuovo As Boolean) As Short
        Dim layRef As CubeDoc.CubeLayers
        Dim indLay As Integer
        layRef = var_global.getActiveDocument.GetLayers()
        indLay = layRef.LayerIndexByName(NomeLayer)
        If indLay < 0 Then
            If Nuovo Then
                Dim tmp_Lay As CubeDoc.Types.Layer
                tmp_Lay = layRef.AddNewLayer(NomeLayer)
                If SfondoGrafica = 0 Then tmp_Lay.colore = 7 Else tmp_Lay.colore = 0 '7 = bianco
                tmp_Lay.no_print = False
                tmp_Lay.visibile = True
                tmp_Lay.spessore = 1
                tmp_Lay.bloccato = False
                tmp_Lay.tipo_linea = 0
                tmp_Lay.LineTypeScale = 1
                indLay = layRef.LayerIndexByLayerRef(tmp_Lay)
            End If
        End If
        LayerByName = indLay
    End Function

    ''' <summary>
    ''' Adds Incrementa to the numeric part of a point name, in place. Characters before the first
    ''' digit form the prefix, every digit from the first one on is concatenated into the number,
    ''' and the other characters after the first digit form the suffix. So "P12a" with 1 gives
    ''' "P13a" and "A1B2" with 1 gives "A13B". A name without digits keeps Numx at 0, so "P" with 1
    ''' gives "P1". Leading zeros are lost: "P007" with 1 gives "P8".
    ''' </summary>
    Public Sub IncrementaNomePq(ByRef Nome As String, ByVal Incrementa As Short)
        Dim nomename, nomeNum, nomeMod As String
        Dim Found As Boolean = False
        Dim IndexChar As Short
        Dim Numx As Long
        Dim InComing As String
        nomename = ""
        nomeNum = ""
        nomeMod = ""

        For IndexChar = 1 To Len(Nome)
            InComing = Mid(Nome, IndexChar, 1)
            ' Codes 48 to 57 are the digits 0 to 9; anything else counts as text.
            If Asc(InComing) < 48 Or Asc(InComing) > 57 Then
                If Found Then
                    nomeMod += InComing
                Else
                    nomename += InComing
                End If
            Else
                Found = True
                nomeNum += InComing
            End If

        Next

        If nomeNum <> "" Then
            Try
                ' More digits than an Int64 can hold make the conversion throw, and the number
                ' restarts at 1.
                Numx = Convert.ToInt64(nomeNum)
            Catch ex As Exception
                Numx = 1
            End Try
        End If

        Try
            ' An overflowing sum also falls back to 1.
            Numx = Numx + Incrementa
        Catch ex As Exception
            Numx = 1
        End Try


        ' A negative result is clamped to 0, so "P2" with -5 gives "P0".
        If Numx <= 0 Then Numx = 0
        Nome = nomename & Numx.ToString & nomeMod
    End Sub

    ''' <summary>
    ''' Warns the user once and returns False as soon as any GPS point of field book TotLib lies
    ''' outside the latitude and longitude bounds held in the params of grid Indg. Returns True when
    ''' every point is inside, or when the book has no points. Stations and points are read from
    ''' index 1, and gpsNomiP sets how many points each station has, so gpsCoordg must be at least
    ''' that long.
    ''' </summary>
    Public Function AnalisiPreventivaGrigliato(ByVal TotLib As Integer, ByVal Indg As Integer) As Boolean
        Dim lat, lon As Double


        Dim LatMaxC, LonMaxC, LatMinC, LonMinC, LatMaxA, LonMaxA, LatMinA, LonMinA As Double


        LatMinC = CubeDoc.CubeRefSysItaly.GetGrigliatoIGMByIndex(Indg).params.LatMinAlt
        LonMinC = CubeDoc.CubeRefSysItaly.GetGrigliatoIGMByIndex(Indg).params.LonMinAlt
        LatMaxC = CubeDoc.CubeRefSysItaly.GetGrigliatoIGMByIndex(Indg).params.LatMaxAlt
        LonMaxC = CubeDoc.CubeRefSysItaly.GetGrigliatoIGMByIndex(Indg).params.LonMaxAlt


        LatMinA = CubeDoc.CubeRefSysItaly.GetGrigliatoIGMByIndex(Indg).params.LatMinAlt
        LonMinA = CubeDoc.CubeRefSysItaly.GetGrigliatoIGMByIndex(Indg).params.LonMinAlt
        LatMaxA = CubeDoc.CubeRefSysItaly.GetGrigliatoIGMByIndex(Indg).params.LatMaxAlt
        LonMaxA = CubeDoc.CubeRefSysItaly.GetGrigliatoIGMByIndex(Indg).params.LonMaxAlt
        With LibrettiMisure(TotLib)
            For I As Integer = 1 To .PuntiGPS.GetUpperBound(0)

                For J As Integer = 1 To .PuntiGPS(I).gpsNomiP.GetUpperBound(0)
                    lat = .PuntiGPS(I).gpsCoordg(J).Lat
                    lon = .PuntiGPS(I).gpsCoordg(J).Lon
                    ' The comparisons are strict, so a point lying exactly on a bound passes.
                    If lon < LonMinC Or lon > LonMaxC Or lat < LatMinC Or lat > LatMaxC Or lon < LonMinA Or lon > LonMaxA Or lat < LatMinA Or lat > LatMaxA Then
                        MessageBox.Show(MsgLoader.GetMsg(2456), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        AnalisiPreventivaGrigliato = False
                        Exit Function


                    End If

                Next
            Next

        End With


        AnalisiPreventivaGrigliato = True
    End Function

    ''' <summary>
    ''' Turns one geographic point, given in degrees and metres as strings that are converted
    ''' implicitly, into Est, Nord and Quota in the active document's reference system. Without a
    ''' grid, the point is optionally moved to the target datum through geocentric coordinates and
    ''' the seven parameters, then projected by Da_Geografiche_a_Cartesiane. With a grid, the grid
    ''' transformation supplies new latitude and longitude in Xe and Yn before the same projection.
    ''' A cadastral name then converts Est and Nord in place using IndCatasto.
    ''' </summary>
    Public Sub CalcolaCoordinateTrasformate(ByVal Paese As String, ByVal Datum As String, ByVal Proiezione As String, ByVal NomeGrigliato As String, ByVal NomeCatasto As String, ByVal Latitudine As String, ByVal Longitudine As String, ByVal Altitudine As String, ByVal Tx As Double, ByVal Ty As Double, ByVal Tz As Double, ByVal Rx As Double, ByVal Ry As Double, ByVal Rz As Double, ByVal FacSt As Double, ByVal Asseminore As Double, ByVal ecc As Double, ByVal assemaggiore As Double, ByVal exDatum As Boolean, ByVal a_ED50 As Boolean, ByVal ExGeoide As Boolean, ByVal Gridind As Integer, ByVal IndCatasto As Integer, ByRef Est As Double, ByRef Nord As Double, ByRef Quota As Double)

        Dim rad_Latid, rad_Longi, Xtr, Ytr, Ztr, Ztr1, Ytr1, Xtr1 As Double

        Dim Xe, Yn As Double
        ' sistema di riferimento in uso: quello del documento attivo
        Dim SistemaInUso As Geodesia.ReferenceSystem = var_global.getActiveDocument().GetRefSys().GetRefSysParams(False).gps_predef


        ' For this country and projection pair the outputs stay as the caller passed them;
        ' TrasformaCoordinate also skips SceltaProiezione for the same pair.
        If Paese = "Netherlands" And Proiezione = "RDNAPTRANS2008" Then Exit Sub
        If NomeGrigliato = "" Then
            rad_Latid = Latitudine * Pi / 180
            rad_Longi = Longitudine * Pi / 180
            If exDatum Then
                ' Rx, Ry and Rz arrive in radians and FacSt as a factor, as prepared by
                ' TrasformaCoordinate. Geocentric X, Y and Z are taken on the WGS84 ellipsoid, and
                ' the shifted ones are read back on the target ellipsoid given by ecc and the two
                ' axes, which also yields the height in Quota.
                Geodesia.Da_Geografiche_a_Geocentriche(rad_Latid, rad_Longi, Altitudine, Xtr, Ytr, Ztr, AsseMaggioreWGS, eWGS)

                Geodesia.Calcola_con_7Parametri(Xtr, Ytr, Ztr, Xtr1, Ytr1, Ztr1, FacSt, Tx, Ty, Tz, Rx, Ry, Rz)

                Geodesia.Da_Geocentriche_a_Geografiche(Xtr1, Ytr1, Ztr1, rad_Latid, rad_Longi, Quota, ecc, Asseminore, assemaggiore)
            Else
                ' Input already on WGS84 needs no datum shift, so the height is kept as given.
                Quota = Altitudine
            End If
            Geodesia.Da_Geografiche_a_Cartesiane(SistemaInUso, Paese, rad_Latid, rad_Longi, Quota, Est, Nord, Quota, True)
            'geoide


            If ExGeoide Then

                ' It receives the untransformed input latitude, longitude and altitude together
                ' with Quota.
                GeoidesOffice.LetturaGeoide(Latitudine, Longitudine, Altitudine, Quota)

            End If
        Else
            ' The input strings serve as both source and destination arguments; the latitude and
            ' longitude used afterwards come from Xe and Yn, in degrees.
            CubeDoc.CubeRefSysItaly.GetGrigliatoIGMByIndex(Gridind).TrasformaWGS84_Roma40(Latitudine, Longitudine, Altitudine, Latitudine, Longitudine, Altitudine, Gridind, Datum, a_ED50, Xe, Yn, Quota)
            rad_Latid = Xe * Pi / 180
            rad_Longi = Yn * Pi / 180
            Geodesia.Da_Geografiche_a_Cartesiane(SistemaInUso, Paese, rad_Latid, rad_Longi, Quota, Est, Nord, Quota, True)

        End If
        'selezione catasto italiano
        If NomeCatasto <> "" Then
            ' IndCatasto selects the cadastral origin that TrasformaCoordinate found by name.
            Geodesia.da_Gauss_a_Cassini(SistemaInUso, Est, Nord, IndCatasto)

        End If


    End Sub
    ''' <summary>
    ''' Rewrites the plane coordinates of field book TotLib, and of pending reserve vertices of
    ''' drawing entities and contours, from their stored geographic values, then refits the view.
    ''' Returns False without changes when the document uses a local reference system or when the
    ''' grid precheck fails. Also returns False when any step throws, and True otherwise.
    ''' </summary>
    Public Function TrasformaCoordinate(ByVal TotLib As Integer) As Boolean
        Dim ActiveDoc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim Contorni As CubeDoc.CubeContorni = ActiveDoc.GetContorni()
        Dim EntDisPianta As CubeDoc.CubeEntDisPianta = ActiveDoc.GetEntDisPianta()
        Dim RefSys As CubeDoc.CubeRefSys = ActiveDoc.GetRefSys()
        Dim RefSysParams As CubeDoc.CubeRefSys.RefSysParams = RefSys.GetRefSysParams(True)
        ' A Boolean function left through Exit Function returns False.
        If RefSysParams.refSysType = CubeDoc.CubeRefSys.RefSysTypeEnum.rstLocal Then Exit Function

        Dim x, y, z As Double

        '**************************


        Dim Tx As Double = Geodesia.DatumR.Tx
        Dim Ty As Double = Geodesia.DatumR.Ty
        Dim Tz As Double = Geodesia.DatumR.Tz
        ' Datum rotations are stored in arc-seconds and converted to radians: dividing by 3600
        ' gives degrees, then Pi / 180 gives radians.
        Dim Rx As Double = Geodesia.DatumR.Rx / 3600 * Pi / 180
        Dim Ry As Double = Geodesia.DatumR.Ry / 3600 * Pi / 180
        Dim Rz As Double = Geodesia.DatumR.Rz / 3600 * Pi / 180
        ' The scale term is in parts per million, so Fs = 2.5 gives FacSt = 1.0000025.
        Dim FacSt As Double = 1 + (Geodesia.DatumR.Fs / 1000000)


        ' The projection parameters are copied into ProiezioneRL in radians, leaving the degree
        ' values in ProiezioneR unchanged.
        Geodesia.ProiezioneRL.Lat0 = Geodesia.ProiezioneR.Lat0 * Pi / 180
        Geodesia.ProiezioneRL.Long0 = Geodesia.ProiezioneR.Long0 * Pi / 180
        Geodesia.ProiezioneRL.Psud = Geodesia.ProiezioneR.Psud * Pi / 180
        Geodesia.ProiezioneRL.Pnord = Geodesia.ProiezioneR.Pnord * Pi / 180
        Geodesia.ProiezioneRL.Az = Geodesia.ProiezioneR.Az * Pi / 180
        Geodesia.ProiezioneRL.RectG = Geodesia.ProiezioneR.RectG * Pi / 180


        '**************************

        Dim Msg As String = ""
        Dim NomeGrigliato As String
        With RefSysParams.gps_predef

            NomeGrigliato = .GrigliatoPaese
            Dim NomeCatasto As String = .ProiezioneCatastoItaliano

            Dim NomePaese As String = .NomePaese

            Dim Proiezione As String = .Proiezione

            ' Never set True here, so grid transformations always run with a_ED50 False.
            Dim a_ED50 As Boolean = False

            Dim Datum As String = .Datum
            Dim IndCatasto, Gridind As Integer
            If NomeGrigliato <> "" Then
                ' Loads the named grid and sets Gridind, which both the precheck and every point
                ' then use.
                CubeDoc.CubeRefSysItaly.CaricaGrigliatoItaliano(NomeGrigliato, Gridind)
                If Not AnalisiPreventivaGrigliato(TotLib, Gridind) Then Exit Function
            End If
            If NomeCatasto <> "" Then
                Dim maxcat As Integer
                Try
                    ' If CatastoItaliano is Nothing, GetUpperBound throws; clearing NomeCatasto
                    ' then turns off the cadastral step for every point.
                    maxcat = Geodesia.CatastoItaliano.GetUpperBound(0)
                Catch ex As Exception
                    maxcat = 0
                    NomeCatasto = ""
                End Try
                ' Entries are searched from index 1. With no match, IndCatasto keeps its default
                ' of 0.
                For I As Integer = 1 To maxcat

                    If Geodesia.CatastoItaliano(I).Nomeorigine = NomeCatasto Then
                        IndCatasto = I
                        Exit For

                    End If


                Next

            End If

            If Not (NomePaese = "Netherlands" And Proiezione = "RDNAPTRANS2008") Then Call Geodesia.SceltaProiezione(RefSysParams.gps_predef)


            ' These values are read after SceltaProiezione has run and stay fixed for all points.
            Dim AsseMaggiore As Double = Geodesia.AsseMaggiore
            Dim AsseMinore As Double = Geodesia.AsseMinore
            Dim ecc As Double = Geodesia.eNinCorso

            Dim exDatum, ExGeoide As Boolean
            exDatum = True
            Dim Ellissoide As String
            Ellissoide = .Ellissoide
            ' Source coordinates are WGS84, so a WGS84 target needs no seven-parameter shift.
            If Ellissoide = "WGS 84" Then exDatum = False


            Dim NomeGeoide As String = .NomeGeoide
            ExGeoide = False
            ' The text "Null" means no geoid is configured.
            If NomeGeoide <> "Null" Then
                GeoidesOffice.SetGeoide(NomeGeoide)
                ExGeoide = True
            End If


            ' Cleared so the first transformed point seeds the extent, instead of bounds left over
            ' from an earlier run.
            FattoMinMax = False

            Dim Latit As Double

            Dim longi, quota As Double

            Try


                With LibrettiMisure(TotLib)
                    For I As Integer = 1 To .PuntiGPS.GetUpperBound(0)

                        ' For each station, gpsNomiP decides how many points are read; gpsCoordg
                        ' and gpsCoord are indexed from 1 in step with it.
                        For J As Integer = 1 To .PuntiGPS(I).gpsNomiP.GetUpperBound(0)
                            Latit = .PuntiGPS(I).gpsCoordg(J).Lat
                            longi = .PuntiGPS(I).gpsCoordg(J).Lon
                            quota = .PuntiGPS(I).gpsCoordg(J).Alt
                            CalcolaCoordinateTrasformate(NomePaese, Datum, Proiezione, NomeGrigliato, NomeCatasto, Latit, longi, quota, Tx, Ty, Tz, Rx, Ry, Rz, FacSt, AsseMinore, ecc, AsseMaggiore, exDatum, a_ED50, ExGeoide, Gridind, IndCatasto, x, y, z)
                            .PuntiGPS(I).gpsCoord(J).x = x
                            .PuntiGPS(I).gpsCoord(J).y = y
                            .PuntiGPS(I).gpsCoord(J).z = z

                            ' All statements after Then belong to the If, so the first point sets
                            ' all four bounds at once and the comparisons that follow leave them
                            ' unchanged.
                            If Not FattoMinMax Then MinX = x : MaxX = x : MinY = y : MaxY = y : FattoMinMax = True
                            If x < MinX Then MinX = x
                            If y < MinY Then MinY = y
                            If x > MaxX Then MaxX = x
                            If y > MaxY Then MaxY = y

                        Next
                    Next
                    ' verifico se ci sono punti di riseva
                    Dim np, nc, maxRig, maxRise As Integer

                    np = EntDisPianta.GetCount
                    nc = Contorni.GetCount
                    Try
                        ' If the array is Nothing, GetUpperBound throws and the reserve is treated
                        ' as empty.
                        maxRise = RiseravaGeografiche.GetUpperBound(0)

                    Catch ex As Exception
                        maxRise = 0
                    End Try
                    If maxRise > 0 Then
                        For j = 1 To np
                            For i = 1 To maxRise
                                ' Type 1 entries with Valido 0 belong to drawing entity number
                                ' NumeroStruttura, and their CoordG vertices overwrite that
                                ' entity's vertices at the same index.
                                If RiseravaGeografiche(i).Tipo = 1 And RiseravaGeografiche(i).Valido = 0 Then

                                    If RiseravaGeografiche(i).NumeroStruttura = j Then
                                        Dim tmp_pt As CubeDoc.Types.Disegno = EntDisPianta.EntDisPiantaByIndex(j)
                                        maxRig = tmp_pt.Vertex.GetUpperBound(0)
                                        ' Entities of type 3 or 4 have only their first vertex
                                        ' transformed.
                                        If tmp_pt.Tipo = 4 Or tmp_pt.Tipo = 3 Then maxRig = 1

                                        ' Vertex 0 is not transformed. CoordG must have as many
                                        ' entries as the entity has vertices; otherwise the index
                                        ' error is caught and the function returns False.
                                        For J1 As Integer = 1 To maxRig 'le polilinee iniziano con 0 le altre con 1
                                            'j  = struttura
                                            'j1 = vettore
                                            Latit = RiseravaGeografiche(i).CoordG(J1).Lat
                                            longi = RiseravaGeografiche(i).CoordG(J1).Lon
                                            quota = RiseravaGeografiche(i).CoordG(J1).Alt
                                            CalcolaCoordinateTrasformate(NomePaese, Datum, Proiezione, NomeGrigliato, NomeCatasto, Latit, longi, quota, Tx, Ty, Tz, Rx, Ry, Rz, FacSt, AsseMinore, ecc, AsseMaggiore, exDatum, a_ED50, ExGeoide, Gridind, IndCatasto, x, y, z)

                                            tmp_pt.Vertex(J1).x = x
                                            tmp_pt.Vertex(J1).y = y
                                            tmp_pt.Vertex(J1).z = z

                                            If Not FattoMinMax Then MinX = x : MaxX = x : MinY = y : MaxY = y : FattoMinMax = True
                                            If x < MinX Then MinX = x
                                            If y < MinY Then MinY = y
                                            If x > MaxX Then MaxX = x
                                            If y > MaxY Then MaxY = y
                                        Next
                                    End If
                                End If
                            Next


                        Next j

                        For j = 1 To nc
                            Dim tmp_co As CubeDoc.Contorno = Contorni.ContornoByIndex(j)
                            For i = 1 To maxRise
                                ' Type 0 entries with Valido 0 feed contour number NumeroStruttura
                                ' in the same way, always over all of its vertices from index 1.
                                If RiseravaGeografiche(i).Tipo = 0 And RiseravaGeografiche(i).Valido = 0 Then
                                    If RiseravaGeografiche(i).NumeroStruttura = j Then
                                        maxRig = tmp_co.vertex.GetUpperBound(0)

                                        For J1 As Integer = 1 To maxRig 'le polilinee iniziano con 0 le altre con 1
                                            'j  = struttura
                                            'j1 = vettore
                                            Latit = RiseravaGeografiche(i).CoordG(J1).Lat
                                            longi = RiseravaGeografiche(i).CoordG(J1).Lon
                                            quota = RiseravaGeografiche(i).CoordG(J1).Alt
                                            CalcolaCoordinateTrasformate(NomePaese, Datum, Proiezione, NomeGrigliato, NomeCatasto, Latit, longi, quota, Tx, Ty, Tz, Rx, Ry, Rz, FacSt, AsseMinore, ecc, AsseMaggiore, exDatum, a_ED50, ExGeoide, Gridind, IndCatasto, x, y, z)

                                            tmp_co.vertex(J1).x = x
                                            tmp_co.vertex(J1).y = y
                                            tmp_co.vertex(J1).z = z

                                            If Not FattoMinMax Then MinX = x : MaxX = x : MinY = y : MaxY = y : FattoMinMax = True
                                            If x < MinX Then MinX = x
                                            If y < MinY Then MinY = y
                                            If x > MaxX Then MaxX = x
                                            If y > MaxY Then MaxY = y
                                        Next
                                    End If
                                End If
                            Next


                        Next j
                    End If


                    ' Runs after both point sets, so the scale covers GPS points and reserve
                    ' vertices alike.
                    FattoreScalaPixel()
                End With

            Catch ex As Exception
                ' A failure part way leaves the coordinates half transformed: it is not a success.
                Return False
            End Try
        End With
        Return True
    End Function
    ''' <summary>
    ''' Builds the common application data path plus a fixed subfolder, creating it when missing.
    ''' The trailing backslash lets callers append names directly.
    ''' </summary>
    Private Function GetBaseDataFolder() As String
        Dim fullDataDir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        fullDataDir &= "\Obsato\"
        If Not Directory.Exists(fullDataDir) Then
            Directory.CreateDirectory(fullDataDir)
        End If

        Return fullDataDir
    End Function

    ''' <summary>
    ''' Appends one of two subfolder names to the base folder, chosen by
    ''' CubeDoc.ModuleAppID.isCubeLink, and ends the path with a backslash. The folder is created on
    ''' first use so callers can write into it at once.
    ''' </summary>
    Public Function GetDataFolder() As String
        Dim fullDataDir As String = GetBaseDataFolder()
        If CubeDoc.ModuleAppID.isCubeLink Then
            fullDataDir &= "Cube-link"
        Else
            fullDataDir &= "Cube-manager"
        End If
        fullDataDir &= "\"
        If Not Directory.Exists(fullDataDir) Then
            Directory.CreateDirectory(fullDataDir)
        End If

        Return fullDataDir
    End Function

    Private Function GetPublicDataFolder() As String
        Return GetDataFolder()
    End Function

    ''' <summary>
    ''' Persists the seven display and print options of the field-book schema in My.Settings.
    ''' </summary>
    Public Class structVariabiliSchemaLibretto
        Inherits LibrettoMisure.VarGlobal.structVariabiliSchemaLibrettoAbstract

        ''' <summary>
        ''' Saves straight away, so the values persist without waiting for any later save.
        ''' </summary>
        Public Overrides Sub storeInSettings()
            My.Settings.coloreGPS = Me.ColoreGPS
            My.Settings.ColoreStazioneAvanti = Me.Colorestazioneavanti
            My.Settings.ColorePuntoorientamento = Me.Colorepuntoorientamento
            My.Settings.visualizzaCollegamentiGPS = Me.visualizzaCollegamentiGPS
            My.Settings.visualizzaCollegamentiPolare = Me.visualizzaCollegamentiPolare
            My.Settings.StampaGPS = Me.StampaGPS
            My.Settings.StampaPolare = Me.StampaPolare
            My.Settings.Save()
        End Sub

        ''' <summary>
        ''' Reads the same seven settings back without saving; each name pairs one to one with
        ''' storeInSettings.
        ''' </summary>
        Public Overrides Sub LoadFromSettings()
            Me.ColoreGPS = My.Settings.coloreGPS
            Me.Colorestazioneavanti = My.Settings.ColoreStazioneAvanti
            Me.Colorepuntoorientamento = My.Settings.ColorePuntoorientamento
            Me.visualizzaCollegamentiGPS = My.Settings.visualizzaCollegamentiGPS
            Me.visualizzaCollegamentiPolare = My.Settings.visualizzaCollegamentiPolare
            Me.StampaGPS = My.Settings.StampaGPS
            Me.StampaPolare = My.Settings.StampaPolare
        End Sub
    End Class
    ''' <summary>
    ''' Single shared instance used for both loading and storing.
    ''' </summary>
    Public variabiliSchemaLibretto As New structVariabiliSchemaLibretto

    ''' <summary>
    ''' Language code 0 gives "ita"; any other code falls back to "eng".
    ''' </summary>
    Public Function GetLangExtention() As String
        Select Case rito.checkLanguage()
            Case 0
                Return "ita"
            Case Else
                Return "eng"
        End Select
    End Function

    ''' <summary>
    ''' For example, "guida" becomes "guida.ita" when checkLanguage returns 0, and "guida.eng"
    ''' otherwise.
    ''' </summary>
    Public Function GetLocalizedFile(ByVal file As String) As String
        Return file & "." & GetLangExtention()
    End Function

    Public fileExtens As String
    Public templateExtens As String
    Public backupExtens As String
    ''' <summary>
    ''' Links NomeScheda, Titolo and Risposta to the position given by IndLibretto, IndBase and
    ''' IndPunto, with a Delete flag.
    ''' </summary>
    Public Structure DB
        Dim Tipo As Short
        Dim IndLibretto, IndBase, IndPunto As Integer
        Dim NomeScheda, Titolo, Risposta As String
        Dim Delete As Short
    End Structure
    ''' <summary>
    ''' Uses the same position fields as DB to hold one Photo string, with a Delete flag.
    ''' </summary>
    Public Structure PH
        Dim Tipo As Short
        Dim IndLibretto, IndBase, IndPunto As Integer
        Dim Photo As String
        Dim Delete As Short
    End Structure
    ''' <summary>
    ''' Named area with arrays of point names, plane (co3d) coordinates and geographic (co3g)
    ''' coordinates, plus a Valido flag.
    ''' </summary>
    Public Structure Area
        Dim Cnome As String
        Dim Pnome() As String
        Dim Ccoord() As CubeDoc.Types.co3d
        Dim Gcoord() As CubeDoc.Types.co3g
        Dim Valido As Short
    End Structure
    Public Structure CommonPoint
        Dim IdTopo, Attivo As Short
        Dim Nome, NuovoNome As String
        Dim coord, dC As CubeDoc.Types.co3d
    End Structure
    ''' <summary>
    ''' In TrasformaCoordinate, Tipo 1 entries target drawing entities and Tipo 0 entries target
    ''' contours; only entries with Valido 0 are used.
    ''' </summary>
    Public Structure RiservaGeographics
        Dim Tipo As Short
        ''' <summary>
        ''' Declared without a type, so it is an Object; TrasformaCoordinate compares it with the
        ''' entity or contour number.
        ''' </summary>
        Dim NumeroStruttura
        Dim CoordG() As CubeDoc.Types.co3g
        Dim Valido As Short
        Dim iFase() As Short
        Dim Week() As Integer
        Dim Seconds() As Integer
    End Structure
    ''' <summary>
    ''' One station of a field book: single station values first, then per-point arrays meant to be
    ''' indexed together by point.
    ''' </summary>
    Public Structure PuntoLib
        Dim NomeStazione As String
        Dim HsStazione As Double
        Dim InfoStazione As String
        Dim CodiceStazione As String
        Dim TipoStazione As Short
        Dim CoordinateStazione As CubeDoc.Types.co3d
        Dim GeograficheStazione As CubeDoc.Types.co3g
        Dim AttivoStazione As Short

        Dim LayerStazione As Short
        Dim ColoreSimbStazione As Short
        Dim ColoreTxtStazione As Short
        Dim DimSimbStazione As Single
        Dim RotSimbStazione As Single
        Dim HFontStazione As Single
        Dim NomeFontStazione As String
        Dim OffsetStazione As CubeDoc.Types.co2d
        Dim SimboloStazione As Short

        Dim NomePunto() As String
        Dim HpPunto() As Double
        Dim InfoPunto() As String
        Dim CodicePunto() As String
        Dim LOdiritta() As Double
        Dim LOrovescia() As Double
        Dim LOmedia() As Double
        Dim LOcorretta() As Double
        Dim LOcalcolo() As Double
        Dim LVdiritta() As Double
        Dim LVrovescia() As Double
        Dim LVmedia() As Double
        Dim LVcorretta() As Double
        Dim LVcalcolo() As Double
        Dim DTdiritta() As Double
        Dim DTrovescia() As Double
        Dim DTmedia() As Double
        Dim DTcorretta() As Double
        Dim DTcalcolo() As Double

        Dim DTorizzontale() As Double
        Dim Dislivello() As Double
        Dim Temperatura() As Single
        Dim Pressione() As Single
        Dim ECCtrasversale() As Single
        Dim ECCorizzontale() As Single
        Dim CostantePrisma() As Single

        Dim TipoPunto() As Short
        Dim CoordinatePunto() As CubeDoc.Types.co3d
        Dim GeografichePunto() As CubeDoc.Types.co3g
        Dim SchedaPunto() As Short
        Dim PhotoPunto() As Short
        Dim StratoPunto() As Short
        Dim AttivoPunto() As Short
        Dim LayerPunto() As Short
        Dim ColoreSimbPunto() As Short
        Dim ColoreTxtPunto() As Short
        Dim DimSimbPunto() As Single
        Dim RotSimbPunto() As Single
        Dim HFontPunto() As Single
        Dim NomeFontPunto() As String
        Dim OffsetPunto() As CubeDoc.Types.co2d
        Dim SimboloPunto() As Short
        Dim TempoMisura() As String
    End Structure


    ''' <summary>
    ''' One GPS base session with per-point arrays. TrasformaCoordinate reads gpsCoordg (Lat, Lon,
    ''' Alt) and writes the projected result into gpsCoord at the same index.
    ''' </summary>
    Public Structure PuntoGPS
        Dim gpsAntennaModel As String
        Dim gpsCenterPhaseZ As Double
        Dim gpsAntennaD As Double
        'Stazione
        Dim gpsBase As String
        Dim gpsBCoord As CubeDoc.Types.co3d
        Dim gpsBCoord_s As CubeDoc.Types.co3d
        Dim gpsCorrType As String
        Dim gpsStrumento, gpsSNStrumento, gpsModem, gpsRTCM, gpsMountPoint As String
        Dim gpsDataInizio, gpsOraInizio, gpsDataFine, gpsOraFine As String
        Dim gpsNomiP() As String
        Dim gpsPointType() As Short
        Dim gpsHantenna() As Double
        Dim gpsHantennaMode() As Double
        Dim gpsCoord() As CubeDoc.Types.co3d
        Dim gpsCoordg() As CubeDoc.Types.co3g
        Dim GpsErr() As CubeDoc.Types.co3d
        Dim gpsCodeP() As String

        Dim gpsStartWeek() As Short
        Dim gpsStartSeconds() As Double
        Dim gpsEndWeek() As Short
        Dim gpsEndSeconds() As Double
        Dim gpsCoord_s() As CubeDoc.Types.co3d

        Dim gpsLocalTime() As String
        Dim gpsPdop() As Double
        Dim gpsVdop() As Double
        Dim gpsHdop() As Double
        Dim gpsGdop() As Double
        Dim gpsTdop() As Double
        Dim gpsStatus() As String
        Dim gpsSat() As Short
        Dim gpsEpoche() As Short
        Dim gpsMat() As String
        Dim GpsValido() As Short
        Dim gpsColoreSimb() As Short
        Dim gpsColoreTxt() As Short
        Dim gpsDimSimb() As Single
        Dim gpsRotSimb() As Single
        Dim gpsHFont() As Single
        Dim gpsNomeFont() As String
        Dim gpsOffset() As CubeDoc.Types.co2d
        Dim gpsSimbolo() As Short
        Dim gpsLayer() As Short
        Dim gpsIdLib() As Short
        Dim gpsAttivo() As Short
        Dim gpsScheda() As Short
        Dim gpsPhoto() As Short
    End Structure

    ''' <summary>
    ''' Pixel margins set by FattoreScalaPixel that centre the extent in the picture box.
    ''' </summary>
    Public MgSx, MgSy As Integer

    Public NomeProdotto, ChiaveRegistro, ChiaveRegistroN As String
    ''' <summary>
    ''' True once MinX, MaxX, MinY and MaxY hold an extent. TrasformaCoordinate clears it, and the
    ''' first point or FattoreScalaPixel sets it again.
    ''' </summary>
    Public FattoMinMax As Boolean

    ''' <summary>
    ''' WGS84 semi-major axis, in metres.
    ''' </summary>
    Public AsseMaggioreWGS As Double = 6378137
    ''' <summary>
    ''' WGS84 semi-minor axis, in metres.
    ''' </summary>
    Public AsseMinoreWGS As Double = 6356752.31424518
    ''' <summary>
    ''' First eccentricity squared, (a squared minus b squared) divided by a squared, about
    ''' 0.00669438. CalcolaArcoSecondo and the geocentric step use it as e squared.
    ''' </summary>
    Public eWGS As Double = (AsseMaggioreWGS * AsseMaggioreWGS - AsseMinoreWGS * AsseMinoreWGS) / (AsseMaggioreWGS * AsseMaggioreWGS)

End Module
