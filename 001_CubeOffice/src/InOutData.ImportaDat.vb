' Reads a pipe-separated survey file line by line and builds measurement books in the shared
' LibrettiMisure array. Record type 1 opens a station, type 2 adds a measured point, types 4 and 5
' derive heights and new points from earlier points, and type 6 stamps a date and time on the
' station. A station whose field 2 holds three or more comma-separated values is a GPS base given
' in geocentric coordinates; otherwise it is a total-station setup. On the first GPS station the
' user confirms a reference system in a dialog, and the datum, projection, grid and geoid set up
' there are reused to convert every later GPS point to map coordinates, which also widen the
' global MinX/MinY/MaxX/MaxY extent. Every Estrai call overwrites the shared StrEstr array, so any
' field still needed is copied out before the next split.
Imports System.IO
Imports CubeDoc
Imports CubeDoc.Types
Imports RefSystemDatum

Partial Public Class InOutData

    ''' <summary>
    ''' The result is False when the file is missing, the datum dialog is cancelled, the grid
    ''' analysis fails or the common-points table is cancelled, and True otherwise. pTopo and pGPS
    ''' come back True once at least one total-station or GPS station record has been read.
    ''' </summary>
    Public Function ImportaFileDat(ByVal Filedat As String, ByRef pTopo As Boolean, ByRef pGPS As Boolean) As String

        ' cb serves the layer lookups. cpTopo is used only at the end, to count the document's
        ' topographic points and, on cancel, to delete the ones this import added.
        Dim doc As CubeDocument = getActiveDocument()
        Dim cb As CubeLayers = doc.GetLayers
        Dim cpTopo As CubePuntiTopo = doc.GetPuntiTopo
        Dim cr As CubeRefSys = doc.GetRefSys()
        ' RefParams is a working set of the document's reference-system parameters. It is written
        ' back through SetRefSysParams only after the user confirms a system for the first GPS
        ' station.
        Dim RefParams As CubeRefSys.RefSysParams = cr.GetRefSysParams(True)

        ' A local system type is replaced by the predefined type with freshly initialised
        ' parameters, so gps_predef holds predefined values for the check and dialog below. The
        ' change reaches the document only through the later SetRefSysParams call.
        If RefParams.refSysType = CubeDoc.CubeRefSys.RefSysTypeEnum.rstLocal Then
            RefParams.refSysType = CubeDoc.CubeRefSys.RefSysTypeEnum.rstPredefined
            RefParams.InitPredefinedParams()
        End If
        Dim Nomelib As String = ""
        ' When the file is missing, nothing is read and no book, layer or output flag is touched;
        ' the call ends with False.
        If File.Exists(Filedat) Then
            ' The title is the text after the last "\", "/" or ":", so "C:\rilievi\a.dat" gives
            ' "a.dat". With no separator, Nomelib stays empty.
            For i = Len(Filedat) To 1 Step -1
                ' The scan runs from the last character backwards, so the first separator met is
                ' the rightmost one, and Mid with no length takes the rest of the path after it.
                If Mid(Filedat, i, 1) = "\" Or Mid(Filedat, i, 1) = "/" Or
                    Mid(Filedat, i, 1) = ":" Then
                    Nomelib = Mid(Filedat, i + 1)
                    Exit For
                End If
            Next
            Dim NuovoLib As Integer
            Dim IdLibPrec As Integer
            Try
                ' GetUpperBound throws while LibrettiMisure is still Nothing. The catch then
                ' starts the count at 0, so the first book created by this import gets index 1.
                NuovoLib = LibrettiMisure.GetUpperBound(0)
            Catch ex As Exception
                NuovoLib = 0
            End Try
            ' IdLibPrec keeps the top index that existed before this import. A value above 0 makes
            ' every imported point name go through CambiaNomePuntoEsistente before it is stored.
            IdLibPrec = NuovoLib
            Dim AttualePunto As Integer = 0
            Dim Provv1 As String = ""
            Dim Provv2 As String = ""
            Dim FileGrigliato As String = ""
            Dim NameFuseau As String = ""
            Dim NameFuseau2 As String = ""
            Dim NomePaese As String = ""
            Dim Proiezione As String = ""
            Dim Ondulxgeoid As Boolean = False
            Dim DatumGeo As String = ""
            Dim UsaOndulGeoid As Boolean = True
            Dim NomeGeoide As String
            ' FattoAsta and StazioneOk gate records 4 and 5. Type 2, type 6 and unknown records
            ' clear both, so after each measured point the first type-4 record stores reference
            ' names, any further type-4 record adjusts a height, and at most one type-5 record
            ' produces a point.
            Dim FattoAsta As Boolean = False
            Dim StazioneOk As Boolean = False
            ' Only the first station of each kind creates a book, so all GPS stations of the file
            ' share one book and all total-station stations share another.
            Dim ContLibGPS As Integer = 0
            Dim ContLibTopo As Integer = 0
            ' Point counter within the current station. Both station kinds reset it to 0, and both
            ' point kinds use it as their array index.
            Dim ContaPuntiGps As Integer = 0

            Dim Bc_X As Double
            Dim Bc_Y As Double
            Dim Bc_Z As Double
            Dim theLat As Double
            Dim theLon As Double
            Dim theAlt As Double
            Dim ValoreValidita As Integer
            Dim DHStazione As Double
            Dim Realealtazimuth As Double
            Dim Ltopo As Double
            Dim agdhstaz As Double
            Dim Irx As Double
            Dim Iry As Double
            Dim Irz As Double
            Dim Irx_rad As Double
            Dim Iry_rad As Double
            Dim Irz_rad As Double
            Dim Isf As Double
            Dim IXD As Double
            Dim Ites_x As Double
            Dim Ites_y As Double
            Dim Ites_z As Double
            Dim Itras_x As Double
            Dim Itras_y As Double
            Dim Itras_z As Double
            Dim IndexGrigliato As Integer
            Dim IndexNameOrigine As Integer
            Dim asmaggiore As Double
            Dim asminore As Double
            Dim einorso As Double
            Dim OndulCaricato As Boolean
            Dim newX As Double
            Dim newY As Double
            Dim newZ As Double
            Dim ComoldCoorgps_X As Double
            Dim ComoldCoorgps_y As Double
            Dim Estaltizstazione As Double
            Dim ComXg2 As Double
            Dim ComYg2 As Double
            Dim Altg2 As Double
            Dim MiaDeltaX As Double
            Dim MiaDeltaY As Double
            Dim theAz As Double
            Dim LatPunto As Double
            Dim LonPunto As Double
            Dim GeoC2_X As Double
            Dim GeoC2_y As Double
            Dim GeoC2_Z As Double
            Dim GeoRot_X As Double
            Dim GeoRot_Y As Double
            Dim GeoRot_Z As Double
            Dim idLibGPS As Boolean
            Dim idLibTopo As Boolean
            ' False from each station record until its first type-2 record, so type-4 and type-5
            ' records placed directly after a station are ignored.
            Dim puntovalido As Boolean
            Dim IdLayerTopo As Short
            Dim NumCampi As Short

            ' =====================Layer PuntoLibretto 
            Dim idLayPuntoLibrettoPregeo As Short = LayerByName("PuntoLibrettoPregeo", True)
            ' Index of the layer that receives every imported point, GPS or total-station. Its
            ' colour is set to 5 on every call, whether or not the layer already existed.
            cb.LayerByIndex(idLayPuntoLibrettoPregeo).colore = 5 '/ GIALLO
            ' =========================================================
            pTopo = False
            ' The output flags are cleared only once the file is known to exist; with a missing
            ' file the caller's values stay as they were.
            pGPS = False

            ' ============================================================
            ' APRE IL FILE DAT ' 
            ' ============================================================
            Dim FileLetto As String
            ' Lines are read one at a time until the end of the stream. State between lines lives
            ' only in the local counters, flags and stored names, and the reader is closed on each
            ' early return as well as after the loop.
            Dim sr As New StreamReader(Filedat, System.Text.Encoding.Default)
            Do While Not sr.EndOfStream
                FileLetto = sr.ReadLine()
                ' Estrai fills the shared StrEstr array with the pipe-separated fields of the line
                ' and returns their count. A count of 0 skips the line.
                NumCampi = Estrai("|", FileLetto)
                If NumCampi > 0 Then
                    ' Field 0 gives the record type. Val turns a non-numeric type into 0, which
                    ' lands in the empty Case 0, and numbers with no case of their own, such as 3,
                    ' fall to Case Else.
                    Select Case Val(StrEstr(0))
                        Case 0
                        Case 1 ' Dati stazione
                            puntovalido = False
                            ' Field 2 of a station record is split on commas to tell the two kinds
                            ' apart. Three or more values, such as X,Y,Z of a base, mean GPS. An
                            ' instrument height such as "1,55" splits into at most two parts and
                            ' marks a total-station station.
                            NumCampi = Estrai(",", StrEstr(2))
                            If NumCampi > 2 Then
                                idLibGPS = True
                                idLibTopo = False
                            Else
                                idLibTopo = True
                                idLibGPS = False
                            End If
                            ' The comma split has replaced the contents of StrEstr, so the line is
                            ' split on "|" again before the station fields are read, and NumCampi
                            ' is the pipe-field count once more.
                            NumCampi = Estrai("|", FileLetto)

                            If idLibGPS Then '==============================================
                                ' NuovoLib and AttualePunto are the same variables the
                                ' total-station branch uses, so each new station and point goes to
                                ' the book opened most recently.
                                ContLibGPS = ContLibGPS + 1
                                pGPS = True
                                If ContLibGPS = 1 Then
                                    NuovoLib = NuovoLib + 1
                                    ' ReDim Preserve enlarges the array by one slot and keeps the
                                    ' books already held. AttualeTotLib and ContaPuntiComuni are
                                    ' shared values set for the new book.
                                    ReDim Preserve LibrettiMisure(NuovoLib)
                                    AttualeTotLib = NuovoLib
                                    ContaPuntiComuni = 0
                                    ' le stazioni di ogni libretto si contano da 1
                                    AttualePunto = 0

                                    LibrettiMisure(NuovoLib).Titolo = Nomelib
                                    LibrettiMisure(NuovoLib).idLibretto = NuovoLib 'Indice numerico monotono
                                    LibrettiMisure(NuovoLib).Elaborato = False ' di norma tutti i nuovi libretti acquisici percio non elaborati
                                    ' TipoTrasfGPS is 2 for the book built from GPS stations and 1
                                    ' for the total-station book below. Parameters marked unused
                                    ' get neutral values: scale 1 and zero shifts and rotations.
                                    LibrettiMisure(NuovoLib).TipoTrasfGPS = 2
                                    LibrettiMisure(NuovoLib).FusoUTM = 0 ' non serve se per la trasformazione viene scelta la proiezione; ad ogni modo valore 0 non usata
                                    LibrettiMisure(NuovoLib).Param1 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Param2 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Param3 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Param4 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Param5 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Param6 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Param7 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).TipoAltiGPS = 0 ' non usata
                                    LibrettiMisure(NuovoLib).OndulMedia = 0.0 ' non usata
                                    LibrettiMisure(NuovoLib).FattScala = 1 ' non usata
                                    LibrettiMisure(NuovoLib).Rotazione = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Traslazione.x = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Traslazione.y = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Traslazione.z = 0 ' non usata
                                    LibrettiMisure(NuovoLib).FileGrid = ""
                                    LibrettiMisure(NuovoLib).idLibPregeo = 0
                                    LibrettiMisure(NuovoLib).DirImmagini = ""
                                    LibrettiMisure(NuovoLib).Annotazioni = ""

                                End If ' Su Nuovo libretto

                                ' Stations in a book are numbered from 1. PuntiGPS is resized to
                                ' that number, so this code never fills slot 0.
                                AttualePunto = AttualePunto + 1

                                ReDim Preserve LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto)
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsAntennaModel = "" 'non usata
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCenterPhaseZ = 0 'non usata
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsAntennaD = 0 'non usata
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsBase = StrEstr(1)

                                ' The returned count is ignored. StrEstr now holds the comma parts
                                ' of field 2, and each part goes through Replace and Val because
                                ' Val reads only a period as decimal separator, whatever the
                                ' system culture.
                                Estrai(",", StrEstr(2))
                                Bc_X = Val(StrEstr(0).Replace(",", "."))
                                Bc_Y = Val(StrEstr(1).Replace(",", "."))
                                Bc_Z = Val(StrEstr(2).Replace(",", "."))

                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsBCoord.x = Bc_X
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsBCoord.y = Bc_Y
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsBCoord.z = Bc_Z
                                ' This format carries no precision or session data for the base,
                                ' so those fields are zeroed or blanked, and "Pregeo" is stored as
                                ' the instrument.
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsBCoord_s.x = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsBCoord_s.y = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsBCoord_s.z = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCorrType = ""
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsStrumento = "Pregeo"
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsSNStrumento = ""
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsModem = ""
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsRTCM = ""
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsMountPoint = ""
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsDataInizio = ""
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsOraInizio = ""

                                ' The reference system is set up only on the first GPS station.
                                ' Every later GPS station and point reuses the parameters computed
                                ' here, so a second base in the same file is converted with the
                                ' system chosen for the first.
                                If ContLibGPS = 1 Then
                                    'LIBRETTO GPS primo
                                    ' il sistema di riferimento con cui è stato acquisito
                                    Geodesia.Da_Geocentriche_a_Geografiche(Bc_X, Bc_Y, Bc_Z, theLat, theLon, theAlt,
                                                                                    eWGS, AsseMinoreWGS, AsseMaggioreWGS)

                                    ' The base is converted on the WGS ellipsoid. Its latitude and
                                    ' longitude come out in radians and are scaled by 180/π before
                                    ' VerificaSistemaRiferimento receives them together with
                                    ' gps_predef; for example, 0.7854 becomes about 45.
                                    Geodesia.VerificaSistemaRiferimento(RefParams.gps_predef, theLat * 180 / Math.PI, theLon * 180 / Math.PI)

                                    ' The dialog receives the current system through DatiDefGps,
                                    ' and the confirmed system is read back from that same object
                                    ' after the dialog closes.
                                    Dim DatiDefGps As New Frm_refDatum.RefDatumDlgParams
                                    DatiDefGps.SistemaRiferimento = RefParams.gps_predef
                                    Dim theBussolaFRM As New Frm_refDatum(DatiDefGps)

                                    theBussolaFRM.DaDoveViene = "Pregeo"
                                    theBussolaFRM.ShowDialog()
                                    ' Cancelling removes the book added for this station by
                                    ' shrinking the array by one, closes the reader and ends the
                                    ' import with False. The document's reference system is not
                                    ' yet changed at this point.
                                    If theBussolaFRM.Annulla Then
                                        NuovoLib = NuovoLib - 1
                                        ReDim Preserve LibrettiMisure(NuovoLib)
                                        theBussolaFRM.Close()
                                        theBussolaFRM.Dispose()
                                        sr.Close()

                                        Return False
                                    End If

                                    theBussolaFRM.Close()
                                    theBussolaFRM.Dispose()
                                    RefParams.gps_predef = DatiDefGps.SistemaRiferimento
                                    ' The confirmed system is saved to the document here, before
                                    ' the grid analysis below, which can still abort the import.
                                    cr.SetRefSysParams(RefParams)
                                    Irx = Geodesia.DatumR.Tx
                                    Iry = Geodesia.DatumR.Ty
                                    Irz = Geodesia.DatumR.Tz
                                    ' Rotations come in arc-seconds and are turned into radians.
                                    ' For example, Rx = 1 gives 1/3600 × π/180 ≈ 4.848e-6.
                                    Irx_rad = Geodesia.DatumR.Rx / 3600 * Math.PI / 180
                                    Iry_rad = Geodesia.DatumR.Ry / 3600 * Math.PI / 180
                                    Irz_rad = Geodesia.DatumR.Rz / 3600 * Math.PI / 180
                                    ' Fs is a scale difference in parts per million, so Fs = 2
                                    ' gives Isf = 1.000002.
                                    Isf = 1 + Geodesia.DatumR.Fs / 1000000
                                    IXD = (1 / Isf)
                                    ' The inverse set uses the negated shifts and rotations and
                                    ' the reciprocal scale IXD. It serves
                                    ' Calcola_con_7Parametri_Inverso for type-5 points, while
                                    ' CalcolaCoordinateTrasformate receives the direct values.
                                    Ites_x = -Irx_rad
                                    Ites_y = -Iry_rad
                                    Ites_z = -Irz_rad
                                    Itras_x = -Irx
                                    Itras_y = -Iry
                                    Itras_z = -Irz

                                    ' The projection parameters are converted from degrees in
                                    ' ProiezioneR to radians in ProiezioneRL. For example, a Long0
                                    ' of 9 becomes about 0.15708.
                                    Geodesia.ProiezioneRL.Lat0 = Geodesia.ProiezioneR.Lat0 * Math.PI / 180
                                    Geodesia.ProiezioneRL.Long0 = Geodesia.ProiezioneR.Long0 * Math.PI / 180
                                    Geodesia.ProiezioneRL.Psud = Geodesia.ProiezioneR.Psud * Math.PI / 180
                                    Geodesia.ProiezioneRL.Pnord = Geodesia.ProiezioneR.Pnord * Math.PI / 180
                                    Geodesia.ProiezioneRL.Az = Geodesia.ProiezioneR.Az * Math.PI / 180
                                    Geodesia.ProiezioneRL.RectG = Geodesia.ProiezioneR.RectG * Math.PI / 180

                                    ' ... il datum e la trasformazione delle coordinate 
                                    NameFuseau = RefParams.gps_predef.GrigliatoPaese
                                    ' These five names from the chosen system are passed to
                                    ' CalcolaCoordinateTrasformate for every GPS point: grid,
                                    ' cadastral origin, country, projection and datum.
                                    NameFuseau2 = RefParams.gps_predef.ProiezioneCatastoItaliano
                                    NomePaese = RefParams.gps_predef.NomePaese
                                    Proiezione = RefParams.gps_predef.Proiezione
                                    DatumGeo = RefParams.gps_predef.Datum

                                    ' An empty grid name skips grid loading. Otherwise the grid is
                                    ' loaded, its index is returned in IndexGrigliato, and
                                    ' AnalisiPreventivaGrigliato must accept it for the new book
                                    ' before any point is converted.
                                    If NameFuseau <> "" Then
                                        CubeRefSysItaly.CaricaGrigliatoItaliano(NameFuseau, IndexGrigliato)

                                        If Not var_globalGPS.AnalisiPreventivaGrigliato(NuovoLib, IndexGrigliato) Then
                                            'L'analisi non è andata a buon fine e quindi la trasformazione non può essere fatta
                                            NuovoLib = NuovoLib - 1
                                            ' A failed analysis withdraws the book as a cancelled
                                            ' dialog does and ends with False. The document's
                                            ' reference system, however, has already been saved.
                                            ReDim Preserve LibrettiMisure(NuovoLib)
                                            theBussolaFRM.Close()
                                            theBussolaFRM.Dispose()
                                            sr.Close()
                                            Return False
                                        End If

                                    End If

                                    ' The cadastral origin is searched in Geodesia.CatastoItaliano
                                    ' from index 1. If the table is unallocated, GetUpperBound
                                    ' throws and the name is cleared. With no match,
                                    ' IndexNameOrigine keeps its initial 0.
                                    If NameFuseau2 <> "" Then

                                        Dim NumNameOrigine As Integer
                                        Try
                                            NumNameOrigine = Geodesia.CatastoItaliano.GetUpperBound(0)
                                        Catch ex As Exception
                                            NumNameOrigine = 0
                                            NameFuseau2 = ""
                                        End Try
                                        For i = 1 To NumNameOrigine
                                            If Geodesia.CatastoItaliano(i).Nomeorigine = NameFuseau2 Then
                                                IndexNameOrigine = i
                                                Exit For
                                            End If
                                        Next i
                                    End If

                                    ' The condition is False only when the country is Netherlands
                                    ' and the projection is RDNAPTRANS2008 together. Every other
                                    ' system goes through SceltaProiezione.
                                    If NomePaese <> "Netherlands" Or Proiezione <> "RDNAPTRANS2008" Then
                                        Geodesia.SceltaProiezione(RefParams.gps_predef)
                                    End If
                                    ' The semi-axes and eccentricity are read from Geodesia in
                                    ' either case. They feed both the forward conversion of type-2
                                    ' points and the geocentric step for type-5 points.
                                    asmaggiore = Geodesia.AsseMaggiore
                                    asminore = Geodesia.AsseMinore
                                    einorso = Geodesia.eNinCorso

                                    UsaOndulGeoid = True
                                    ' Geoid undulation is used unless the ellipsoid is named "WGS
                                    ' 84". The same flag decides whether type-5 points pass
                                    ' through the inverse seven-parameter step.
                                    If RefParams.gps_predef.Ellissoide = "WGS 84" Then UsaOndulGeoid = False
                                    NomeGeoide = RefParams.gps_predef.NomeGeoide

                                    OndulCaricato = False
                                    ' The geoid name "Null" means no geoid. Any other name is
                                    ' loaded, and OndulCaricato tells the conversion that a geoid
                                    ' is set.
                                    If NomeGeoide <> "Null" Then
                                        GeoidesOffice.SetGeoide(NomeGeoide)
                                        OndulCaricato = True
                                    End If
                                End If 'primo libretto GPS
                                ' Point numbering restarts at every GPS station, including later
                                ' ones that add to an existing book.
                                ContaPuntiGps = 0
                            End If ' IdLibGPS

                            If idLibTopo Then '
                                ContLibTopo = ContLibTopo + 1
                                pTopo = True
                                ' The first total-station station opens its own book, with
                                ' TipoTrasfGPS 1, and fetches the station layer; later stations of
                                ' this kind are added to that book.
                                If ContLibTopo = 1 Then
                                    NuovoLib = NuovoLib + 1
                                    ReDim Preserve LibrettiMisure(NuovoLib)
                                    AttualeTotLib = NuovoLib
                                    ContaPuntiComuni = 0
                                    ' le stazioni di ogni libretto si contano da 1
                                    AttualePunto = 0

                                    LibrettiMisure(NuovoLib).Titolo = Nomelib
                                    LibrettiMisure(NuovoLib).idLibretto = NuovoLib 'Indice numerico monotono
                                    LibrettiMisure(NuovoLib).Elaborato = False ' di norma tutti i nuovi libretti acquisici percio non elaborati
                                    LibrettiMisure(NuovoLib).TipoTrasfGPS = 1
                                    LibrettiMisure(NuovoLib).FusoUTM = 0 ' non serve se per la trasformazione viene scelta la proiezione; ad ogni modo valore 0 non usata
                                    LibrettiMisure(NuovoLib).Param1 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Param2 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Param3 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Param4 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Param5 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Param6 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Param7 = 0 ' non usata
                                    LibrettiMisure(NuovoLib).TipoAltiGPS = 0 ' non usata
                                    LibrettiMisure(NuovoLib).OndulMedia = 0.0 ' non usata
                                    LibrettiMisure(NuovoLib).FattScala = 1 ' non usata
                                    LibrettiMisure(NuovoLib).Rotazione = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Traslazione.x = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Traslazione.y = 0 ' non usata
                                    LibrettiMisure(NuovoLib).Traslazione.z = 0 ' non usata
                                    LibrettiMisure(NuovoLib).FileGrid = ""
                                    LibrettiMisure(NuovoLib).idLibPregeo = 0
                                    LibrettiMisure(NuovoLib).DirImmagini = ""
                                    LibrettiMisure(NuovoLib).Annotazioni = ""

                                    ' The station layer is fetched only when the book is opened,
                                    ' and every station of the book refers to it.
                                    IdLayerTopo = LayerByName("StazioneLibrettoPregeo", True)

                                End If ' Su Nuovo libretto

                                '*********************************************************
                                ' IMPORTAZIONE DAT DATI TOPO
                                '********************************************************
                                AttualePunto = AttualePunto + 1
                                ' FieldBook is enlarged by one station. Field 1 is the name, field
                                ' 2 the instrument height (so "1,55" becomes 1.55), and field 3
                                ' the code. Coordinates start at zero.
                                ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto)

                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).NomeStazione = StrEstr(1).Trim
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).HsStazione = Val(StrEstr(2).Trim.Replace(",", "."))
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).InfoStazione = ""
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).CodiceStazione = StrEstr(3).Trim
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).TipoStazione = 0
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).CoordinateStazione.x = 0 'Double
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).CoordinateStazione.y = 0 'Double
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).CoordinateStazione.z = 0 'Double
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).GeograficheStazione.Lat = 0 'doppio
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).GeograficheStazione.Lon = 0 'doppio
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).GeograficheStazione.Alt = 0 'doppio
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).AttivoStazione = 0
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LayerStazione = IdLayerTopo
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).ColoreSimbStazione = 1
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).ColoreTxtStazione = 7
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DimSimbStazione = 2
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).RotSimbStazione = 0
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).HFontStazione = 4
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).NomeFontStazione = "Arial"
                                ' These are the label defaults: offset 1.1 and 2/3 (about 0.667),
                                ' font Arial at height 4, symbol 2. Imported points use the same
                                ' offsets with symbol 1.
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).OffsetStazione.x = 1.1
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).OffsetStazione.y = 2 / 3
                                LibrettiMisure(NuovoLib).FieldBook(AttualePunto).SimboloStazione = 2
                                ContaPuntiGps = 0
                            End If ' IdLibTopo
                        Case 2 ' Punto misurato
                            ' A measured point clears the type-4 and type-5 gates, so those
                            ' records then refer to the point just read.
                            FattoAsta = False
                            StazioneOk = False

                            '====================== INSERIMENTO PUNTO GPS ==========================
                            If idLibGPS Then
                                ' The count grows first, and RedimPreservePunti is called with the
                                ' new count before any slot at that index is written.
                                ContaPuntiGps = ContaPuntiGps + 1
                                RedimPreservePunti(NuovoLib, AttualePunto, ContaPuntiGps)
                                ' Names are handed to CambiaNomePuntoEsistente only when books
                                ' existed before this import, and this happens before the name is
                                ' stored.
                                If IdLibPrec > 0 Then
                                    CambiaNomePuntoEsistente(StrEstr(1))
                                End If
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsNomiP(ContaPuntiGps) = StrEstr(1)
                                ' Field 2 holds the base-to-point vector and field 4 holds the
                                ' PDOP. Both are kept in locals because the two Estrai calls below
                                ' overwrite StrEstr; every other field is read before those calls.
                                Dim DeltaCoord As String = StrEstr(2)
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsPointType(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCodeP(ContaPuntiGps) = StrEstr(6)
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsHdop(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsVdop(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsTdop(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsGdop(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).GpsErr(ContaPuntiGps).x = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).GpsErr(ContaPuntiGps).y = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).GpsErr(ContaPuntiGps).z = 0
                                ' Status is set to "Fixed" and all DOPs except PDOP to 0. Field 5
                                ' is the antenna height, and field 3 is stored unparsed in gpsMat.
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsStatus(ContaPuntiGps) = "Fixed"
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsHantenna(ContaPuntiGps) = Val(StrEstr(5).Replace(",", "."))
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsMat(ContaPuntiGps) = StrEstr(3)
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsEpoche(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsLocalTime(ContaPuntiGps) = ""
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsSat(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsHantennaMode(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsStartWeek(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsStartSeconds(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsEndWeek(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsEndSeconds(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord_s(ContaPuntiGps).y = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord_s(ContaPuntiGps).x = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord_s(ContaPuntiGps).z = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsColoreSimb(ContaPuntiGps) = 1
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsColoreTxt(ContaPuntiGps) = 7
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsDimSimb(ContaPuntiGps) = 2
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsRotSimb(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsHFont(ContaPuntiGps) = 4
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsNomeFont(ContaPuntiGps) = "Arial"
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsOffset(ContaPuntiGps).x = 1.1
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsOffset(ContaPuntiGps).y = 2 / 3
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsSimbolo(ContaPuntiGps) = 1
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsLayer(ContaPuntiGps) = idLayPuntoLibrettoPregeo
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsIdLib(ContaPuntiGps) = NuovoLib
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsAttivo(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).GpsValido(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsScheda(ContaPuntiGps) = 0
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsPhoto(ContaPuntiGps) = 0
                                Dim PdopTxt As String = StrEstr(4)
                                ' Field 4 is split on "=" so that StrEstr(1) holds the number
                                ' after the sign. For example, "PDOP=1,8" gives 1.8.
                                Estrai("=", PdopTxt)
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsPdop(ContaPuntiGps) = Val(StrEstr(1).Replace(",", "."))
                                Estrai(",", DeltaCoord)
                                ' The point's geocentric position is the base plus the vector, for
                                ' example X 4400000.00 + 12.34 = 4400012.34. It is converted on
                                ' the WGS ellipsoid, and the result is turned from radians into
                                ' degrees.
                                Geodesia.Da_Geocentriche_a_Geografiche(Bc_X + Val(StrEstr(0).Replace(",", ".")), Bc_Y + Val(StrEstr(1).Replace(",", ".")), Bc_Z + Val(StrEstr(2).Replace(",", ".")), theLat, theLon, theAlt,
                                                                                eWGS, AsseMinoreWGS, AsseMaggioreWGS)
                                theLat *= 180 / Math.PI
                                theLon *= 180 / Math.PI
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoordg(ContaPuntiGps).Lat = theLat
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoordg(ContaPuntiGps).Lon = theLon
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoordg(ContaPuntiGps).Alt = theAlt
                                ' The geographic values go in as strings through CStr. Map
                                ' coordinates come back in newX, newY and newZ, using the datum,
                                ' projection, grid and geoid settings from the first GPS station.
                                var_globalGPS.CalcolaCoordinateTrasformate(NomePaese, DatumGeo, Proiezione, NameFuseau, NameFuseau2, CStr(theLat), CStr(theLon), CStr(theAlt),
                                                                            Irx, Iry, Irz, Irx_rad, Iry_rad, Irz_rad, Isf, asminore, einorso, asmaggiore,
                                                                            UsaOndulGeoid, Ondulxgeoid, OndulCaricato, IndexGrigliato, IndexNameOrigine, newX, newY, newZ)
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(ContaPuntiGps).x = newX
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(ContaPuntiGps).y = newY
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(ContaPuntiGps).z = newZ
                                ' FattoMinMax is a shared flag, so the extent spans every point
                                ' converted while it stays set. The first point after it is
                                ' cleared sets all four limits: points (10,5) then (8,7) give MinX
                                ' 8, MaxX 10, MinY 5, MaxY 7.
                                If Not var_globalGPS.FattoMinMax Then
                                    MinX = newX
                                    MinY = newY
                                    MaxX = newX
                                    MaxY = newY
                                    var_globalGPS.FattoMinMax = True
                                Else
                                    If newX < MinX Then
                                        MinX = newX
                                    End If
                                    If newY < MinY Then
                                        MinY = newY
                                    End If
                                    If newX > MaxX Then
                                        MaxX = newX
                                    End If
                                    If newY > MaxY Then
                                        MaxY = newY
                                    End If
                                End If
                            End If

                            If idLibTopo Then
                                'LIBRETTO TOPO
                                Try
                                    ' Each total-station point enlarges every parallel array of
                                    ' the current station to the new count. If any step throws,
                                    ' the catch takes the count back, so the next point reuses the
                                    ' slot.
                                    ContaPuntiGps = ContaPuntiGps + 1
                                    Dim LetturaOrizz As Double
                                    Dim LetturaVert As Double
                                    Dim Distanza As Double
                                    Dim AltezzaPrisma As Double
                                    Dim CodiceLetto As String
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).NomePunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).HpPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).InfoPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).CodicePunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LOdiritta(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LOrovescia(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LOmedia(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LOcorretta(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LOcalcolo(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LVdiritta(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LVrovescia(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LVmedia(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LVcorretta(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LVcalcolo(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DTdiritta(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DTrovescia(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DTmedia(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DTcorretta(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DTcalcolo(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DTorizzontale(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).Dislivello(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).Temperatura(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).Pressione(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).ECCtrasversale(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).ECCorizzontale(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).CostantePrisma(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).TipoPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).CoordinatePunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).GeografichePunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).SchedaPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).PhotoPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).StratoPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).AttivoPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LayerPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).ColoreSimbPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).ColoreTxtPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DimSimbPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).RotSimbPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).HFontPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).NomeFontPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).OffsetPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).SimboloPunto(ContaPuntiGps)
                                    ReDim Preserve LibrettiMisure(NuovoLib).FieldBook(AttualePunto).TempoMisura(ContaPuntiGps)
                                    CodiceLetto = ""
                                    ' With seven or more pipe fields, fields 2 to 6 are horizontal
                                    ' reading, vertical reading, distance, prism height and code.
                                    ' Shorter records hold horizontal reading, distance and code
                                    ' in fields 2 to 4. NumCampi is still the pipe count here,
                                    ' because the GPS branch that re-splits StrEstr does not run
                                    ' for a total-station station.
                                    If NumCampi >= 7 Then
                                        LetturaOrizz = Val(StrEstr(2).Replace(",", "."))
                                        LetturaVert = Val(StrEstr(3).Replace(",", "."))
                                        Distanza = Val(StrEstr(4).Replace(",", "."))
                                        AltezzaPrisma = Val(StrEstr(5).Replace(",", "."))
                                        CodiceLetto = StrEstr(6).Trim
                                    Else
                                        LetturaOrizz = Val(StrEstr(2).Replace(",", "."))
                                        ' A fixed 100 is used. The type-5 code converts angles
                                        ' from this file with π/200, that is as gon, and in that
                                        ' unit 100 is a level sight.
                                        LetturaVert = 100
                                        Distanza = Val(StrEstr(3).Replace(",", "."))
                                        AltezzaPrisma = 0
                                        CodiceLetto = StrEstr(4).Trim
                                    End If
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).NomePunto(ContaPuntiGps) = StrEstr(1)
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).HpPunto(ContaPuntiGps) = AltezzaPrisma
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).InfoPunto(ContaPuntiGps) = ""
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).CodicePunto(ContaPuntiGps) = CodiceLetto
                                    ' Each reading is copied into its direct, mean, corrected and
                                    ' calculation slots, and the horizontal distance equals the
                                    ' read distance. The reverse slots get -1 for angles and 0 for
                                    ' distance.
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LOdiritta(ContaPuntiGps) = LetturaOrizz
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LOrovescia(ContaPuntiGps) = -1
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LOmedia(ContaPuntiGps) = LetturaOrizz
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LOcorretta(ContaPuntiGps) = LetturaOrizz
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LOcalcolo(ContaPuntiGps) = LetturaOrizz
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LVdiritta(ContaPuntiGps) = LetturaVert
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LVrovescia(ContaPuntiGps) = -1
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LVmedia(ContaPuntiGps) = LetturaVert
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LVcorretta(ContaPuntiGps) = LetturaVert
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LVcalcolo(ContaPuntiGps) = LetturaVert
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DTdiritta(ContaPuntiGps) = Distanza
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DTrovescia(ContaPuntiGps) = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DTmedia(ContaPuntiGps) = Distanza
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DTcorretta(ContaPuntiGps) = Distanza
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DTcalcolo(ContaPuntiGps) = Distanza
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DTorizzontale(ContaPuntiGps) = Distanza
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).Dislivello(ContaPuntiGps) = 0
                                    ' Atmospheric values take the fixed defaults 20 and 760, and
                                    ' eccentricities and prism constant start at 0.
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).Temperatura(ContaPuntiGps) = 20
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).Pressione(ContaPuntiGps) = 760
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).ECCtrasversale(ContaPuntiGps) = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).ECCorizzontale(ContaPuntiGps) = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).CostantePrisma(ContaPuntiGps) = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).TipoPunto(ContaPuntiGps) = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).CoordinatePunto(ContaPuntiGps).x = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).CoordinatePunto(ContaPuntiGps).y = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).CoordinatePunto(ContaPuntiGps).z = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).GeografichePunto(ContaPuntiGps).Lat = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).GeografichePunto(ContaPuntiGps).Lon = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).GeografichePunto(ContaPuntiGps).Alt = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).SchedaPunto(ContaPuntiGps) = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).PhotoPunto(ContaPuntiGps) = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).StratoPunto(ContaPuntiGps) = 1
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).AttivoPunto(ContaPuntiGps) = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).LayerPunto(ContaPuntiGps) = idLayPuntoLibrettoPregeo
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).ColoreSimbPunto(ContaPuntiGps) = 1
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).ColoreTxtPunto(ContaPuntiGps) = 7
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).DimSimbPunto(ContaPuntiGps) = 2
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).RotSimbPunto(ContaPuntiGps) = 0
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).HFontPunto(ContaPuntiGps) = 4
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).NomeFontPunto(ContaPuntiGps) = "Arial"
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).OffsetPunto(ContaPuntiGps).x = 1.1
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).OffsetPunto(ContaPuntiGps).y = 2 / 3
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).SimboloPunto(ContaPuntiGps) = 1
                                    LibrettiMisure(NuovoLib).FieldBook(AttualePunto).TempoMisura(ContaPuntiGps) = ""
                                Catch ex As Exception
                                    ' Undoes the increment, so the partly filled slot is
                                    ' overwritten by the next point of the station.
                                    ContaPuntiGps = ContaPuntiGps - 1
                                End Try
                            End If ' IdLibTopo
                            ' Set after every type-2 record, even one whose total-station entry
                            ' failed. From here until the next station, type-4 and type-5 records
                            ' are processed.
                            puntovalido = True

                        Case 4 ' Asta: stazione e punto di orientamento
                            ' The first type-4 record after a point stores the two names in fields
                            ' 1 and 2 for type 5, and field 3 as an angle that type 5 converts
                            ' with π/200. Each later type-4 record sets the height of the last
                            ' point from an earlier point's height plus field 2.
                            If puntovalido Then
                                If Not FattoAsta Then
                                    Provv1 = StrEstr(1)
                                    Provv2 = StrEstr(2)
                                    DHStazione = Val(StrEstr(3).Replace(",", "."))
                                    FattoAsta = True
                                Else
                                    ' The search runs backwards from the point before the last. If
                                    ' no name matches, Estaltizstazione keeps its earlier value.
                                    ' With a found height of 100.00 and field 2 = "1,25", the last
                                    ' point's z becomes 101.25.
                                    For i = ContaPuntiGps - 1 To 1 Step -1
                                        If LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsNomiP(i) = StrEstr(1) Then
                                            Estaltizstazione = LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(i).z
                                            Exit For
                                        End If
                                    Next i

                                    agdhstaz = Val(StrEstr(2).Replace(",", "."))
                                    LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(ContaPuntiGps).z = Estaltizstazione + agdhstaz
                                End If
                            End If
                        Case 5 ' Punto rilevato per allineamento e squadro
                            ' Only the first type-5 record after a point is used, and only once a
                            ' point exists. If the reference points are not found, StazioneOk goes
                            ' back to False, so the next type-5 record is tried.
                            If Not StazioneOk Then
                                If puntovalido Then
                                    StazioneOk = True
                                    ' Field 2 is the distance along the line from the first stored
                                    ' point towards the second, and field 3 is the offset at right
                                    ' angles to it. A negative value measures in the opposite
                                    ' direction.
                                    Realealtazimuth = Val(StrEstr(2).Replace(",", "."))
                                    Ltopo = Val(StrEstr(3).Replace(",", "."))
                                    Dim punto1 As Boolean = False
                                    Dim punto1_1 As Boolean = False

                                    ' Both stored names are searched backwards from the last
                                    ' point, and the loop stops once both have been seen. Point 1
                                    ' also gives the new point's height and the ellipsoidal
                                    ' altitude for the inverse conversion.
                                    For i = ContaPuntiGps To 1 Step -1
                                        If LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsNomiP(i) = Provv1 Then
                                            ComoldCoorgps_X = LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(i).x
                                            ComoldCoorgps_y = LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(i).y
                                            Estaltizstazione = LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(i).z
                                            theAlt = LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoordg(i).Alt
                                            punto1 = True
                                        End If
                                        If LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsNomiP(i) = Provv2 Then
                                            ComXg2 = LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(i).x
                                            ComYg2 = LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(i).y
                                            Altg2 = LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(i).z
                                            punto1_1 = True
                                        End If
                                        If punto1 = True And punto1_1 = True Then
                                            Exit For
                                        End If
                                    Next i
                                    If punto1 = True And punto1_1 = True Then
                                        ' Calcolo dell'azimut tra i due punti
                                        MiaDeltaX = ComXg2 - ComoldCoorgps_X
                                        MiaDeltaY = ComYg2 - ComoldCoorgps_y
                                        Geodesia.ThDir(theAz, MiaDeltaX, MiaDeltaY)
                                        theAz = theAz + DHStazione * Math.PI / 200
                                        If theAz > 2 * Math.PI Then theAz = theAz - 2 * Math.PI

                                        If Realealtazimuth < 0 Then
                                            theAz = theAz + Math.PI
                                            If theAz > 2 * Math.PI Then theAz = theAz - 2 * Math.PI
                                            Realealtazimuth = Math.Abs(Realealtazimuth)
                                        End If

                                        ' The direction acts as an azimuth from the Y axis, with
                                        ' sine driving X and cosine driving Y. With azimuth 0 and
                                        ' point 1 at (100, 200), a distance of 5 gives (100, 205).
                                        newX = ComoldCoorgps_X + Realealtazimuth * Math.Sin(theAz)
                                        newY = ComoldCoorgps_y + Realealtazimuth * Math.Cos(theAz)

                                        ' Adding π/2 turns to the right of the line direction. An
                                        ' offset of 2 then moves (100, 205) to (102, 205); a
                                        ' negative offset turns a further π and uses its absolute
                                        ' value.
                                        theAz = theAz + Math.PI / 2
                                        If theAz > 2 * Math.PI Then theAz = theAz - 2 * Math.PI

                                        If Ltopo < 0 Then
                                            theAz = theAz + Math.PI
                                            If theAz > 2 * Math.PI Then theAz = theAz - 2 * Math.PI
                                            Ltopo = Math.Abs(Ltopo)
                                        End If

                                        newX = newX + Ltopo * Math.Sin(theAz)
                                        newY = newY + Ltopo * Math.Cos(theAz)
                                        ' The map position is converted back to latitude and
                                        ' longitude in the chosen system, using point 1's
                                        ' ellipsoidal height.
                                        Geodesia.Da_Cartografiche_a_Geografiche(RefParams.gps_predef, newX, newY, theAlt, LatPunto, LonPunto, theAlt, True)

                                        ' When the ellipsoid is not WGS 84, the point is taken to
                                        ' geocentric on the local ellipsoid, shifted by the
                                        ' inverse seven parameters and read back on WGS, so
                                        ' gpsCoordg has the same WGS-based form as points from
                                        ' type-2 records.
                                        If UsaOndulGeoid Then
                                            Geodesia.Da_Geografiche_a_Geocentriche(LatPunto, LonPunto, theAlt, GeoC2_X, GeoC2_y, GeoC2_Z, asmaggiore, einorso)
                                            Geodesia.Calcola_con_7Parametri_Inverso(GeoC2_X, GeoC2_y, GeoC2_Z, GeoRot_X, GeoRot_Y, GeoRot_Z, IXD, Itras_x, Itras_y, Itras_z, Ites_x, Ites_y, Ites_z)
                                            Geodesia.Da_Geocentriche_a_Geografiche(GeoRot_X, GeoRot_Y, GeoRot_Z, LatPunto, LonPunto, theAlt,
                                                                                  eWGS, AsseMinoreWGS, AsseMaggioreWGS)
                                        End If
                                        ' The derived point is appended like a type-2 point, with
                                        ' the same name handling, and its z is point 1's height.
                                        ContaPuntiGps = ContaPuntiGps + 1
                                        RedimPreservePunti(NuovoLib, AttualePunto, ContaPuntiGps)
                                        If IdLibPrec > 0 Then
                                            CambiaNomePuntoEsistente(StrEstr(1))
                                        End If
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsNomiP(ContaPuntiGps) = StrEstr(1)
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(ContaPuntiGps).x = newX
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(ContaPuntiGps).y = newY
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord(ContaPuntiGps).z = Estaltizstazione
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsPointType(ContaPuntiGps) = 0
                                        ' Field 4 is optional: if reading it throws, the code is
                                        ' stored empty.
                                        Try
                                            LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCodeP(ContaPuntiGps) = StrEstr(4)
                                        Catch ex As Exception
                                            LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCodeP(ContaPuntiGps) = ""
                                        End Try
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsHdop(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsVdop(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsTdop(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsGdop(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).GpsErr(ContaPuntiGps).x = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).GpsErr(ContaPuntiGps).y = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).GpsErr(ContaPuntiGps).z = 0
                                        ' There is no receiver data for this point, so the status
                                        ' is blank, the antenna height and PDOP are 0, and the
                                        ' matrix is a string of six zeros.
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsStatus(ContaPuntiGps) = ""
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsHantenna(ContaPuntiGps) = 0
                                        agdhstaz = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsMat(ContaPuntiGps) = "0.0000,0.0000,0.0000,0.0000,0.0000,0.0000"
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsEpoche(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsLocalTime(ContaPuntiGps) = ""
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsSat(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsHantennaMode(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsStartWeek(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsStartSeconds(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsEndWeek(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsEndSeconds(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord_s(ContaPuntiGps).y = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord_s(ContaPuntiGps).x = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoord_s(ContaPuntiGps).z = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsColoreSimb(ContaPuntiGps) = 1
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsColoreTxt(ContaPuntiGps) = 7
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsDimSimb(ContaPuntiGps) = 2
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsRotSimb(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsHFont(ContaPuntiGps) = 4
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsNomeFont(ContaPuntiGps) = "Arial"
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsOffset(ContaPuntiGps).x = 1.1
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsOffset(ContaPuntiGps).y = 2 / 3
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsSimbolo(ContaPuntiGps) = 1
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsLayer(ContaPuntiGps) = idLayPuntoLibrettoPregeo
                                        ' The point layer is made visible each time a derived
                                        ' point is added.
                                        cb.LayerByIndex(idLayPuntoLibrettoPregeo).visibile = True
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsIdLib(ContaPuntiGps) = NuovoLib
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsAttivo(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).GpsValido(ContaPuntiGps) = ValoreValidita
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsScheda(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsPhoto(ContaPuntiGps) = 0
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsPdop(ContaPuntiGps) = 0
                                        ' Latitude and longitude are stored in degrees, as for
                                        ' type-2 points, while the altitude is the one the
                                        ' conversions above returned.
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoordg(ContaPuntiGps).Lat = LatPunto * 180 / Math.PI
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoordg(ContaPuntiGps).Lon = LonPunto * 180 / Math.PI
                                        LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsCoordg(ContaPuntiGps).Alt = theAlt
                                    Else
                                        StazioneOk = False
                                    End If
                                End If
                            End If
                        Case 6 ' Data e ora
                            FattoAsta = False
                            StazioneOk = False
                            ' The test needs at least four fields, because NumCampi - 1 > 2 means
                            ' NumCampi ≥ 4; a record with four fields gives 3 > 2. The date in
                            ' field 2 and the time in field 3 go to the current GPS station.
                            If NumCampi - 1 > 2 Then
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsDataInizio = StrEstr(2)
                                LibrettiMisure(NuovoLib).PuntiGPS(AttualePunto).gpsOraInizio = StrEstr(3)
                            End If
                        ' Any other record type clears both gates, so type-4 and type-5 records
                        ' after it are ignored until the next measured point.
                        Case Else
                            FattoAsta = False
                            StazioneOk = False
                    End Select
                End If
            Loop
            sr.Close()
            sr.Dispose()

            ' idLibGPS reflects the last station record read. A file with no station record, or
            ' one whose last station is a total-station station, returns True here without the
            ' steps below.
            If idLibGPS Then '==============================================
                FattoreScalaPixel()

                ' The topographic point count is taken before importaGpsComePuntiTopo runs, so
                ' DeleteAllPointsAfterIndex can later remove exactly the points that call added.
                Dim tot As Integer = cpTopo.GetCount()
                importaGpsComePuntiTopo()

                ' The table is shown only when ContaPuntiComuni, set to 0 when the book was
                ' opened, has grown during the import. The outcome is read from the Annulla flag
                ' afterwards.
                If ContaPuntiComuni > 0 Then

                    frm_TabellaPuntiComuni.ShowDialog()
                    If Annulla Then
                        ' The table has dropped the book: its points go too.
                        cpTopo.DeleteAllPointsAfterIndex(tot)
                        Return False
                    End If

                End If
            Else
                Return True
            End If

        Else
            ' No file at that path: nothing is imported.
            Return False
        End If

        ' Reached after a GPS follow-up that was not cancelled, whether or not the table was
        ' shown.
        Return True

    End Function

End Class
