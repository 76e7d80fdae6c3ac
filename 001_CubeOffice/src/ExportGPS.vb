' Exports the GPS survey data held in var_global.LibrettiMisure, together with the active
' document's topographic points and, optionally, its drawing entities, to one of three formats
' chosen by the what field. The formats are a SQLite database (.pd), an RW5 text file with an
' optional binary .crd companion, and a binary .gps file. doExport first checks that there is
' data, then configures and shows frmExportGPS and reads the chosen paths from it. A first Select
' Case opens the output and writes each format's header, the field book loop then writes one
' record per named GPS entry, and the entity loop and the final close follow. The writers and
' connection opened in that first Select Case (F0, bw, Fso, con, cmd) are shared by every later
' step, so that order must be kept. ScriveStringaGeoGis writes length-prefixed strings for the
' binary format, and fromPCtoCubeAcolor maps document colour indices to database colour IDs.
Imports System.Data.SQLite


Public Class ExportGPS
    ''' <summary>
    ''' Must be set before doExport and must not be Nothing, because the first statement calls
    ''' ToLower on it and stores the result back, so the field is left lowercased after the call.
    ''' Only "cubeaout", "rw5out" and "geogisout" select an output.
    ''' </summary>
    Public what As String

    ''' <summary>
    ''' Result of doExport. Failed is returned when there is no field book data or the old .pd file
    ''' cannot be deleted, and cancelled when the dialog is dismissed. Exceptions raised while
    ''' writing are rethrown instead of being turned into failed.
    ''' </summary>
    Enum ExportGPSResult
        succeeded = 0
        failed = 1
        cancelled = 2
    End Enum

    ''' <summary>
    ''' Runs the whole export in one pass: check, dialog, open the output and write its header, then
    ''' topo points, GPS entries and entities, then close. The output handles opened early are used
    ''' by every later step.
    ''' </summary>
    Public Function doExport() As ExportGPSResult

        what = what.ToLower()
        ' The three document collections serve different steps: layers feed the .gps layer table
        ' and the CAD layer rows, topo points feed the .crd and the Point table, and entities feed
        ' the CAD entity rows.
        Dim doc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim layer_P1 As CubeDoc.CubeLayers = doc.GetLayers()
        Dim punto_P1 As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()
        Dim entdis_P1 As CubeDoc.CubeEntDisPianta = doc.GetEntDisPianta()
        Dim errore As Boolean = False

        ' Most of these locals are assigned inside the loops and keep their last value between
        ' iterations. AntH and Basenome rely on this to remember the previous antenna height and
        ' the previous base.
        Dim ImportoDWG As Boolean
        Dim FileDWG As String
        Dim FileBinary As String
        Dim NomeFile As String
        Dim FileCRD As String
        Dim CRDmode As Boolean

        Dim header As String

        Dim I As Integer
        Dim A As Integer
        Dim B As Integer
        Dim NumGpsPunti As Integer

        Dim AntH As Double
        Dim th As String
        Dim tm As String
        Dim ts As String
        Dim tds As String
        Dim lonh As String
        Dim lonm As String
        Dim lons As String
        Dim londs As String
        Dim Lon_GB As Double
        Dim kk As Integer

        Dim NomePunto As String
        Dim CodePunto As String
        Dim semiassemagg As Double
        Dim Latitude As Double
        Dim Longitude As Double
        Dim ellipsHeight As Double
        Dim nord_as As Double
        Dim est_as As Double
        Dim zp As Double
        Dim GpsSati As Short
        Dim Nords As Double
        Dim EOs As Double
        Dim ort As Double
        Dim PDOP As Double
        Dim HDOP As Double
        Dim VDOP As Double
        Dim TDOP As Double
        Dim GDOP As Double
        Dim gpshant As Double
        Dim Base As String
        Dim Basenome As String
        Dim xBase As Double
        Dim yBase As Double
        Dim zBase As Double
        Dim LatitudeB As Double
        Dim LongitudeB As Double
        Dim ellipsHeightB As Double
        Dim xB As Double
        Dim yB As Double
        Dim epoch_inizio As Short
        Dim secondi_inizio As Double
        Dim epoch_fine As Short
        Dim secondi_fine As Double
        Dim combinazione As String
        Dim anno_inizio As Integer
        Dim mese_inizio As Integer
        Dim giorno_inizio As Integer
        Dim ora_inizio As Integer
        Dim minuto_inizio As Integer
        Dim secondo_inizio As Double
        Dim secondo_inizio_a As Integer
        Dim NomeStrum As String

        Dim DataFlag As String
        Dim NomeStrG As String
        Dim xutm As Double
        Dim yutm As Double
        Dim zz As Double

        Dim N_ent_s As Integer
        Dim pg As Short

        ' Index 0 of LibrettiMisure is never read, because every loop starts at 1, so an upper
        ' bound of 0 means no field book. If the array is Nothing, GetUpperBound throws and the
        ' Catch marks the same error. The cubeaout format skips this test because topo points
        ' alone can fill the database.
        Try
            If what <> "cubeaout" AndAlso var_global.LibrettiMisure.GetUpperBound(0) = 0 Then
                errore = True
            End If
        Catch ex As Exception
            errore = True
        End Try

        ' Shows the warning and returns failed before the dialog is shown, so the form is left
        ' untouched.
        If errore Then
            MessageBox.Show(MsgLoader.GetMsg(812), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            rito.Cursor = Cursors.Default
            Return ExportGPSResult.failed
        End If

        ' Baseline setup that hides the raw data controls, shows the transfer panel and selects
        ' "all". The per-format Select Case below then overrides what differs.
        With frmExportGPS
            .Text = MsgLoader.GetMsg(813)
            .LabelEzSurv.Visible = False   'ponendo un'etichetta, il campo di testo ed il tasto visible false
            .txt_file_ezSurv.Visible = False   'non appaiono nella maschera
            .btnSelRawData.Visible = False 'invece le prossime due possono essere true
            .PanelTrasferimenti.Visible = True
            .rdb_all.Checked = True
            .PanelCRD.Visible = False 'qui pannello CRD non visibile perche' fileformat != RW5
        End With

        Dim extens As String = Nothing
        ' Each format sets its own instruction text, save filter and default extension. Only
        ' rw5out shows the raw data file selector and the CRD panel, starting with CRD unchecked,
        ' and hides the transfer panel.
        Select Case what
            Case "cubeaout"
                With frmExportGPS
                    .lbl_istruz.Text = MsgLoader.GetMsg(814) & " " & MsgLoader.GetMsg(815)
                    .LabelNomeFile.Text = MsgLoader.GetMsg(816) & " " & MsgLoader.GetMsg(817)
                    .FilterW = MsgLoader.GetMsg(818) & " " & MsgLoader.GetMsg(815) & " (*.pd)|*.pd"
                End With
                extens = ".pd"
            Case "rw5out"
                With frmExportGPS
                    .lbl_istruz.Text = MsgLoader.GetMsg(814) & " " & MsgLoader.GetMsg(819)
                    .LabelNomeFile.Text = MsgLoader.GetMsg(820) & " " & MsgLoader.GetMsg(817)
                    .FilterW = MsgLoader.GetMsg(818) & " " & MsgLoader.GetMsg(819) & " (*.rw5)|*.rw5"
                    .LabelEzSurv.Visible = True
                    .txt_file_ezSurv.Visible = True
                    .btnSelRawData.Visible = True
                    .PanelTrasferimenti.Visible = False
                    .PanelCRD.Visible = True
                    .CheckBoxCRD.Checked = False
                End With
                extens = ".rw5"
            Case "geogisout"
                With frmExportGPS
                    .lbl_istruz.Text = MsgLoader.GetMsg(814) & " " & MsgLoader.GetMsg(821)
                    .LabelNomeFile.Text = MsgLoader.GetMsg(822) & " " & MsgLoader.GetMsg(817)
                    .FilterW = MsgLoader.GetMsg(818) & " " & MsgLoader.GetMsg(823) & " (*.gps)|*.gps"
                End With
                extens = ".gps"
        End Select
        ' Modal dialog: every value read below comes from its controls after it closes.
        frmExportGPS.ShowDialog()

        ' On cancel the form is closed and disposed before returning, so a later export gets a
        ' fresh form instance.
        If frmExportGPS.Annulla = True Then
            frmExportGPS.Close()
            frmExportGPS.Dispose()
            rito.Cursor = Cursors.Default
            Return ExportGPSResult.cancelled
        End If

        ' Drawing entities can be exported only for geogisout and cubeaout, and only when "all" is
        ' selected. For rw5out, ImportoDWG stays False.
        ImportoDWG = False
        If what = "geogisout" Or what = "cubeaout" Then
            ImportoDWG = frmExportGPS.rdb_all.Checked
        End If
        ' Appends the extension unless the lowercased name already ends with it. For example,
        ' "job\survey" with rw5out becomes "job\survey.rw5", and NomeFile is then "survey", which
        ' is used in the RW5 JB line. "Survey.RW5" is left unchanged.
        FileDWG = frmExportGPS.txt_file.Text.Trim()
        If FileDWG.ToLower.EndsWith(extens) = False Then
            FileDWG &= extens
        End If
        NomeFile = System.IO.Path.GetFileNameWithoutExtension(FileDWG)
        ' FileCRD is the raw receiver data file chosen in the rw5out dialog and is empty
        ' otherwise. FileBinary is its bare name, used in the RW5 equipment comment lines.
        FileCRD = frmExportGPS.txt_file_ezSurv.Text.Trim()
        FileBinary = System.IO.Path.GetFileNameWithoutExtension(FileCRD)

        ' The .crd companion is written only for rw5out and only when its check box is ticked.
        CRDmode = False
        If what = "rw5out" Then
            CRDmode = frmExportGPS.CheckBoxCRD.Checked
        End If

        ' These strings start empty so that concatenation and comparison work on the first record.
        ' AntH at 0 means the first nonzero antenna height emits an LS line, and an empty Basenome
        ' means the first named base emits a BP line.
        header = ""
        AntH = 0.0
        th = ""
        tm = ""
        ts = ""
        tds = ""
        lonh = ""
        lonm = ""
        lons = ""
        londs = ""
        NomePunto = ""
        CodePunto = ""
        combinazione = ""
        Basenome = ""
        DataFlag = ""
        NomeStrG = ""

        ' The cursor is reset to Default before each Return below.
        rito.Cursor = Cursors.WaitCursor

        ' Only one set of handles is used per format: F0 for rw5out, Fso with bw for geogisout,
        ' and con with cmd for cubeaout. bw is also used briefly for the .crd file. The outer
        ' Catch disposes whichever of them was created.
        Dim F0 As System.IO.StreamWriter = Nothing
        Dim bw As System.IO.BinaryWriter = Nothing
        Dim Fso As System.IO.FileStream = Nothing
        Dim con As New SQLiteConnection
        Dim cmd As New SQLiteCommand
        ' NumGPSId numbers the database points and is shared by the topo point loop and the GPS
        ' loop. hostIMEI (0), Associazione (0.0) and Propr1 (1) are constants used as fill values
        ' for many columns and fields.
        Dim NumGPSId As Integer = 0
        Dim hostIMEI As Short = 0
        Dim Associazione As Double = 0.0
        Dim Propr1 As Short = 1

        Try
        Select Case what
            Case "rw5out"

                ' .crd layout: one 8-byte double 0, a 32-character time label, 32 null characters
                ' and a 32-character format label, then one record per point. The ASCII encoding
                ' makes every Char exactly one byte.
                If CRDmode Then   'scrittura file .crd
                    Try
                        Dim azCRD As String = ""
                        ' The .crd file takes the .rw5 path and name with its extension changed,
                        ' and any existing file is deleted first.
                        Dim PathCRD As String = System.IO.Path.ChangeExtension(FileDWG, ".crd")
                        If IO.File.Exists(PathCRD) Then
                            IO.File.Delete(PathCRD)
                        End If
                        ' Any exception in this block is swallowed by the empty Catch, so the RW5
                        ' text export continues even if the .crd fails part way.
                        Dim fs As New System.IO.FileStream(PathCRD, IO.FileMode.Create)
                        bw = New System.IO.BinaryWriter(fs, System.Text.Encoding.ASCII)
                        Dim sto0 As Double = 0
                        bw.Write(sto0)

                        ' Year, month, day, hour and minute are joined with "_" and are not
                        ' zero-padded, so 9:07 contributes "_9_7".
                        Dim A0 As Integer = Year(System.DateTime.Now)
                        Dim A2 As Integer = Month(System.DateTime.Now)
                        Dim A3 As Integer = DateAndTime.Day(System.DateTime.Now)
                        Dim A4 As Integer = Hour(System.DateTime.Now)
                        Dim A5 As Integer = Minute(System.DateTime.Now)

                        'corpo file crd
                        azCRD = A0.ToString + "_" + A2.ToString + "_" + A3.ToString + "_" + A4.ToString + "_" + A5.ToString

                        Dim cx As Char = vbNullChar
                        ' Pads with null characters up to 32. A longer text skips the loop and is
                        ' cut to 32 by the Mid call, so exactly 32 chars are written either way.
                        For I = 1 To 32 - Len(azCRD) Step 1
                            azCRD += cx
                        Next I

                        azCRD = Mid(azCRD, 1, 32)
                        For I = 1 To 32 Step 1
                            Dim c As Char = Mid(azCRD, I, 1)
                            bw.Write(c)
                        Next
                        ' A fixed block of 32 null bytes.
                        For I = 1 To 32 Step 1
                            bw.Write(cx)
                        Next

                        azCRD = "New CRD Format2"
                        For I = 1 To 32 - Len(azCRD) Step 1
                            azCRD += cx
                        Next I
                        azCRD = Mid(azCRD, 1, 32)
                        For I = 1 To 32 Step 1
                            Dim c As Char = Mid(azCRD, I, 1)
                            bw.Write(c)
                        Next
                        ' Collects one "name,north,east,height,code" text per point from both
                        ' sources so that all points can be sorted together before writing.
                        Dim collClas As New ArrayList
                        collClas.Clear()

                        Dim contaPunti As Integer = 0

                        ' Field books start at index 1. When PuntiGPS is Nothing, GetUpperBound
                        ' throws and the Catch turns that book into zero records.
                        For I = 1 To var_global.LibrettiMisure.GetUpperBound(0)

                            Try
                                With var_global.LibrettiMisure(I)
                                    NumGpsPunti = .PuntiGPS.GetUpperBound(0)
                                End With
                            Catch ex As Exception
                                NumGpsPunti = 0
                            End Try
                            For A = 1 To NumGpsPunti

                                ' One GPS record can hold several named entries. Entries with an
                                ' empty name are skipped both here and in every later loop.
                                Dim Alim As Integer = var_global.LibrettiMisure(I).PuntiGPS(A).gpsNomiP.GetUpperBound(0)    'quante volte giro in quanto dipende se REF insieme al Monitor
                                For B = 1 To Alim

                                    If var_global.LibrettiMisure(I).PuntiGPS(A).gpsNomiP(B) <> "" Then

                                        NomePunto = var_global.LibrettiMisure(I).PuntiGPS(A).gpsNomiP(B)
                                        CodePunto = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCodeP(B)

                                        est_as = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCoord(B).x
                                        nord_as = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCoord(B).y
                                        zp = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCoord(B).z

                                        ' North is stored before east. The comma-joined text is
                                        ' split back into fields and read with Val below, so the
                                        ' layout assumes that names and codes carry no comma of
                                        ' their own.
                                        azCRD = NomePunto + "," + var_global.MyOutFormat(nord_as, "0.000", 0) + "," + var_global.MyOutFormat(est_as, "0.000", 0) + "," + var_global.MyOutFormat(zp, "0.000", 0) + "," + CodePunto
                                        collClas.Add(azCRD)
                                        contaPunti += 1

                                    End If
                                Next
                            Next
                        Next

                        ' Topo points are 1-based. Deleted points are skipped, and so are points
                        ' for which checkFieldbookLinks returns True.
                        For util As Integer = 1 To punto_P1.GetCount
                            Dim punto As CubeDoc.CubePuntoTopo

                            punto = punto_P1.PointByIndex(util)
                            If punto.isDeleted() Then
                                Continue For
                            End If
                            If punto.checkFieldbookLinks() Then
                                Continue For
                            End If
                            NomePunto = punto.Nome
                            CodePunto = punto.Code


                            est_as = punto.Pos.x
                            nord_as = punto.Pos.y
                            zp = punto.Pos.z
                            azCRD = NomePunto + "," + var_global.MyOutFormat(nord_as, "0.000", 0) + "," + var_global.MyOutFormat(est_as, "0.000", 0) + "," + var_global.MyOutFormat(zp, "0.000", 0) + "," + CodePunto
                            collClas.Add(azCRD)
                            contaPunti += 1

                        Next
                        ' ArrayList.Sort compares whole strings, so the order is by name as text.
                        ' For example, "10" comes before "9".
                        collClas.Sort()

                        ' Each record is 66 bytes: north, east and height as three 8-byte doubles,
                        ' the code padded or cut to 32 chars, then the name padded or cut to 10
                        ' chars.
                        For np As Integer = 1 To contaPunti

                            azCRD = collClas(np - 1)
                            Dim str() As String = Split(azCRD, ",")
                            nord_as = Val(str(1))
                            est_as = Val(str(2))
                            zp = Val(str(3))
                            bw.Write(nord_as)
                            bw.Write(est_as)
                            bw.Write(zp)

                            azCRD = str(4)


                            For kk = 1 To 32 - Len(azCRD) Step 1
                                azCRD += cx
                            Next kk
                            azCRD = Mid(azCRD, 1, 32)
                            For kk = 1 To 32 Step 1
                                Dim c As Char = Mid(azCRD, kk, 1)
                                bw.Write(c)
                            Next
                            azCRD = str(0)

                            For kk = 1 To 10 - Len(azCRD) Step 1
                                azCRD += cx
                            Next kk
                            azCRD = Mid(azCRD, 1, 10)
                            For kk = 1 To 10 Step 1
                                Dim c As Char = Mid(azCRD, kk, 1)
                                bw.Write(c)
                            Next
                        Next

                        fs.Close()
                        bw.Close()


                    Catch ex As Exception

                    End Try

                End If
                ' The RW5 text writer is opened after the .crd work and overwrites any existing
                ' file of that name.
                F0 = New System.IO.StreamWriter(FileDWG)


            ' First pass over all named GPS entries: it computes the bounding box and the record
            ' count that the .gps header needs before any record is written.
            Case "geogisout" 'Nord_as, Est, H

                ' The box starts from the document's stored extents, so it always contains them.
                ' minz and maxz start at 0, so heights between 100 and 120 give a vertical range
                ' of 0 to 120.
                Dim Minx_as As Double = var_global.MinX
                Dim Miny_as As Double = var_global.MinY
                Dim minz_as As Double
                Dim maxx_as As Double = var_global.MaxX
                Dim maxy_as As Double = var_global.MaxY
                Dim maxz_as As Double
                Dim NumGpsTot As Integer = 0
                For I = 1 To var_global.LibrettiMisure.GetUpperBound(0)

                    Try
                        With var_global.LibrettiMisure(I)
                            NumGpsPunti = .PuntiGPS.GetUpperBound(0)
                        End With
                    Catch ex As Exception
                        NumGpsPunti = 0
                    End Try
                    For A = 1 To NumGpsPunti


                        Dim Alim As Integer = var_global.LibrettiMisure(I).PuntiGPS(A).gpsNomiP.GetUpperBound(0)    'quante volte giro in quanto dipende se REF insieme al Monitor
                        For B = 1 To Alim

                            If var_global.LibrettiMisure(I).PuntiGPS(A).gpsNomiP(B) <> "" Then
                                est_as = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCoord(B).x
                                nord_as = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCoord(B).y
                                zp = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCoord(B).z

                                If est_as < Minx_as Then Minx_as = est_as
                                If nord_as < Miny_as Then Miny_as = nord_as
                                If zp < minz_as Then minz_as = zp

                                If est_as > maxx_as Then maxx_as = est_as
                                If nord_as > maxy_as Then maxy_as = nord_as
                                If zp > maxz_as Then maxz_as = zp

                                ' Counts entries with the same non-empty name test as the write
                                ' loop, so the header count matches the number of records written
                                ' later.
                                NumGpsTot += 1
                            End If

                        Next
                    Next
                Next

                ' Header: Int32 count, Int32 15000, then the minimum x, y, z and maximum x, y, z
                ' as doubles. After that come three Int16-counted lists: symbols, layer names and
                ' drawings.
                Fso = New System.IO.FileStream(FileDWG, IO.FileMode.Create)
                bw = New System.IO.BinaryWriter(Fso)
                bw.Write(NumGpsTot)
                Dim MaxPts As Integer = 15000
                bw.Write(MaxPts)
                bw.Write(Minx_as)
                bw.Write(Miny_as)
                bw.Write(minz_as)
                bw.Write(maxx_as)
                bw.Write(maxy_as)
                bw.Write(maxz_as)
                Dim numframes As Short = 0
                Dim LL1 As String = ""

                ' If GetCount throws, one entry is used. Every one of the numframes symbol strings
                ' is taken from point 1's Simbolo.
                Try
                    numframes = punto_P1.GetCount
                Catch ex As Exception
                    numframes = 1
                    punto_P1.PointByIndex(1).Simbolo = 1
                End Try

                bw.Write(numframes)
                For i1 As Integer = 1 To numframes
                    LL1 = punto_P1.PointByIndex(1).Simbolo
                    ScriveStringaGeoGis(LL1, bw)
                Next

                'layers
                numframes = layer_P1.GetCount
                ' The layer list always has at least one entry: with no layers, layer zero is
                ' created in the document and written.
                If numframes < 1 Then
                    layer_P1.CreateLayerZero()
                    numframes = 1
                End If
                bw.Write(numframes)
                For i2 As Integer = 1 To numframes
                    LL1 = layer_P1.LayerByIndex(i2).Nome
                    ScriveStringaGeoGis(LL1, bw)
                Next


                'per i dwg
                numframes = 0
                ' The drawing list is always written as empty.
                bw.Write(numframes)

            ' The old database file must be removable. Otherwise a warning is shown and failed is
            ' returned before anything is created.
            Case "cubeaout"

                Try
                    If (System.IO.File.Exists(FileDWG)) Then
                        System.IO.File.Delete(FileDWG)
                    End If
                Catch ex As Exception
                    MessageBox.Show(MsgLoader.GetMsg(2508), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    rito.Cursor = Cursors.Default
                    Return ExportGPSResult.failed
                End Try

                ' Creates an empty SQLite file and opens it. synchronous OFF lets the many
                ' single-row inserts below run without waiting for each write to reach the disk.
                SQLiteConnection.CreateFile(FileDWG)
                con.ConnectionString = "Data Source=" & FileDWG & ";Version=3"
                con.Open()
                cmd.Connection = con
                cmd.CommandText = "PRAGMA synchronous = OFF"
                cmd.CommandText = cmd.CommandText
                cmd.ExecuteNonQuery()


                ' The Antenna table is defined inline, and the other tables come from the
                ' CubeADriver definitions. All of them must exist before the inserts that follow.
                Dim ss2 As String = "CREATE TABLE Antenna (ID CHAR NOT NULL,Type CHAR,H DOUBLE,R DOUBLE,HL1 DOUBLE,HL2 DOUBLE);"
                cmd.CommandText = ss2
                cmd.ExecuteNonQuery()


                ss2 = CubeADriver.Table_Point.TableCreateSQL
                cmd.CommandText = ss2
                cmd.ExecuteNonQuery()

                ss2 = CubeADriver.Table_GPSCoordinate.TableCreateSQL
                cmd.CommandText = ss2
                cmd.ExecuteNonQuery()

                ss2 = CubeADriver.Table_GPSBackup.TableCreateSQL
                cmd.CommandText = ss2
                cmd.ExecuteNonQuery()

                ss2 = CubeADriver.Table_Covariance.TableCreateSQL
                cmd.CommandText = ss2
                cmd.ExecuteNonQuery()

                ss2 = CubeADriver.Table_Stakeout.TableCreateSQL
                cmd.CommandText = ss2
                cmd.ExecuteNonQuery()

                ' CAD tables are created only when entities are requested and exist. N_ent_s is
                ' assigned only here, so in every other case the entity loop at the end runs zero
                ' times.
                If ImportoDWG Then
                    N_ent_s = entdis_P1.GetCount()
                    If N_ent_s > 0 Then
                        ss2 = CubeADriver.Table_CADLayers.TableCreateSQL
                        cmd.CommandText = ss2
                        cmd.ExecuteNonQuery()
                        ' Layer IDs are the 1-based document layer indices. Colours go through
                        ' fromPCtoCubeAcolor, and its 256 result is then mapped to 7: for example,
                        ' -1 gives 256 and then 7, 0 gives 7, 300 gives 1, and 5 stays 5.
                        For fh As Integer = 1 To layer_P1.GetCount()
                            Dim appoLay As CubeDoc.Types.Layer = layer_P1.LayerByIndex(fh)
                            Dim cl As Integer = fromPCtoCubeAcolor(appoLay.colore)
                            If cl = 256 Then
                                cl = 7
                            End If
                            ' The layer name is passed as a parameter, with Nothing turned into
                            ' "". The other values are numbers built into the SQL text.
                            Dim s1 = "INSERT INTO CADLayers (ID, Name, Visible, Locked, ColorID, LnTypeID, PtSymbolID, Deleted) VALUES (" & fh.ToString() & ",@Nome,1,0," & cl.ToString() & ",0,0,0)"
                            cmd.CommandText = s1
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@Nome", If(appoLay.Nome, ""))
                            cmd.ExecuteNonQuery()
                            cmd.Parameters.Clear()
                        Next
                        ss2 = CubeADriver.Table_CADEntities.TableCreateSQL
                        cmd.CommandText = ss2
                        cmd.ExecuteNonQuery()
                        ss2 = CubeADriver.Table_CADEntityVertices.TableCreateSQL
                        cmd.CommandText = ss2
                        cmd.ExecuteNonQuery()
                    End If
                End If

        End Select

        'Vertici punti topografici
        Select Case what.ToLower
            ' Writes every non-deleted topo point that has no field book link to the Point table
            ' through AddPoint, as PointType 3 with CoordinateType 0 and zero geographic
            ' coordinates.
            Case "cubeaout"
                For util As Integer = 1 To punto_P1.GetCount
                    Dim punto As CubeDoc.CubePuntoTopo

                    punto = punto_P1.PointByIndex(util)

                    If punto.isDeleted() Then
                        Continue For
                    End If

                    If punto.checkFieldbookLinks() Then
                        Continue For
                    End If
                    NomePunto = punto.Nome
                    CodePunto = punto.Code


                    est_as = punto.Pos.x
                    nord_as = punto.Pos.y
                    zp = punto.Pos.z

                    Latitude = 0.0
                    Longitude = 0.0
                    ellipsHeight = 0.0
                    hostIMEI = 0
                    ' NumGPSId counts these points too, so the GPS points inserted later continue
                    ' numbering after them.
                    NumGPSId = NumGPSId + 1
                    Dim valori As New CubeADriver.Table_Point.ContentValues
                    valori.LoadDefaults(-1L)
                    valori.Name = NomePunto
                    valori.Code = CodePunto
                    ' est_as holds x and nord_as holds y. Here and in
                    ' the RW5 lines, y goes to North and x goes to East.
                    valori.North = nord_as
                    valori.East = est_as
                    valori.Height = zp
                    valori.CoordinateType = 0
                    valori.PointType = 3
                    CubeADriver.Table_Point.AddPoint(valori, con)

                Next
        End Select
        ' Runs for every format. The If guard turns a Nothing LibrettiMisure into zero iterations,
        ' which matters for cubeaout because that format skipped the initial check.
        For I = 1 To If(var_global.LibrettiMisure Is Nothing, 0, var_global.LibrettiMisure.GetUpperBound(0))

            Try
                With var_global.LibrettiMisure(I)
                    NumGpsPunti = .PuntiGPS.GetUpperBound(0)
                End With
            Catch ex As Exception
                NumGpsPunti = 0
            End Try

            For A = 1 To NumGpsPunti

                ' The base position is converted from geocentric to geographic with the WGS84
                ' parameters. The results are in radians and are turned into degrees, so π/4
                ' becomes 45.
                Base = var_global.LibrettiMisure(I).PuntiGPS(A).gpsBase
                xBase = var_global.LibrettiMisure(I).PuntiGPS(A).gpsBCoord.x
                yBase = var_global.LibrettiMisure(I).PuntiGPS(A).gpsBCoord.y
                zBase = var_global.LibrettiMisure(I).PuntiGPS(A).gpsBCoord.z
                Call RefSystemDatum.Geodesia.Da_Geocentriche_a_Geografiche(xBase, yBase, zBase, LatitudeB, LongitudeB, ellipsHeightB, var_globalGPS.eWGS, var_globalGPS.AsseMinoreWGS, var_globalGPS.AsseMaggioreWGS)

                xB = LatitudeB * 180 / Math.PI
                yB = LongitudeB * 180 / Math.PI

                ' Only rw5out writes anything per GPS record here: a JB, MO and comment group is
                ' written for each record, not once per file.
                Select Case what.ToLower
                    Case "cubeaout"

                    Case "rw5out"

                        ' DT and TM are appended only when both the start date and the start time
                        ' are non-empty.
                        header = "JB, NM" & NomeFile
                        If var_global.LibrettiMisure(I).PuntiGPS(A).gpsDataInizio <> "" And var_global.LibrettiMisure(I).PuntiGPS(A).gpsOraInizio <> "" Then
                            header += ",DT" & var_global.LibrettiMisure(I).PuntiGPS(A).gpsDataInizio & ",TM" & var_global.LibrettiMisure(I).PuntiGPS(A).gpsOraInizio
                        End If
                        F0.WriteLine(header)
                        header = "MO,AD0,UN1,SF1.00000000,EC0,EO0.0,AU0"
                        F0.WriteLine(header)
                        header = "--Obsato " & var_globalGPS.NomeProdotto & " ver. " & VersionCheck.getVersion()
                        F0.WriteLine(header)
                        If FileCRD = "" Then
                        Else
                            ' Reads the chosen raw data file only to collect device strings for
                            ' the equipment comment lines. Any error leaves those lines out.
                            Try
                                Dim fsr As New System.IO.FileStream(FileCRD, IO.FileMode.Open)
                                Dim brd As New System.IO.BinaryReader(fsr, System.Text.Encoding.Default)

                                'compongo i dati
                                Dim S6_Sn As String = ""
                                Dim S6_in As String = ""   'number identify
                                Dim S6_v1 As String = ""   'version SW
                                Dim S6_v2 As String = ""   'version HW
                                Dim Antenna_A1 As String = ""   'antenna type1
                                Dim Antenna_A2 As String = "" ' antenna type 2
                                Dim VerDevice As String = ""  'versione prodotto
                                ' Scans byte by byte for the two-byte marker and then reads a
                                ' fixed header. The loop ends only when a read fails, typically at
                                ' the end of the stream, and the Catch exits the While.
                                While True

                                    Try
                                        If Not (brd.ReadByte() = 170) Then Continue While   'Aa = 170
                                        If Not (brd.ReadByte() = 68) Then Continue While    'Dd = 68

                                        ' After the marker the header takes 26 bytes: skipped
                                        ' pairs, the message type, the payload length, then
                                        ' counters and GPS week and seconds, none of which are
                                        ' used.
                                        brd.ReadByte()
                                        brd.ReadByte()
                                        Dim word_T As UInt16 = brd.ReadUInt16()

                                        brd.ReadByte()
                                        brd.ReadByte()
                                        Dim wordL As UInt16 = brd.ReadUInt16()
                                        Dim ck1 As UInt16 = brd.ReadUInt16()

                                        brd.ReadByte()
                                        brd.ReadByte()
                                        Dim Sec As UInt16 = brd.ReadUInt16()
                                        Dim Msec As Int32 = brd.ReadInt32()
                                        Dim Nsec As Int32 = brd.ReadInt32()
                                        Dim GPSweek As Int16 = brd.ReadInt16()
                                        Dim GPSsec As Int16 = brd.ReadInt16()

                                        ' A type 37 payload is two Int32 values, five 16-byte text
                                        ' fields, two 12-byte text fields and a trailing Int32.
                                        ' Nulls are removed from each text field. The fields use
                                        ' +=, so several type 37 messages concatenate their texts.
                                        If word_T = 37 Then
                                            Dim extLat As Int32 = brd.ReadInt32()
                                            Dim extLon As Int32 = brd.ReadInt32()
                                            For bb = 1 To 16
                                                S6_Sn += Chr(brd.ReadByte())
                                            Next bb
                                            S6_Sn = Replace(S6_Sn, vbNullChar, "")

                                            For bb = 1 To 16
                                                S6_in += Chr(brd.ReadByte())
                                            Next bb
                                            S6_in = Replace(S6_in, vbNullChar, "")


                                            For bb = 1 To 16
                                                S6_v1 += Chr(brd.ReadByte())
                                            Next bb
                                            S6_v1 = Replace(S6_v1, vbNullChar, "")


                                            For bb = 1 To 16
                                                S6_v2 += Chr(brd.ReadByte())
                                            Next bb
                                            S6_v2 = Replace(S6_v1, vbNullChar, "")

                                            For bb = 1 To 16
                                                Antenna_A1 += Chr(brd.ReadByte())
                                            Next bb
                                            Antenna_A1 = Replace(Antenna_A1, vbNullChar, "")

                                            For bb = 1 To 12
                                                Antenna_A2 += Chr(brd.ReadByte())
                                            Next bb
                                            Antenna_A2 = Replace(Antenna_A2, vbNullChar, "")

                                            For bb = 1 To 12
                                                VerDevice += Chr(brd.ReadByte())
                                            Next bb
                                            VerDevice = Replace(VerDevice, vbNullChar, "")
                                            brd.ReadInt32()

                                        Else
                                            ' Other message types are skipped by their length plus
                                            ' 4. For example, a length of 10 skips 14 bytes.
                                            For bb = 1 To wordL + 4 Step 1
                                                brd.ReadByte()
                                            Next bb
                                        End If

                                    Catch ex As Exception
                                        Exit While
                                    End Try
                                End While
                                fsr.Close()
                                brd.Close()

                                'compongo i dati
                                If Not (S6_in = "" Or S6_Sn = "" Or Antenna_A2 = "") Then

                                    header = "--Equipment:   Obsato, S7-G, SN: " & Trim(S6_in) & " " & Trim(S6_Sn) & ", FW: 6.220 " & Trim(Antenna_A2)
                                    F0.WriteLine(header)

                                    header = "--Antenna Type: [HXCGS488A       NONE],RA0.0735m,SHMP0.0215m,L10.0592m,L20.0585m,--Model HX-GS488A GNSS RFC->South Arrow->N"
                                    F0.WriteLine(header)

                                    header = "--GPS Log File: " & FileBinary & " rover open Obsato,S7-G"
                                    F0.WriteLine(header)

                                    header = "--GNSSLOGRCVR,FL" & FileBinary & ",SRROVER," & Trim(S6_in) & " " & Trim(S6_Sn) & ",RMNOVS7-G,RF6.220 " & Trim(Antenna_A2)
                                    F0.WriteLine(header)

                                    header = "--GNSSLOGANT,FL" & FileBinary & ",AN,AMNONE                ,LI1000,AG0.000,PA0.000"
                                    F0.WriteLine(header)
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    ' The .gps format writes nothing per record at this level.
                    Case "geogisout"
                End Select

                ' Second pass over the same named entries: each one is written in the selected
                ' format.
                For B = 1 To var_global.LibrettiMisure(I).PuntiGPS(A).gpsNomiP.GetUpperBound(0)    'quante volte giro in quanto dipende se REF o ST insieme al Monitor

                    If var_global.LibrettiMisure(I).PuntiGPS(A).gpsNomiP(B) <> "" Then

                        NomePunto = var_global.LibrettiMisure(I).PuntiGPS(A).gpsNomiP(B)
                        Latitude = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCoordg(B).Lat
                        Longitude = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCoordg(B).Lon
                        ellipsHeight = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCoordg(B).Alt
                        est_as = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCoord(B).x
                        nord_as = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCoord(B).y
                        zp = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCoord(B).z

                        CodePunto = var_global.LibrettiMisure(I).PuntiGPS(A).gpsCodeP(B)

                        epoch_inizio = var_global.LibrettiMisure(I).PuntiGPS(A).gpsStartWeek(B)
                        secondi_inizio = var_global.LibrettiMisure(I).PuntiGPS(A).gpsStartSeconds(B)
                        epoch_fine = var_global.LibrettiMisure(I).PuntiGPS(A).gpsEndWeek(B)
                        secondi_fine = var_global.LibrettiMisure(I).PuntiGPS(A).gpsEndSeconds(B)
                        combinazione = var_global.LibrettiMisure(I).PuntiGPS(A).gpsStatus(B)
                        ' The satellite count is converted through its text form into a Short.
                        GpsSati = CShort(var_global.LibrettiMisure(I).PuntiGPS(A).gpsSat(B).ToString())
                        EOs = var_global.LibrettiMisure(I).PuntiGPS(A).GpsErr(B).x
                        Nords = var_global.LibrettiMisure(I).PuntiGPS(A).GpsErr(B).y
                        ' Horizontal error is the length of the north and east errors combined:
                        ' for example, 0.003 and 0.004 give 0.005. ort is the vertical error.
                        semiassemagg = Math.Sqrt(Nords * Nords + EOs * EOs)
                        ort = var_global.LibrettiMisure(I).PuntiGPS(A).GpsErr(B).z
                        PDOP = var_global.LibrettiMisure(I).PuntiGPS(A).gpsPdop(B)
                        HDOP = var_global.LibrettiMisure(I).PuntiGPS(A).gpsHdop(B)
                        VDOP = var_global.LibrettiMisure(I).PuntiGPS(A).gpsVdop(B)
                        TDOP = var_global.LibrettiMisure(I).PuntiGPS(A).gpsTdop(B)
                        GDOP = var_global.LibrettiMisure(I).PuntiGPS(A).gpsGdop(B)
                        Dim datainizio As String = ""
                        Dim StartDate As String = ""
                        Dim TimeStart As String = ""
                        ' Both start and end weeks must be positive to convert the start. Seconds
                        ' are floored, so 7.9 gives "07", and datainizio takes the yyyyMMdd_HHmmss
                        ' shape.
                        If epoch_inizio > 0 And epoch_fine > 0 Then
                            Call RefSystemDatum.Geodesia.CalcolaData(epoch_inizio, secondi_inizio, anno_inizio, mese_inizio, giorno_inizio, ora_inizio, minuto_inizio, secondo_inizio)
                            secondo_inizio_a = Math.Floor(secondo_inizio)
                            StartDate = anno_inizio.ToString("D4") & "-" & mese_inizio.ToString("D2") & "-" & giorno_inizio.ToString("D2")
                            TimeStart = ora_inizio.ToString("D2") & ":" & minuto_inizio.ToString("D2") & ":" & secondo_inizio_a.ToString("D2")
                            datainizio = anno_inizio.ToString("D4") & mese_inizio.ToString("D2") & giorno_inizio.ToString("D2") & "_" & ora_inizio.ToString("D2") & minuto_inizio.ToString("D2") & secondo_inizio_a.ToString("D2")
                        Else
                            ' Without epochs, datainizio is NumGPSId + 1, which is the ID the
                            ' Point insert below is about to take, and a fixed date and time are
                            ' used.
                            datainizio = (NumGPSId + 1).ToString
                            StartDate = "2018-01-01"
                            TimeStart = "00:00:00"
                        End If

                        NomeStrum = var_global.LibrettiMisure(I).PuntiGPS(A).gpsStrumento

                        Select Case what.ToLower
                            Case "cubeaout"           'aggiornare le due tabelle point e gpscoordinate

                                NumGPSId = NumGPSId + 1
                                ' Numbers are built into the SQL text with any comma turned into a
                                ' dot, so cultures using a decimal comma still produce valid
                                ' literals. Name, code and instrument are parameters. The GPSID
                                ' column receives datainizio, and StartTime and EndTime both get
                                ' the start time.
                                cmd.CommandText = "INSERT INTO Point (ID ,NAME ,CODE ,Latitude ,Longitude ,Altitude , 
                                North ,East ,Height ,CoordinateType ,PointType ,DeleteSign,
                                GPSID ,EntityID ,NetConvertType ,HostIMEI ,TotalxyhDis,
                                LastxyhDis, TotalspaceDis ,LastspaceDis ,ElevMask, StartTime, EndTime) VALUES ( " & NumGPSId.ToString() & ",@Nome,@Codice," & Latitude.ToString.Replace(",", ".") & "," & Longitude.ToString.Replace(",", ".") & "," & ellipsHeight.ToString.Replace(",", ".") & "," & nord_as.ToString.Replace(",", ".") & "," & est_as.ToString.Replace(",", ".") & "," & zp.ToString.Replace(",", ".") & "," & Propr1.ToString() & "," & Propr1.ToString() & "," & hostIMEI.ToString() & ",'" & datainizio & "'," & hostIMEI.ToString() & "," & hostIMEI.ToString() & ",@Strumento," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & ",10,'" & StartDate & " " & TimeStart & "','" & StartDate & " " & TimeStart & "' );"
                                cmd.Parameters.Clear()
                                cmd.Parameters.AddWithValue("@Nome", If(NomePunto, ""))
                                cmd.Parameters.AddWithValue("@Codice", If(CodePunto, ""))
                                cmd.Parameters.AddWithValue("@Strumento", If(NomeStrum, ""))
                                cmd.ExecuteNonQuery()
                                cmd.Parameters.Clear()

                                ' The ID is the same datainizio stored in Point.GPSID, which links
                                ' the two rows. HRMS takes the horizontal error, VRMS the vertical
                                ' one, and the base columns take the base name and its degrees and
                                ' height. gpshant is assigned only on the rw5out and .gps paths,
                                ' so here it holds whatever value it already had.
                                cmd.CommandText = "INSERT INTO GPSCoordinate(ID ,Sub_Index ,Sub_Total ,RecordMode ,
                WGS84Latitude ,WGS84Longitude ,WGS84Altitude ,Undulation ,
                BaseChangeCorrect_Latitude ,BaseChangeCorrect_Longitude ,BaseChangeCorrect_Altitude ,
                Satellite_Locked ,Satellite_Tracked ,
                HRMS ,VRMS ,PDOP ,HDOP ,VDOP ,Pos_State ,
                Pos_Type ,Pos_Delay ,
                LocalDate ,LocalTime ,UTCDate ,UTCTime ,
                Velocity ,Direction ,DistancetoBase ,InstrumentID ,
                Antenna_MeasureMode ,Antenna_MeasureHeight ,Antenna_AntennaHeight ,
                Base_ID,Base_Latitude ,Base_Longitude ,Base_Altitude ,
                CompensationType,Pitch ,Roll ,Rot ,GyroX ,GyroY ,GyroZ ,
                MagneticX ,MagneticY ,MagneticZ ,Magnetic2X ,Magnetic2Y ,Magnetic2Z ,
                Yaw ,Yaw2 ,CorrectX ,CorrectY ,CorrectH ,
                BaseChangeCorrect_CorrectX ,BaseChangeCorrect_CorrectY,BaseChangeCorrect_CorrectH ,
                HostIMEI) VALUES ('" & datainizio & "'," & Propr1.ToString() & "," & Propr1.ToString() & "," & hostIMEI.ToString() & "," & Latitude.ToString.Replace(",", ".") & "," & Longitude.ToString.Replace(",", ".") & "," & ellipsHeight.ToString.Replace(",", ".") & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & GpsSati.ToString() & "," & GpsSati.ToString() & "," & semiassemagg.ToString.Replace(",", ".") & "," & ort.ToString.Replace(",", ".") & "," & PDOP.ToString.Replace(",", ".") & "," & HDOP.ToString.Replace(",", ".") & "," & VDOP.ToString.Replace(",", ".") & ",@Stato," & Propr1.ToString() & "," & Propr1.ToString() & ",'" & StartDate & "','" & TimeStart & "','" & StartDate & "','" & TimeStart & "'," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & ",@Strumento," & hostIMEI.ToString() & "," & gpshant.ToString.Replace(",", ".") & "," & gpshant.ToString.Replace(",", ".") & ",@Base," & xB.ToString.Replace(",", ".") & "," & yB.ToString.Replace(",", ".") & "," & ellipsHeightB.ToString.Replace(",", ".") & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & ",@Strumento);"
                                cmd.Parameters.Clear()
                                cmd.Parameters.AddWithValue("@Stato", If(combinazione, ""))
                                cmd.Parameters.AddWithValue("@Strumento", If(NomeStrum, ""))
                                cmd.Parameters.AddWithValue("@Base", If(Base, ""))
                                cmd.ExecuteNonQuery()
                                cmd.Parameters.Clear()


                            Case "rw5out"

                                'antenna_h =  h stick
                                gpshant = var_global.LibrettiMisure(I).PuntiGPS(A).gpsHantenna(B)

                                If gpshant <> AntH Then
                                    header = "LS,HR" & var_global.MyOutFormat(gpshant, "0.0000", 0)
                                    F0.WriteLine(header)
                                End If
                                AntH = var_global.LibrettiMisure(I).PuntiGPS(A).gpsHantenna(B)
                                ' A BP line is written when the base name differs from the last
                                ' one written. Basenome carries that name across records and field
                                ' books.
                                If Base <> "" Then  '       stazioni
                                    If Base = Basenome Then
                                    Else
                                        Call RefSystemDatum.Geodesia.EstraeStringheLatitudine(xB, th, tm, ts, tds)
                                        Call RefSystemDatum.Geodesia.EstraeStringheLongitudine(yB, lonh, lonm, lons, londs)

                                        ' Builds each coordinate as tm.ts followed by the digits
                                        ' of tds. ts is padded to two chars, tds gets a leading
                                        ' zero when its integer part has one digit, and then tds
                                        ' loses its decimal point. For example, "45", "7" and
                                        ' "3.25" give "45.070325", and S or W makes the value
                                        ' negative.
                                        If Len(ts) = 1 Then ts = "0" + ts
                                        Lon_GB = Val(tds.Replace(",", "."))
                                        Lon_GB = Int(Lon_GB)
                                        If Len(Lon_GB.ToString) = 1 Then tds = "0" + tds
                                        kk = InStr(tds, ".")
                                        If kk > 0 Then
                                            tds = Mid(tds, 1, kk - 1) & Mid(tds, kk + 1)
                                        End If
                                        If Len(lons) = 1 Then lons = "0" + lons
                                        Lon_GB = Val(londs.Replace(",", "."))
                                        Lon_GB = Int(Lon_GB)
                                        If Len(Lon_GB.ToString) = 1 Then londs = "0" + londs
                                        kk = InStr(londs, ".")
                                        If kk > 0 Then
                                            londs = Mid(londs, 1, kk - 1) & Mid(londs, kk + 1)
                                        End If
                                        tm = tm & "." & ts & tds
                                        If th = "S" Then
                                            tm = "-" & tm
                                        End If
                                        lonm = lonm & "." & lons & londs
                                        If lonh = "W" Then
                                            lonm = "-" & lonm
                                        End If
                                        header = "BP,PN" & Base & ",LA" & tm & ",LN" & lonm & ",EL" & var_global.MyOutFormat(ellipsHeightB, "0.0000", 0) & ",AG0,PA0,--"   'StazioneBase
                                        F0.WriteLine(header)
                                    End If
                                    Basenome = Base
                                End If

                                ' The rover coordinates go through the same string assembly as the
                                ' base above.
                                Call RefSystemDatum.Geodesia.EstraeStringheLatitudine(Latitude, th, tm, ts, tds)  'StazioneMobile latitude e longitude
                                Call RefSystemDatum.Geodesia.EstraeStringheLongitudine(Longitude, lonh, lonm, lons, londs)

                                If Len(ts) = 1 Then ts = "0" + ts
                                Lon_GB = Val(tds.Replace(",", "."))
                                Lon_GB = Int(Lon_GB)
                                If Len(Lon_GB.ToString) = 1 Then tds = "0" + tds
                                kk = InStr(tds, ".")
                                If kk > 0 Then
                                    tds = Mid(tds, 1, kk - 1) & Mid(tds, kk + 1)
                                End If
                                If Len(lons) = 1 Then lons = "0" + lons
                                Lon_GB = Val(londs.Replace(",", "."))
                                Lon_GB = Int(Lon_GB)
                                If Len(Lon_GB.ToString) = 1 Then londs = "0" + londs
                                kk = InStr(londs, ".")
                                If kk > 0 Then
                                    londs = Mid(londs, 1, kk - 1) & Mid(londs, kk + 1)
                                End If
                                tm = tm & "." & ts & tds
                                If th = "S" Then
                                    tm = "-" & tm
                                End If
                                lonm = lonm & "." & lons & londs
                                If lonh = "W" Then
                                    lonm = "-" & lonm
                                End If

                                ' The GPS line carries geographic values. The --GS comment line
                                ' that follows carries the grid north, east and height of the same
                                ' point.
                                header = "GPS,PN" & NomePunto & ",LA" & tm & ",LN" & lonm & ",EL" & var_global.MyOutFormat(ellipsHeight, "0.0000", 0) & ",--" & CodePunto
                                F0.WriteLine(header)

                                header = "--GS,PN" & NomePunto & ",N " & var_global.MyOutFormat(nord_as, "0.0000", 0) & ",E" & var_global.MyOutFormat(est_as, "0.0000", 0) & ",EL" & var_global.MyOutFormat(zp, "0.0000", 0) & ",--" & CodePunto
                                F0.WriteLine(header) 'gruppo per un punto

                                If epoch_inizio > 0 And epoch_fine > 0 Then

                                    ' Week seconds are written as rounded milliseconds: 12.3456 s
                                    ' gives Int(12345.6 + 0.5) = 12346.
                                    header = "--GT,PN" & NomePunto & ",SW" & epoch_inizio.ToString() & ",ST" & Int(secondi_inizio * 1000 + 0.5).ToString() & ",EW" & epoch_fine.ToString() & ",ET" & Int(secondi_fine * 1000 + 0.5).ToString()
                                    F0.WriteLine(header)

                                End If

                                ' estrai splits the six covariance values into StrEstr. Setting
                                ' toZero to -1 marks that a nonzero value was found. If all six
                                ' are zero, the loop ends at 7 and no G2 or G3 line is written. A
                                ' conversion error skips both lines.
                                Call var_global.estrai(",", var_global.LibrettiMisure(I).PuntiGPS(A).gpsMat(B))

                                Dim toZero As Integer
                                Try
                                    For toZero = 1 To 6
                                        If CDbl(var_global.StrEstr(toZero - 1)) <> 0 Then
                                            toZero = -1
                                            Exit For
                                        End If
                                    Next
                                    If toZero = -1 Then             'se matrice non nulla, scrive G2 e G3
                                        ' The six values are read as xx, xy, xz, yy, yz, zz.
                                        ' Indices 0, 3 and 5 are the variances and 1, 2 and 4 are
                                        ' the covariances.
                                        header = "G2, VX" & var_global.MyOutFormat(Val(var_global.StrEstr(0)), "0.000000", 0) & ",VY" & var_global.MyOutFormat(Val(var_global.StrEstr(3)), "0.000000", 0) & ",VZ" & var_global.MyOutFormat(Val(var_global.StrEstr(5)), "0.000000", 0)
                                        F0.WriteLine(header)
                                        header = "G3, XY" & var_global.MyOutFormat(Val(var_global.StrEstr(1)), "0.000000", 0) & ",XZ" & var_global.MyOutFormat(Val(var_global.StrEstr(2)), "0.000000", 0) & ",YZ" & var_global.MyOutFormat(Val(var_global.StrEstr(4)), "0.000000", 0)
                                        F0.WriteLine(header)
                                    End If
                                Catch ex As Exception

                                End Try

                                ' The quality comment is written only when there is a status. Each
                                ' DOP is appended only when it is nonzero.
                                If combinazione = "" Then
                                Else
                                    header = "--HSDV:" & var_global.MyOutFormat(semiassemagg, "0.000", 0) & ", VSDV:" & var_global.MyOutFormat(ort, "0.000", 0) & ", STATUS:" & combinazione & ", SATS:" & GpsSati.ToString()
                                    If PDOP = 0.0 Then
                                    Else
                                        header += ", PDOP:" & var_global.MyOutFormat(PDOP, "0.000", 0)
                                    End If
                                    If HDOP = 0.0 Then
                                    Else
                                        header += ", HDOP:" & var_global.MyOutFormat(HDOP, "0.000", 0)
                                    End If
                                    If VDOP = 0.0 Then
                                    Else
                                        header += ", VDOP:" & var_global.MyOutFormat(VDOP, "0.000", 0)
                                    End If
                                    If TDOP = 0.0 Then
                                    Else
                                        header += ", TDOP:" & var_global.MyOutFormat(TDOP, "0.000", 0)
                                    End If
                                    If GDOP = 0.0 Then
                                    Else
                                        header += ", GDOP:" & var_global.MyOutFormat(GDOP, "0.000", 0)
                                    End If
                                    header += ", NSDV:" & var_global.MyOutFormat(Nords, "0.000", 0) & ", ESDV:" & var_global.MyOutFormat(EOs, "0.0000", 0)

                                    F0.WriteLine(header)
                                End If

                            Case "geogisout"


                                ' LivelloImport is fixed at 4, so the extended record is always
                                ' written. The other branch would write the empty DataFlag and
                                ' NomeStrG and the zero UTM values.
                                Dim LivelloImport = 4

                                ' Each record starts with an Int16 2, then x, y and z, then the
                                ' Int16 coordinate type 4.
                                Dim geogisout As Short = 2
                                bw.Write(geogisout)
                                bw.Write(est_as)
                                bw.Write(nord_as)
                                bw.Write(zp)

                                Dim TipoCoordinate As Short = 4   ' WGS84_2D =  2  WGS84_3D = 4 WGS84_LAYER_2D = 8 WGS84_LAYER_3D = 12
                                bw.Write(TipoCoordinate)


                                If LivelloImport = 4 Then
                                    Dim geoextended As Short = 10
                                    bw.Write(geoextended)
                                    bw.Write(Latitude)
                                    bw.Write(Longitude)
                                    bw.Write(ellipsHeight)

                                    gpshant = var_global.LibrettiMisure(I).PuntiGPS(A).gpsHantenna(B)
                                    bw.Write(gpshant)

                                    bw.Write(var_global.LibrettiMisure(I).PuntiGPS(A).gpsCenterPhaseZ)

                                    Dim nums As Short = 1
                                    bw.Write(nums)

                                    bw.Write(PDOP)
                                    bw.Write(HDOP)
                                    bw.Write(VDOP)
                                    bw.Write(TDOP)

                                    bw.Write(Associazione)
                                    bw.Write(Associazione)
                                    bw.Write(Associazione)
                                    bw.Write(Latitude)
                                    bw.Write(Longitude)

                                    ' Status text to mode code: SINGLE gives 1, DGPS or SBAS gives
                                    ' 2, FIXES gives 4, FLOAT gives 5, and any other text,
                                    ' including a different letter case, gives 0.
                                    Dim GpsMod As Short = 0
                                    If combinazione = "SINGLE" Then
                                        GpsMod = &H1
                                    End If
                                    If combinazione = "DGPS" Or combinazione = "SBAS" Then
                                        GpsMod = &H2
                                    End If
                                    If combinazione = "FIXES" Then
                                        GpsMod = &H4
                                    End If
                                    If combinazione = "FLOAT" Then
                                        GpsMod = &H5
                                    End If

                                    bw.Write(GpsMod)
                                    bw.Write(GpsSati)

                                    'Indica il numero dell'epoca di dati GPS
                                    bw.Write(var_global.LibrettiMisure(I).PuntiGPS(A).gpsEpoche(B))

                                    ' The start text reuses the padded date and time. The end text
                                    ' below is built without padding, for example 9:5 and then the
                                    ' full seconds value. With no end week it becomes a single
                                    ' space.
                                    ScriveStringaGeoGis(StartDate & " " & TimeStart, bw)

                                    If epoch_fine > 0 Then

                                        Dim anno As Integer
                                        Dim mese As Integer
                                        Dim giorno As Integer
                                        Dim ora As Integer
                                        Dim minuto As Integer
                                        Dim secondo As Double

                                        Call RefSystemDatum.Geodesia.CalcolaData(epoch_fine, secondi_fine, anno, mese, giorno, ora, minuto, secondo)

                                        StartDate = anno.ToString + "-" + mese.ToString + "-" + giorno.ToString
                                        TimeStart = ora.ToString + ":" + minuto.ToString + ":" + secondo.ToString

                                    Else
                                        StartDate = ""
                                        TimeStart = ""
                                    End If

                                    ScriveStringaGeoGis(StartDate & " " & TimeStart, bw)

                                    'Indica la base di riferimento associate ai dati GPS
                                    Base = var_global.LibrettiMisure(I).PuntiGPS(A).gpsBase
                                    ScriveStringaGeoGis(Base, bw)

                                    'Indica le correzioni RTCM utilizzate durante il rilievo dati GPS
                                    Dim rtcm = var_global.LibrettiMisure(I).PuntiGPS(A).gpsRTCM
                                    Dim MP = var_global.LibrettiMisure(I).PuntiGPS(A).gpsMountPoint
                                    Dim mps As String = ""
                                    ' Both present gives "rtcm|mountpoint", only one present gives
                                    ' that one, and neither gives "".
                                    If rtcm <> "" And MP <> "" Then
                                        mps = rtcm & "|" & MP
                                    Else
                                        If rtcm <> "" Then
                                            mps = rtcm
                                        End If
                                        If MP <> "" Then
                                            mps = MP
                                        End If
                                    End If
                                    ScriveStringaGeoGis(mps, bw)

                                    bw.Write(var_global.LibrettiMisure(I).PuntiGPS(A).gpsBCoord.x)
                                    bw.Write(var_global.LibrettiMisure(I).PuntiGPS(A).gpsBCoord.y)
                                    bw.Write(var_global.LibrettiMisure(I).PuntiGPS(A).gpsBCoord.z)

                                    bw.Write(epoch_inizio)
                                    bw.Write(secondi_inizio)
                                    bw.Write(epoch_fine)
                                    bw.Write(secondi_fine)
                                    Call var_global.estrai(",", var_global.LibrettiMisure(I).PuntiGPS(A).gpsMat(B))
                                    ' The six covariance values are written in the same xx, xy,
                                    ' xz, yy, yz, zz order read from gpsMat.
                                    bw.Write(Val(var_global.StrEstr(0)))   'matrice completa
                                    bw.Write(Val(var_global.StrEstr(1)))
                                    bw.Write(Val(var_global.StrEstr(2)))
                                    bw.Write(Val(var_global.StrEstr(3)))
                                    bw.Write(Val(var_global.StrEstr(4)))
                                    bw.Write(Val(var_global.StrEstr(5)))

                                    bw.Write(Nords)
                                    bw.Write(EOs)
                                    bw.Write(ort)

                                Else
                                    ScriveStringaGeoGis(DataFlag, bw)
                                    ScriveStringaGeoGis(NomeStrG, bw)
                                    bw.Write(xutm)
                                    bw.Write(yutm)
                                    bw.Write(zz)
                                End If

                                'simbolo
                                Dim SimboloPunto As Short = var_global.LibrettiMisure(I).PuntiGPS(A).gpsSimbolo(B)
                                bw.Write(SimboloPunto)
                                Dim DimSimbolo As Integer = Convert.ToInt32(var_global.LibrettiMisure(I).PuntiGPS(A).gpsDimSimb(B) * 1000)
                                bw.Write(DimSimbolo)

                                Dim ColoreSimbolo As Short = var_global.LibrettiMisure(I).PuntiGPS(A).gpsColoreSimb(B)
                                If ColoreSimbolo < 1 Then
                                    ColoreSimbolo = 1
                                End If
                                bw.Write(ColoreSimbolo)

                                Dim LayerPunto As Short = var_global.LibrettiMisure(I).PuntiGPS(A).gpsLayer(B)
                                If LayerPunto = 0 Then
                                    LayerPunto = 1
                                End If
                                bw.Write(LayerPunto)

                                Dim Wd As Short = 0
                                bw.Write(Wd)

                                'punti
                                ScriveStringaGeoGis(NomePunto, bw)
                                ScriveStringaGeoGis(CodePunto, bw)
                                Dim num As Short = 0
                                bw.Write(num)

                        End Select

                    End If
                Next
            Next
        Next


        ' Only the cubeaout branch acts below. NumEnt is N_ent_s, which is nonzero only when the
        ' CAD tables were created.
        If ImportoDWG Then
            'Esegue la copia degli entities
            Dim NS As Short
            Dim NC As Short

            Dim appunt As String
            Dim px() As Double = Nothing
            Dim py() As Double = Nothing
            Dim pz() As Double = Nothing
            Dim CL As Short
            CL = -1
            Dim S2 As String = " "

            Dim numentId As Integer = 0
            Dim numvId As Integer = 0
            Dim a2 As Double
            Dim a3 As Double
            Dim a4 As Double
            Dim a6 As Double

            Dim NumEnt As Integer = N_ent_s
            For I = 1 To NumEnt
                Dim ed As CubeDoc.Types.Disegno
                ed = entdis_P1.EntDisPiantaByIndex(I)
                Select Case what.ToLower
                    Case "cubeaout"
                        ' Unlike the layer rows, a colour of -1 stays 256 here. NS is the entity's
                        ' layer index, which matches the layer row IDs written earlier.
                        NC = fromPCtoCubeAcolor(ed.Colore)
                        NS = ed.Layer
                        appunt = ed.StriNomi
                        Dim tp As Short = ed.Tipo
                        Dim id As Integer = ed.Num
                        Dim flag As Boolean = False

                        ' Each supported type becomes a list of vertices and an EntType code in
                        ' pg. A line gives 2 vertices with code 2, a polyline gives ed.Num
                        ' vertices with code 2, a circle gives 2 with code 3 and an arc gives 3
                        ' with code 4. Other types leave flag False and write nothing.
                        Select Case tp
                            Case CubeDoc.Types.EntityTypeEnum.Line
                                ReDim px(1)
                                ReDim py(1)
                                ReDim pz(1)

                                px(0) = ed.Vertex(1).x
                                py(0) = ed.Vertex(1).y
                                pz(0) = ed.Vertex(1).z
                                px(1) = ed.Vertex(2).x
                                py(1) = ed.Vertex(2).y
                                pz(1) = ed.Vertex(2).z
                                flag = True
                                id = 2
                                pg = 2

                            Case CubeDoc.Types.EntityTypeEnum.Polyline
                                ReDim px(id - 1)
                                ReDim py(id - 1)
                                ReDim pz(id - 1)
                                For pl = 1 To id
                                    px(pl - 1) = ed.Vertex(pl).x
                                    py(pl - 1) = ed.Vertex(pl).y
                                    pz(pl - 1) = ed.Vertex(pl).z
                                Next pl
                                flag = True
                                pg = 2

                            ' A circle is stored as its centre plus one point on it at 45°. With
                            ' radius 10 that point is offset about 7.071 in both x and y.
                            Case CubeDoc.Types.EntityTypeEnum.Circle
                                ReDim px(1)
                                ReDim py(1)
                                ReDim pz(1)

                                px(0) = ed.Vertex(1).x
                                py(0) = ed.Vertex(1).y
                                pz(0) = ed.Vertex(1).z

                                a2 = ed.Vertex(2).x
                                px(1) = px(0) + (a2 * Math.Cos((45 * Math.PI / 180)))
                                py(1) = py(0) + (a2 * Math.Sin((45 * Math.PI / 180)))
                                pz(1) = pz(0)

                                flag = True
                                id = 2
                                pg = 3
                            ' Vertex 2 holds the radius, the start angle and the sweep. Since
                            ' sin(π/2 + a) = cos a and cos(π/2 + a) = −sin a, the start point is
                            ' the centre plus (r·cos a, −r·sin a): r 5 and a 0 give the centre
                            ' plus (5, 0). The middle and end points add half and then all of the
                            ' sweep.
                            Case CubeDoc.Types.EntityTypeEnum.Arc

                                ReDim px(2)
                                ReDim py(2)
                                ReDim pz(2)

                                a2 = ed.Vertex(2).x
                                a3 = ed.Vertex(2).y
                                a4 = ed.Vertex(2).z

                                'xArco
                                a6 = ((Math.PI / 2) + a3)

                                ' Subtracting 2π leaves sine and cosine unchanged and only keeps
                                ' the angle within one turn.
                                If a6 > 2 * Math.PI Then
                                    a6 = a6 - 2 * Math.PI
                                End If
                                px(0) = ed.Vertex(1).x + a2 * Math.Sin(a6)
                                py(0) = ed.Vertex(1).y + a2 * Math.Cos(a6)
                                pz(0) = ed.Vertex(1).z

                                a6 = a6 + (a4 / 2)

                                If a6 > 2 * Math.PI Then
                                    a6 = a6 - 2 * Math.PI
                                End If

                                px(1) = ed.Vertex(1).x + a2 * Math.Sin(a6)
                                py(1) = ed.Vertex(1).y + a2 * Math.Cos(a6)
                                pz(1) = ed.Vertex(1).z


                                a6 = a6 + (a4 / 2)

                                If a6 > 2 * Math.PI Then
                                    a6 = a6 - 2 * Math.PI
                                End If

                                px(2) = ed.Vertex(1).x + a2 * Math.Sin(a6)
                                py(2) = ed.Vertex(1).y + a2 * Math.Cos(a6)
                                pz(2) = ed.Vertex(1).z

                                id = 3
                                flag = True
                                pg = 4
                        End Select

                        ' Entity IDs run 1, 2, 3 across all written entities. Vertex IDs continue
                        ' across entities too, and Ordering restarts at 0 for each one.
                        If flag Then
                            numentId = numentId + 1
                            cmd.CommandText = "INSERT INTO CADEntities(ID , EntType , EntMode , Name , 
                             LayerID , ColorID , LineTypeID , 
                            PtSymbolID ,Closed , 
                            Deleted , ParamS1 , ParamS2 , ParamS3 , ParamS4 , 
                            ParamF1 ,ParamF2 , ParamF3 , ParamF4  ) VALUES (" & numentId.ToString() & "," & pg.ToString() & "," & hostIMEI.ToString() & ",@Nome," & NS.ToString() & "," & NC.ToString() & "," & CL.ToString() & "," & CL.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & ",'" & S2 & "','" & S2 & "','" & S2 & "','" & S2 & "'," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & ");"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@Nome", If(appunt, ""))
                            cmd.ExecuteNonQuery()
                            cmd.Parameters.Clear()


                            For op = 1 To id
                                numvId = numvId + 1
                                ' Northing takes y and Easting takes x, matching the North/East
                                ' convention used for points.
                                cmd.CommandText = "INSERT INTO CADEntityVertices( ID , ParentEntID , PointID ,VtxType , 
                            Northing , Easting , Elevation , 
                            Ordering , SymbolID , Deleted , dvNorthing , dvEasting , dvElevation ,
                            dvFlags , dvLSWeight ) VALUES (" & numvId.ToString() & "," & numentId.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & py(op - 1).ToString().Replace(",", ".") & "," & px(op - 1).ToString().Replace(",", ".") & "," & pz(op - 1).ToString().Replace(",", ".") & "," & (op - 1).ToString() & "," & CL.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & hostIMEI.ToString() & "," & Propr1.ToString() & ");"
                                cmd.ExecuteNonQuery()
                            Next
                        End If
                    Case "geogisout"
                End Select
            Next
        End If


        ' Only the handles opened for the chosen format are closed.
        Select Case what.ToLower      'chiudo files e connessioni
            Case "cubeaout"
                con.Close()
                con.Dispose()
            Case "geogisout"
                'finale geogis
                Fso.Close()
                bw.Close()
                bw.Dispose()
                Fso.Dispose()
            Case "rw5out"
                F0.Close()
                F0.Dispose()
        End Select
        Catch
            ' On any error the opened writers and the connection are disposed, and the exception
            ' is rethrown unchanged to the caller.
            If F0 IsNot Nothing Then F0.Dispose()
            If bw IsNot Nothing Then bw.Dispose()
            If Fso IsNot Nothing Then Fso.Dispose()
            con.Dispose()
            Throw
        End Try

        ' The form is disposed after a successful export, as it is on cancel.
        frmExportGPS.Close()
        frmExportGPS.Dispose()
        rito.Cursor = Cursors.Default

        Return ExportGPSResult.succeeded
    End Function

    ''' <summary>
    ''' Writes an Int16 character count that includes an appended null, then each character through
    ''' the writer's encoding. "P1" gives a count of 3 and then P, 1 and 0. A Nothing string becomes
    ''' just the null with a count of 1. A non-ASCII character can take more than one byte while
    ''' still counting as one.
    ''' </summary>
    Private Sub ScriveStringaGeoGis(ByVal S0 As String, ByVal binary_w As System.IO.BinaryWriter)
        Dim A1 As Char
        Dim i As Integer

        S0 &= vbNullChar
        Dim Lunghezza As Short = Len(S0)
        binary_w.Write(Lunghezza)
        For i = 1 To Lunghezza
            A1 = Mid(S0, i, 1)
            binary_w.Write(A1)
        Next


    End Sub
    ''' <summary>
    ''' Maps a document colour to a database colour ID: -1 gives 256, 0 gives 7, values outside 1 to
    ''' 255 give 1, and any other value is returned unchanged.
    ''' </summary>
    Private Function fromPCtoCubeAcolor(ByVal colorPc As Short) As Short
        If colorPc = -1 Then
            colorPc = 256
        ElseIf colorPc = 0 Then
            colorPc = 7
        ElseIf colorPc < 0 Or colorPc > 255 Then
            colorPc = 1
        End If
        Return colorPc
    End Function


End Class
