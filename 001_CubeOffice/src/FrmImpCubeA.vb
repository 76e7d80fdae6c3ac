' Imports a SQLite survey file (.pd) into the current job. Its GPS points become a new measurement
' book in the shared LibrettiMisure array, and its CAD entities become drawing entities plus
' geographic records in RiseravaGeografiche. btnSelFile_Click picks the file and can delete an
' existing book with the same title. btnAvanti_Click gathers symbology from a dialog, calls
' LeggeSQL, then applies the coordinate handling chosen by the radio buttons. LeggeSQL groups
' points into stations, uses DefinisceSimbolo for per-status symbols and uses RicercaPunto to give
' CAD vertices latitude, longitude and altitude from the nearest imported point. State shared
' across calls lives in public fields such as totlib, memop, QuotaMedia and ctqm, and in
' project-wide arrays, extents and counters that this form grows in place.
Imports System.Data.SQLite
Imports System.IO

Imports CubeADriver

Imports RefSystemDatum

Public Class FrmImpCubeA
    ''' <summary>
    ''' Set to True on every path that abandons the import: the cancel button, a failed read, a
    ''' cancelled datum or local-system dialog, or a refused replacement. Nothing in this form sets
    ''' it back to False, so once set it stays True for the life of the instance.
    ''' </summary>
    Public Annulla As Boolean

    ''' <summary>
    ''' Scratch geographic coordinates. Each imported point writes them, and RicercaPunto overwrites
    ''' them through its ByRef arguments while CAD vertices are converted. btnAvanti_Click later
    ''' reads whatever values were written last.
    ''' </summary>
    Private Latitudine As Double
    Private Longitudine As Double
    Private Altitudine As Double

    ''' <summary>
    ''' Running 1-based count that btnAvanti_Click uses to pair each station point with its entry in
    ''' the local-system point list; it is reset to zero before each of its two passes.
    ''' </summary>
    Private AllPoint As Integer
    ''' <summary>
    ''' Trimmed path of the database being read. The book title is this file name without folder or
    ''' extension.
    ''' </summary>
    Private FilesqLite As String
    ''' <summary>
    ''' Start date and time as text, copied from the first point's first backup only when the book
    ''' is created. DataFine and OraFine are overwritten by every stored point, so they end up
    ''' holding the last point's start values.
    ''' </summary>
    Public DataInizio As String
    Public OraInizio As String
    Public DataFine As String
    Public OraFine As String

    ''' <summary>
    ''' Sum of point heights during LeggeSQL, divided by ctqm at the end to give the mean stored in
    ''' the book's OndulMedia. Both fields are public and LeggeSQL never zeroes them, so a second
    ''' call on the same instance adds to what the first left.
    ''' </summary>
    Public QuotaMedia As Double = 0
    Public ctqm As Integer = 0
    ''' <summary>
    ''' False until the first point is stored. While it is False, LeggeSQL appends a new book; once
    ''' it is True, later points, and later calls on this instance, keep writing into the book at
    ''' totlib.
    ''' </summary>
    Public memop As Boolean
    ''' <summary>
    ''' Index of the book being filled. TrasformaCoordinate receives it, and RicercaPunto searches
    ''' only this book.
    ''' </summary>
    Public totlib As Integer
    ''' <summary>
    ''' Highest used index of the project-wide GPSPhoto array. New photo records go at Totph + 1,
    ''' and TotPhStart keeps the value from before the import.
    ''' </summary>
    Public Totph As Integer = 0
    Public TotPhStart As Integer

    ' parametri solo per CUBE-A
    Dim IdLayer As Short
    ''' <summary>
    ''' Symbology settings, copied from the points-characteristics dialog in btnAvanti_Click before
    ''' LeggeSQL runs. DefinisceSimbolo reads the per-status layer, colour and symbol fields, and
    ''' every stored point takes the font name, text size, text colour and symbol size.
    ''' </summary>
    Private NomeFonteTXT As String
    Private DimSimboliTopo As Double
    Private DimTestiFonte As Double
    Private ColoreTestiFonte As Short
    Private LayerFixed As String
    Private LayerFloat As String
    Private LayerSbas As String
    Private LayerDgps As String
    Private LayerSingle As String
    Private LayerPPP As String
    Private ColoreFixed As Short
    Private ColoreFloat As Short
    Private ColoreSbas As Short
    Private ColoreDgps As Short
    Private ColoreSingle As Short
    Private ColorePPP As Short
    Private NumeroSimboloFixed As Short
    Private NumeroSimboloFloat As Short
    Private NumeroSimboloSbas As Short
    Private NumeroSimboloDGps As Short
    Private NumeroSimboloSingle As Short
    Private NumeroSimboloPPP As Short
    Private PrevalenzaFieldBook As Boolean

    ''' <summary>
    ''' One slot per point row. It holds -1 in all three fields while the row is skipped, or the
    ''' book, station and point indexes where the point was stored.
    ''' </summary>
    Private Structure CubeVertexMapRecord
        Public fbIndex As Integer
        Public stIndex As Integer
        Public ptIndex As Integer
    End Structure

    '''' Estratto da Form caratteristiche Punti 
    Public Sub DefinisceSimbolo(ByVal Status As String, ByRef idColor As Short, ByRef idSymbol As Short)
        ' Matches the correction-mode text by substring after lower-casing it, and the first match
        ' wins in the order fixed, float, sbas, dgnss, single, ppp. For example, "RTK Fixed" picks
        ' the fixed layer, colour and symbol. InStr returns a position, so any nonzero result
        ' counts as True. The layer id is kept in the IdLayer field rather than returned.
        If InStr(Status.ToLower, "fixed") Then
            IdLayer = InOutData.LayerByName(LayerFixed, True)
            idColor = ColoreFixed
            idSymbol = NumeroSimboloFixed
        ElseIf InStr(Status.ToLower, "float") Then
            IdLayer = InOutData.LayerByName(LayerFloat, True)
            idColor = ColoreFloat
            idSymbol = NumeroSimboloFloat
        ElseIf InStr(Status.ToLower, "sbas") Then
            IdLayer = InOutData.LayerByName(LayerSbas, True)
            idColor = ColoreSbas
            idSymbol = NumeroSimboloSbas
        ElseIf InStr(Status.ToLower, "dgnss") Then
            IdLayer = InOutData.LayerByName(LayerDgps, True)
            idColor = ColoreDgps
            idSymbol = NumeroSimboloDGps
            Status = "dgps"
        ElseIf InStr(Status.ToLower, "single") Then
            IdLayer = InOutData.LayerByName(LayerSingle, True)
            idColor = ColoreSingle
            idSymbol = NumeroSimboloSingle
        ElseIf InStr(Status.ToLower, "ppp") Then
            IdLayer = InOutData.LayerByName(LayerPPP, True)
            idColor = ColorePPP
            idSymbol = NumeroSimboloPPP


        Else
            ' Text that matches none of the six modes, including an empty string, falls back to
            ' colour 1, symbol 1 and the layer named "GPSpoint".
            idColor = 1
            idSymbol = 1
            IdLayer = InOutData.LayerByName("GPSpoint", True)


        End If
    End Sub

    ''' <summary>
    ''' Returns False only when the point table or the GPS coordinate table cannot be loaded. Errors
    ''' while reading antenna, covariance and backup rows are swallowed, and the point keeps zeros
    ''' or earlier values. Opening the file and reading the CAD tables are not wrapped, so their
    ''' exceptions reach the caller. On True, book totlib holds every named, non-deleted point, the
    ''' CAD entities are in the active document, and MinX..MaxY cover both.
    ''' </summary>
    Public Function LeggeSQL() As Boolean
        ' Drawing container of the active document. Polylines, lines and arcs are added to it, and
        ' its current entity count seeds cnt further down.
        Dim EntContainer As CubeDoc.CubeEntDisPianta = getActiveDocument.GetEntDisPianta
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Project-wide counter, reset at the start of every import.
        ContaPuntiComuni = 0
        Dim IdB As String

        Dim i As Integer

        Dim folderPrj As String = ""
        Dim folderData As String = ""

        Dim photoFiles() As String = Nothing

        'individua la cartella del progetto PRJ e delle foto(se presenti)
        Try
            ' Walks the path right to left for a backslash or slash whose left part ends in "\data" or "/data", in any
            ' case; that folder's parent is the project folder. Example: C:\Jobs\P1\Data\job.pd
            ' gives C:\Jobs\P1, so photos are sought in C:\Jobs\P1\Photos. A deeper file such as
            ' ...\Data\sub\job.pd still finds the Data folder higher up. Without such a folder
            ' folderPrj stays empty and no photos are linked.
            For i = Len(Me.txt_file.Text) To 1 Step -1
                If (Mid(Me.txt_file.Text, i, 1) = Chr(92)) Or (Mid(Me.txt_file.Text, i, 1) = "/") Then
                    'carattere è "\" o "/"
                    folderData = Mid(Me.txt_file.Text, 1, i - 1)
                    If (folderData.ToLower.EndsWith("\data")) Or (folderData.ToLower.EndsWith("/data")) Then
                        folderPrj = Mid(folderData, 1, Len(folderData) - 5)
                        Exit For
                    End If
                End If
            Next i

            If (folderPrj <> "") Then
                '   Controlla elenco foto
                Try
                    ' A missing Photos folder throws and is ignored, which leaves photoFiles as
                    ' Nothing and skips photo matching. An empty folder leaves CartellaFoto
                    ' unchanged, and no point can match anyway.
                    photoFiles = Directory.GetFiles(Path.Combine(folderPrj, "Photos"))
                    If (photoFiles.Length > 0) Then
                        CartellaFoto = Path.Combine(folderPrj, "Photos")
                    End If
                Catch Ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try


        Try
            ' GetUpperBound throws when GPSPhoto has never been allocated, and that case is taken
            ' as zero photos.
            Totph = GPSPhoto.GetUpperBound(0)
        Catch ex As Exception
            Totph = 0
        End Try
        TotPhStart = Totph


        FilesqLite = Me.txt_file.Text.Trim
        ' Connects to the file as an SQLite version 3 database. Open is not wrapped in Try, so an
        ' unreadable file raises straight to the caller.
        Dim dbfn As String = "Data Source=" & FilesqLite & ";Version=3"
        Dim dbconn As New SQLiteConnection(dbfn)
        dbconn.Open()

        ' Both commands share the connection. cmd_SQLite_SA runs the per-point antenna query and
        ' cmd_SQLite_VL the CAD entity query; each covariance lookup creates its own command.
        Dim cmd_SQLite_VL As SQLiteCommand
        Dim cmd_SQLite_SA As SQLiteCommand

        Dim dataReader_VL As SQLiteDataReader = Nothing
        Dim dataReader_SA As SQLiteDataReader = Nothing
        Dim dataReader_CV As SQLiteDataReader = Nothing
        Dim dataReader_AN As SQLiteDataReader = Nothing
        cmd_SQLite_VL = dbconn.CreateCommand
        cmd_SQLite_SA = dbconn.CreateCommand

        Dim PCode As String = ""

        Dim CodeBase As String = ""
        Dim CodeModem As String
        ' CodeAnt holds the previous point's HostIMEI, so the Antenna table is queried only when
        ' the instrument changes between consecutive points.
        Dim CodeAnt As String = ""
        Dim itemp As Integer
        Dim LibPrec As Integer
        Dim CodeLibr As String = ""
        Dim CodeLibrGPS As String
        Dim CodeCorrectionMode As String = ""
        Dim CodeTipologia As Integer = 0
        Dim HRMS As Double
        Dim VRMS As Double
        Dim PDOP As Double
        Dim HDOP As Double
        Dim VDOP As Double
        Dim AzimuthCorrection As Double
        Dim DistanceCorrection As Double
        Dim HeightCorrection As Double



        'Start ------------------------------
        'Codice inserito per le Coveriance
        Dim GPSAnt As String = ""
        Dim BaseHeight As Double = 0
        Dim BaseCenterPhase As Double = 0
        Dim AntennaHeight As Double = 0
        Dim Covxx As Double = 0
        Dim Covxy As Double = 0
        Dim Covxz As Double = 0
        Dim Covyy As Double = 0
        Dim Covyz As Double = 0
        Dim Covzz As Double = 0
        Dim GPSID As Long
        'Fine -------------------------------

        Dim iEpoche As Integer
        Dim sDataFine1 As Date
        Dim sDataInizio3 As Date
        Dim uDataInizio As Date
        Dim uDataInizio1 As Date
        Dim uDataInizio2 As Date
        Dim uDataInizio3 As Date
        Dim ilocaltime As String = ""
        Dim iOraOff As String = ""
        Dim Cbase_Lat As Double = 0
        Dim Cbase_Lon As Double = 0
        Dim Cbase_H As Double = 0
        Dim t_week As Integer
        Dim t_second As Double

        Dim GPSStartWeek As Short
        Dim GPSStartSeconds As Double
        Dim GPSEndWeek As Short
        Dim GPSEndSeconds As Double

        ' snCount counts the stations created in this call, and ContaPunti is the running slot
        ' number used for the next point. Both start at zero on each call.
        Dim ContaPunti As Integer = 0
        Dim snCount As Integer = 0

        Dim LeapSecondsValue As Double

        Dim oXg As Double
        Dim oYg As Double
        Dim oZg As Double
        Dim EstMedia, NordMedia As Double
        Dim Quota As Double
        Dim ColoreSimbolo As Short
        Dim NumSimbolo As Short


        Try
            ' Commas become dots so that Val reads a decimal comma: "18,5" gives 18.5. Val returns
            ' 0 for text that is not a number rather than throwing, and a value of 0 disables the
            ' leap-second step further down.
            LeapSecondsValue = Val(Me.txt_LeapSeconds.Text.Replace(",", ".")) '18 se l'importo dal progetto stesso        , 37 se importo da Fieldbook
        Catch ex As Exception
            LeapSecondsValue = 18
        End Try



        ' Used as the book title and as the prefix of the load-failure message.
        Dim taName As String = System.IO.Path.GetFileNameWithoutExtension(FilesqLite)

        Dim td As New Table_Point
        Dim data As List(Of Table_Point.ContentValues)
        Try
            ' A failure here ends the import with a warning and False, before any book, station or
            ' entity is created.
            data = td.LoadAllPoints(False, dbconn)

        Catch x As Exception
            MessageBox.Show(String.Concat(taName, MsgLoader.GetMsg(10010)), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            dbconn.Close()
            Return False
        End Try
        Dim ta As New Table_GPSCoordinate
        Dim GPSData As IDictionary(Of String, Table_GPSCoordinate.ContentValues)
        Try
            ' GPS coordinate records, keyed by the GPSID string that each point row carries.
            GPSData = ta.LoadAllGPSCoordinates(False, dbconn)
        Catch x As Exception
            MessageBox.Show(String.Concat(taName, MsgLoader.GetMsg(10010)), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            dbconn.Close()
            Return False
        End Try


        ' mapping structure
        Dim cubeaVertexMap(data.Count) As CubeVertexMapRecord 'mapping 1-based with entity ids


        ' Walks the point rows in the order LoadAllPoints returns them. Rows with DeleteSign other
        ' than 0, or with an empty Name, are not stored, but they keep -1 in the map and still run
        ' the end-date step at the bottom of the loop.
        For counter As Integer = 0 To data.Count - 1
            Dim cv As Table_Point.ContentValues = data.Item(counter)

            IdB = cv.ID.ToString
            cubeaVertexMap(counter).fbIndex = -1
            cubeaVertexMap(counter).stIndex = -1
            cubeaVertexMap(counter).ptIndex = -1
            If (cv.DeleteSign = 0) Then

                PCode = cv.Name
                If (PCode <> "") Then
                    CodeLibr = cv.Code
                    Latitudine = cv.Latitude
                    Longitudine = cv.Longitude
                    Altitudine = cv.Altitude
                    NordMedia = cv.North
                    EstMedia = cv.East
                    Quota = cv.Height
                    CodeLibrGPS = cv.GPSID
                    GPSID = cv.EntityID
                    CodeModem = cv.HostIMEI
                    ' Consecutive points from the same HostIMEI reuse the antenna values already
                    ' read: with IMEIs A, A, B the table is queried for the first and third point
                    ' only. When no row is found or the read fails, BaseHeight and BaseCenterPhase
                    ' stay 0, while GPSAnt keeps the previous value.
                    If (CodeAnt <> CodeModem) Then
                        'lettura antenna  
                        BaseHeight = 0
                        BaseCenterPhase = 0
                        Dim hant1, hant2 As Double
                        Try
                            Dim stCmd As String
                            stCmd = "Select * FROM Antenna WHERE ID = @id LIMIT 1;"
                            cmd_SQLite_SA.CommandText = stCmd
                            cmd_SQLite_SA.Parameters.Clear()
                            cmd_SQLite_SA.Parameters.AddWithValue("@id", CodeModem)
                            dataReader_SA = cmd_SQLite_SA.ExecuteReader()
                            If dataReader_SA.HasRows Then
                                dataReader_SA.Read()
                                GPSAnt = dataReader_SA.Item(dataReader_SA.GetOrdinal("Type")).ToString
                                ' Each column object goes through string conversion before
                                ' parsing, so a null or non-numeric column throws. The Catch keeps
                                ' any values assigned before the failing column.
                                Dim hant As Double = Double.Parse(dataReader_SA.Item(dataReader_SA.GetOrdinal("H")))
                                BaseHeight = Double.Parse(dataReader_SA.Item(dataReader_SA.GetOrdinal("R")))
                                hant1 = Double.Parse(dataReader_SA.Item(dataReader_SA.GetOrdinal("HL1")))
                                hant2 = Double.Parse(dataReader_SA.Item(dataReader_SA.GetOrdinal("HL2")))
                                ' Phase-centre height is H plus the mean of HL1 and HL2. For
                                ' example, H 0.10 with HL1 0.06 and HL2 0.08 gives 0.17.
                                BaseCenterPhase = hant + (hant1 + hant2) / 2 ' se fossero diverse? si dovrebbero sommare i vettori se non cardinali?
                                dataReader_SA.Close()
                            End If
                        Catch ex As Exception

                        Finally
                            If Not (IsNothing(dataReader_SA)) Then
                                dataReader_SA.Close()
                            End If
                        End Try
                    End If

                    ' Remembered for the comparison at the next point, whether or not the antenna
                    ' read succeeded.
                    CodeAnt = CodeModem

                    If Not (IsNothing(dataReader_AN)) Then
                        dataReader_AN.Close()
                        dataReader_AN = Nothing
                    End If

                    Dim gpsRec As Table_GPSCoordinate.ContentValues
                    ' A point whose GPSID has no coordinate record gets a fresh record filled by
                    ' LoadDefaults, so both branches assign all the quality fields below.
                    If (GPSData.ContainsKey(CodeLibrGPS)) Then
                        gpsRec = GPSData(CodeLibrGPS)
                    Else
                        gpsRec = New Table_GPSCoordinate.ContentValues
                        gpsRec.LoadDefaults(CodeLibrGPS)
                    End If

                    CodeTipologia = gpsRec.Satellite_Locked
                    HRMS = gpsRec.HRMS
                    VRMS = gpsRec.VRMS
                    PDOP = gpsRec.PDOP
                    HDOP = gpsRec.HDOP
                    VDOP = gpsRec.VDOP
                    CodeCorrectionMode = gpsRec.Pos_State
                    AntennaHeight = gpsRec.Antenna_MeasureHeight
                    DistanceCorrection = gpsRec.CorrectX
                    AzimuthCorrection = gpsRec.CorrectY
                    HeightCorrection = gpsRec.CorrectH

                    If Not (IsNothing(dataReader_CV)) Then
                        dataReader_CV.Close()
                    End If
                    ' Zeroed for each point, so a point without a Covariance row, or a database
                    ' without that table, stores six zeros rather than the previous point's
                    ' values.
                    Covxx = 0
                    Covxy = 0
                    Covxz = 0
                    Covyy = 0
                    Covyz = 0
                    Covzz = 0
                    If (SQLiteUtils.CheckIfCovarianceTablesExist(dbconn)) Then
                        Dim stCmd As String = ""
                        Try
                            stCmd = "Select * FROM Covariance WHERE ID = @id LIMIT 1;"
                            Dim cmd_SQLite_CV As SQLiteCommand = dbconn.CreateCommand
                            cmd_SQLite_CV.CommandText = stCmd
                            cmd_SQLite_CV.Parameters.AddWithValue("@id", CodeLibrGPS)
                            dataReader_CV = cmd_SQLite_CV.ExecuteReader()
                            If dataReader_CV.HasRows Then
                                dataReader_CV.Read()
                                Covxx = Double.Parse(dataReader_CV.Item(dataReader_CV.GetOrdinal("Covxx")))
                                Covxy = Double.Parse(dataReader_CV.Item(dataReader_CV.GetOrdinal("Covxy")))
                                Covxz = Double.Parse(dataReader_CV.Item(dataReader_CV.GetOrdinal("Covxz")))
                                Covyy = Double.Parse(dataReader_CV.Item(dataReader_CV.GetOrdinal("Covyy")))
                                Covyz = Double.Parse(dataReader_CV.Item(dataReader_CV.GetOrdinal("Covyz")))
                                Covzz = Double.Parse(dataReader_CV.Item(dataReader_CV.GetOrdinal("Covzz")))
                            End If
                            dataReader_CV.Close()
                            dataReader_CV = Nothing
                        Catch ex As Exception
                        End Try
                    End If

                    ' cerca data subpoint
                    Try
                        Dim tGPSBackup As New Table_GPSBackup
                        ' Backup rows for this point's GPSID. The first row supplies the epoch
                        ' count, base and start time; the last row supplies the end time when more
                        ' than one epoch was recorded.
                        Dim backups As IDictionary(Of String, Table_GPSBackup.ContentValues) = tGPSBackup.LoadAllGPSBackups(CodeLibrGPS, dbconn, True)
                        ' With no backup rows, iEpoche, the base data, local time and the start
                        ' and end week/second keep the values left by the previous point, because
                        ' these locals are not reset per point.
                        If (backups.Count > 0) Then
                            ' retrieve first gpsbackup and update missing data in this record
                            Dim firstGPSBackup As Table_GPSBackup.ContentValues = New Table_GPSBackup.ContentValues
                            Dim lastGPSBackup As Table_GPSBackup.ContentValues = New Table_GPSBackup.ContentValues

                            tGPSBackup.ExtractFirstAndLastFromGPSBackupDictionary(backups, firstGPSBackup, lastGPSBackup)

                            iEpoche = firstGPSBackup.Sub_Total
                            CodeBase = firstGPSBackup.Base_ID
                            Cbase_Lat = firstGPSBackup.Base_Latitude
                            Cbase_Lon = firstGPSBackup.Base_Longitude
                            Cbase_H = firstGPSBackup.Base_Altitude
                            ' Local date and time are kept as text for gpsLocalTime. The UTC date
                            ' and UTC time come from separate fields and are combined for the
                            ' week/second conversion.
                            ilocaltime = firstGPSBackup.LocalDate
                            iOraOff = firstGPSBackup.LocalTime
                            uDataInizio = firstGPSBackup.UTCDate
                            uDataInizio1 = firstGPSBackup.UTCTime

                            Dim iyear As Integer
                            Dim imonth As Integer
                            Dim iday As Integer
                            Dim ihour As Integer
                            Dim iminute As Integer
                            Dim isecond As Double

                            iyear = uDataInizio.Year
                            imonth = uDataInizio.Month
                            iday = uDataInizio.Day
                            ihour = uDataInizio1.Hour
                            iminute = uDataInizio1.Minute
                            isecond = uDataInizio1.Second

                            ' Turns the first backup's UTC date (from uDataInizio) and time of day
                            ' (from uDataInizio1) into the week and seconds stored as the start of
                            ' the observation.
                            Geodesia.TrasformaTOC(iyear, imonth, iday, ihour, iminute, isecond, t_week, t_second)
                            'Definizione Inizio e fine anche sui punti GPS
                            GPSStartWeek = 0
                            GPSStartSeconds = 0
                            GPSEndWeek = 0
                            GPSEndSeconds = 0
                            ' A single epoch counts as a static point, so start and end are the
                            ' same instant. With more epochs, the end is converted from the last
                            ' backup's UTC date and time straight into GPSEndWeek and
                            ' GPSEndSeconds.
                            If (iEpoche = 1) Then ' punto fisso
                                GPSStartWeek = CShort(t_week)
                                GPSStartSeconds = t_second
                                GPSEndWeek = CShort(t_week)
                                GPSEndSeconds = GPSStartSeconds
                            Else ' punto mobile
                                GPSStartWeek = CShort(t_week)
                                GPSStartSeconds = t_second

                                sDataInizio3 = lastGPSBackup.LocalDate
                                sDataFine1 = lastGPSBackup.LocalTime
                                uDataInizio2 = lastGPSBackup.UTCDate
                                uDataInizio3 = lastGPSBackup.UTCTime


                                iyear = uDataInizio2.Year
                                imonth = uDataInizio2.Month
                                iday = uDataInizio2.Day
                                ihour = uDataInizio3.Hour
                                iminute = uDataInizio3.Minute
                                isecond = uDataInizio3.Second

                                Geodesia.TrasformaTOC(iyear, imonth, iday, ihour, iminute, isecond, GPSEndWeek, GPSEndSeconds)
                            End If

                            ' The typed leap-second value is added to both start and end, and a
                            ' result past 604800 seconds (one week) wraps into the next week. For
                            ' example, 604790 + 18 = 604808 becomes second 8 of the following
                            ' week. A sum of exactly 604800 is not wrapped, and a value of zero or
                            ' below skips the step.
                            If (LeapSecondsValue > 0) Then
                                GPSStartSeconds = GPSStartSeconds + LeapSecondsValue ' 18 // 37
                                If (GPSStartSeconds > 604800) Then
                                    GPSStartSeconds = GPSStartSeconds - 604800
                                    GPSStartWeek = GPSStartWeek + 1
                                End If
                                GPSEndSeconds = GPSEndSeconds + LeapSecondsValue  ' 18 // 37
                                If (GPSEndSeconds > 604800) Then
                                    GPSEndSeconds = GPSEndSeconds - 604800
                                    GPSEndWeek = GPSEndWeek + 1
                                End If
                            End If

                        End If
                    Catch exc As Exception

                    End Try

                    ' The GPS point layer is found by the text of message 31, so its name comes
                    ' from the message table.
                    Dim NomeLayerGPS As String = MsgLoader.GetMsg(31)
                    Dim IdLay As Short = InOutData.LayerByName(NomeLayerGPS, True)

                    ' Only the first stored point creates the book. It appends one slot to
                    ' LibrettiMisure, resets the transformation parameters (scale 1, the rest zero
                    ' or empty), copies the start date and time, and seeds the extents if nothing
                    ' seeded them before.
                    If (memop = False) Then
                        Try
                            ' LibPrec keeps the upper bound from before the append, so it is above
                            ' zero only when books already existed; it gates the point-name call
                            ' further down. An unallocated array throws here and counts as zero
                            ' books.
                            totlib = LibrettiMisure.GetUpperBound(0)
                            LibPrec = totlib
                        Catch x As Exception
                            totlib = 0
                            LibPrec = 0
                        End Try


                        totlib += 1
                        ' Grows the project-wide array by one book and keeps the existing ones.
                        ' AttualeTotLib records the new index as the current book.
                        ReDim Preserve LibrettiMisure(totlib)
                        AttualeTotLib = totlib
                        LibrettiMisure(totlib).Titolo = taName
                        LibrettiMisure(totlib).idLibretto = CShort(totlib)
                        LibrettiMisure(totlib).Elaborato = False
                        LibrettiMisure(totlib).TipoTrasfGPS = 0
                        LibrettiMisure(totlib).FusoUTM = 0
                        LibrettiMisure(totlib).Param1 = 0
                        LibrettiMisure(totlib).Param2 = 0
                        LibrettiMisure(totlib).Param3 = 0
                        LibrettiMisure(totlib).Param4 = 0
                        LibrettiMisure(totlib).Param5 = 0
                        LibrettiMisure(totlib).Param6 = 0
                        LibrettiMisure(totlib).Param7 = 0
                        LibrettiMisure(totlib).TipoAltiGPS = 0
                        LibrettiMisure(totlib).OndulMedia = 0
                        LibrettiMisure(totlib).FattScala = 1
                        LibrettiMisure(totlib).Rotazione = 0
                        LibrettiMisure(totlib).Traslazione.x = 0
                        LibrettiMisure(totlib).Traslazione.y = 0
                        LibrettiMisure(totlib).Traslazione.z = 0
                        LibrettiMisure(totlib).FileGrid = ""
                        LibrettiMisure(totlib).idLibPregeo = 0
                        LibrettiMisure(totlib).DirImmagini = ""
                        LibrettiMisure(totlib).Annotazioni = ""
                        ' Date values become strings here through implicit conversion.
                        DataInizio = uDataInizio

                        OraInizio = uDataInizio1

                        ' FattoMinMax is project-wide. When earlier content already seeded the
                        ' extents, this import only widens them.
                        If Not (FattoMinMax) Then

                            MinX = EstMedia
                            MinY = NordMedia
                            MaxX = EstMedia
                            MaxY = NordMedia
                            FattoMinMax = True
                        End If
                    End If

                    ' Overwritten by every stored point, so after the loop these hold the last
                    ' point's start date and time.
                    DataFine = uDataInizio        '' verra sostituita dalla data finale del dispositivo
                    OraFine = uDataInizio1        '' verra sostituita dalla ora finale del dispositivo

                    ' base: da geografiche WGS-84 a geocentriche
                    Dim c1 As Double = Cbase_Lat * Math.PI / 180.0
                    ' Base latitude and longitude in degrees are converted to radians, then to
                    ' geocentric X, Y, Z on the WGS-84 ellipsoid. If the very first point has no
                    ' backup, its base is latitude, longitude and height 0.
                    Dim c2 As Double = Cbase_Lon * Math.PI / 180.0
                    Call Geodesia.Da_Geografiche_a_Geocentriche(c1, c2, Cbase_H, oXg, oYg, oZg, AsseMaggioreWGS, eWGS)


                    Dim PuntoTrovato As Boolean = False

                    ' An empty base id is stored as "NoBase", so points without a base still group
                    ' under one label.
                    If (CodeBase = "") Then
                        CodeBase = "NoBase"
                    End If


                    ' Looks for a station of this book with the same antenna model, phase-centre
                    ' height, antenna D value, base id, base geocentric X, Y, Z and instrument.
                    ' Doubles are compared exactly, so base coordinates that differ in the last
                    ' digit open a new station.
                    For i = 1 To snCount
                        If ((GPSAnt = LibrettiMisure(totlib).PuntiGPS(i).gpsAntennaModel) And (BaseCenterPhase = LibrettiMisure(totlib).PuntiGPS(i).gpsCenterPhaseZ) And (BaseHeight = LibrettiMisure(totlib).PuntiGPS(i).gpsAntennaD) And (CodeBase = LibrettiMisure(totlib).PuntiGPS(i).gpsBase) And (oXg = LibrettiMisure(totlib).PuntiGPS(i).gpsBCoord.x) And (oYg = LibrettiMisure(totlib).PuntiGPS(i).gpsBCoord.y) And (oZg = LibrettiMisure(totlib).PuntiGPS(i).gpsBCoord.z) And (CodeModem = LibrettiMisure(totlib).PuntiGPS(i).gpsStrumento)) Then
                            itemp = i
                            PuntoTrovato = True
                            Exit For
                        End If
                    Next i

                    ' A match increments the running ContaPunti. A new station is added at snCount
                    ' + 1 and restarts ContaPunti at 1; the HostIMEI fills its instrument, serial
                    ' and modem fields alike.
                    If (PuntoTrovato = True) Then
                        ContaPunti += 1
                    Else
                        snCount = snCount + 1
                        itemp = snCount
                        ContaPunti = 1
                        ' New station slot. Its parallel per-point arrays start unallocated and
                        ' are grown below.
                        ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp)
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsAntennaModel = GPSAnt
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsCenterPhaseZ = BaseCenterPhase
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsAntennaD = BaseHeight

                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsBase = CodeBase
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsBCoord.x = oXg
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsBCoord.y = oYg
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsBCoord.z = oZg
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsBCoord_s.x = 0
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsBCoord_s.y = 0
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsBCoord_s.z = 0

                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsCorrType = ""
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsStrumento = CodeModem
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsSNStrumento = CodeModem
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsModem = CodeModem
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsRTCM = ""
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsMountPoint = ""
                        ' The station's start date and time come from the point that opened it.
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsDataInizio = uDataInizio.ToString
                        LibrettiMisure(totlib).PuntiGPS(itemp).gpsOraInizio = uDataInizio1.ToString
                    End If                ' if punto trovato

                    ' Slot, counted from 1, that this point takes in the station's parallel
                    ' arrays; slot 0 is never written.
                    Dim IdP As Integer = ContaPunti


                    ' Records where the point landed, indexed by the row's 0-based position in
                    ' data.
                    cubeaVertexMap(counter).fbIndex = totlib
                    cubeaVertexMap(counter).stIndex = itemp
                    cubeaVertexMap(counter).ptIndex = IdP

                    ' Every parallel array of the station is grown to IdP with Preserve, which
                    ' keeps earlier points. Any array added to the station record must be grown
                    ' here as well, or the indexed writes below throw.
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsNomiP(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsPointType(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsCodeP(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsCoordg(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsCoord(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsPdop(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsHdop(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsVdop(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsTdop(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsGdop(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).GpsErr(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsStatus(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsHantenna(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsMat(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsEpoche(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsLocalTime(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsSat(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsHantennaMode(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsStartWeek(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsStartSeconds(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsEndWeek(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsEndSeconds(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsCoord_s(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsColoreSimb(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsColoreTxt(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsDimSimb(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsRotSimb(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsHFont(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsNomeFont(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsOffset(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsSimbolo(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsLayer(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsIdLib(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsAttivo(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).GpsValido(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsScheda(IdP)
                    ReDim Preserve LibrettiMisure(totlib).PuntiGPS(itemp).gpsPhoto(IdP)

                    ' When books existed before this one, CambiaNomePuntoEsistente is given the
                    ' point name before the point is stored.
                    If (LibPrec > 0) Then
                        InOutData.CambiaNomePuntoEsistente(PCode)
                    End If
                    ' Sets ColoreSimbolo and NumSimbolo from the correction-mode text.
                    DefinisceSimbolo(CodeCorrectionMode, ColoreSimbolo, NumSimbolo)

                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsNomiP(IdP) = PCode
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsPointType(IdP) = 0
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsCodeP(IdP) = CodeLibr
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsCoordg(IdP).Lat = Latitudine
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsCoordg(IdP).Lon = Longitudine
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsCoordg(IdP).Alt = Altitudine
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsCoord(IdP).x = EstMedia
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsCoord(IdP).y = NordMedia
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsCoord(IdP).z = Quota
                    ' Height sum and count for the mean that is written into OndulMedia after all
                    ' rows are read.
                    QuotaMedia += Quota
                    ctqm += 1
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsPdop(IdP) = PDOP
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsHdop(IdP) = HDOP
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsVdop(IdP) = VDOP
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsTdop(IdP) = 0
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsGdop(IdP) = 0
                    ' The horizontal error on each axis is half the square root of HRMS: HRMS 0.04
                    ' gives 0.1. The vertical error is VRMS as read.
                    LibrettiMisure(totlib).PuntiGPS(itemp).GpsErr(IdP).x = Math.Sqrt(HRMS) / 2
                    LibrettiMisure(totlib).PuntiGPS(itemp).GpsErr(IdP).y = Math.Sqrt(HRMS) / 2
                    LibrettiMisure(totlib).PuntiGPS(itemp).GpsErr(IdP).z = VRMS
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsStatus(IdP) = CodeCorrectionMode
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsHantenna(IdP) = AntennaHeight
                    ' The six covariance terms in the order xx, xy, xz, yy, yz, zz, each formatted
                    ' with dec_scarti decimals and joined by commas.
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsMat(IdP) = MyOutFormat(Covxx, dec_scarti, 0) & "," & MyOutFormat(Covxy, dec_scarti, 0) & "," & MyOutFormat(Covxz, dec_scarti, 0) & "," & MyOutFormat(Covyy, dec_scarti, 0) & "," & MyOutFormat(Covyz, dec_scarti, 0) & "," & MyOutFormat(Covzz, dec_scarti, 0)
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsEpoche(IdP) = CShort(iEpoche)
                    ' Local date and local time from the first backup, joined by a space.
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsLocalTime(IdP) = ilocaltime & " " & iOraOff
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsSat(IdP) = CShort(CodeTipologia)
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsHantennaMode(IdP) = 0
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsStartWeek(IdP) = GPSStartWeek
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsStartSeconds(IdP) = GPSStartSeconds
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsEndWeek(IdP) = GPSEndWeek
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsEndSeconds(IdP) = GPSEndSeconds
                    ' Correction values are stored with distance in x, azimuth in y and height in
                    ' z.
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsCoord_s(IdP).y = AzimuthCorrection
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsCoord_s(IdP).x = DistanceCorrection
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsCoord_s(IdP).z = HeightCorrection
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsColoreSimb(IdP) = ColoreSimbolo
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsColoreTxt(IdP) = ColoreTestiFonte
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsDimSimb(IdP) = CSng(DimSimboliTopo)
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsRotSimb(IdP) = 0
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsHFont(IdP) = CSng(DimTestiFonte)
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsNomeFont(IdP) = NomeFonteTXT
                    ' Every point gets the same label offset, 1.1 by 2/3.
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsOffset(IdP).x = 1.1
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsOffset(IdP).y = 2 / 3
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsSimbolo(IdP) = NumSimbolo
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsLayer(IdP) = IdLay
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsIdLib(IdP) = CShort(totlib)
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsAttivo(IdP) = 0
                    LibrettiMisure(totlib).PuntiGPS(itemp).GpsValido(IdP) = 0
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsScheda(IdP) = 0
                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsPhoto(IdP) = 0

                    'ricerca fotografie collegate
                    Dim np As Integer = 0
                    ' Attaches each file in the Photos folder whose name equals the point name
                    ' plus ".jpg". Each hit appends a GPSPhoto record pointing back to this book,
                    ' station and slot, and the number of hits is stored in gpsPhoto.
                    If Not (IsNothing(photoFiles)) Then
                        For i = 1 To photoFiles.Length
                            ' controlla se foto già inserita
                            If (Path.GetFileName(photoFiles(i - 1)) = PCode & ".jpg") Then
                                Totph += 1
                                ReDim Preserve GPSPhoto(Totph)
                                GPSPhoto(Totph).Tipo = 0
                                GPSPhoto(Totph).IndLibretto = totlib
                                GPSPhoto(Totph).IndBase = itemp
                                GPSPhoto(Totph).IndPunto = IdP
                                GPSPhoto(Totph).Photo = Path.Combine(CartellaFoto, PCode & ".jpg")
                                GPSPhoto(Totph).Delete = 0
                                np += 1
                            End If
                        Next i
                    End If

                    LibrettiMisure(totlib).PuntiGPS(itemp).gpsPhoto(IdP) = CShort(np)


                    'fine disegno punto
                    'inizio origine lavoro
                    memop = True
                    ' Widens the project extents by this point's east and north.
                    If EstMedia < MinX Then MinX = EstMedia
                    If NordMedia < MinY Then MinY = NordMedia
                    If EstMedia > MaxX Then MaxX = EstMedia
                    If NordMedia > MaxY Then MaxY = NordMedia

                End If
            End If
            ' Runs for every row, skipped ones included, and writes the current start date and
            ' time as the end values of station itemp. Before the first station exists the index
            ' is out of range, and that exception is ignored.
            Try
                LibrettiMisure(totlib).PuntiGPS(itemp).gpsDataFine = uDataInizio
                LibrettiMisure(totlib).PuntiGPS(itemp).gpsOraFine = uDataInizio1
            Catch ex As Exception
            End Try

        Next

        If Not (IsNothing(dataReader_VL)) Then
            dataReader_VL.Close()
        End If

        ' CAD entities are read only when their tables exist. Each non-deleted entity with EntType
        ' above 0 loads its vertices and is rebuilt according to EntType and EntMode.
        If (SQLiteUtils.CheckIfCADTablesExist(dbconn)) Then


            Dim stComando As String

            ' Reads every row in table order; deleted rows are filtered in the loop, not in SQL.
            stComando = "Select * FROM CADEntities;"
            cmd_SQLite_VL.CommandText = stComando

            dataReader_VL = cmd_SQLite_VL.ExecuteReader()

            Dim tLay As New Table_CADLayers
            ' CAD layer records keyed by layer id, used to find each entity's layer name.
            Dim cadlayers = tLay.LoadAllLayersKeyID(dbconn)
            Dim tEnt As New Table_CADEntities(dataReader_VL)
            Dim c As SQLiteCommand = New SQLiteCommand()
            c.Connection = dbconn
            Dim c1 As SQLiteCommand = New SQLiteCommand()
            c1.Connection = dbconn
            Dim EntName As String = ""
            Dim NumVertices As Integer = 0
            Dim EntXArray() As Double = Nothing
            Dim EntYArray() As Double = Nothing
            Dim EntZArray() As Double = Nothing

            'mapping from Cube-A entities to PC0entites...only for LINE and Arc
            Dim cnt As Integer = EntContainer.GetCount

            If dataReader_VL.HasRows Then
                While dataReader_VL.Read
                    Dim cv As Table_CADEntities.ContentValues = tEnt.GetValuesFromDB(dataReader_VL)


                    IdB = cv.ID.ToString
                    ' Deleted entities, and entities with EntType 0 or below, are skipped and do
                    ' not advance cnt.
                    If (cv.Deleted = False) Then
                        Dim EntType = cv.EntType
                        Dim EntClosed As Integer = 0
                        If cv.Closed = True Then
                            EntClosed = 1
                        End If

                        Dim EntMode = cv.EntMode
                        Dim EntLayerId = cv.LayerID
                        Dim EntColorId = cv.ColorID


                        EntName = cv.Name


                        If (EntType > 0) Then

                            Dim tv As New Table_CADEntityVertices

                            ' Vertex rows for this entity. The arrays are resized to the row
                            ' count, and every vertex widens the project extents, even for types
                            ' that later use only some vertices or a computed centre.
                            Dim vt = tv.LoadAllCADVerticesForEntity(True, CInt(IdB), dbconn)
                            NumVertices = vt.Count

                            ' With Preserve, shrinking or growing keeps the leading values. A zero
                            ' count gives empty arrays.
                            ReDim Preserve EntXArray(NumVertices - 1)
                            ReDim Preserve EntYArray(NumVertices - 1)
                            ReDim Preserve EntZArray(NumVertices - 1)

                            For counter As Integer = 0 To NumVertices - 1
                                Dim cv1 As Table_CADEntityVertices.ContentValues = vt(counter)
                                EntXArray(counter) = cv1.Easting
                                EntYArray(counter) = cv1.Northing
                                EntZArray(counter) = cv1.Elevation
                                If EntXArray(counter) < MinX Then MinX = EntXArray(counter)
                                If EntYArray(counter) < MinY Then MinY = EntYArray(counter)
                                If EntXArray(counter) > MaxX Then MaxX = EntXArray(counter)
                                If EntYArray(counter) > MaxY Then MaxY = EntYArray(counter)
                            Next

                            'get or create layer
                            Dim lName As String = "CAD"
                            Dim cl As Table_CADLayers.ContentValues
                            ' A layer id missing from the table keeps the name "CAD". EntLayerId
                            ' is then replaced by the document layer id found for that name.
                            If (cadlayers.ContainsKey(EntLayerId)) Then
                                cl = cadlayers(EntLayerId)
                                lName = cl.Name
                            Else
                                cl = New Table_CADLayers.ContentValues
                                cl.LoadDefaults(EntLayerId)
                            End If
                            EntLayerId = InOutData.LayerByName(lName, True)

                            ' Advanced for every handled entity, whatever its type, and stored as
                            ' NumeroStruttura in the geographic record built for that entity.
                            cnt += 1
                            ' Only the polyline, line and arc branches assign Ent; the point and
                            ' text branches leave it Nothing.
                            Dim Ent As CubeDoc.Types.Disegno = Nothing
                            Select Case EntType
                                ' Points only add a geographic record with two zeroed phase, week
                                ' and second slots. No drawing entity and no coordinates are
                                ' created.
                                Case 1 'POINT
                                    ContaRiserva += 1
                                    ReDim Preserve RiseravaGeografiche(ContaRiserva)
                                    ReDim Preserve RiseravaGeografiche(ContaRiserva).iFase(2)
                                    ReDim Preserve RiseravaGeografiche(ContaRiserva).Week(2)
                                    ReDim Preserve RiseravaGeografiche(ContaRiserva).Seconds(2)
                                    RiseravaGeografiche(ContaRiserva).iFase(1) = 0
                                    RiseravaGeografiche(ContaRiserva).Week(1) = 0
                                    RiseravaGeografiche(ContaRiserva).Seconds(1) = 0
                                    RiseravaGeografiche(ContaRiserva).iFase(2) = 0
                                    RiseravaGeografiche(ContaRiserva).Week(2) = 0
                                    RiseravaGeografiche(ContaRiserva).Seconds(2) = 0

                                Case 2 ' polyline
                                    ' The polyline's shape depends on EntMode: 0 and 1 copy the
                                    ' vertices, while 2, 3 and 4 derive a five-vertex closed
                                    ' outline.
                                    Ent = EntContainer.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
                                    Select Case EntMode
                                        Case 0, 1 ' EntMode:  0=polyline simbolica, 1=polyline continua
                                            ' Mode 1 forces a closed outline. A closed outline
                                            ' repeats the first vertex at the end, so a
                                            ' four-corner square becomes five vertices that end
                                            ' where they began.
                                            If (EntMode = 1) Then
                                                EntClosed = 1
                                            End If
                                            If EntClosed = 1 Then
                                                'chiudi polyline chiusa
                                                NumVertices += 1
                                                ReDim Preserve EntXArray(NumVertices - 1)
                                                ReDim Preserve EntYArray(NumVertices - 1)
                                                ReDim Preserve EntZArray(NumVertices - 1)
                                                EntXArray(NumVertices - 1) = EntXArray(0)
                                                EntYArray(NumVertices - 1) = EntYArray(0)
                                                EntZArray(NumVertices - 1) = EntZArray(0)
                                            End If

                                            Ent.Num = NumVertices

                                            ' Vertex arrays here are 1-based: size NumVertices + 1
                                            ' with slot 0 unused. This matches the geographic
                                            ' arrays sized just below.
                                            Ent.Vertex = New CubeDoc.Types.co3d(NumVertices) {} ' cube: liberare con setNum a 0
                                            ContaRiserva += 1
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva)
                                            RiseravaGeografiche(ContaRiserva).Tipo = 1
                                            RiseravaGeografiche(ContaRiserva).NumeroStruttura = cnt
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).CoordG(NumVertices)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).iFase(NumVertices)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).Week(NumVertices)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).Seconds(NumVertices)

                                            For idv As Integer = 1 To NumVertices
                                                Dim idv1 As Integer = idv - 1

                                                ' Each vertex gets latitude, longitude and altitude
                                                ' from the nearest imported GPS point, with latitude
                                                ' and longitude shifted by the planimetric offset.
                                                RicercaPunto(EntXArray(idv1), EntYArray(idv1), Latitudine, Longitudine, Altitudine)


                                                Ent.Vertex(idv).x = EntXArray(idv1)
                                                Ent.Vertex(idv).y = EntYArray(idv1)
                                                Ent.Vertex(idv).z = EntZArray(idv1)
                                                RiseravaGeografiche(ContaRiserva).CoordG(idv).Lat = Latitudine
                                                RiseravaGeografiche(ContaRiserva).CoordG(idv).Lon = Longitudine
                                                RiseravaGeografiche(ContaRiserva).CoordG(idv).Alt = Altitudine
                                                RiseravaGeografiche(ContaRiserva).iFase(idv) = 0
                                                RiseravaGeografiche(ContaRiserva).Week(idv) = 0
                                                RiseravaGeografiche(ContaRiserva).Seconds(idv) = 0
                                            Next

                                        ' Two stored points become a closed five-vertex outline.
                                        ' The points are opposite corners, and the other two
                                        ' corners lie on the perpendicular bisector, half a chord
                                        ' from the midpoint. With A = (0, 0) and B = (2, 0),
                                        ' vertex 2 is (1, 1) and vertex 4 is (1, -1), giving A,
                                        ' (1, 1), B, (1, -1), A. Both new corners take the mean
                                        ' height of A and B.
                                        Case 2    'linea tanme
                                            'creazione arco lungo 1/2 corda, raggio tangente
                                            Ent.Vertex = New CubeDoc.Types.co3d(5) {} ' cube: liberare con setNum a 0
                                            'tratto circolare
                                            'linea tanme
                                            Ent.Num = 5
                                            Ent.Vertex(1).x = EntXArray(0)
                                            Ent.Vertex(1).y = EntYArray(0)
                                            Ent.Vertex(1).z = EntZArray(0)
                                            Ent.Vertex(3).x = EntXArray(1)
                                            Ent.Vertex(3).y = EntYArray(1)
                                            Ent.Vertex(3).z = EntZArray(1)
                                            Dim zm As Double = (Ent.Vertex(1).z + Ent.Vertex(3).z) / 2

                                            Ent.Vertex(5).x = Ent.Vertex(1).x
                                            Ent.Vertex(5).y = Ent.Vertex(1).y
                                            Ent.Vertex(5).z = Ent.Vertex(1).z

                                            Ent.Vertex(4).x = (Ent.Vertex(1).x + Ent.Vertex(3).x + Ent.Vertex(3).y - Ent.Vertex(1).y) * 0.5
                                            Ent.Vertex(4).y = (Ent.Vertex(3).y + Ent.Vertex(1).y + Ent.Vertex(1).x - Ent.Vertex(3).x) * 0.5
                                            Ent.Vertex(4).z = zm

                                            Ent.Vertex(2).x = (Ent.Vertex(1).x + Ent.Vertex(3).x + Ent.Vertex(1).y - Ent.Vertex(3).y) * 0.5
                                            Ent.Vertex(2).y = (Ent.Vertex(3).y + Ent.Vertex(1).y + Ent.Vertex(3).x - Ent.Vertex(1).x) * 0.5
                                            Ent.Vertex(2).z = zm
                                            ContaRiserva += 1
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva)
                                            RiseravaGeografiche(ContaRiserva).Tipo = 1
                                            RiseravaGeografiche(ContaRiserva).NumeroStruttura = cnt
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).CoordG(5)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).iFase(5)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).Week(5)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).Seconds(5)

                                            ' Geographic corners 1 and 3 come from RicercaPunto at
                                            ' the stored points, corners 2 and 4 are offsets from
                                            ' 1 and 3, and corner 5 repeats corner 1.
                                            RicercaPunto(EntXArray(0), EntYArray(0), Latitudine, Longitudine, Altitudine)

                                            RiseravaGeografiche(ContaRiserva).CoordG(1).Lat = Latitudine
                                            RiseravaGeografiche(ContaRiserva).CoordG(1).Lon = Longitudine
                                            RiseravaGeografiche(ContaRiserva).CoordG(1).Alt = Altitudine

                                            RiseravaGeografiche(ContaRiserva).iFase(1) = 0
                                            RiseravaGeografiche(ContaRiserva).Week(1) = 0
                                            RiseravaGeografiche(ContaRiserva).Seconds(1) = 0

                                            ' Increments passed to CalcolaArcoSecondo. An east
                                            ' offset dv is multiplied by dvg / Arc and added to
                                            ' longitude; a north offset dz is multiplied by dhg /
                                            ' azimuth and added to latitude.
                                            Dim dhg As Double = 1 / 3600000
                                            Dim dvg As Double = 1 / 3600000

                                            Dim dv As Double = Ent.Vertex(2).x - Ent.Vertex(1).x
                                            Dim dz As Double = Ent.Vertex(2).y - Ent.Vertex(1).y
                                            Dim azimuth As Double

                                            Dim Arc As Double

                                            ' Evaluated at the latitude and longitude just
                                            ' returned by RicercaPunto, so the ratios belong to
                                            ' that corner's position.
                                            CalcolaArcoSecondo(Latitudine, Longitudine, dvg, dhg, Arc, azimuth)
                                            Longitudine = RiseravaGeografiche(ContaRiserva).CoordG(1).Lon + (dvg / Arc * dv)
                                            Latitudine = RiseravaGeografiche(ContaRiserva).CoordG(1).Lat + (dhg / azimuth * dz)
                                            RiseravaGeografiche(ContaRiserva).CoordG(2).Lat = Latitudine
                                            RiseravaGeografiche(ContaRiserva).CoordG(2).Lon = Longitudine
                                            RiseravaGeografiche(ContaRiserva).iFase(2) = 0
                                            RiseravaGeografiche(ContaRiserva).Week(2) = 0
                                            RiseravaGeografiche(ContaRiserva).Seconds(2) = 0

                                            RicercaPunto(EntXArray(1), EntYArray(1), Latitudine, Longitudine, Altitudine)
                                            RiseravaGeografiche(ContaRiserva).CoordG(3).Lat = Latitudine
                                            RiseravaGeografiche(ContaRiserva).CoordG(3).Lon = Longitudine
                                            RiseravaGeografiche(ContaRiserva).CoordG(3).Alt = Altitudine

                                            RiseravaGeografiche(ContaRiserva).iFase(3) = 0
                                            RiseravaGeografiche(ContaRiserva).Week(3) = 0
                                            RiseravaGeografiche(ContaRiserva).Seconds(3) = 0

                                            Dim dv1 As Double = Ent.Vertex(4).x - Ent.Vertex(3).x
                                            Dim dz1 As Double = Ent.Vertex(4).y - Ent.Vertex(3).y

                                            CalcolaArcoSecondo(Latitudine, Longitudine, dvg, dhg, Arc, azimuth)
                                            Longitudine = RiseravaGeografiche(ContaRiserva).CoordG(3).Lon + (dvg / Arc * dv1)
                                            Latitudine = RiseravaGeografiche(ContaRiserva).CoordG(3).Lat + (dhg / azimuth * dz1)
                                            RiseravaGeografiche(ContaRiserva).CoordG(4).Lat = Latitudine
                                            RiseravaGeografiche(ContaRiserva).CoordG(4).Lon = Longitudine
                                            RiseravaGeografiche(ContaRiserva).iFase(4) = 0
                                            RiseravaGeografiche(ContaRiserva).Week(4) = 0
                                            RiseravaGeografiche(ContaRiserva).Seconds(4) = 0
                                            ' The added corners take, as altitude, the mean of
                                            ' corners 1 and 3.
                                            Dim za As Double = (RiseravaGeografiche(ContaRiserva).CoordG(1).Alt + RiseravaGeografiche(ContaRiserva).CoordG(3).Alt) / 2

                                            RiseravaGeografiche(ContaRiserva).CoordG(2).Alt = za
                                            RiseravaGeografiche(ContaRiserva).CoordG(4).Alt = za

                                            RiseravaGeografiche(ContaRiserva).CoordG(5).Lat = RiseravaGeografiche(ContaRiserva).CoordG(1).Lat
                                            RiseravaGeografiche(ContaRiserva).CoordG(5).Lon = RiseravaGeografiche(ContaRiserva).CoordG(1).Lon
                                            RiseravaGeografiche(ContaRiserva).CoordG(5).Alt = RiseravaGeografiche(ContaRiserva).CoordG(1).Alt
                                            RiseravaGeografiche(ContaRiserva).iFase(5) = 0
                                            RiseravaGeografiche(ContaRiserva).Week(5) = 0
                                            RiseravaGeografiche(ContaRiserva).Seconds(5) = 0

                                        ' Three stored points build a closed four-corner outline.
                                        ' One side runs from p1 to p2, the opposite side lies on
                                        ' the line through p3 parallel to p1-p2, and the far
                                        ' corners are the projections of p2 and p1 on that line.
                                        ' When From2P returns False, nothing is filled in and the
                                        ' entity keeps five empty vertices.
                                        Case 3  ' anglesplit 3P

                                            'creazione arco solo in zona lineare, raggio tangente
                                            '3 punti:centro,dopoInizio,Fine
                                            Ent.Vertex = New CubeDoc.Types.co3d(5) {} ' cube: liberare con setNum a 0
                                            Ent.Num = 5

                                            Dim p1, p2, p3 As CubeDoc.Types.co3d
                                            p1.x = EntXArray(0)
                                            p1.y = EntYArray(0)
                                            p1.z = EntZArray(0)
                                            p2.x = EntXArray(1)
                                            p2.y = EntYArray(1)
                                            p2.z = EntZArray(1)
                                            p3.x = EntXArray(2)
                                            p3.y = EntYArray(2)
                                            p3.z = EntZArray(2)

                                            Dim joinLine As New CubeDoc.Line2D
                                            If (joinLine.From2P(p1, p2)) Then

                                                ' planeG uses the same east and north positions as
                                                ' the stored points, but heights from RicercaPunto;
                                                ' it gives the geographic altitudes of the derived
                                                ' corners. Each plane falls back to a flat plane at
                                                ' the first point's height when IsOk is False.
                                                RicercaPunto(EntXArray(0), EntYArray(0), Latitudine, Longitudine, Altitudine)

                                                Dim p1g, p2g, p3g As CubeDoc.Types.co3d
                                                p1g.x = EntXArray(0)
                                                p1g.y = EntYArray(0)
                                                p1g.z = Altitudine

                                                RicercaPunto(EntXArray(1), EntYArray(1), Latitudine, Longitudine, Altitudine)

                                                p2g.x = EntXArray(1)
                                                p2g.y = EntYArray(1)
                                                p2g.z = Altitudine

                                                RicercaPunto(EntXArray(2), EntYArray(2), Latitudine, Longitudine, Altitudine)

                                                p3g.x = EntXArray(2)
                                                p3g.y = EntYArray(2)
                                                p3g.z = Altitudine

                                                Dim planeG = New CubeDoc.Plane(p1g, p2g, p3g)
                                                If (Not planeG.IsOk) Then
                                                    planeG.fromZ(p1g.z)
                                                End If

                                                ' This plane uses the stored elevations and gives
                                                ' the drawing heights of the two derived corners.
                                                Dim plane = New CubeDoc.Plane(p1, p2, p3)
                                                If (Not plane.IsOk) Then
                                                    plane.fromZ(p1.z)
                                                End If

                                                ' project point 2 &3 on line 1-2
                                                Dim l As CubeDoc.Line2D = New CubeDoc.Line2D(joinLine)
                                                ' Copy of the p1-p2 line moved to pass through p3.
                                                ' Projecting p1 fills p3P and projecting p2 fills
                                                ' p2P, so the corners go p1, p2, p2P, p3P, p1.
                                                l.ShiftToPt(p3)
                                                Dim p2P As CubeDoc.Types.co2d
                                                Dim p3P As CubeDoc.Types.co2d
                                                l.ProjectPoint(p1, p3P)
                                                l.ProjectPoint(p2, p2P)
                                                Ent.Vertex(1).x = p1.x
                                                Ent.Vertex(1).y = p1.y
                                                Ent.Vertex(1).z = p1.z

                                                Ent.Vertex(2).x = p2.x
                                                Ent.Vertex(2).y = p2.y
                                                Ent.Vertex(2).z = p2.z

                                                Ent.Vertex(3).x = p2P.x
                                                Ent.Vertex(3).y = p2P.y
                                                Ent.Vertex(3).z = plane.ZFromXY(p2P.x, p2P.y)

                                                Ent.Vertex(4).x = p3P.x
                                                Ent.Vertex(4).y = p3P.y
                                                Ent.Vertex(4).z = plane.ZFromXY(p3P.x, p3P.y)

                                                Ent.Vertex(5).x = p1.x
                                                Ent.Vertex(5).y = p1.y
                                                Ent.Vertex(5).z = p1.z

                                                ContaRiserva += 1
                                                ReDim Preserve RiseravaGeografiche(ContaRiserva)
                                                RiseravaGeografiche(ContaRiserva).Tipo = 1
                                                RiseravaGeografiche(ContaRiserva).NumeroStruttura = cnt
                                                ReDim Preserve RiseravaGeografiche(ContaRiserva).CoordG(5)
                                                ReDim Preserve RiseravaGeografiche(ContaRiserva).iFase(5)
                                                ReDim Preserve RiseravaGeografiche(ContaRiserva).Week(5)
                                                ReDim Preserve RiseravaGeografiche(ContaRiserva).Seconds(5)

                                                RicercaPunto(EntXArray(0), EntYArray(0), Latitudine, Longitudine, Altitudine)

                                                RiseravaGeografiche(ContaRiserva).CoordG(1).Lat = Latitudine
                                                RiseravaGeografiche(ContaRiserva).CoordG(1).Lon = Longitudine
                                                RiseravaGeografiche(ContaRiserva).CoordG(1).Alt = Altitudine
                                                RiseravaGeografiche(ContaRiserva).iFase(1) = 0
                                                RiseravaGeografiche(ContaRiserva).Week(1) = 0
                                                RiseravaGeografiche(ContaRiserva).Seconds(1) = 0

                                                Dim dhg As Double = 1 / 3600000
                                                Dim dvg As Double = 1 / 3600000
                                                Dim Arc As Double
                                                Dim azimuth As Double

                                                ' Corner 4 is offset from corner 1's RicercaPunto
                                                ' result; corner 3 is offset from corner 2's result,
                                                ' which is computed later.
                                                Dim dv As Double = Ent.Vertex(4).x - Ent.Vertex(1).x
                                                Dim dz As Double = Ent.Vertex(4).y - Ent.Vertex(1).y

                                                CalcolaArcoSecondo(Latitudine, Longitudine, dvg, dhg, Arc, azimuth)
                                                Longitudine = RiseravaGeografiche(ContaRiserva).CoordG(1).Lon + (dvg / Arc * dv)
                                                Latitudine = RiseravaGeografiche(ContaRiserva).CoordG(1).Lat + (dhg / azimuth * dz)
                                                RiseravaGeografiche(ContaRiserva).CoordG(4).Lat = Latitudine
                                                RiseravaGeografiche(ContaRiserva).CoordG(4).Lon = Longitudine
                                                ' Altitudes of the derived corners are interpolated
                                                ' on planeG, not found by RicercaPunto.
                                                RiseravaGeografiche(ContaRiserva).CoordG(4).Alt = planeG.ZFromXY(Ent.Vertex(4).x, Ent.Vertex(4).y)
                                                RiseravaGeografiche(ContaRiserva).iFase(4) = 0
                                                RiseravaGeografiche(ContaRiserva).Week(4) = 0
                                                RiseravaGeografiche(ContaRiserva).Seconds(4) = 0

                                                RicercaPunto(EntXArray(1), EntYArray(1), Latitudine, Longitudine, Altitudine)

                                                RiseravaGeografiche(ContaRiserva).CoordG(2).Lat = Latitudine
                                                RiseravaGeografiche(ContaRiserva).CoordG(2).Lon = Longitudine
                                                RiseravaGeografiche(ContaRiserva).CoordG(2).Alt = Altitudine
                                                RiseravaGeografiche(ContaRiserva).iFase(2) = 0
                                                RiseravaGeografiche(ContaRiserva).Week(2) = 0
                                                RiseravaGeografiche(ContaRiserva).Seconds(2) = 0

                                                Dim dv1 As Double = Ent.Vertex(3).x - Ent.Vertex(2).x
                                                Dim dz1 As Double = Ent.Vertex(3).y - Ent.Vertex(2).y

                                                CalcolaArcoSecondo(Latitudine, Longitudine, dvg, dhg, Arc, azimuth)
                                                Longitudine = RiseravaGeografiche(ContaRiserva).CoordG(2).Lon + (dvg / Arc * dv1)
                                                Latitudine = RiseravaGeografiche(ContaRiserva).CoordG(2).Lat + (dhg / azimuth * dz1)
                                                RiseravaGeografiche(ContaRiserva).CoordG(3).Lat = Latitudine
                                                RiseravaGeografiche(ContaRiserva).CoordG(3).Lon = Longitudine
                                                RiseravaGeografiche(ContaRiserva).CoordG(3).Alt = planeG.ZFromXY(Ent.Vertex(3).x, Ent.Vertex(3).y)
                                                RiseravaGeografiche(ContaRiserva).iFase(3) = 0
                                                RiseravaGeografiche(ContaRiserva).Week(3) = 0
                                                RiseravaGeografiche(ContaRiserva).Seconds(3) = 0

                                                RiseravaGeografiche(ContaRiserva).CoordG(5).Lat = RiseravaGeografiche(ContaRiserva).CoordG(1).Lat
                                                RiseravaGeografiche(ContaRiserva).CoordG(5).Lon = RiseravaGeografiche(ContaRiserva).CoordG(1).Lon
                                                RiseravaGeografiche(ContaRiserva).CoordG(5).Alt = RiseravaGeografiche(ContaRiserva).CoordG(1).Alt
                                                RiseravaGeografiche(ContaRiserva).iFase(5) = 0
                                                RiseravaGeografiche(ContaRiserva).Week(5) = 0
                                                RiseravaGeografiche(ContaRiserva).Seconds(5) = 0
                                            End If

                                        ' Builds a closed four-corner outline centred on p1. p3 is
                                        ' first projected onto the perpendicular to p1-p2 through
                                        ' p1. Then p2 and p3 are turned half a turn about p1 (cos
                                        ' π, sin π), which gives mirror points on the far side.
                                        ' Lines parallel to the perpendicular, through p2 and
                                        ' through its mirror, carry the corners v1..v4, and v1 is
                                        ' repeated to close the outline.
                                        Case 4  ' angolo diviso no trasp

                                            Ent.Vertex = New CubeDoc.Types.co3d(5) {} ' cube: liberare con setNum a 0
                                            Ent.Num = 5

                                            Dim p1, p2, p3 As CubeDoc.Types.co3d
                                            p1.x = EntXArray(0)
                                            p1.y = EntYArray(0)
                                            p1.z = EntZArray(0)
                                            p2.x = EntXArray(1)
                                            p2.y = EntYArray(1)
                                            p2.z = EntZArray(1)
                                            p3.x = EntXArray(2)
                                            p3.y = EntYArray(2)
                                            p3.z = EntZArray(2)

                                            RicercaPunto(EntXArray(0), EntYArray(0), Latitudine, Longitudine, Altitudine)

                                            Dim p1g, p2g, p3g As CubeDoc.Types.co3d
                                            p1g.x = EntXArray(0)
                                            p1g.y = EntYArray(0)
                                            p1g.z = Altitudine

                                            RicercaPunto(EntXArray(1), EntYArray(1), Latitudine, Longitudine, Altitudine)

                                            p2g.x = EntXArray(1)
                                            p2g.y = EntYArray(1)
                                            p2g.z = Altitudine

                                            RicercaPunto(EntXArray(2), EntYArray(2), Latitudine, Longitudine, Altitudine)

                                            p3g.x = EntXArray(2)
                                            p3g.y = EntYArray(2)
                                            p3g.z = Altitudine

                                            ' Built before the From2P check, so geographic
                                            ' altitudes are available even when the drawing
                                            ' corners are not computed.
                                            Dim planeG = New CubeDoc.Plane(p1g, p2g, p3g)
                                            If (Not planeG.IsOk) Then
                                                planeG.fromZ(p1g.z)
                                            End If

                                            Dim joinLine As New CubeDoc.Line2D
                                            If (joinLine.From2P(p1, p2)) Then
                                                Dim plane = New CubeDoc.Plane(p1, p2, p3)
                                                If (Not plane.IsOk) Then
                                                    plane.fromZ(p1.z)
                                                End If

                                                Dim perpLine As CubeDoc.Line2D = New CubeDoc.Line2D(joinLine)
                                                perpLine.PerpendicularFromP(p1)
                                                ' Projects p3 in place; from here on p3 is its foot
                                                ' on the perpendicular through p1.
                                                perpLine.ProjectPoint(p3, p3)

                                                ' punti ruotati di 180 gradi attorno al primo punto
                                                Dim p2R As CubeDoc.Types.co2d
                                                Dim p3R As CubeDoc.Types.co2d
                                                p2R.x = it.brivelix.math.AngleUtils.XRotD(p2.x, p2.y, p1.x, p1.y, Math.Cos(Math.PI), Math.Sin(Math.PI))
                                                p2R.y = it.brivelix.math.AngleUtils.YRotD(p2.x, p2.y, p1.x, p1.y, Math.Cos(Math.PI), Math.Sin(Math.PI))
                                                p3R.x = it.brivelix.math.AngleUtils.XRotD(p3.x, p3.y, p1.x, p1.y, Math.Cos(Math.PI), Math.Sin(Math.PI))
                                                p3R.y = it.brivelix.math.AngleUtils.YRotD(p3.x, p3.y, p1.x, p1.y, Math.Cos(Math.PI), Math.Sin(Math.PI))

                                                ' l1 passes through p2 and l2 through its mirror.
                                                ' Projecting p3 and its mirror onto both gives the
                                                ' four corners in drawing order.
                                                Dim l1 As CubeDoc.Line2D = New CubeDoc.Line2D(perpLine)
                                                l1.ShiftToPt(p2)
                                                Dim l2 As CubeDoc.Line2D = New CubeDoc.Line2D(perpLine)
                                                l2.ShiftToPt(p2R)

                                                Dim v1, v2, v3, v4 As CubeDoc.Types.co3d
                                                l1.ProjectPoint(p3, v1)
                                                l1.ProjectPoint(p3R, v2)
                                                l2.ProjectPoint(p3R, v3)
                                                l2.ProjectPoint(p3, v4)
                                                ' Drawing heights of the corners come from the plane
                                                ' through the stored points.
                                                v1.z = plane.ZFromXY(v1.x, v1.y)
                                                v2.z = plane.ZFromXY(v2.x, v2.y)
                                                v3.z = plane.ZFromXY(v3.x, v3.y)
                                                v4.z = plane.ZFromXY(v4.x, v4.y)

                                                Ent.Vertex(1).x = v1.x
                                                Ent.Vertex(1).y = v1.y
                                                Ent.Vertex(1).z = v1.z
                                                Ent.Vertex(2).x = v2.x
                                                Ent.Vertex(2).y = v2.y
                                                Ent.Vertex(2).z = v2.z
                                                Ent.Vertex(3).x = v3.x
                                                Ent.Vertex(3).y = v3.y
                                                Ent.Vertex(3).z = v3.z
                                                Ent.Vertex(4).x = v4.x
                                                Ent.Vertex(4).y = v4.y
                                                Ent.Vertex(4).z = v4.z
                                                Ent.Vertex(5).x = v1.x
                                                Ent.Vertex(5).y = v1.y
                                                Ent.Vertex(5).z = v1.z
                                            End If

                                            ' The geographic record is added whether or not From2P
                                            ' succeeded. All five corners are offset from a single
                                            ' RicercaPunto result at p1, and their altitudes come
                                            ' from planeG.
                                            ContaRiserva += 1
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva)
                                            RiseravaGeografiche(ContaRiserva).Tipo = 1
                                            RiseravaGeografiche(ContaRiserva).NumeroStruttura = cnt
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).CoordG(5)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).iFase(5)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).Week(5)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).Seconds(5)

                                            RicercaPunto(EntXArray(0), EntYArray(0), Latitudine, Longitudine, Altitudine)

                                            Dim dhg As Double = 1 / 3600000
                                            Dim dvg As Double = 1 / 3600000
                                            Dim azimuth As Double
                                            Dim Arc As Double

                                            CalcolaArcoSecondo(Latitudine, Longitudine, dvg, dhg, Arc, azimuth)

                                            For idv As Integer = 1 To 5

                                                ' Offsets are measured from p1 for every corner,
                                                ' including the closing one.
                                                Dim dv As Double = Ent.Vertex(idv).x - p1.x
                                                Dim dz As Double = Ent.Vertex(idv).y - p1.y

                                                Dim longitudineN As Double = Longitudine + ((dvg / Arc) * dv)
                                                Dim latitudineN As Double = Latitudine + ((dhg / azimuth) * dz)

                                                RiseravaGeografiche(ContaRiserva).CoordG(idv).Lat = latitudineN
                                                RiseravaGeografiche(ContaRiserva).CoordG(idv).Lon = longitudineN
                                                RiseravaGeografiche(ContaRiserva).CoordG(idv).Alt = planeG.ZFromXY(Ent.Vertex(idv).x, Ent.Vertex(idv).y)
                                                RiseravaGeografiche(ContaRiserva).iFase(idv) = 0
                                                RiseravaGeografiche(ContaRiserva).Week(idv) = 0
                                                RiseravaGeografiche(ContaRiserva).Seconds(idv) = 0
                                            Next

                                    End Select


                                ' Circles are stored as Line entities, with the centre in vertex 1
                                ' and the radius in vertex 2's x. The geographic record holds only
                                ' the centre.
                                Case 3 ' linea
                                    Ent = EntContainer.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
                                    Ent.Vertex = New CubeDoc.Types.co3d(2) {}
                                    Ent.Num = 2
                                    ContaRiserva += 1
                                    ReDim Preserve RiseravaGeografiche(ContaRiserva)
                                    RiseravaGeografiche(ContaRiserva).Tipo = 1
                                    RiseravaGeografiche(ContaRiserva).NumeroStruttura = cnt
                                    Select Case EntMode
                                        ' Two-point circle: the centre is the first vertex and the
                                        ' radius is the distance to the second. For example, (10,
                                        ' 10) and (13, 14) give radius 5. The extents widen to the
                                        ' square that bounds the circle.
                                        Case 0 ' 2p circle
                                            Ent.Vertex(1).x = EntXArray(0)
                                            Ent.Vertex(1).y = EntYArray(0)
                                            Ent.Vertex(1).z = EntZArray(0)

                                            Dim dv As Double = EntXArray(0) - EntXArray(1)
                                            Dim dz As Double = EntYArray(0) - EntYArray(1)
                                            Dim radius As Double = Math.Sqrt(dv * dv + dz * dz)
                                            Ent.Vertex(2).x = radius

                                            If ((EntXArray(0) - radius) < MinX) Then MinX = EntXArray(0) - radius
                                            If ((EntYArray(0) - radius) < MinY) Then MinY = EntYArray(0) - radius
                                            If ((EntXArray(0) + radius) > MaxX) Then MaxX = EntXArray(0) + radius
                                            If ((EntYArray(0) + radius) > MaxY) Then MaxY = EntYArray(0) + radius

                                            ' A single geographic slot, for the centre only.
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).CoordG(1)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).iFase(1)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).Week(1)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).Seconds(1)
                                            RicercaPunto(EntXArray(0), EntYArray(0), Latitudine, Longitudine, Altitudine)
                                            RiseravaGeografiche(ContaRiserva).CoordG(1).Lat = Latitudine
                                            RiseravaGeografiche(ContaRiserva).CoordG(1).Lon = Longitudine
                                            RiseravaGeografiche(ContaRiserva).CoordG(1).Alt = Altitudine
                                            RiseravaGeografiche(ContaRiserva).iFase(1) = 0
                                            RiseravaGeografiche(ContaRiserva).Week(1) = 0
                                            RiseravaGeografiche(ContaRiserva).Seconds(1) = 0
                                        Case 1 ' 3p circle
                                            Dim Raggio As Double
                                            Dim Ant As Boolean
                                            Dim Cw As Boolean
                                            Dim XcC, YcC, XPf, YPf As Double
                                            ' CreaArco gives the circle through the three points:
                                            ' centre XcC, YcC and radius Raggio.
                                            Call Geodesia.CreaArco(Raggio, EntXArray(0), EntYArray(0), EntXArray(1), EntYArray(1), EntXArray(2), EntYArray(2), Ant, Cw, XPf, YPf, XcC, YcC)
                                            Ent.Vertex(1).x = XcC
                                            Ent.Vertex(1).y = YcC
                                            Ent.Vertex(1).z = EntZArray(0)
                                            Ent.Vertex(2).x = Raggio

                                            If ((XcC - Raggio) < MinX) Then MinX = XcC - Raggio
                                            If ((YcC - Raggio) < MinY) Then MinY = YcC - Raggio
                                            If ((XcC + Raggio) > MaxX) Then MaxX = XcC + Raggio
                                            If ((YcC + Raggio) > MaxY) Then MaxY = YcC + Raggio

                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).CoordG(1)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).iFase(1)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).Week(1)
                                            ReDim Preserve RiseravaGeografiche(ContaRiserva).Seconds(1)
                                            RicercaPunto(XcC, YcC, Latitudine, Longitudine, Altitudine)
                                            RiseravaGeografiche(ContaRiserva).CoordG(1).Lat = Latitudine
                                            RiseravaGeografiche(ContaRiserva).CoordG(1).Lon = Longitudine
                                            RiseravaGeografiche(ContaRiserva).CoordG(1).Alt = Altitudine
                                            RiseravaGeografiche(ContaRiserva).iFase(1) = 0
                                            RiseravaGeografiche(ContaRiserva).Week(1) = 0
                                            RiseravaGeografiche(ContaRiserva).Seconds(1) = 0
                                    End Select

                                Case 4 ' arco

                                    ' Arc from three points via CreaArco. Vertex 1 holds the
                                    ' centre and the first height; vertex 2 holds the radius, then
                                    ' XPf and YPf in its y and z. Here the extents are widened
                                    ' only by the raw vertices, not by the radius.
                                    Ent = EntContainer.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Arc)

                                    Ent.Vertex = New CubeDoc.Types.co3d(2) {}
                                    Ent.Num = 2

                                    Dim Raggio As Double
                                    Dim Ant As Boolean
                                    Dim Cw As Boolean
                                    Dim XcC, YcC, XPf, YPf As Double
                                    Call Geodesia.CreaArco(Raggio, EntXArray(0), EntYArray(0), EntXArray(1), EntYArray(1), EntXArray(2), EntYArray(2), Ant, Cw, XPf, YPf, XcC, YcC)
                                    Ent.Vertex(1).x = XcC
                                    Ent.Vertex(1).y = YcC
                                    Ent.Vertex(1).z = EntZArray(0)
                                    Ent.Vertex(2).x = Raggio
                                    Ent.Vertex(2).y = XPf
                                    Ent.Vertex(2).z = YPf
                                    ContaRiserva += 1
                                    ReDim Preserve RiseravaGeografiche(ContaRiserva)
                                    RiseravaGeografiche(ContaRiserva).Tipo = 1
                                    RiseravaGeografiche(ContaRiserva).NumeroStruttura = cnt
                                    ReDim Preserve RiseravaGeografiche(ContaRiserva).CoordG(1)
                                    ReDim Preserve RiseravaGeografiche(ContaRiserva).iFase(1)
                                    ReDim Preserve RiseravaGeografiche(ContaRiserva).Week(1)
                                    ReDim Preserve RiseravaGeografiche(ContaRiserva).Seconds(1)
                                    RicercaPunto(XcC, YcC, Latitudine, Longitudine, Altitudine)
                                    RiseravaGeografiche(ContaRiserva).CoordG(1).Lat = Latitudine
                                    RiseravaGeografiche(ContaRiserva).CoordG(1).Lon = Longitudine
                                    RiseravaGeografiche(ContaRiserva).CoordG(1).Alt = Altitudine
                                    RiseravaGeografiche(ContaRiserva).iFase(1) = 0
                                    RiseravaGeografiche(ContaRiserva).Week(1) = 0
                                    RiseravaGeografiche(ContaRiserva).Seconds(1) = 0
                                ' Text entities produce neither a drawing entity nor a geographic
                                ' record.
                                Case 5 ' text

                            End Select

                            ' Only entities created above get the converted colour, the document
                            ' layer id and the entity name.
                            If (Not (IsNothing(Ent))) Then
                                'applica il colore

                                Ent.Colore = rito.fromCubeAtoPCcolor(CShort(EntColorId))
                                Ent.Layer = CShort(EntLayerId)

                                Ent.StriNomi = EntName

                            End If


                        End If

                    End If 'If deleted or not
                End While
            End If 'has rows
        End If 'tabelle esistono
        ' Still Nothing when the CAD tables were absent.
        If Not (IsNothing(dataReader_VL)) Then
            dataReader_VL.Close()
        End If

        ' Readers are closed before the connection is closed and disposed.
        dbconn.Close()

        dbconn.Dispose()

        ' Mean height is the accumulated sum divided by the number of stored heights. With a zero
        ' count, QuotaMedia is left undivided.
        If (ctqm > 0) Then
            QuotaMedia = QuotaMedia / ctqm
        End If


        ' The mean height goes into the book's OndulMedia as a Single.
        LibrettiMisure(totlib).OndulMedia = CSng(QuotaMedia)

        Return True
    End Function
    ''''''''''''
    ''''''''''''

    Public Sub RicercaPunto(ByVal Est As Double, ByVal Nord As Double, ByRef Latitudine As Double, ByRef Longitudine As Double, ByRef Altitudine As Double)
        ' Finds the stored point of book totlib nearest to Est, Nord by squared planimetric
        ' distance; heights are not compared. It returns that point's latitude, longitude and
        ' altitude, with latitude and longitude shifted by the remaining east and north offset. An
        ' exact match returns its values unshifted. On ties the first point found is kept,
        ' scanning stations and then slots from 1.
        Dim rX As Double
        Dim rY As Double

        Dim rX1 As Double
        Dim a0 As Double
        Dim b0 As Double

        'Cerco il punto col minimo scostamendo su tutti i punti, sia plano che altimetrico
        Dim xT As Integer = LibrettiMisure(totlib).PuntiGPS.GetUpperBound(0)
        Dim i As Integer
        Dim j As Integer
        Dim jj As Integer


        For i = 1 To xT
            ' Upper bound of gpsNomiP is the station's point count, since slot 0 is unused.
            jj = LibrettiMisure(totlib).PuntiGPS(i).gpsNomiP.GetUpperBound(0)
            For j = 1 To jj
                rX = Est - LibrettiMisure(totlib).PuntiGPS(i).gpsCoord(j).x
                rY = Nord - LibrettiMisure(totlib).PuntiGPS(i).gpsCoord(j).y

                ' Exact equality of both coordinates ends the search without any shift.
                If ((rX = 0) And (rY = 0)) Then
                    Latitudine = LibrettiMisure(totlib).PuntiGPS(i).gpsCoordg(j).Lat
                    Longitudine = LibrettiMisure(totlib).PuntiGPS(i).gpsCoordg(j).Lon
                    Altitudine = LibrettiMisure(totlib).PuntiGPS(i).gpsCoordg(j).Alt
                    Return
                End If
                ' The squared distance is enough for comparison, so no square root is taken.
                Dim d1 As Double = rX * rX + rY * rY

                ' The first point scanned seeds the best distance; later points replace it only
                ' when strictly closer.
                If ((i = 1) And (j = 1)) Then
                    rX1 = d1
                    a0 = rX
                    b0 = rY
                    Latitudine = LibrettiMisure(totlib).PuntiGPS(i).gpsCoordg(j).Lat
                    Longitudine = LibrettiMisure(totlib).PuntiGPS(i).gpsCoordg(j).Lon
                    Altitudine = LibrettiMisure(totlib).PuntiGPS(i).gpsCoordg(j).Alt
                ElseIf (d1 < rX1) Then
                    rX1 = d1
                    a0 = rX
                    b0 = rY
                    Latitudine = LibrettiMisure(totlib).PuntiGPS(i).gpsCoordg(j).Lat
                    Longitudine = LibrettiMisure(totlib).PuntiGPS(i).gpsCoordg(j).Lon
                    Altitudine = LibrettiMisure(totlib).PuntiGPS(i).gpsCoordg(j).Alt
                End If
            Next j
        Next i

        ' Turns the offset from the nearest point into degrees. With a0 = 2 east, longitude moves
        ' by 2 × dvg / hmp, where hmp and amp come from CalcolaArcoSecondo at the nearest point's
        ' position. Altitude is returned without adjustment.
        Dim dhg As Double = 1 / 3600000
        Dim dvg As Double = 1 / 3600000

        Dim amp, hmp As Double
        CalcolaArcoSecondo(Latitudine, Longitudine, dvg, dhg, hmp, amp)
        Longitudine = Longitudine + (dvg / hmp * a0)
        Latitudine = Latitudine + (dhg / amp * b0)

    End Sub

    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click
        ' Stops with a warning when no file has been chosen.
        If (Me.txt_file.Text.Trim = "") Then
            MessageBox.Show(MsgLoader.GetMsg(10012), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim doc = getActiveDocument()

        ' Reads the reference-system parameters. rs is changed and written back only in the
        ' datum/projection branch.
        doc.GetLayers()
        Dim ref As CubeDoc.CubeRefSys = doc.GetRefSys
        Dim rs = ref.GetRefSysParams(True)

        ' The symbology dialog runs before the import, so DefinisceSimbolo and the point fields
        ' have their layers, colours, symbols and font. Its result is not checked, so closing it
        ' still lets the import proceed.
        Dim Formfe As New CaratteristichePuntiGPS.frm_caratteristichePuntiGPS(doc)

        Formfe.ShowDialog()

        NomeFonteTXT = Formfe.NomeFonteTXT
        DimSimboliTopo = Formfe.DimSimboliTopo
        DimTestiFonte = Formfe.DimTestiFonte
        ColoreTestiFonte = Formfe.ColoreTestiFonte
        LayerFixed = Formfe.LayerFixed
        LayerFloat = Formfe.LayerFloat
        LayerSbas = Formfe.LayerSbas
        LayerDgps = Formfe.LayerDgps
        LayerSingle = Formfe.LayerSingle
        LayerPPP = Formfe.LayerPPP
        ColoreFixed = Formfe.ColoreFixed
        ColoreFloat = Formfe.ColoreFloat
        ColoreSbas = Formfe.ColoreSbas
        ColoreDgps = Formfe.ColoreDgps
        ColoreSingle = Formfe.ColoreSingle
        ColorePPP = Formfe.ColorePPP
        NumeroSimboloFixed = Formfe.NumeroSimboloFixed
        NumeroSimboloFloat = Formfe.NumeroSimboloFloat
        NumeroSimboloSbas = Formfe.NumeroSimboloSbas
        NumeroSimboloDGps = Formfe.NumeroSimboloDGps
        NumeroSimboloSingle = Formfe.NumeroSimboloSingle
        NumeroSimboloPPP = Formfe.NumeroSimboloPPP
        PrevalenzaFieldBook = Formfe.PrevalenzaFieldBook
        ' The dialog is closed and disposed only after its values are copied.
        Formfe.Close()
        Formfe.Dispose()

        ' False from LeggeSQL (the point tables could not be loaded) cancels and hides the form.
        If Not LeggeSQL() Then
            Annulla = True
            Me.Hide()
            Exit Sub
        End If


        ' Coordinates defined in the field are kept as imported; only the view scaling is
        ' refreshed from the extents.
        If Me.RadioButtonCoordinateDefiniteInCampo.Checked Then
            FattoreScalaPixel() 'questa funzione setta correttamente gli attributi  minx e max x etc
            Me.Hide()
            Exit Sub
        End If

        If Me.RadioButtonDatumProiezione.Checked Then
            ' A local reference system is switched to predefined, with default parameters, before
            ' the datum dialog opens. VerificaSistemaRiferimento receives the Latitudine and
            ' Longitudine fields as last written during the import.
            If rs.refSysType = CubeDoc.CubeRefSys.RefSysTypeEnum.rstLocal Then
                rs.refSysType = CubeDoc.CubeRefSys.RefSysTypeEnum.rstPredefined
                rs.InitPredefinedParams()
            End If
            Geodesia.VerificaSistemaRiferimento(rs.gps_predef, Latitudine, Longitudine)
            Dim Params As New Frm_refDatum.RefDatumDlgParams
            Params.SistemaRiferimento = rs.gps_predef


            ' DaDoveViene tells the datum dialog which import opened it. Cancelling there cancels
            ' the whole import.
            Dim F As New Frm_refDatum(Params)
            F.DaDoveViene = "CubeA"

            F.ShowDialog()
            If F.Annulla = True Then
                F.Close()
                F.Dispose()
                Annulla = True
                Me.Hide()
                Exit Sub
            End If
            F.Close()
            F.Dispose()
            ' The system chosen in the dialog is written back into the document before the
            ' coordinates of book totlib are transformed. A failed transformation cancels.
            rs.gps_predef = Params.SistemaRiferimento
            ref.SetRefSysParams(rs)

            Me.Cursor = Cursors.WaitCursor
            If Not TrasformaCoordinate(totlib) Then
                Me.Cursor = Cursors.Default
                Annulla = True
                Me.Hide()
                Exit Sub
            End If
            Me.Cursor = Cursors.Default
            Me.Hide()

            Exit Sub
        End If
        Dim LocalPt As CubeDoc.GeoPlusLocalsPtList = New CubeDoc.GeoPlusLocalsPtList()

        ' Local system: every station point is listed with its name, geographic and local
        ' coordinates, edited in frm_Locale, then read back.
        If Me.RadioButtonSistemaLocale.Checked Then ' sistema locale
            Dim rPtRec As CubeDoc.GeoPlusLocalsPtList.GeoPlusLocalsPtRec
            Me.Cursor = Cursors.WaitCursor
            Dim North, East As Double
            Dim i As Integer
            Dim j As Integer
            Dim jj As Integer
            AllPoint = 0
            ' Collects points station by station, from slot 1 upwards, skipping slot 0.
            For i = 1 To LibrettiMisure(totlib).PuntiGPS.GetUpperBound(0)
                jj = LibrettiMisure(totlib).PuntiGPS(i).gpsNomiP.GetUpperBound(0)
                For j = 1 To jj
                    AllPoint += 1
                    rPtRec = LocalPt.AddNewPtAndGetRefToIt()
                    rPtRec.name = LibrettiMisure(totlib).PuntiGPS(i).gpsNomiP(j)
                    rPtRec.geo = LibrettiMisure(totlib).PuntiGPS(i).gpsCoordg(j)
                    rPtRec.loc = LibrettiMisure(totlib).PuntiGPS(i).gpsCoord(j)
                Next j
            Next i
            Me.Cursor = Cursors.Default
            Dim F As New ArchPunti.frm_Locale(False, doc, LocalPt)

            F.ShowDialog()
            Dim doAnnulla As Boolean = F.Annulla
            F.Close()
            F.Dispose()
            If (doAnnulla) Then
                Annulla = True
                Me.Hide()
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor
            ' The second pass must visit stations and points in the same order as the first,
            ' because GetAt uses the running AllPoint - 1 as its index into LocalPt. The extents
            ' are rebuilt from scratch.
            AllPoint = 0
            FattoMinMax = False
            For i = 1 To LibrettiMisure(totlib).PuntiGPS.GetUpperBound(0)
                jj = LibrettiMisure(totlib).PuntiGPS(i).gpsNomiP.GetUpperBound(0)
                For j = 1 To jj

                    AllPoint += 1
                    rPtRec = LocalPt.GetAt(AllPoint - 1, False)
                    East = rPtRec.loc.x
                    North = rPtRec.loc.y
                    LibrettiMisure(totlib).PuntiGPS(i).gpsCoord(j).x = East
                    LibrettiMisure(totlib).PuntiGPS(i).gpsCoord(j).y = North
                    ' The antenna height is subtracted from the returned height: 105.0 with a 1.8
                    ' antenna gives 103.2.
                    LibrettiMisure(totlib).PuntiGPS(i).gpsCoord(j).z = rPtRec.loc.z - LibrettiMisure(totlib).PuntiGPS(i).gpsHantenna(j)

                    If (FattoMinMax = False) Then
                        MinX = East
                        MaxX = East
                        MinY = North
                        MaxY = North
                        FattoMinMax = True
                    End If

                    If (East < MinX) Then MinX = East
                    If (North < MinY) Then MinY = North
                    If (East > MaxX) Then MaxX = East
                    If (North > MaxY) Then MaxY = North

                Next j
            Next i

            ' Recomputes the view scaling from the rebuilt extents.
            FattoreScalaPixel() 'questa funzione setta correttamente gli attributi  minx e max x etc
            Me.Cursor = Cursors.Default


            Me.Hide()
            Exit Sub
        End If

        ' The work reference system only hides the form; that option is disabled on load.
        If Me.RadioButtonSistRefLavoro.Checked Then 'sistema rif Lavoro che è gia in Utm
            Me.Hide()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub FrmImpCubeA_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Defaults: field coordinates selected, CheckBoxGeoTif ticked, the work-system option
        ' disabled, and captions loaded from the message table.
        Me.RadioButtonCoordinateDefiniteInCampo.Checked = True
        Me.CheckBoxGeoTif.Checked = True
        Me.RadioButtonSistRefLavoro.Enabled = False

        ApplicaMessaggi()
        ' Default leap-second value. LeggeSQL adds whatever number is in this box to every GPS
        ' start and end time.
        txt_LeapSeconds.Text = "18"
    End Sub

    Private Sub FrmImpCubeA_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Paints a white band 60 pixels tall across the client width, with the GPS icon drawn 47
        ' by 53 at (10, 4). The instruction label's background is set to match the band.
        Dim BrZp As New SolidBrush(Color.White)
        e.Graphics.FillRectangle(BrZp, 0, 0, Me.ClientRectangle.Width, 60)

        lbl_istruz.BackColor = BrZp.Color

        e.Graphics.DrawImage(My.Resources.GPS48, 10, 4, 47, 53)
        BrZp.Dispose()
    End Sub

    Private Sub btnSelFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelFile.Click
        Dim ofd As New OpenFileDialog


        ofd.FileName = ""
        ' The filter lists .pd files only.
        ofd.Filter = MsgLoader.GetMsg(1338) & " (*.PD)|*.pd" ' "Cube-a  files (*.PD)|*.pd"
        If ofd.ShowDialog() = DialogResult.OK Then
            txt_file.Text = ofd.FileName
        End If
        ofd.Dispose()
        ' Runs after the dialog even when it was cancelled, using whatever path is already in the
        ' box.
        If Not (txt_file.Text.Trim = "") Then
            Dim taName As String = Me.txt_file.Text.Trim
            ' Splits at the last backslash, slash or colon. "C:\Jobs\job.pd" gives the working
            ' folder "C:\Jobs\", saved in the settings with its trailing separator, and taName
            ' "job.pd".
            For i = Len(txt_file.Text.Trim) To 1 Step -1
                If (Mid(txt_file.Text.Trim, i, 1) = Chr(92)) Or (Mid(txt_file.Text.Trim, i, 1) = "/") Or (Mid(txt_file.Text.Trim, i, 1) = Chr(58)) Then
                    CartellaLavoroAttuale = Mid(txt_file.Text.Trim, 1, i)
                    My.Settings.CartellaLavoroAttuale = CartellaLavoroAttuale
                    taName = Mid(txt_file.Text.Trim, i + 1)
                    Exit For
                End If
            Next i


            ' Compares the chosen name with existing book titles, ignoring case. On a match the
            ' user either refuses, which cancels and hides the form, or agrees, and that book is
            ' deleted through CancellaLavoro. Only the first match is handled.
            For i = 1 To LibrettiMisure.GetUpperBound(0)
                If (String.Compare(LibrettiMisure(i).Titolo, taName, True) = 0) Then
                    ' chiesta di sostituzione
                    If (MessageBox.Show(MsgLoader.GetMsg(1579) & " - " & MsgLoader.GetMsg(40273) & " " & LibrettiMisure(i).Titolo & "?", MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No) Then
                        Annulla = True
                        Exit For
                    End If
                    Dim inoutD As New InOutData
                    inoutD.CancellaLavoro(CShort(i), True)
                    Exit For
                End If
            Next i
            ' A refused replacement hides the form at once, and Annulla stays True.
            If Annulla = True Then
                Me.Hide()
            End If
        End If
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnnulla.Click
        ' Cancel only flags Annulla and hides the form; it does not close it, so its fields stay
        ' readable.
        Annulla = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Fills captions and the window title from the message table by number.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        RadioButtonSistRefLavoro.Text = MsgLoader.GetMsg(10013)
        Me.Text = MsgLoader.GetMsg(10000)
        lbl_istruz.Text = MsgLoader.GetMsg(10001)
        RadioButtonSistemaLocale.Text = MsgLoader.GetMsg(10003)
        RadioButtonDatumProiezione.Text = MsgLoader.GetMsg(10004)
        LabelFileSQL.Text = MsgLoader.GetMsg(10002)
        RadioButtonCoordinateDefiniteInCampo.Text = MsgLoader.GetMsg(10005)
        btnAvanti.Text = MsgLoader.GetMsg(10006)
        btnAnnulla.Text = MsgLoader.GetMsg(10007)
        CheckBoxGeoTif.Text = MsgLoader.GetMsg(10011)
    End Sub
End Class
