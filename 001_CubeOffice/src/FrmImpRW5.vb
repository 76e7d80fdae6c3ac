' Imports GPS survey points from an rw5 text file, or from a raw variant, into the shared
' LibrettiMisure book array, then places them by the coordinate option chosen on the form.
' btnSelFile_Click picks the file and its extension. btnAvanti_Click gathers layer, colour and
' symbol settings and hands off to CaricaFileRW5 or CaricaFileRaw. Those readers parse the file
' line by line into class fields that describe the current base and the current point. Each new
' base goes through MemoBaseRW5 and each finished point through MemoPuntoRW5, which append to
' LibrettiMisure(TotLib).PuntiGPS from index 1. The form is hidden rather than closed, so the
' caller reads Annulla and the filled book afterwards.
Imports System.IO
Imports System.Text
Imports RefSystemDatum


Public Class FrmImpRW5

    Public AllRW5 As Integer 'totale punti allru/gns
    ''' <summary>
    ''' Set True when the user cancels, declines to overwrite a book with the same name, or abandons
    ''' a later step in btnAvanti_Click. The form only hides itself, so the caller must read this
    ''' flag to tell a finished import from an abandoned one.
    ''' </summary>
    Public Annulla As Boolean
    ''' <summary>
    ''' Becomes True once a grid coordinate record (northing, easting, elevation) has been read.
    ''' With the field-coordinates option, btnAvanti_Click asks to switch to datum projection while
    ''' it is False. CaricaFileRW5 places buffered SP points only when it is True.
    ''' </summary>
    Public exCoord As Boolean
    Public Language As Int16
    ''' <summary>
    ''' Index in LibrettiMisure of the book being filled. The readers start it equal to TotLib0, and
    ''' MemoBaseRW5 raises it by one when the first base is stored, which creates the new book.
    ''' </summary>
    Public TotLib As Integer = 0
    ''' <summary>
    ''' Upper bound of LibrettiMisure before the import, or 0 when the array does not exist yet. A
    ''' value above zero means earlier books exist, so each stored point name is first passed to
    ''' CambiaNomePuntoEsistente.
    ''' </summary>
    Public TotLib0 As Integer = 0
    ''' <summary>
    ''' Number of bases stored in the current book. It is also the base index that MemoPuntoRW5
    ''' receives, so new points always attach to the most recent base.
    ''' </summary>
    Public ContaBasiGPS As Integer = 0
    ''' <summary>
    ''' Points stored under the current base. MemoBaseRW5 resets it to zero, so after loading
    ''' btnAvanti_Click's zero test looks only at the points under the last base.
    ''' </summary>
    Public ContaPuntiGPS As Integer = 0
    ''' <summary>
    ''' Number of SP records buffered in PointSp by CaricaFileRW5. They are placed after the whole
    ''' file has been read, because their geographic position comes from the nearest GPS point
    ''' already stored.
    ''' </summary>
    Dim CtSP As Integer = 0 'punti SP letti dal file rw5
    ''' <summary>
    ''' Title of the new book. The readers set it to the file name after the last path separator,
    ''' and a raw JB record replaces it with the job name.
    ''' </summary>
    Public NomeTitolo As String
    ''' <summary>
    ''' Identifier of the current base, copied to gpsBase by MemoBaseRW5. It is "NoBase" when a
    ''' point arrives before any base record.
    ''' </summary>
    Public IdBase As String
    ''' <summary>
    ''' Sum of the elevations of the stored points. CaricaFileRW5 divides it by ctqm at the end and
    ''' writes the mean into the book's OndulMedia.
    ''' </summary>
    Public QuotaMedia As Double
    Public ctqm As Integer
    ''' <summary>
    ''' Display settings copied from the point-characteristics dialog in btnAvanti_Click. They must
    ''' be set before loading, because MemoPuntoRW5 writes them into every stored point.
    ''' </summary>
    Dim NomeFonteTXT As String
    Dim DimSimboliTopo As Double
    Dim DimTestiFonte As Double
    Dim ColoreTestiFonte As Short
    Dim LayerFixed As String
    ''' <summary>
    ''' Layer names for each solution type. DefinisceSimbolo chooses one by looking for substrings
    ''' in Status, and MemoPuntoRW5 uses them only when idLayer is 0.
    ''' </summary>
    Dim LayerFloat As String
    Dim LayerSbas As String
    Dim LayerDgps As String
    Dim LayerSingle As String
    Dim LayerPPP As String
    ''' <summary>
    ''' Symbol colours for each solution type, returned by DefinisceSimbolo and stored per point as
    ''' gpsColoreSimb.
    ''' </summary>
    Dim ColoreFixed As Short
    Dim ColoreFloat As Short
    Dim ColoreSbas As Short
    Dim ColoreDgps As Short
    Dim ColoreSingle As Short
    Dim ColorePPP As Short
    ''' <summary>
    ''' Symbol numbers for each solution type, returned by DefinisceSimbolo and stored per point as
    ''' gpsSimbolo.
    ''' </summary>
    Dim NumeroSimboloFixed As Short
    Dim NumeroSimboloFloat As Short
    Dim NumeroSimboloSbas As Short
    Dim NumeroSimboloDGps As Short
    Dim NumeroSimboloSingle As Short
    Dim NumeroSimboloPPP As Short
    ''' <summary>
    ''' Zero-based buffer of SP points, CtSP elements long. It is filled while the rw5 file is read
    ''' and consumed after the main loop.
    ''' </summary>
    Dim PointSp() As sp

    ''' <summary>
    ''' One SP record: point name, grid coordinates (x east, y north, z elevation) and description.
    ''' </summary>
    Private Structure sp
        Public NomeSP As String
        Public CoordSP As CubeDoc.Types.co3d
        Public InfoSp As String
    End Structure
    ''' <summary>
    ''' Lower-case extension found by btnSelFile_Click. btnAvanti_Click loads only for "rw5" or
    ''' "raw"; any other value loads nothing and ends in the no-points message.
    ''' </summary>
    Dim Estensione As String
    'variabile base
    Dim NomeBase As String = ""
    ''' <summary>
    ''' GPS week and seconds of the observation start and end. They are copied into every point
    ''' stored until a new GT or PP Time record changes them.
    ''' </summary>
    Dim StartWeek As Int16 = 0
    Dim StartSeconds As Double = 0
    Dim EndWeek As Int16 = 0
    Dim EndSeconds As Double = 0
    ''' <summary>
    ''' Geocentric coordinates of the current base, computed from its latitude, longitude and
    ''' height, and stored as gpsBCoord by MemoBaseRW5.
    ''' </summary>
    Dim Gx As Double = 0
    Dim Gy As Double = 0
    Dim Gz As Double = 0
    Dim Gdx As Double = 0
    Dim Gdy As Double = 0
    Dim Gdz As Double = 0
    Dim CorrType As String = ""
    Dim Strumento As String = ""
    Dim NsStrumento As String = ""
    Dim SNStrumento As String = "" 'numero seriale
    'variabile punto
    Dim Epoche As Integer = 0
    ''' <summary>
    ''' MemoPuntoRW5 stores Altezzaantenna minus this value as the point's antenna height. rw5 LS
    ''' records recompute it so that this difference equals the height entered on the rover.
    ''' </summary>
    Dim CentroFaseZ As Double = 0 'H-Measured = Altezza misurata dall'incisione sull'antenna fino al punto

    Dim Altezzaantenna As Double = 0  ' altezza asta letta sul palmare
    Dim AntennaD As Double = 0
    Dim AntennaModel As String = ""
    Dim Modem As String = ""
    Dim RTCM As String = ""
    Dim MountPoint As String = ""
    ''' <summary>
    ''' Geographic position of the current point in decimal degrees plus its height. MemoPuntoRW5
    ''' stores them as gpsCoordg.
    ''' </summary>
    Dim Altitudine As Double = 0
    Dim Latitudine As Double = 0
    Dim Longitudine As Double = 0
    ''' <summary>
    ''' Geographic position of the current base in decimal degrees, the input to the geocentric
    ''' conversion.
    ''' </summary>
    Dim LatitudineBase As Double = 0
    Dim LongitudineBase As Double = 0
    Dim AltitudineBase As Double = 0
    ''' <summary>
    ''' Name and description of the point being assembled. The readers overwrite them record by
    ''' record until MemoPuntoRW5 stores them.
    ''' </summary>
    Dim NomePunto As String = ""
    Dim Info As String = ""
    ''' <summary>
    ''' Grid coordinates of the current point, stored as gpsCoord x, y, z. MemoPuntoRW5 also widens
    ''' the drawing extent MinX..MaxY with Est and Nord.
    ''' </summary>
    Dim Est As Double = 0
    Dim Nord As Double = 0
    Dim Quota As Double = 0 ' Quota punto
    ''' <summary>
    ''' Covariance terms. They are joined into MatriceCov in the order Mat1, Mat4, Mat5, Mat2, Mat6,
    ''' Mat3, which for rw5 G2/G3 records is VX, XY, XZ, VY, YZ, VZ, and for raw CV records is XX,
    ''' XY, XZ, YY, YZ, ZZ.
    ''' </summary>
    Dim Mat1 As Double = 0
    Dim Mat2 As Double = 0
    Dim Mat3 As Double = 0
    Dim Mat4 As Double = 0
    Dim Mat5 As Double = 0
    Dim Mat6 As Double = 0
    ''' <summary>
    ''' Offsets read from GSAL records. They are stored in gpsCoord_s, and MemoPuntoRW5 zeroes them
    ''' after each point so they apply to one point only.
    ''' </summary>
    Dim Tel As Double = 0
    Dim Tnl As Double = 0
    Dim Tzl As Double = 0
    ''' <summary>
    ''' Horizontal and vertical standard deviations. Vrms is stored as the z of GpsErr.
    ''' </summary>
    Dim Hrms As Double = 0
    Dim Vrms As Double = 0
    ''' <summary>
    ''' Solution description. When idLayer is 0, DefinisceSimbolo picks layer, colour and symbol
    ''' from substrings of it.
    ''' </summary>
    Dim Status As String = ""
    Dim Satellite As Int16 = 0
    ''' <summary>
    ''' Dilution values. Some raw tolerance and statistics records, and failed rw5 HSIG fields,
    ''' reset them to 1, while Gdop and Tdop start at the values below.
    ''' </summary>
    Dim Pdop As Double = 1
    Dim Hdop As Double = 1
    Dim Vdop As Double = 1
    Dim Gdop As Double = -9999
    Dim Tdop As Double = -9999
    ''' <summary>
    ''' Standard deviations in latitude and longitude, stored as GpsErr y and x respectively.
    ''' </summary>
    Dim StLat As Double = 0
    Dim StLon As Double = 0
    ''' <summary>
    ''' Date and time of the current record. MemoBaseRW5 uses them as the base start; MemoPuntoRW5
    ''' writes them as the base end and fills an empty start.
    ''' </summary>
    Dim LocalTime As String = ""
    Dim UTCDate As String
    Dim UTCTime As String
    ''' <summary>
    ''' Covariance string for the next point, or, for intersection points, an "Intersection"
    ''' descriptor. MemoPuntoRW5 resets it to six zeros after storing, so neither form leaks into
    ''' the next point.
    ''' </summary>
    Dim MatriceCov As String
    ''' <summary>
    ''' 0 for an ordinary point and 1 for an intersection point. CaricaFileRW5 sets it before each
    ''' store.
    ''' </summary>
    Dim TipoPunto As Int16
    ''' <summary>
    ''' Layer id for the next stored point. When it is 0, MemoPuntoRW5 lets DefinisceSimbolo pick
    ''' layer, colour and symbol from Status; otherwise the layer is kept with colour 1 and symbol
    ''' 1.
    ''' </summary>
    Dim idLayer As Short
    Private Sub FrmImpRW5_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The border sizes are the difference between the outer and client dimensions. Adding them
        ' to the cancel button's right and bottom edge, plus a 6-pixel margin, makes that button
        ' the lower-right corner of the client area.
        Dim coBordoX As Int16 = Me.Width - Me.ClientRectangle.Width
        Dim coBordoY As Int16 = Me.Height - Me.ClientRectangle.Height
        Me.Width = btnAnnulla.Left + btnAnnulla.Width + coBordoX + 6
        Me.Height = btnAnnulla.Top + btnAnnulla.Height + coBordoY + 6
        ' Field coordinates is the default option, and the work reference option is disabled, so
        ' btnAvanti_Click cannot take its branch until something re-enables it.
        RadioButtonCoordinateDefiniteInCampo.Checked = True
        RadioButtonSistRefLavoro.Enabled = False
        ApplicaMessaggi()
    End Sub

    'Impostazione parametri di riferimento oppure Esco publiche
    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        ' Hiding instead of closing keeps the form's fields readable by the caller after
        ' cancellation.
        Annulla = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Lets the user choose an rw5 or raw file. It then derives the extension, remembers the folder
    ''' in the settings, and, if a book with the same file name already exists, either removes it or
    ''' cancels the import.
    ''' </summary>
    Private Sub btnSelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelFile.Click
        Dim fd As OpenFileDialog = New OpenFileDialog()
        fd.FileName = ""
        fd.Filter = MsgLoader.GetMsg(1339) & " (*.RW5)|*.rw5|Fieldgenius RAW (*.RAW)|*.raw"
        fd.InitialDirectory = CartellaLavoroAttuale
        If fd.ShowDialog() = DialogResult.OK Then
            txt_file.Text = fd.FileName
        End If
        fd.Dispose()
        ' Scanning from the end, the extension follows the last '.', and folder and file name split
        ' at the last '\', '/' or ':'. With no '.', Estensione stays rw5.
        If txt_file.Text.Trim <> "" Then
            Estensione = "rw5"
            Dim NomeTxt As String = txt_file.Text.Trim
            ' Example: "C:\lav\rilievo.RW5" gives Estensione "rw5", folder "C:\lav\" and NomeTxt
            ' "rilievo.RW5". With "C:\a.b\file", the '\' is met before any '.', so the loop exits
            ' and Estensione stays rw5.
            For nn As Int32 = Len(txt_file.Text.Trim) To 1 Step -1
                If Mid(txt_file.Text.Trim, nn, 1) = "." And InStr(Mid(txt_file.Text.Trim, nn + 1), ".") = 0 Then
                    Estensione = Mid(txt_file.Text.Trim, nn + 1).ToLower
                End If
                If Mid(txt_file.Text.Trim, nn, 1) = "\" Or Mid(txt_file.Text.Trim, nn, 1) = "/" Or Mid(txt_file.Text.Trim, nn, 1) = ":" Then
                    CartellaLavoroAttuale = Mid(txt_file.Text.Trim, 1, nn)
                    My.Settings.CartellaLavoroAttuale = CartellaLavoroAttuale
                    NomeTxt = Mid(txt_file.Text.Trim, nn + 1)
                    Exit For
                End If
            Next
            ' Titles are compared with the chosen file name, ignoring case, from book 1 upward,
            ' and only the first match is handled. Answering No sets Annulla and hides the form.
            ' Yes deletes that book through CancellaLavoro before anything is imported.
            For ii As Int32 = 1 To LibrettiMisure.GetUpperBound(0)
                If String.Compare(LibrettiMisure(ii).Titolo, NomeTxt, True) = 0 Then
                    If MessageBox.Show(MsgLoader.GetMsg(1579) & " - " & MsgLoader.GetMsg(40273) & " " & LibrettiMisure(ii).Titolo & "?", MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        Annulla = True
                        Exit For
                    End If
                    Dim II0 As New InOutData
                    II0.CancellaLavoro(ii, True)
                    Exit For
                End If
            Next
            If Annulla Then
                Me.Hide()
                Exit Sub
            End If
            ' CaricaFileRaw never reads a CRD file, so for raw files the point-name check box is
            ' hidden and unchecked.
            CheckBoxControllaCRD.Visible = True
            If Estensione = "raw" Then
                CheckBoxControllaCRD.Visible = False
                CheckBoxControllaCRD.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Paints a white 60-pixel header band across the client width, matches the instruction label's
    ''' background to it, and draws the GPS image at its left.
    ''' </summary>
    Private Sub FrmImpRW5_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim BrushW As New SolidBrush(Color.White)
        e.Graphics.FillRectangle(BrushW, 0, 0, Me.ClientRectangle.Width, 60)
        lbl_istruz.BackColor = BrushW.Color
        e.Graphics.DrawImage(My.Resources.GPS48, 10, 4, 47, 53)
        BrushW.Dispose()
    End Sub

    ''' <summary>
    ''' Splits StriTot on the whole string cr into the shared StrEstr array and returns the element
    ''' count. Callers read StrEstr directly afterwards, and each call overwrites the previous
    ''' result. Example: "GPS,PN1,LA45" split on "," gives 3. An empty string still yields one empty
    ''' element, so the count is at least 1.
    ''' </summary>
    Function estrai(ByVal cr As String, ByVal StriTot As String) As Int16
        Dim separators() As String = New String() {cr}
        StrEstr = StriTot.Split(separators, StringSplitOptions.None)
        Try
            estrai = StrEstr.GetUpperBound(0) + 1 '"estrai" è il numero di variabili disponibili nella stringa splittata
        Catch ex As Exception
            estrai = 0
        End Try
    End Function

    ''' <summary>
    ''' The StreamReader detects a byte-order mark on its first read, so one character is read
    ''' before CurrentEncoding is returned. Without a mark, StreamReader keeps its UTF-8 default.
    ''' The file is closed again here and reopened by the caller with this encoding.
    ''' </summary>
    Private Function GetFileEncoding(filePath As String) As Encoding
        Using reader As New StreamReader(filePath, True)
            reader.Read()
            Return reader.CurrentEncoding
        End Using
    End Function
    'Memorizza base
    Public Sub MemoBaseRW5()

        Dim ns As Integer

        ' TotLib equals TotLib0 only until the first base of this import, so the book is created
        ' once and later calls only append bases. Example: with three existing books TotLib0 is 3
        ' and the new book becomes index 4.
        If TotLib = TotLib0 Then
            TotLib += 1 'attenzione 0 riservato!!!!
            ' Preserve keeps the existing books, and AttualeTotLib is updated so the rest of the
            ' program sees the new book as current.
            ReDim Preserve LibrettiMisure(TotLib)
            AttualeTotLib = TotLib
            LibrettiMisure(TotLib).Titolo = NomeTitolo
            LibrettiMisure(TotLib).idLibretto = TotLib
            LibrettiMisure(TotLib).Elaborato = False
            LibrettiMisure(TotLib).TipoTrasfGPS = 0
            LibrettiMisure(TotLib).FusoUTM = 0
            LibrettiMisure(TotLib).Param1 = 0
            LibrettiMisure(TotLib).Param2 = 0
            LibrettiMisure(TotLib).Param3 = 0
            LibrettiMisure(TotLib).Param4 = 0
            LibrettiMisure(TotLib).Param5 = 0
            LibrettiMisure(TotLib).Param6 = 0
            LibrettiMisure(TotLib).Param7 = 0
            LibrettiMisure(TotLib).TipoAltiGPS = 0
            LibrettiMisure(TotLib).OndulMedia = 0
            LibrettiMisure(TotLib).FattScala = 1
            LibrettiMisure(TotLib).Rotazione = 0
            LibrettiMisure(TotLib).Traslazione.x = 0
            LibrettiMisure(TotLib).Traslazione.y = 0
            LibrettiMisure(TotLib).Traslazione.z = 0
            LibrettiMisure(TotLib).FileGrid = ""
            LibrettiMisure(TotLib).idLibPregeo = 0
            LibrettiMisure(TotLib).DirImmagini = ""
            LibrettiMisure(TotLib).Annotazioni = ""
        End If

        ' Each call appends a base, and ContaPuntiGPS restarts at zero so the first point under
        ' this base gets index 1.
        ContaBasiGPS += 1
        ns = ContaBasiGPS
        ContaPuntiGPS = 0

        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(ns)
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsAntennaModel = AntennaModel
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsCenterPhaseZ = CentroFaseZ
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsAntennaD = AntennaD
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsBase = IdBase
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsBCoord.x = Gx
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsBCoord.y = Gy
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsBCoord.z = Gz
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsBCoord_s.x = 0
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsBCoord_s.y = 0
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsBCoord_s.z = 0
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsCorrType = ""
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsStrumento = Strumento
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsSNStrumento = NsStrumento
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsModem = Modem
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsRTCM = "" ' rtcm
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsMountPoint = "" ' rtcm

        ' An empty start date or time is kept as "" so that MemoPuntoRW5 can recognise it and fill
        ' it from the first point.
        If UTCDate = Nothing Then
            UTCDate = ""
        End If
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsDataInizio = UTCDate

        If UTCTime = Nothing Then
            UTCTime = ""
        End If
        LibrettiMisure(TotLib).PuntiGPS(ns).gpsOraInizio = UTCTime

    End Sub
    'Memorizza punto
    Public Sub MemoPuntoRW5(ByVal j As Integer)

        ' A point that arrives before any base record gets a placeholder base named "NoBase",
        ' which also creates the book if needed.
        If ContaBasiGPS = 0 Then
            IdBase = "NoBase"
            Call MemoBaseRW5()
        End If

        ContaPuntiGPS += 1

        ' The shared FattoMinMax flag seeds the drawing extent with the first point; later points
        ' only widen it below.
        If FattoMinMax = False Then
            MinX = Est
            MinY = Nord
            MaxX = Est
            MaxY = Nord
            FattoMinMax = True
        End If

        ' Every array below must be grown to the same length i. A new per-point array added to the
        ' book needs its own ReDim here, or it falls out of step.
        Dim i As Integer = ContaPuntiGPS
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsNomiP(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsPointType(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsCodeP(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsCoordg(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsCoord(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsPdop(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsHdop(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsVdop(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsTdop(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsGdop(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).GpsErr(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsStatus(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsHantenna(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsMat(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsEpoche(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsLocalTime(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsSat(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsHantennaMode(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsStartWeek(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsStartSeconds(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsEndWeek(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsEndSeconds(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsCoord_s(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsColoreSimb(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsColoreTxt(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsDimSimb(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsRotSimb(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsHFont(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsNomeFont(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsOffset(i) 'CO2D identico per diversi punti e tipi entità ! (Ciclo costante)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsSimbolo(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsLayer(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsIdLib(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsAttivo(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).GpsValido(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsScheda(i)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsPhoto(i)
        Dim IdSimbolo As Int16
        Dim IdColore As Int16
        ' With idLayer 0, DefinisceSimbolo also sets idLayer from Status. Example: Status "RTK
        ' Fixed" lower-cases to a string containing "fixed" and gives LayerFixed, ColoreFixed and
        ' NumeroSimboloFixed.
        If idLayer = 0 Then
            Call DefinisceSimbolo(Status, IdColore, IdSimbolo)
        Else
            IdColore = 1
            IdSimbolo = 1
        End If

        LibrettiMisure(TotLib).PuntiGPS(j).gpsNomiP(i) = NomePunto
        LibrettiMisure(TotLib).PuntiGPS(j).gpsPointType(i) = TipoPunto
        LibrettiMisure(TotLib).PuntiGPS(j).gpsCodeP(i) = Info

        LibrettiMisure(TotLib).PuntiGPS(j).gpsCoordg(i).Lat = Latitudine
        LibrettiMisure(TotLib).PuntiGPS(j).gpsCoordg(i).Lon = Longitudine
        LibrettiMisure(TotLib).PuntiGPS(j).gpsCoordg(i).Alt = Altitudine

        LibrettiMisure(TotLib).PuntiGPS(j).gpsCoord(i).x = Est
        LibrettiMisure(TotLib).PuntiGPS(j).gpsCoord(i).y = Nord
        LibrettiMisure(TotLib).PuntiGPS(j).gpsCoord(i).z = Quota
        ' Running sum and count for the mean elevation computed at the end of CaricaFileRW5.
        QuotaMedia += Quota
        ctqm += 1

        LibrettiMisure(TotLib).PuntiGPS(j).gpsPdop(i) = Pdop
        LibrettiMisure(TotLib).PuntiGPS(j).gpsHdop(i) = Hdop
        LibrettiMisure(TotLib).PuntiGPS(j).gpsVdop(i) = Vdop
        LibrettiMisure(TotLib).PuntiGPS(j).gpsTdop(i) = Tdop
        LibrettiMisure(TotLib).PuntiGPS(j).gpsGdop(i) = Gdop

        If StLat And Hrms > 0 Then
            StLat = Math.Sqrt(Math.Abs(Hrms)) / 2
            StLon = StLat
        End If
        LibrettiMisure(TotLib).PuntiGPS(j).GpsErr(i).x = StLon
        LibrettiMisure(TotLib).PuntiGPS(j).GpsErr(i).y = StLat
        LibrettiMisure(TotLib).PuntiGPS(j).GpsErr(i).z = Vrms

        LibrettiMisure(TotLib).PuntiGPS(j).gpsStatus(i) = Status
        ' Example: pole height 2.000 and CentroFaseZ 0.050 store 1.950 as the point's antenna
        ' height.
        LibrettiMisure(TotLib).PuntiGPS(j).gpsHantenna(i) = Altezzaantenna - CentroFaseZ
        ' The string is stored and then reset, so a covariance or intersection descriptor belongs
        ' to this point only.
        LibrettiMisure(TotLib).PuntiGPS(j).gpsMat(i) = MatriceCov
        MatriceCov = "0.000000,0.000000,0.000000,0.000000,0.000000,0.000000"
        LibrettiMisure(TotLib).PuntiGPS(j).gpsEpoche(i) = Epoche
        LibrettiMisure(TotLib).PuntiGPS(j).gpsLocalTime(i) = LocalTime
        LibrettiMisure(TotLib).PuntiGPS(j).gpsSat(i) = Satellite
        LibrettiMisure(TotLib).PuntiGPS(j).gpsHantennaMode(i) = 0 ' attenzione
        LibrettiMisure(TotLib).PuntiGPS(j).gpsStartWeek(i) = StartWeek
        LibrettiMisure(TotLib).PuntiGPS(j).gpsStartSeconds(i) = StartSeconds
        LibrettiMisure(TotLib).PuntiGPS(j).gpsEndWeek(i) = EndWeek
        LibrettiMisure(TotLib).PuntiGPS(j).gpsEndSeconds(i) = EndSeconds
        LibrettiMisure(TotLib).PuntiGPS(j).gpsCoord_s(i).y = Tel
        LibrettiMisure(TotLib).PuntiGPS(j).gpsCoord_s(i).x = Tnl
        LibrettiMisure(TotLib).PuntiGPS(j).gpsCoord_s(i).z = Tzl
        LibrettiMisure(TotLib).PuntiGPS(j).gpsColoreSimb(i) = IdColore 'in funzione valore
        LibrettiMisure(TotLib).PuntiGPS(j).gpsColoreTxt(i) = ColoreTestiFonte
        LibrettiMisure(TotLib).PuntiGPS(j).gpsDimSimb(i) = DimSimboliTopo
        LibrettiMisure(TotLib).PuntiGPS(j).gpsRotSimb(i) = 0
        LibrettiMisure(TotLib).PuntiGPS(j).gpsHFont(i) = DimTestiFonte
        LibrettiMisure(TotLib).PuntiGPS(j).gpsNomeFont(i) = NomeFonteTXT
        LibrettiMisure(TotLib).PuntiGPS(j).gpsOffset(i).x = 1.1 / 1 ' Offset nuovo punto rispetto punto campagna in metri
        LibrettiMisure(TotLib).PuntiGPS(j).gpsOffset(i).y = 0.6666666666666666 / 1 ' Offset nuovo punto rispetto punto campagna in metri
        LibrettiMisure(TotLib).PuntiGPS(j).gpsSimbolo(i) = IdSimbolo
        LibrettiMisure(TotLib).PuntiGPS(j).gpsLayer(i) = idLayer
        LibrettiMisure(TotLib).PuntiGPS(j).gpsIdLib(i) = TotLib
        ' Points are stored inactive and not valid.
        LibrettiMisure(TotLib).PuntiGPS(j).gpsAttivo(i) = 0 'Disattivo sempre
        LibrettiMisure(TotLib).PuntiGPS(j).GpsValido(i) = 0 ' inizialmente non valido attenzione
        LibrettiMisure(TotLib).PuntiGPS(j).gpsScheda(i) = 0 ' scheda
        LibrettiMisure(TotLib).PuntiGPS(j).gpsPhoto(i) = 0  'Fotografie

        ' The base end date and time are overwritten by every point, so they end up as those of
        ' the last point. An empty start is filled from the first point that carries one.
        LibrettiMisure(TotLib).PuntiGPS(j).gpsDataFine = UTCDate
        LibrettiMisure(TotLib).PuntiGPS(j).gpsOraFine = UTCTime
        If LibrettiMisure(TotLib).PuntiGPS(j).gpsDataInizio = "" Then
            LibrettiMisure(TotLib).PuntiGPS(j).gpsDataInizio = UTCDate
        End If
        If LibrettiMisure(TotLib).PuntiGPS(j).gpsOraInizio = "" Then
            LibrettiMisure(TotLib).PuntiGPS(j).gpsOraInizio = UTCTime
        End If
        'min max
        If Est < MinX Then MinX = Est
        If Nord < MinY Then MinY = Nord
        If Est > MaxX Then MaxX = Est
        If Nord > MaxY Then MaxY = Nord

        ' Tdop and the GSAL offsets are cleared so a later point without its own records does not
        ' inherit them.
        Tdop = 0
        Tdop = 0
        Tel = 0
        Tnl = 0
        Tzl = 0
    End Sub

    'Punto ausiliario
    Public Sub PuntiAusiliari(ByVal NuovoPunto As String, ByVal Punto_ausiliario1 As String, _
     ByVal Punto_ausiliario2 As String, ByVal lat_nuovo1 As Double, ByVal lon_nuovo1 As Double, _
     ByVal alt_nuovo1 As Double, ByVal Hpalina1 As Double, ByVal info_nuovo1 As String, _
     ByVal lat_nuovo2 As Double, ByVal lon_nuovo2 As Double, ByVal alt_nuovo2 As Double, _
     ByVal Hpalina2 As Double, ByVal info_nuovo2 As String, ByVal Distanza_1 As Double, _
     ByVal Distanza_2 As Double, ByRef alfa1 As Double, ByRef alfa2 As Double, _
     ByRef Dislivello1 As Double, ByRef Dislivello2 As Double)
        Try
            Dim vecchionome As String = NomePunto
            Dim vecchialat As Double = Latitudine
            Dim vecchialon As Double = Longitudine
            Dim vecchialt As Double = Altitudine
            Dim vecchioEst As Double = Est
            Dim vecchioNORD As Double = Nord
            Dim vecchioQuota As Double = Quota
            Dim vecchioInfo As String = Info
            Dim vecchioHantenna As Double = Altezzaantenna
            ' Ellipsoidal height minus elevation at the current point. Both auxiliaries get Quota
            ' = their height minus this value. Example: Altitudine 150.30 and Quota 102.10 give
            ' 48.20, so an auxiliary at 151.00 gets Quota 102.80.
            Dim DiffQtaAlt As Double = Altitudine - Quota 'altezza ellissoidica  inizio dislivello 'Quota ortometrica

            If TotLib0 > 0 Then
                Call InOutData.CambiaNomePuntoEsistente(NuovoPunto)
            End If
            ' A nonzero idLayer makes MemoPuntoRW5 skip DefinisceSimbolo, so auxiliaries go to the
            ' AuxiliaryPoint layer with colour 1 and symbol 1.
            idLayer = InOutData.LayerByName("AuxiliaryPoint", True)

            Dim DeltaX As Double = 0
            Dim DeltaY As Double = 0
            '1 BISSETRICE
            Call CalcolaArcoSecondo(vecchialat, vecchialon, lon_nuovo1 - vecchialon, lat_nuovo1 - vecchialat, DeltaX, DeltaY)
            Est = vecchioEst + DeltaX
            Nord = vecchioNORD + DeltaY
            Dim prima_x As Double = Est
            Dim prima_y As Double = Nord
            Altitudine = alt_nuovo1
            Quota = Altitudine - DiffQtaAlt
            NomePunto = Punto_ausiliario1
            Latitudine = lat_nuovo1
            Longitudine = lon_nuovo1
            Altitudine = alt_nuovo1
            Info = info_nuovo1
            Altezzaantenna = Hpalina1
            ' The auxiliary is stored under the current base through the normal point path, so it
            ' also counts in the extent and the mean elevation.
            MemoPuntoRW5(ContaBasiGPS)
            Dislivello1 = Quota - vecchioQuota

            Dim Bisset1 As Double
            ' The negated offsets form the vector from the auxiliary back to the current point,
            ' and ThDir turns it into Bisset1.
            Geodesia.ThDir(Bisset1, -DeltaX, -DeltaY)
            '2 BISSETRICE
            DeltaX = 0
            DeltaY = 0
            Call CalcolaArcoSecondo(vecchialat, vecchialon, lon_nuovo2 - vecchialon, lat_nuovo2 - vecchialat, DeltaX, DeltaY)
            Est = vecchioEst + DeltaX
            Nord = vecchioNORD + DeltaY
            Altitudine = alt_nuovo2
            Quota = Altitudine - DiffQtaAlt
            NomePunto = Punto_ausiliario2
            Latitudine = lat_nuovo2
            Longitudine = lon_nuovo2
            Altitudine = alt_nuovo2
            Info = info_nuovo2
            Altezzaantenna = Hpalina2
            MemoPuntoRW5(ContaBasiGPS)
            Dislivello2 = Quota - vecchioQuota

            Dim Bisset2 As Double
            Geodesia.ThDir(Bisset2, -DeltaX, -DeltaY)
            'CALCOLO DEGLI ANGOLI
            Dim deltay12 As Double = Est - prima_x
            Dim deltax12 As Double = Nord - prima_y
            Dim Bisse12 As Double
            Geodesia.ThDir(Bisse12, deltay12, deltax12)
            ' Each angle is a difference of directions wrapped into 0..2π. Example: -0.5 becomes
            ' 2π-0.5. Bisse12 is turned by π so that the second angle is taken from the second
            ' station's side.
            alfa1 = Bisset1 - Bisse12
            If alfa1 < 0 Then alfa1 += 2 * Math.PI
            Bisse12 += Math.PI
            If Bisse12 > 2 * Math.PI Then Bisse12 -= 2 * Math.PI
            alfa2 = Bisset2 - Bisse12
            If alfa2 < 0 Then alfa2 += 2 * Math.PI
            ' Converts radians to gon: π/2 becomes 100.
            alfa1 *= 200 / Math.PI
            alfa2 *= 200 / Math.PI
            ' Restoring the saved fields lets the caller store the intersection point with its own
            ' name, position and pole height.
            NomePunto = vecchionome
            Latitudine = vecchialat
            Longitudine = vecchialon
            Altitudine = vecchialt
            Est = vecchioEst
            Nord = vecchioNORD
            Quota = vecchioQuota
            Info = vecchioInfo
            Altezzaantenna = vecchioHantenna
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads a raw file. The first comma-separated field selects the record: JB gives title, date
    ''' and time; AH gives antenna heights; BP gives a base; CV gives covariance; EP gives the
    ''' geographic position; GS stores a point. Lines whose first field holds a label ending in ':'
    ''' carry key=value metadata.
    ''' </summary>
    Public Sub CaricaFileRaw()
        Try
            ' GetUpperBound throws when the array was never created; that case counts as no
            ' earlier books.
            TotLib0 = LibrettiMisure.GetUpperBound(0)
        Catch ex As Exception
            TotLib0 = 0
        End Try

        Dim strLeg As String = txt_file.Text
        NomeTitolo = strLeg
        ' The title is the file name after the last '\', '/' or ':'. A JB record's name replaces it
        ' when one is read.
        For nn As Int32 = Len(strLeg) To 1 Step -1
            If Mid(strLeg, nn, 1) = "\" Or Mid(strLeg, nn, 1) = "/" Or Mid(strLeg, nn, 1) = ":" Then
                NomeTitolo = Mid(strLeg, nn + 1)
                Exit For
            End If
        Next
        ' Starting TotLib at TotLib0 lets the first MemoBaseRW5 call create the new book.
        TotLib = TotLib0


        Dim strLetta As String
        Dim Cr As Char = ","
        Dim Cart As String = ""
        Dim NumCampi As Integer
        Dim j2 As Integer
        Dim UltimaBase As String = ""
        ' Identifica, Identifica2 and Identifica3 mean latitude, longitude and height are known.
        ' EP sets all three at once. The statistics record sets them one key at a time and stores
        ' the base only when all three are set. GS zeroes the geographic position when any of them
        ' is missing.
        Dim Identifica As Boolean = False
        Dim Identifica2 As Boolean = False
        Dim Identifica3 As Boolean = False
        Dim mio_segno As Int16
        ContaPuntiComuni = 0
        MatriceCov = "0.000000,0.000000,0.000000,0.000000,0.000000,0.000000"
        ' idLayer stays nonzero throughout a raw import, so raw points get colour 1 and symbol 1
        ' and never pass through DefinisceSimbolo.
        idLayer = InOutData.LayerByName("GPSpoint", True)
        Using reader As New StreamReader(txt_file.Text, GetFileEncoding(txt_file.Text))
            While Not reader.EndOfStream
                strLetta = reader.ReadLine
                ' Blank lines are skipped; StrEstr(0) is the record tag.
                If strLetta.Trim <> "" Then
                    NumCampi = estrai(Cr, strLetta)
                    Select Case StrEstr(0)
                        Case "JB"
                            NomeTitolo = StrEstr(1).Trim
                            StrEstr(2) = StrEstr(2).Trim
                            StrEstr(3) = StrEstr(3).Trim
                            ' Date and time are taken only when the fields start with DT and TM,
                            ' and Mid(…, 3) drops that two-letter prefix. Example: "TM10:30:00"
                            ' gives UTCTime "10:30:00".
                            If StrEstr(2).Trim.StartsWith("DT") And StrEstr(3).Trim.StartsWith("TM") Then
                                UTCDate = Mid(StrEstr(2), 3)
                                UTCTime = Mid(StrEstr(3), 3)
                                LocalTime = UTCDate & " " & UTCTime
                            End If
                        Case "MO"
                        Case "CS"
                        ' Each value drops its two-character prefix, and commas become dots
                        ' because Val reads only '.' as decimal separator. CentroFaseZ is field 4
                        ' minus field 2, so the height stored per point equals field 2. Example:
                        ' 2.000 and 1.950 give 0.050.
                        Case "AH" ' altezza antenna
                            Try
                                Altezzaantenna = Val(Mid(StrEstr(4).Trim.Replace(",", "."), 3))
                                CentroFaseZ = Altezzaantenna - Val(Mid(StrEstr(2).Trim.Replace(",", "."), 3))
                            Catch ex As Exception
                            End Try
                        Case "VA"
                        ' The base is converted and stored only when its id differs from the most
                        ' recently stored one, so repeated BP lines for the same base add nothing.
                        ' Latitude and longitude are turned into radians for the geocentric
                        ' conversion with the WGS constants.
                        Case "BP" '   #  SEQ  Id      Lat         Lon         HEll ID Type RMS
                            IdBase = StrEstr(1).Trim
                            StrEstr(2) = Replace(StrEstr(2), "LA", "")
                            StrEstr(3) = Replace(StrEstr(3), "LN", "")
                            LatitudineBase = Val(StrEstr(2).Trim.Replace(",", "."))
                            LongitudineBase = Val(StrEstr(3).Trim.Replace(",", "."))
                            AltitudineBase = Val(Mid(StrEstr(4).Trim.Replace(",", "."), 3))
                            If UltimaBase <> IdBase Then
                                Dim M3E As Double = LatitudineBase * Math.PI / 180
                                Dim M2E As Double = LongitudineBase * Math.PI / 180
                                Call Geodesia.Da_Geografiche_a_Geocentriche(M3E, M2E, AltitudineBase, Gx, Gy, Gz, AsseMaggioreWGS, eWGS)
                                Gdx = 0
                                Gdy = 0
                                Gdz = 0
                                idLayer = InOutData.LayerByName("GPSbase", True)
                                Call MemoBaseRW5()
                                UltimaBase = IdBase
                            End If
                        ' Tags are removed before Val. The six values keep the file order XX, XY,
                        ' XZ, YY, YZ, ZZ in MatriceCov, each formatted with dec_scarti decimals. A
                        ' missing field throws, and the previous MatriceCov stays.
                        Case "CV" ' matrice di varianza covarianza
                            Try
                                Mat1 = Val(Replace(StrEstr(4), "XX", ""))
                                Mat4 = Val(Replace(StrEstr(5), "XY", ""))
                                Mat5 = Val(Replace(StrEstr(6), "XZ", ""))
                                Mat2 = Val(Replace(StrEstr(7), "YY", ""))
                                Mat6 = Val(Replace(StrEstr(8), "YZ", ""))
                                Mat3 = Val(Replace(StrEstr(9), "ZZ", ""))
                                MatriceCov = MyOutFormat(Mat1, dec_scarti) & "," & MyOutFormat(Mat4, dec_scarti) & "," & MyOutFormat(Mat5, dec_scarti) & "," & _
                                             MyOutFormat(Mat2, dec_scarti) & "," & MyOutFormat(Mat6, dec_scarti) & "," & MyOutFormat(Mat3, dec_scarti)
                            Catch ex As Exception
                            End Try
                        Case "BL"
                        ' Sets time, geographic position and standard deviations, and raises all
                        ' three flags so the next GS record keeps this position.
                        Case "EP"
                            UTCTime = Mid(StrEstr(1).Trim, 3)
                            LocalTime = UTCDate & " " & UTCTime
                            StrEstr(2) = Replace(StrEstr(2), "LA", "")
                            StrEstr(3) = Replace(StrEstr(3), "LN", "")
                            Latitudine = Val(StrEstr(2).Trim.Replace(",", "."))
                            Longitudine = Val(StrEstr(3).Trim.Replace(",", "."))
                            Altitudine = Val(Mid(StrEstr(4).Trim.Replace(",", "."), 3))
                            StLat = Val(Mid(StrEstr(5).Trim.Replace(",", "."), 3))
                            StLon = Val(Mid(StrEstr(6).Trim.Replace(",", "."), 3))
                            Vrms = Val(Mid(StrEstr(7).Trim.Replace(",", "."), 3))
                            Identifica = True
                            Identifica2 = True
                            Identifica3 = True
                        ' Any missing flag means no EP preceded this GS. The point is then stored
                        ' with zero latitude, longitude and height on the Singlepoint layer.
                        Case "GS"
                            Try
                                idLayer = InOutData.LayerByName("GPSpoint", True)
                                If Not Identifica Or Not Identifica2 Or Not Identifica3 Then
                                    Latitudine = 0
                                    Longitudine = 0
                                    Altitudine = 0
                                    idLayer = InOutData.LayerByName("Singlepoint", True)
                                End If
                                ' The name drops a two-character prefix. Northing and easting are
                                ' the second space-separated token of their fields. Example: "N
                                ' 5012.345" gives 5012.345.
                                NomePunto = Mid(StrEstr(1).Trim, 3)
                                Dim sp1() As String = Split(StrEstr(2).Trim, " ")
                                Nord = Val(sp1(1).Replace(",", "."))
                                Dim sp2() As String = Split(StrEstr(3).Trim, " ")
                                Est = Val(sp2(1).Replace(",", "."))
                                ' Double.Parse throws on a bad elevation, and the Try then skips
                                ' the whole point. The dot is read as the decimal separator in any
                                ' culture.
                                Quota = Double.Parse(Mid(StrEstr(4).Trim.Replace(",", "."), 3), Globalization.CultureInfo.InvariantCulture)
                                Info = StrEstr(5).Trim
                                ' "--" in the description field means no description.
                                If Info = "--" Then
                                    Info = ""
                                End If
                                exCoord = True

                                ' Clearing the flags after the store makes the next GS fall back
                                ' to Singlepoint unless a new EP arrives first.
                                If ContaBasiGPS = 0 Then
                                    IdBase = "NoBase"
                                    Call MemoBaseRW5()
                                End If
                                If TotLib0 > 0 Then
                                    Call InOutData.CambiaNomePuntoEsistente(NomePunto)
                                End If
                                MemoPuntoRW5(ContaBasiGPS)

                                Identifica = False
                                Identifica2 = False
                                Identifica3 = False
                            Catch ex As Exception
                            End Try
                        Case Else
                            ' The label is cut just after its first colon. Example: "--PP Time:
                            ' StartWeek=2100" gives Cart "--PP Time:". The first key still
                            ' includes the label, which is why the inner cases compare keys such
                            ' as "--PP Time: StartWeek".
                            Cart = StrEstr(0)
                            j2 = InStr(StrEstr(0), ":")
                            If j2 > 0 Then
                                Cart = Mid(StrEstr(0), 1, j2)
                            End If
                            Select Case Cart
                                Case "--PP Time:" 'file raw
                                    Try
                                        ' Every field is scanned and only those containing '=' are
                                        ' read. Each key is matched after trimming, and a failed
                                        ' value leaves the earlier one.
                                        For nf As Integer = 1 To NumCampi
                                            j2 = InStr(StrEstr(nf - 1), "=")
                                            If j2 > 0 Then
                                                Dim sp() As String = Split(StrEstr(nf - 1), "=")
                                                Try
                                                    Select Case sp(0).Trim
                                                        Case "--PP Time: StartWeek"
                                                            StartWeek = Val(sp(1).Trim)
                                                        Case "StartSec"
                                                            StartSeconds = Val(sp(1).Trim.Replace(",", "."))
                                                        Case "StopWeek"
                                                            EndWeek = Val(sp(1).Trim)
                                                        Case "StopSec"
                                                            EndSeconds = Val(sp(1).Trim.Replace(",", "."))
                                                    End Select
                                                Catch ex As Exception
                                                End Try
                                            End If
                                        Next nf
                                    Catch ex As Exception
                                    End Try
                                Case "--Instrument Selected:"
                                    Try
                                        Dim sp() As String = Split(StrEstr(2).Trim, "=")
                                        Strumento = sp(1).Trim
                                    Catch ex As Exception
                                    End Try
                                Case "--GNSS Profile Tolerance RT:"
                                    Try
                                        ' Quality values are reset before the keys are read, so
                                        ' any key absent from the line keeps its default.
                                        Epoche = 0
                                        Pdop = 1 ' attenzione
                                        Hdop = 1  ' attenzione
                                        Vdop = 1  ' attenzione
                                        Gdop = 1  ' attenzione
                                        Tdop = 1  ' attenzione
                                        Hrms = 0
                                        Vrms = 0
                                        Satellite = 0
                                        For nf As Integer = 1 To NumCampi
                                            j2 = InStr(StrEstr(nf - 1), "=")
                                            If j2 > 0 Then
                                                Dim sp() As String = Split(StrEstr(nf - 1), "=")
                                                Try
                                                    Select Case sp(0).Trim
                                                        Case "--GNSS Profile Tolerance RT: Obs"
                                                            Epoche = Val(sp(1).Trim)
                                                        Case "PDOP"
                                                            Pdop = Val(sp(1).Trim.Replace(",", "."))
                                                        Case "SVs"
                                                            Satellite = Val(sp(1).Trim)
                                                        Case "StdDevH" 'attenzione confrontare nomi di riferimento
                                                            Hrms = Val(sp(1).Trim.Replace(",", "."))
                                                        Case "StdDevV"  'attenzione confrontare nomi di riferimento
                                                            Vrms = Val(sp(1).Trim.Replace(",", "."))
                                                    End Select
                                                Catch ex As Exception
                                                End Try
                                            End If
                                        Next nf
                                    Catch ex As Exception
                                    End Try

                                ' Resets quality and base values and the three flags. The keys
                                ' below then fill them, and RefLat, RefLon and RefHgt raise one
                                ' flag each.
                                Case "--GNSS Statistics RT:" 'aggiorna dati qualità
                                    Epoche = 0
                                    Status = "Autonomous"
                                    Pdop = 1 ' attenzione
                                    Hdop = 1  ' attenzione
                                    Vdop = 1  ' attenzione
                                    Gdop = 1  ' attenzione
                                    Tdop = 1  ' attenzione
                                    Hrms = 0
                                    Vrms = 0
                                    Satellite = 0
                                    IdBase = ""
                                    LatitudineBase = 0
                                    LongitudineBase = 0
                                    AltitudineBase = 0
                                    Identifica = False
                                    Identifica2 = False
                                    Identifica3 = False
                                    RTCM = ""
                                    For nf As Integer = 1 To NumCampi
                                        j2 = InStr(StrEstr(nf - 1), "=")
                                        If j2 > 0 Then
                                            Dim sp() As String = Split(StrEstr(nf - 1), "=")
                                            Try
                                                Select Case sp(0).Trim
                                                    Case "--GNSS Statistics RT: Obs"
                                                        Epoche = Val(sp(1).Trim)
                                                    Case "Solution"
                                                        Status = sp(1).Trim
                                                    Case "SolutionNavCom"
                                                    Case "PDOPMax"
                                                        Pdop = Val(sp(1).Trim.Replace(",", "."))
                                                    Case "SVMin"
                                                        Satellite = Val(sp(1).Trim)
                                                    Case "StdDevH" 'attenzione confrontare nomi di riferimento
                                                        Hrms = Val(sp(1).Trim.Replace(",", "."))
                                                    Case "StdDevV"  'attenzione confrontare nomi di riferimento
                                                        Vrms = Val(sp(1).Trim.Replace(",", "."))
                                                    Case "RefID"
                                                        IdBase = sp(1).Trim ' nome della base
                                                    Case "RefLat" 'set base
                                                        Dim gradi As Int16
                                                        Dim minuti As Int16
                                                        Dim secondi As Double
                                                        sp(1) = sp(1).Trim
                                                        ' The sign comes from the first character: N (or E
                                                        ' for longitude) is positive, anything else
                                                        ' negative.
                                                        If Mid(sp(1), 1, 1) = "N" Then
                                                            mio_segno = 1 'nord
                                                        Else
                                                            mio_segno = -1 'sud
                                                        End If
                                                        ' When the degree sign is missing, the first
                                                        ' character with code 63 takes its place as the
                                                        ' degree separator.
                                                        j2 = InStr(sp(1), "°")
                                                        If j2 = 0 Then
                                                            For ii2 As Integer = 1 To Len(sp(1))
                                                                If Asc(Mid(sp(1), ii2, 1)) = 63 Then
                                                                    j2 = ii2
                                                                    Exit For
                                                                End If
                                                            Next
                                                        End If
                                                        If j2 > 0 Then ' determina le coordinate della base
                                                            Gx = 0
                                                            Gy = 0
                                                            Gz = 0
                                                            ' Val stops at the first non-numeric character, so
                                                            ' each Mid reads just one number. Example:
                                                            ' "N45°30'15.5" gives 45, 30 and 15.5, hence 45 +
                                                            ' (30 + 15.5/60)/60 ≈ 45.504306. Minutes go through
                                                            ' an Int16, so fractional minutes are lost.
                                                            gradi = Val(Mid(sp(1), 2, j2 - 1))
                                                            Dim PosPrimi As Integer = InStr(sp(1), "'")
                                                            If PosPrimi > 0 Then
                                                                minuti = Val(Mid(sp(1), j2 + 1, PosPrimi - 1))
                                                                secondi = Val(Mid(sp(1), PosPrimi + 1, Len(sp(1)) - 1))
                                                                LatitudineBase = (gradi + (minuti + secondi / 60) / 60) * mio_segno
                                                                Identifica = True
                                                            End If
                                                        End If
                                                    Case "RefLon"
                                                        Dim gradi As Int16
                                                        Dim minuti As Int16
                                                        Dim secondi As Double
                                                        sp(1) = sp(1).Trim
                                                        If Mid(sp(1), 1, 1) = "E" Then
                                                            mio_segno = 1 'Est
                                                        Else
                                                            mio_segno = -1 'Ovest
                                                        End If
                                                        j2 = InStr(sp(1), "°")
                                                        j2 = InStr(sp(1), "°")
                                                        If j2 = 0 Then
                                                            For ii2 As Integer = 1 To Len(sp(1))
                                                                If Asc(Mid(sp(1), ii2, 1)) = 63 Then
                                                                    j2 = ii2
                                                                    Exit For
                                                                End If
                                                            Next
                                                        End If
                                                        If j2 > 0 Then 'ha calcolato le coordinate della base
                                                            gradi = Val(Mid(sp(1), 2, j2 - 1))
                                                            Dim PosPrimi As Integer = InStr(sp(1), "'")
                                                            If PosPrimi > 0 Then
                                                                minuti = Val(Mid(sp(1), j2 + 1, PosPrimi - 1))
                                                                secondi = Val(Mid(sp(1), PosPrimi + 1, Len(sp(1)) - 1))
                                                                LongitudineBase = (gradi + (minuti + secondi / 60) / 60) * mio_segno
                                                                Identifica2 = True
                                                            End If
                                                        End If
                                                    Case "RefHgt"
                                                        AltitudineBase = Val(sp(1).Trim.Replace(",", "."))
                                                        Identifica3 = True
                                                    Case "RefFormat"
                                                        RTCM = sp(1).Trim ' dati rtcm ptp
                                                End Select
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    Next nf

                                    ' The base is stored only when all of latitude, longitude and
                                    ' height were read on this line and its id differs from the
                                    ' last stored base.
                                    If Identifica And Identifica2 And Identifica3 Then
                                        If UltimaBase <> IdBase Then
                                            Dim M3E As Double = LatitudineBase * Math.PI / 180
                                            Dim M2E As Double = LongitudineBase * Math.PI / 180
                                            Call Geodesia.Da_Geografiche_a_Geocentriche(M3E, M2E, AltitudineBase, Gx, Gy, Gz, AsseMaggioreWGS, eWGS)
                                            Gdx = 0
                                            Gdy = 0
                                            Gdz = 0
                                            idLayer = InOutData.LayerByName("GPSbase", True)
                                            Call MemoBaseRW5()
                                            UltimaBase = IdBase
                                        End If
                                    End If
                                Case "--GNSS Profile Tolerance PP:"
                                Case "--GNSS Statistics PP:"
                                Case "--Antenna:"
                                    ' True sets the pole height and Meas is subtracted from it for
                                    ' CentroFaseZ, so the height stored per point equals Meas.
                                    ' True must come before Meas on the line for this to hold.
                                    For nf As Integer = 1 To NumCampi
                                        j2 = InStr(StrEstr(nf - 1), "=")
                                        If j2 > 0 Then
                                            Dim sp() As String = Split(StrEstr(nf - 1), "=")
                                            Select Case sp(0).Trim
                                                Case "Antenna: Desc"
                                                    AntennaModel = sp(1).Trim
                                                Case "True"
                                                    Altezzaantenna = Val(sp(1).Trim.Replace(",", "."))
                                                Case "Meas"
                                                    CentroFaseZ = Altezzaantenna - Val(sp(1).Trim.Replace(",", "."))
                                            End Select
                                        End If
                                    Next
                            End Select
                    End Select
                End If
            End While
        End Using

    End Sub
    ''' <summary>
    ''' Tests the lower-cased status for "fixed", "float", "sbas", "dgps", "single" and "ppp" in
    ''' that order, and the first match wins. It sets the idLayer field as a side effect and returns
    ''' colour and symbol. A status matching none of them gets colour 1, symbol 1 and the GPSpoint
    ''' layer.
    ''' </summary>
    Public Sub DefinisceSimbolo(ByVal Status As String, ByRef idColor As Int16, ByRef idSymbol As Int16)
        If InStr(Status.ToLower, "fixed") Then
            idLayer = InOutData.LayerByName(LayerFixed, True)
            idColor = ColoreFixed
            idSymbol = NumeroSimboloFixed
        ElseIf InStr(Status.ToLower, "float") Then
            idLayer = InOutData.LayerByName(LayerFloat, True)
            idColor = ColoreFloat
            idSymbol = NumeroSimboloFloat
        ElseIf InStr(Status.ToLower, "sbas") Then
            idLayer = InOutData.LayerByName(LayerSbas, True)
            idColor = ColoreSbas
            idSymbol = NumeroSimboloSbas
        ElseIf InStr(Status.ToLower, "dgps") Then
            idLayer = InOutData.LayerByName(LayerDgps, True)
            idColor = ColoreDgps
            idSymbol = NumeroSimboloDGps
        ElseIf InStr(Status.ToLower, "single") Then
            idLayer = InOutData.LayerByName(LayerSingle, True)
            idColor = ColoreSingle
            idSymbol = NumeroSimboloSingle
        ElseIf InStr(Status.ToLower, "ppp") Then
            idLayer = InOutData.LayerByName(LayerPPP, True)
            idColor = ColorePPP
            idSymbol = NumeroSimboloPPP
        Else
            idColor = 1
            idSymbol = 1
            idLayer = InOutData.LayerByName("GPSpoint", True)
        End If
    End Sub

    ''' <summary>
    ''' Reads an rw5 file. A GPS record opens a point, but the point is stored only at the next GPS
    ''' or BP record or at end of file, because the lines in between complete it. These are G0–G3,
    ''' the "--" notes and GSAL. identifica marks a point waiting to be stored, and SP records are
    ''' buffered and placed last.
    ''' </summary>
    Public Sub CaricaFileRW5()

        Try
            TotLib0 = LibrettiMisure.GetUpperBound(0)
        Catch ex As Exception
            TotLib0 = 0
        End Try
        TotLib = TotLib0
        ContaPuntiComuni = 0
        Dim strLetta As String
        Dim Lines As Integer = 0
        Dim RigaIniziale As Integer = 0

        Dim Cr As Char = ","
        Dim Cart As String
        Dim Ica As Double
        Dim mio_segno As Int16
        Dim gradi As Int16
        Dim minuti As Int16
        Dim secondi As Double
        ' Set when a GPS record fails to parse. Until the next successful GPS record, LS, G2, G3,
        ' GS, GSAL and free-text notes are ignored, and the failed point is not stored.
        Dim errore As Boolean = False
        IdBase = "NoBase"
        Dim identifica As Boolean = False
        ' The labels matched in free-text notes come from the message table, so the text
        ' recognised is whatever MsgLoader returns for these ids.
        Dim BaseConfiguration As String = MsgLoader.GetMsg(10059)
        Dim NumeroEpoche As String = MsgLoader.GetMsg(10060)
        ' Step values passed to CalcolaArcoSecondo. The ratio of a step to the value returned,
        ' times a metric offset, gives the change added to latitude or longitude for GSAL records.
        Dim By_Val As Double = 2.7777777777777776E-07
        Dim Bx_Val As Double = 2.7777777777777776E-07
        Dim ContaPunti As Integer
        Dim Righi As Integer
        Dim Angolo1 As Double
        Dim Angolo2 As Double
        Dim Dir11 As Double
        Dim Dir22 As Double
        Dim DdX1 As Double
        Dim DdY1 As Double
        Dim DimET00 As Double
        Dim DimNT00 As Double
        Dim CrdTp As Boolean

        ' Point names read from the CRD file. When the check box is ticked and names were found,
        ' only rw5 points whose name appears here are stored.
        Dim ContaCRD As Integer = 0
        Dim NomeCRD() As String
        ReDim NomeCRD(0)

        If CheckBoxControllaCRD.Checked Then
            ' The CRD path is the lower-cased rw5 path with ".rw5" replaced by ".crd".
            Dim Nomefilecrd As String = Replace(LCase(txt_file.Text), ".rw5", ".crd")
            If System.IO.File.Exists(Nomefilecrd) Then
                Dim fswp As New System.IO.FileStream(Nomefilecrd, IO.FileMode.Open)
                Dim bwp As New System.IO.BinaryReader(fswp)
                Me.Cursor = Cursors.WaitCursor
                Try
                    ' Example: a 302-byte file gives (302 - 104) / 66 = 3 records. Each record is
                    ' read as northing, easting and elevation doubles, then 32 characters of
                    ' description and 10 of name, each cut at the first NUL character and trimmed.
                    ' Nord, Est, Quota and Info serve only as scratch here.
                    Dim ntpnt As Int32 = (CInt(fswp.Length) - 104) / 66
                    fswp.Position = 104 'skip dell'intestazione di 104 bytes
                    Dim StrTemp As String
                    For kl As Integer = 1 To ntpnt
                        Nord = bwp.ReadDouble
                        Est = bwp.ReadDouble
                        Quota = bwp.ReadDouble
                        Info = ""
                        Try
                            Info = New String(bwp.ReadChars(32))
                            For kk As Int32 = 1 To 32
                                If Asc(Mid(Info, kk, 1)) = 0 Then
                                    Info = Mid(Info, 1, kk - 1)
                                    Exit For
                                End If
                            Next
                            Info = Trim(Info)
                        Catch ex As Exception
                        End Try
                        StrTemp = ""
                        Try
                            StrTemp = New String(bwp.ReadChars(10))
                            For kk As Int32 = 1 To 10
                                If Asc(Mid(StrTemp, kk, 1)) = 0 Then
                                    StrTemp = Mid(StrTemp, 1, kk - 1)
                                    Exit For
                                End If
                            Next
                            StrTemp = Trim(StrTemp)
                        Catch ex As Exception
                        End Try

                        ' Only records with a nonempty name enter NomeCRD.
                        If StrTemp <> "" Then
                            ContaCRD += 1
                            ReDim Preserve NomeCRD(ContaCRD - 1)
                            NomeCRD(ContaCRD - 1) = StrTemp
                        End If
                    Next kl
                Catch ex As Exception
                End Try

                fswp.Close()
                bwp.Close()
                Me.Cursor = Cursors.Default
            End If
        End If

        Dim strLeg As String = txt_file.Text
        NomeTitolo = strLeg
        For nn As Int32 = Len(strLeg) To 1 Step -1
            If Mid(strLeg, nn, 1) = "\" Or Mid(strLeg, nn, 1) = "/" Or Mid(strLeg, nn, 1) = ":" Then
                NomeTitolo = Mid(strLeg, nn + 1)
                Exit For
            End If
        Next
        ' Parallel arrays, indexed 0..ContaPunti-1, describing each intersection offset. NomeP is
        ' the point name; Nome1 and Nome2 are that name plus "a" and "b". vLaB, vLoB and Dd2 hold
        ' the first auxiliary's latitude, longitude and height; Id0, Id1 and Id2 the second's. Ant
        ' and vHaB are pole heights, InfoP and NomePa1 descriptions, and Dd0 and Dd1 the two
        ' horizontal distances.
        Dim NomeP() As String = Nothing ' nomi dei punti di intersezione
        Dim Nome1() As String = Nothing ' nomi dei primi punti stazione ausiliari
        Dim vLaB() As Double = Nothing
        Dim vLoB() As Double = Nothing
        Dim Dd2() As Double = Nothing
        Dim Nome2() As String = Nothing ' nomi dei secondi punti stazione ausiliari
        Dim Id0() As Double = Nothing
        Dim Id1() As Double = Nothing
        Dim Id2() As Double = Nothing
        Dim InfoP() As String = Nothing
        Dim NomePa1() As String = Nothing
        Dim Dd0() As Double = Nothing ' distanza 1
        Dim Dd1() As Double = Nothing ' distanza 2
        Dim Ant() As Double = Nothing
        Dim vHaB() As Double = Nothing
        ' Rover height entered in the controller, read from "Entered HR" notes. -99999 means none
        ' has been read yet, so LS records leave CentroFaseZ alone.
        Dim marg As Double = -99999
        ' Zero lets DefinisceSimbolo choose each point's layer from its Status.
        idLayer = 0
        Dim reader As New StreamReader(txt_file.Text, GetFileEncoding(txt_file.Text))
        While Not reader.EndOfStream
            strLetta = reader.ReadLine
            If strLetta.Trim <> "" Then
                Lines += 1
                ' RigaIniziale is 0, so every nonblank line passes this test.
                If Lines >= RigaIniziale Then
                    estrai(Cr, strLetta)
                    Cart = StrEstr(0)
                    ' A "--" anywhere in the first field marks a note line. Its first two
                    ' characters are dropped, so "--GS" becomes "GS" for the inner Select.
                    If InStr(StrEstr(0), "--") Then
                        Cart = "--"
                        StrEstr(0) = Mid(StrEstr(0), 3)
                    End If
                    Select Case Cart
                        Case "JB"
                        Case "MO"
                        ' Example: HR 2.000 with marg 1.800 gives CentroFaseZ 0.200, so the height
                        ' stored per point is 1.800. The current base's gpsCenterPhaseZ is updated
                        ' as well.
                        Case "LS" ' altezza antenna
                            'cambiamento altezza antenna dopo picchetto cima
                            If Not errore Then
                                Try
                                    Altezzaantenna = Val(Replace(StrEstr(1), "HR", ""))
                                    If marg > -99999 Then
                                        If Altezzaantenna - CentroFaseZ <> marg Then
                                            CentroFaseZ = Altezzaantenna - marg
                                            If ContaBasiGPS > 0 Then
                                                LibrettiMisure(TotLib).PuntiGPS(ContaBasiGPS).gpsCenterPhaseZ = CentroFaseZ
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    Altezzaantenna = 0
                                End Try
                            End If

                        Case "BP" ' dati della base rtk
                            ' The point opened by the previous GPS record is stored before this
                            ' base is read, so it stays under the base it was measured from. The
                            ' same store sequence appears in the GPS case and after the loop.
                            If identifica Then
                                ' With the CRD check active, a point whose name is not among the
                                ' CRD names is dropped.
                                If CheckBoxControllaCRD.Checked And ContaCRD > 0 Then
                                    Dim CercaNomePunto As Boolean = False
                                    For IC2 As Integer = 1 To ContaCRD
                                        If NomePunto = NomeCRD(IC2 - 1) Then
                                            CercaNomePunto = True
                                            Exit For
                                        End If
                                    Next
                                    identifica = CercaNomePunto
                                End If
                                If identifica Then
                                    TipoPunto = 0
                                    idLayer = 0
                                    Dim NuovoNomePunto As Integer = 0
                                    ' The first intersection entry with the same name, both
                                    ' auxiliary names set and both distances positive is chosen.
                                    ' PuntiAusiliari stores the two auxiliaries and computes
                                    ' angles and height differences. MatriceCov then holds
                                    ' "Intersection", both auxiliary names, angle 1, distance 1,
                                    ' angle 2, distance 2, both pole heights and both height
                                    ' differences, and the point goes to the Intersection layer.
                                    For IC2 As Integer = 1 To ContaPunti
                                        If NomePunto = NomeP(IC2 - 1) AndAlso (Nome1(IC2 - 1) <> "" And Nome2(IC2 - 1) <> "" And Dd0(IC2 - 1) > 0 And Dd1(IC2 - 1) > 0) Then
                                            NuovoNomePunto = IC2
                                            Exit For
                                        End If
                                    Next
                                    If NuovoNomePunto > 0 Then
                                        Call PuntiAusiliari(NomeP(NuovoNomePunto - 1), Nome1(NuovoNomePunto - 1), Nome2(NuovoNomePunto - 1), vLaB(NuovoNomePunto - 1), vLoB(NuovoNomePunto - 1), Dd2(NuovoNomePunto - 1), Ant(NuovoNomePunto - 1), InfoP(NuovoNomePunto - 1), Id0(NuovoNomePunto - 1), Id1(NuovoNomePunto - 1), Id2(NuovoNomePunto - 1), vHaB(NuovoNomePunto - 1), NomePa1(NuovoNomePunto - 1), Dd0(NuovoNomePunto - 1), Dd1(NuovoNomePunto - 1), Angolo1, Angolo2, Dir11, Dir22)
                                        MatriceCov = "Intersection" & "," & Nome1(NuovoNomePunto - 1) & "," & Nome2(NuovoNomePunto - 1) & "," & MyOutFormat(Angolo1, "0.0000") & "," & MyOutFormat(Dd0(NuovoNomePunto - 1), dec_coord) & "," & MyOutFormat(Angolo2, "0.0000") & "," & _
                                        MyOutFormat(Dd1(NuovoNomePunto - 1), dec_coord) & "," & MyOutFormat(Ant(NuovoNomePunto - 1), dec_coord) & "," & MyOutFormat(vHaB(NuovoNomePunto - 1), dec_coord) & "," & _
                                        MyOutFormat(Dir11, dec_coord) & "," & MyOutFormat(Dir22, dec_coord)
                                        TipoPunto = 1
                                        idLayer = InOutData.LayerByName("Intersection", True)
                                    End If
                                    If TotLib0 > 0 Then
                                        Call InOutData.CambiaNomePuntoEsistente(NomePunto)
                                    End If
                                    MemoPuntoRW5(ContaBasiGPS)
                                End If
                            End If
                            ' The pending point has been handled, so a new one needs a fresh GPS
                            ' record.
                            identifica = False
                            Try
                                IdBase = Replace(StrEstr(1), "PN", "")
                                ' LA and LN values are packed as degrees, then two digits of
                                ' minutes, then seconds. Example: 45.3015500 gives degrees 45,
                                ' then round(0.30155 × 100, 8) = 30.155, so minutes 30 and seconds
                                ' 15.5, which is ≈45.504306. The rounding to 8 decimals removes
                                ' binary noise before Int. The sign is set aside and applied at
                                ' the end.
                                Ica = Val(Replace(StrEstr(2), "LA", ""))
                                mio_segno = 1
                                If Ica < 0 Then
                                    mio_segno = -1
                                End If
                                Ica = Math.Abs(Ica)
                                gradi = Int(Ica)
                                Ica = Math.Round((Ica - Int(Ica)) * 100, 8)
                                minuti = Int(Ica)
                                secondi = (Ica - Int(Ica)) * 100
                                LatitudineBase = (gradi + ((minuti + secondi / 60) / 60)) * mio_segno
                                Ica = Val(Replace(StrEstr(3), "LN", ""))
                                mio_segno = 1
                                If Ica < 0 Then
                                    mio_segno = -1
                                End If
                                Ica = Math.Abs(Ica)
                                gradi = Int(Ica)
                                Ica = Math.Round((Ica - Int(Ica)) * 100, 8)
                                minuti = Int(Ica)
                                secondi = (Ica - Int(Ica)) * 100
                                LongitudineBase = (gradi + ((minuti + secondi / 60) / 60)) * mio_segno
                                AltitudineBase = Val(Replace(StrEstr(4), "EL", ""))

                                Dim M3E As Double = LatitudineBase * Math.PI / 180
                                Dim M2E As Double = LongitudineBase * Math.PI / 180
                                Call Geodesia.Da_Geografiche_a_Geocentriche(M3E, M2E, AltitudineBase, Gx, Gy, Gz, AsseMaggioreWGS, eWGS)
                                Gdx = 0
                                Gdy = 0
                                Gdz = 0
                                ' Every parsed BP record stores a new base, without the same-id
                                ' check used for raw files.
                                Call MemoBaseRW5()
                                ' Resetting the count means an intersection offset read before
                                ' this base no longer matches later points.
                                ContaPunti = 0
                            Catch ex As Exception
                                ' A failed base parse stores no base, and later points attach to
                                ' the previous one.
                                NomeBase = ""
                            End Try

                        Case "GPS"
                            ' A GPS record before any BP gets the "NoBase" placeholder base first.
                            If ContaBasiGPS = 0 Then
                                IdBase = "NoBase"
                                Call MemoBaseRW5()
                            End If
                            ' Stores the point opened by the previous GPS record, with the same
                            ' CRD filter and intersection handling as in the BP case.
                            If identifica Then
                                If CheckBoxControllaCRD.Checked And ContaCRD > 0 Then
                                    Dim CercaNomePunto As Boolean = False
                                    For IC2 As Integer = 1 To ContaCRD
                                        If NomePunto = NomeCRD(IC2 - 1) Then
                                            CercaNomePunto = True
                                            Exit For
                                        End If
                                    Next
                                    identifica = CercaNomePunto
                                End If
                                If identifica Then
                                    TipoPunto = 0
                                    idLayer = 0
                                    Dim NuovoNomePunto As Integer = 0
                                    For IC2 As Integer = 1 To ContaPunti
                                        If NomePunto = NomeP(IC2 - 1) AndAlso (Nome1(IC2 - 1) <> "" And Nome2(IC2 - 1) <> "" And Dd0(IC2 - 1) > 0 And Dd1(IC2 - 1) > 0) Then
                                            NuovoNomePunto = IC2
                                            Exit For
                                        End If
                                    Next
                                    If NuovoNomePunto > 0 Then
                                        Call PuntiAusiliari(NomeP(NuovoNomePunto - 1), Nome1(NuovoNomePunto - 1), Nome2(NuovoNomePunto - 1), vLaB(NuovoNomePunto - 1), vLoB(NuovoNomePunto - 1), Dd2(NuovoNomePunto - 1), Ant(NuovoNomePunto - 1), InfoP(NuovoNomePunto - 1), Id0(NuovoNomePunto - 1), Id1(NuovoNomePunto - 1), Id2(NuovoNomePunto - 1), vHaB(NuovoNomePunto - 1), NomePa1(NuovoNomePunto - 1), Dd0(NuovoNomePunto - 1), Dd1(NuovoNomePunto - 1), Angolo1, Angolo2, Dir11, Dir22)
                                        MatriceCov = "Intersection" & "," & Nome1(NuovoNomePunto - 1) & "," & Nome2(NuovoNomePunto - 1) & "," & MyOutFormat(Angolo1, "0.0000") & "," & MyOutFormat(Dd0(NuovoNomePunto - 1), dec_coord) & "," & MyOutFormat(Angolo2, "0.0000") & "," & _
                                        MyOutFormat(Dd1(NuovoNomePunto - 1), dec_coord) & "," & MyOutFormat(Ant(NuovoNomePunto - 1), dec_coord) & "," & MyOutFormat(vHaB(NuovoNomePunto - 1), dec_coord) & "," & _
                                        MyOutFormat(Dir11, dec_coord) & "," & MyOutFormat(Dir22, dec_coord)
                                        TipoPunto = 1
                                        idLayer = InOutData.LayerByName("Intersection", True)
                                    End If
                                    If TotLib0 Then
                                        Call InOutData.CambiaNomePuntoEsistente(NomePunto)
                                    End If
                                    MemoPuntoRW5(ContaBasiGPS)
                                End If
                            End If
                            identifica = False
                            Try
                                NomePunto = Replace(StrEstr(1), "PN", "")
                                Ica = Val(Replace(StrEstr(2), "LA", ""))
                                mio_segno = 1
                                If Ica < 0 Then
                                    mio_segno = -1
                                End If
                                Ica = Math.Abs(Ica)
                                gradi = Int(Ica)
                                Ica = Math.Round((Ica - Int(Ica)) * 100, 8)
                                minuti = Int(Ica)
                                secondi = (Ica - Int(Ica)) * 100
                                Latitudine = (gradi + ((minuti + secondi / 60) / 60)) * mio_segno
                                Ica = Val(Replace(StrEstr(3), "LN", ""))
                                mio_segno = 1
                                If Ica < 0 Then
                                    mio_segno = -1
                                End If
                                Ica = Math.Abs(Ica)
                                gradi = Int(Ica)
                                Ica = Math.Round((Ica - Int(Ica)) * 100, 8)
                                minuti = Int(Ica)
                                secondi = (Ica - Int(Ica)) * 100
                                Longitudine = (gradi + ((minuti + secondi / 60) / 60)) * mio_segno
                                ' The height is reduced by the pole height from the latest LS
                                ' record.
                                Altitudine = Val(Replace(StrEstr(4), "EL", "")) - Altezzaantenna
                                Info = Replace(StrEstr(5), "--", "")
                                ' The new point is now pending; clearing errore lets the detail
                                ' records that follow fill it in.
                                identifica = True
                                errore = False
                            Catch ex As Exception
                                ' After a parse failure the following detail records are ignored
                                ' and no point is stored for this record.
                                errore = True
                                identifica = False
                            End Try

                        Case "SP" ' punti rilevati da altri punti
                            ' Spaces are removed before the N and E tags, so "N 5012.3" and
                            ' "N5012.3" both give 5012.3. SP points are only buffered here and
                            ' never pass through the pending-point logic.
                            Dim NomePuntoSP As String = Replace(StrEstr(1), "PN", "")
                            StrEstr(2) = Replace(StrEstr(2), " ", "")
                            Dim NordSP As Double = Val(Replace(StrEstr(2), "N", ""))
                            StrEstr(3) = Replace(StrEstr(3), " ", "")
                            Dim EstSP As Double = Val(Replace(StrEstr(3), "E", ""))
                            Dim QuotaSP As Double = Val(Replace(StrEstr(4), "EL", ""))
                            Dim InfoPuntoSP As String = Replace(StrEstr(5), "--", "")
                            CtSP += 1
                            ReDim Preserve PointSp(CtSP - 1)
                            PointSp(CtSP - 1).NomeSP = NomePuntoSP
                            PointSp(CtSP - 1).CoordSP.x = EstSP
                            PointSp(CtSP - 1).CoordSP.y = NordSP
                            PointSp(CtSP - 1).CoordSP.z = QuotaSP
                            PointSp(CtSP - 1).InfoSp = InfoPuntoSP

                        Case "G0"
                            ' The whole field is kept as local time. It is then split on spaces,
                            ' with the first token taken as date and the second as time, which
                            ' overwrites StrEstr.
                            LocalTime = StrEstr(1)
                            estrai(" ", StrEstr(1))
                            UTCDate = StrEstr(0)
                            UTCTime = StrEstr(1)

                        Case "G1"
                        Case "G2"
                            ' G2 fills the diagonal terms and G3 the off-diagonal ones and builds
                            ' MatriceCov, so a G2 record must come before its G3 for the string to
                            ' hold this point's values.
                            If Not errore Then
                                Try
                                    Mat1 = Val(Replace(StrEstr(1), "VX", ""))
                                    Mat2 = Val(Replace(StrEstr(2), "VY", ""))
                                    Mat3 = Val(Replace(StrEstr(3), "VZ", ""))
                                Catch ex As Exception
                                    Mat1 = 0
                                    Mat2 = 0
                                    Mat3 = 0
                                End Try
                            End If
                        Case "G3"
                            If Not errore Then
                                Try
                                    Mat4 = Val(Replace(StrEstr(1), "XY", ""))
                                    Mat5 = Val(Replace(StrEstr(2), "XZ", ""))
                                    Mat6 = Val(Replace(StrEstr(3), "YZ", ""))
                                Catch ex As Exception
                                    Mat4 = 0
                                    Mat5 = 0
                                    Mat6 = 0
                                End Try
                                MatriceCov = MyOutFormat(Mat1, dec_scarti) & "," & MyOutFormat(Mat4, dec_scarti) & "," & MyOutFormat(Mat5, dec_scarti) & "," & _
                                   MyOutFormat(Mat2, dec_scarti) & "," & MyOutFormat(Mat6, dec_scarti) & "," & MyOutFormat(Mat3, dec_scarti)
                            End If
                        Case "--" ' informazioni gps
                            Select Case StrEstr(0)
                                ' Grid coordinates of the pending point; a successful read also
                                ' sets exCoord.
                                Case "GS"
                                    If Not errore Then
                                        Try
                                            StrEstr(2) = Replace(StrEstr(2), " ", "")
                                            Nord = Val(Replace(StrEstr(2), "N", ""))

                                            StrEstr(3) = Replace(StrEstr(3), " ", "")
                                            Est = Val(Replace(StrEstr(3), "E", ""))
                                            Quota = Val(Replace(StrEstr(4), "EL", ""))
                                            exCoord = True
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case "GT"
                                    Try
                                        ' ST and ET values are divided by 1000 before being stored
                                        ' as seconds.
                                        StartWeek = Val(Replace(StrEstr(2), "SW", ""))
                                        StartSeconds = Val(Replace(StrEstr(3), "ST", "")) / 1000
                                        EndWeek = Val(Replace(StrEstr(4), "EW", ""))
                                        EndSeconds = Val(Replace(StrEstr(5), "ET", "")) / 1000
                                    Catch ex As Exception
                                    End Try

                                Case "GSAL"
                                    If Not errore Then
                                        Try
                                            Tel = Val(Replace(StrEstr(1), "TEL", ""))
                                            Tnl = Val(Replace(StrEstr(2), "TNL", "")) ' Offset Est punto corrente rispetto punto precedente della poligonale
                                            Tzl = Val(Replace(StrEstr(3), "TZL", "")) ' Offset Nord punto corrente rispetto punto precedente della poligonale
                                            ' Only a nonzero east or north offset moves the
                                            ' geographic position. CalcolaArcoSecondo returns DdY1
                                            ' and DdX1 for the fixed steps, and each offset is
                                            ' scaled by step/returned value to get the degrees
                                            ' added.
                                            If Tel <> 0 Or Tnl <> 0 Then
                                                'FUNZIONA SOLO CON IL SEMIASSE MAGGIORE
                                                Call CalcolaArcoSecondo(Latitudine, Longitudine, Bx_Val, By_Val, DdY1, DdX1)
                                                Longitudine = Longitudine + (Bx_Val / DdY1) * Tnl
                                                Latitudine = Latitudine + (By_Val / DdX1) * Tel
                                            End If
                                        Catch ex As Exception
                                            Tel = 0
                                            Tnl = 0
                                            Tzl = 0
                                        End Try
                                    End If
                                ' Free-text notes. The label tests below are independent, so one
                                ' line can match more than one.
                                Case Else
                                    If Not errore Then

                                        ' These lines carry label:value fields in fixed positions:
                                        ' horizontal and vertical sigma, status, satellites, PDOP,
                                        ' HDOP, VDOP, TDOP, GDOP, then latitude and longitude
                                        ' sigma. A field missing from a short line throws, and its
                                        ' default is used.
                                        Righi = InStr(StrEstr(0), "HSIG:")
                                        If Righi = 0 Then
                                            Righi = InStr(StrEstr(0), "HSDV:")
                                        End If
                                        If Righi > 0 Then
                                            If Not errore Then
                                                Try
                                                    Righi = InStr(StrEstr(0), ":")
                                                    If Righi > 0 Then
                                                        Hrms = Val(Mid(StrEstr(0), Righi + 1))
                                                    End If
                                                Catch ex As Exception
                                                    Hrms = 0
                                                End Try
                                                Try
                                                    Righi = InStr(StrEstr(1), ":")
                                                    If Righi > 1 Then
                                                        Vrms = Val(Mid(StrEstr(1), Righi + 1))
                                                    End If
                                                Catch ex As Exception
                                                    Vrms = 0
                                                End Try
                                                Try
                                                    Righi = InStr(StrEstr(2), ":")
                                                    If Righi > 0 Then
                                                        Status = Mid(StrEstr(2), Righi + 1)
                                                    End If
                                                Catch ex As Exception
                                                    Status = "SINGLE"
                                                End Try

                                                Try
                                                    Righi = InStr(StrEstr(3), ":")
                                                    Satellite = Val(Mid(StrEstr(3), Righi + 1))
                                                Catch ex As Exception
                                                    Satellite = 0
                                                End Try
                                                Try
                                                    Righi = InStr(StrEstr(4), ":")
                                                    If Righi > 0 Then
                                                        Pdop = Val(Mid(StrEstr(4), Righi + 1))
                                                    End If
                                                Catch ex As Exception
                                                    Pdop = 1  ' attenzione
                                                End Try
                                                Try
                                                    Righi = InStr(StrEstr(5), ":")
                                                    If Righi > 0 Then
                                                        Hdop = Val(Mid(StrEstr(5), Righi + 1))
                                                    End If
                                                Catch ex As Exception
                                                    Hdop = 1 ' attenzione
                                                End Try
                                                Try
                                                    Righi = InStr(StrEstr(6), ":")
                                                    If Righi > 0 Then
                                                        Vdop = Val(Mid(StrEstr(6), Righi + 1))
                                                    End If
                                                Catch ex As Exception
                                                    Vdop = 1 ' attenzione
                                                End Try
                                                Try
                                                    Righi = InStr(StrEstr(7), ":")
                                                    If Righi > 0 Then
                                                        Tdop = Val(Mid(StrEstr(7), Righi + 1))
                                                    End If
                                                Catch ex As Exception
                                                    Tdop = 1 ' attenzione
                                                End Try
                                                Try
                                                    Righi = InStr(StrEstr(8), ":")
                                                    If Righi > 0 Then
                                                        Gdop = Val(Mid(StrEstr(8), Righi + 1))
                                                    End If
                                                Catch ex As Exception
                                                    Gdop = 1 ' attenzione
                                                End Try
                                                Try
                                                    Righi = InStr(StrEstr(9), ":")
                                                    If Righi > 0 Then
                                                        StLat = Val(Mid(StrEstr(9), Righi + 1))
                                                    End If
                                                Catch ex As Exception
                                                    StLat = 0 ' attenzione
                                                End Try
                                                Try
                                                    Righi = InStr(StrEstr(10), ":")
                                                    If Righi > 0 Then
                                                        StLon = Val(Mid(StrEstr(10), Righi + 1))
                                                    End If
                                                Catch ex As Exception
                                                    StLon = 0 ' attenzione
                                                End Try

                                            End If

                                        End If

                                        ' Example: "Entered HR: 1.8000m" leaves " 1.8000m", whose
                                        ' first 7 characters " 1.8000" give 1.8. Longer values are
                                        ' cut at 7 characters.
                                        Righi = InStr(StrEstr(0), "Entered Rover HR:")
                                        If Righi = 0 Then
                                            Righi = InStr(StrEstr(0), "Entered HR:")
                                        End If
                                        If Righi > 0 Then
                                            Try
                                                StrEstr(0) = StrEstr(0).Replace("Entered Rover HR:", "")
                                                StrEstr(0) = StrEstr(0).Replace("Entered HR:", "")
                                                marg = Val(Mid(StrEstr(0), 1, 7).Replace(",", "."))
                                            Catch ex As Exception
                                            End Try
                                        End If


                                        ' The instrument name is the rest of field 0 joined with
                                        ' field 1, and it updates the current base. Field 2
                                        ' without "SN:" becomes the serial number.
                                        Righi = InStr(StrEstr(0), BaseConfiguration & ":")
                                        If Righi > 0 Then
                                            Try
                                                Strumento = Trim(Replace(StrEstr(0), BaseConfiguration & ":", ""))
                                                Strumento += Trim(StrEstr(1))
                                                If ContaBasiGPS > 0 Then
                                                    LibrettiMisure(TotLib).PuntiGPS(ContaBasiGPS).gpsStrumento = Strumento
                                                    LibrettiMisure(TotLib).PuntiGPS(ContaBasiGPS).gpsSNStrumento = NsStrumento
                                                End If
                                            Catch ex As Exception
                                                Strumento = ""
                                            End Try
                                            Try
                                                SNStrumento = Trim(Replace(StrEstr(2), "SN:", ""))
                                            Catch ex As Exception
                                                SNStrumento = ""
                                            End Try
                                        End If

                                        Righi = InStr(StrEstr(0), NumeroEpoche)
                                        If Righi > 0 Then
                                            Try
                                                StrEstr(0) = Trim(Replace(StrEstr(0), NumeroEpoche & ":", ""))
                                                Epoche = Val(StrEstr(0))
                                            Catch ex As Exception
                                                Epoche = 0
                                            End Try
                                        End If
                                        '-------------------------tipo antenna ricevitore
                                        Righi = InStr(StrEstr(0), "Antenna Type:")
                                        If Righi > 0 Then 'leggi antenna
                                            Try
                                                Righi = InStr(StrEstr(0), "[")
                                                If Righi > 0 Then
                                                    AntennaModel = Mid(StrEstr(0), (Righi + 1))
                                                End If
                                                CentroFaseZ = 0
                                                AntennaD = 0
                                                AntennaModel = Replace(AntennaModel, " ", "")
                                                AntennaModel = Replace(AntennaModel, "]", "")
                                                StrEstr(3) = Replace(StrEstr(3), "L1", "")
                                                StrEstr(3) = Replace(StrEstr(3), "m", "")
                                                StrEstr(3) = Replace(StrEstr(3), "i", "")
                                                Try
                                                    CentroFaseZ = Val(StrEstr(3)) ' Z offset antenna centro di fase - centro palina
                                                Catch ex As Exception
                                                End Try
                                                If ContaBasiGPS > 0 Then
                                                    LibrettiMisure(TotLib).PuntiGPS(ContaBasiGPS).gpsAntennaModel = AntennaModel
                                                    LibrettiMisure(TotLib).PuntiGPS(ContaBasiGPS).gpsCenterPhaseZ = CentroFaseZ
                                                    LibrettiMisure(TotLib).PuntiGPS(ContaBasiGPS).gpsAntennaD = AntennaD
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        End If
                                        '-------------------------------RTK ricevitore
                                        Righi = InStr(StrEstr(0), "RTK Method:")
                                        ' Method, device and network come from fields 0, 1 and 2.
                                        ' The current base gets the device as gpsModem, while its
                                        ' RTCM and mount point are written empty.
                                        If Righi > 0 Then
                                            Try
                                                RTCM = Trim(Replace(StrEstr(0), "RTK Method:", ""))
                                                Righi = InStr(StrEstr(1), "Device:")
                                                If Righi > 0 Then
                                                    Modem = Trim(Replace(StrEstr(1), "Device:", ""))
                                                End If
                                                Righi = InStr(StrEstr(2), "Network:")
                                                If Righi > 0 Then
                                                    MountPoint = Trim(Replace(StrEstr(2), "Network:", ""))
                                                End If
                                                If ContaBasiGPS > 0 Then
                                                    LibrettiMisure(TotLib).PuntiGPS(ContaBasiGPS).gpsModem = Modem
                                                    LibrettiMisure(TotLib).PuntiGPS(ContaBasiGPS).gpsRTCM = "" ' rtcm
                                                    LibrettiMisure(TotLib).PuntiGPS(ContaBasiGPS).gpsMountPoint = "" ' rtcm

                                                End If
                                            Catch ex As Exception
                                            End Try
                                        End If
                                        'punti di intersezione
                                        Righi = InStr(StrEstr(0), "Offset GPS by Intersection")
                                        ' The next four lines are read here, bypassing the main
                                        ' loop. They are the first auxiliary station (PN, LA, LN,
                                        ' EL, description), the second auxiliary station, the
                                        ' first HD distance and the second HD distance. Both
                                        ' auxiliaries take the current pole height. The PN of the
                                        ' second line is not read; its name comes from the point
                                        ' name plus "b".
                                        If Righi > 0 Then
                                            Try
                                                strLetta = reader.ReadLine
                                                If strLetta.Trim <> "" Then
                                                    Lines += 1
                                                    If Lines >= RigaIniziale Then
                                                        estrai(Cr, strLetta)
                                                        ContaPunti += 1
                                                        ReDim Preserve NomeP(ContaPunti - 1)
                                                        ReDim Preserve vLaB(ContaPunti - 1)
                                                        ReDim Preserve vLoB(ContaPunti - 1)
                                                        ReDim Preserve Dd2(ContaPunti - 1)
                                                        ReDim Preserve Id0(ContaPunti - 1)
                                                        ReDim Preserve Id1(ContaPunti - 1)
                                                        ReDim Preserve Id1(ContaPunti - 1)
                                                        ReDim Preserve Id2(ContaPunti - 1)
                                                        ReDim Preserve Nome1(ContaPunti - 1)
                                                        ReDim Preserve Nome2(ContaPunti - 1)
                                                        ReDim Preserve InfoP(ContaPunti - 1)
                                                        ReDim Preserve NomePa1(ContaPunti - 1)
                                                        ReDim Preserve Dd0(ContaPunti - 1)
                                                        ReDim Preserve Dd1(ContaPunti - 1)
                                                        ReDim Preserve Ant(ContaPunti - 1)
                                                        ReDim Preserve vHaB(ContaPunti - 1)

                                                        NomeP(ContaPunti - 1) = Replace(StrEstr(1), "PN", "")
                                                        Nome1(ContaPunti - 1) = NomeP(ContaPunti - 1) & "a"
                                                        Ica = Val(Replace(StrEstr(2), "LA", "").Replace(",", "."))
                                                        mio_segno = 1
                                                        If Ica < 0 Then
                                                            mio_segno = -1
                                                        End If
                                                        Ica = Math.Abs(Ica)
                                                        gradi = Int(Ica)
                                                        Ica = Math.Round((Ica - Int(Ica)) * 100, 8)
                                                        minuti = Int(Ica)
                                                        secondi = (Ica - Int(Ica)) * 100
                                                        vLaB(ContaPunti - 1) = (gradi + ((minuti + secondi / 60) / 60)) * mio_segno
                                                        Ica = Val(Replace(StrEstr(3), "LN", "").Replace(",", "."))
                                                        mio_segno = 1
                                                        If Ica < 0 Then
                                                            mio_segno = -1
                                                        End If
                                                        Ica = Math.Abs(Ica)
                                                        gradi = Int(Ica)
                                                        Ica = Math.Round((Ica - Int(Ica)) * 100, 8)
                                                        minuti = Int(Ica)
                                                        secondi = (Ica - Int(Ica)) * 100
                                                        vLoB(ContaPunti - 1) = (gradi + ((minuti + secondi / 60) / 60)) * mio_segno
                                                        Dd2(ContaPunti - 1) = Val(Replace(StrEstr(4), "EL", "").Replace(",", "."))
                                                        InfoP(ContaPunti - 1) = Replace(StrEstr(5), "--", "")
                                                        Ant(ContaPunti - 1) = Altezzaantenna

                                                        strLetta = reader.ReadLine
                                                        Lines += 1

                                                        estrai(Cr, strLetta)
                                                        Nome2(ContaPunti - 1) = NomeP(ContaPunti - 1) & "b"
                                                        Ica = Val(Replace(StrEstr(2), "LA", "").Replace(",", "."))
                                                        mio_segno = 1
                                                        If Ica < 0 Then
                                                            mio_segno = -1
                                                        End If
                                                        Ica = Math.Abs(Ica)
                                                        gradi = Int(Ica)
                                                        Ica = Math.Round((Ica - Int(Ica)) * 100, 8)
                                                        minuti = Int(Ica)
                                                        secondi = (Ica - Int(Ica)) * 100
                                                        Id0(ContaPunti - 1) = (gradi + ((minuti + secondi / 60) / 60)) * mio_segno
                                                        Ica = Val(Replace(StrEstr(3), "LN", "").Replace(",", "."))
                                                        mio_segno = 1
                                                        If Ica < 0 Then
                                                            mio_segno = -1
                                                        End If
                                                        Ica = Math.Abs(Ica)
                                                        gradi = Int(Ica)
                                                        Ica = Math.Round((Ica - Int(Ica)) * 100, 8)
                                                        minuti = Int(Ica)
                                                        secondi = (Ica - Int(Ica)) * 100
                                                        Id1(ContaPunti - 1) = (gradi + ((minuti + secondi / 60) / 60)) * mio_segno
                                                        Id2(ContaPunti - 1) = Val(Replace(StrEstr(4), "EL", "").Replace(",", "."))
                                                        NomePa1(ContaPunti - 1) = Replace(StrEstr(5), "--", "")
                                                        vHaB(ContaPunti - 1) = Altezzaantenna

                                                        strLetta = reader.ReadLine
                                                        Lines += 1
                                                        estrai(Cr, strLetta)
                                                        'distanza 1
                                                        Dd0(ContaPunti - 1) = Val(Replace(StrEstr(1), "HD", "").Replace(",", "."))
                                                        strLetta = reader.ReadLine
                                                        Lines += 1
                                                        estrai(Cr, strLetta)
                                                        'distanza 2
                                                        Dd1(ContaPunti - 1) = Val(Replace(StrEstr(1), "HD", "").Replace(",", "."))
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If
                            End Select
                    End Select
                End If
            End If
        End While

        ' The last GPS point has no following GPS or BP record, so it is stored here with the same
        ' filter and intersection logic.
        If identifica Then
            If CheckBoxControllaCRD.Checked And ContaCRD > 0 Then
                Dim CE1 As Boolean = False
                For IC1 As Integer = 1 To ContaCRD
                    If NomePunto = NomeCRD(IC1 - 1) Then
                        CE1 = True
                        Exit For
                    End If
                Next
                identifica = CE1
            End If
            If identifica Then
                TipoPunto = 0
                idLayer = 0
                Dim NuovonomePunto As Integer = 0
                For IC1 As Integer = 1 To ContaPunti
                    If NomePunto = NomeP(IC1 - 1) AndAlso (Nome1(IC1 - 1) <> "" And Nome2(IC1 - 1) <> "" And Dd0(IC1 - 1) > 0 And Dd1(IC1 - 1) > 0) Then
                        NuovonomePunto = IC1
                        Exit For
                    End If
                Next
                If NuovonomePunto > 0 Then
                    Call PuntiAusiliari(NomeP(NuovonomePunto - 1), _
                    Nome1(NuovonomePunto - 1), Nome2(NuovonomePunto - 1), vLaB(NuovonomePunto - 1), vLoB(NuovonomePunto - 1), Dd2(NuovonomePunto - 1), _
                     Ant(NuovonomePunto - 1), InfoP(NuovonomePunto - 1), Id0(NuovonomePunto - 1), Id1(NuovonomePunto - 1), Id2(NuovonomePunto - 1), _
                     vHaB(NuovonomePunto - 1), NomePa1(NuovonomePunto - 1), Dd0(NuovonomePunto - 1), Dd1(NuovonomePunto - 1), Angolo1, Angolo2, _
                     Dir11, Dir22)
                    MatriceCov = "Intersection" & "," & Nome1(NuovonomePunto - 1) & "," & Nome2(NuovonomePunto - 1) & "," & MyOutFormat(Angolo1, "0.0000") & "," & MyOutFormat(Dd0(NuovonomePunto - 1), dec_coord) & "," & MyOutFormat(Angolo2, "0.0000") & "," & _
                    MyOutFormat(Dd1(NuovonomePunto - 1), dec_coord) & "," & MyOutFormat(Ant(NuovonomePunto - 1), dec_coord) & "," & MyOutFormat(vHaB(NuovonomePunto - 1), dec_coord) & "," & _
                    MyOutFormat(Dir11, dec_coord) & "," & MyOutFormat(Dir22, dec_coord)

                    TipoPunto = 1
                    idLayer = InOutData.LayerByName("Intersection", True)
                End If
                If TotLib0 > 0 Then
                    Call InOutData.CambiaNomePuntoEsistente(NomePunto)
                End If
                MemoPuntoRW5(ContaBasiGPS)
            End If
        End If
        identifica = False

        ' Turns the elevation sum into a mean before writing it to the book's OndulMedia; with no
        ' stored points the sum stays as it is.
        If ctqm > 0 Then
            QuotaMedia /= ctqm
        End If

        LibrettiMisure(TotLib).OndulMedia = QuotaMedia

        reader.Close()
        reader.Dispose()
        'carica punti sp
        If CtSP > 0 And exCoord Then
            'sistema crd ed altezze ortometriche!!!!!
            Dim dgX As Double
            Dim dgY As Double
            Dim PuntoVicino As Integer
            Dim SottoPuntoVicino As Integer
            Dim difnX As Double
            Dim difnY As Double
            Dim minDist As Double
            Dim adist As Double
            For ii As Int32 = 1 To CtSP
                By_Val = 0.0002777777777777778
                Bx_Val = 0.0002777777777777778
                NomePunto = PointSp(ii - 1).NomeSP ' nome del nuovo punto
                Dim NomePuntoTopo002 As Double = PointSp(ii - 1).CoordSP.x
                Dim NomePuntoTopo003 As Double = PointSp(ii - 1).CoordSP.y
                Dim NomePuntoTopo004 As Double = PointSp(ii - 1).CoordSP.z
                Info = PointSp(ii - 1).InfoSp
                Try
                    For ip1 As Integer = 1 To LibrettiMisure(TotLib).PuntiGPS.GetUpperBound(0)
                        For ip2 As Integer = 1 To LibrettiMisure(TotLib).PuntiGPS(ip1).gpsNomiP.GetUpperBound(0)
                            CrdTp = True
                            ' A stored point is skipped as a candidate when its name equals an
                            ' earlier SP entry. Those entries were stored as Manual points in
                            ' earlier passes.
                            For ic1 As Integer = ii - 1 To 1 Step -1
                                If PointSp(ic1 - 1).NomeSP = LibrettiMisure(TotLib).PuntiGPS(ip1).gpsNomiP(ip2) Then
                                    CrdTp = False
                                    Exit For
                                End If
                            Next
                            If CrdTp Then
                                Est = LibrettiMisure(TotLib).PuntiGPS(ip1).gpsCoord(ip2).x
                                Nord = LibrettiMisure(TotLib).PuntiGPS(ip1).gpsCoord(ip2).y
                                ' Base 1, point 1 seeds the search. A later candidate replaces it
                                ' only when strictly closer, so on a tie the earlier point wins.
                                If ip1 = 1 And ip2 = 1 Then
                                    PuntoVicino = ip1
                                    SottoPuntoVicino = ip2
                                    difnX = NomePuntoTopo002 - Est
                                    difnY = NomePuntoTopo003 - Nord
                                    minDist = Math.Sqrt(difnX * difnX + difnY * difnY)
                                Else
                                    dgX = NomePuntoTopo002 - Est
                                    dgY = NomePuntoTopo003 - Nord
                                    adist = Math.Sqrt(dgX * dgX + dgY * dgY)
                                    If adist < minDist Then
                                        PuntoVicino = ip1
                                        SottoPuntoVicino = ip2
                                        minDist = adist
                                        difnX = dgX
                                        difnY = dgY
                                    End If
                                End If
                            End If
                        Next
                    Next

                    Latitudine = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsCoordg(SottoPuntoVicino).Lat
                    Longitudine = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsCoordg(SottoPuntoVicino).Lon
                    Altitudine = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsCoordg(SottoPuntoVicino).Alt
                    Est = NomePuntoTopo002
                    Nord = NomePuntoTopo003
                    ' Example: SP elevation 100.00, nearest height 148.20 and nearest elevation
                    ' 100.10 give Quota 148.10. The nearest point's height minus elevation is
                    ' carried over to the SP point.
                    Quota = NomePuntoTopo004 + (Altitudine - LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsCoord(SottoPuntoVicino).z)
                    Info = Info
                    ' The nearest point's latitude and longitude are shifted by the grid
                    ' difference difnX, difnY, scaled by the steps over the values
                    ' CalcolaArcoSecondo returns.
                    CalcolaArcoSecondo(Latitudine, Longitudine, Bx_Val, By_Val, DimET00, DimNT00)
                    Longitudine += (Bx_Val / DimET00) * difnX
                    Latitudine += (By_Val / DimNT00) * difnY
                    ' Quality, epochs, satellites and time span are copied from the nearest point.
                    ' The point is then marked Manual with zero pole height and zero covariance
                    ' and put on the Manual layer.
                    Pdop = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsPdop(SottoPuntoVicino)
                    Hdop = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsHdop(SottoPuntoVicino)
                    Vdop = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsVdop(SottoPuntoVicino)
                    Tdop = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsTdop(SottoPuntoVicino)
                    Gdop = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsGdop(SottoPuntoVicino)

                    StLon = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).GpsErr(SottoPuntoVicino).x
                    StLat = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).GpsErr(SottoPuntoVicino).y
                    Vrms = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).GpsErr(SottoPuntoVicino).z

                    Status = "Manual"
                    Altezzaantenna = 0
                    MatriceCov = "0.000000,0.000000,0.000000,0.000000,0.000000,0.000000"
                    Epoche = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsEpoche(SottoPuntoVicino)
                    LocalTime = ""
                    Satellite = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsSat(SottoPuntoVicino)
                    StartWeek = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsStartWeek(SottoPuntoVicino)
                    StartSeconds = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsStartSeconds(SottoPuntoVicino)
                    EndWeek = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsEndWeek(SottoPuntoVicino)
                    EndSeconds = LibrettiMisure(TotLib).PuntiGPS(PuntoVicino).gpsEndSeconds(SottoPuntoVicino)
                    Tel = 0
                    Tnl = 0
                    Tzl = 0
                    UTCDate = ""
                    UTCTime = ""
                    idLayer = InOutData.LayerByName("Manual", True)

                    MemoPuntoRW5(ContaBasiGPS)

                    If Est < MinX Then MinX = Est ' Nord int = y
                    If Nord < MinY Then MinY = Nord ' Est int = x
                    If Est > MaxX Then MaxX = Est
                    If Nord > MaxY Then MaxY = Nord

                Catch ex As Exception
                End Try


            Next
        End If
    End Sub
    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click

        ' Without a file name nothing is loaded.
        If txt_file.Text.Trim = "" Then
            MessageBox.Show(MsgLoader.GetMsg(10061), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Dim doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim cl As CubeDoc.CubeLayers = doc.GetLayers
        Dim cr As CubeDoc.CubeRefSys = doc.GetRefSys
        'GPSpoint e sinnspoint attivi!!!!
        'imposta i parametri per i punti caricati
        Dim varsys As New CaratteristichePuntiGPS.frm_caratteristichePuntiGPS(doc)
        varsys.ShowDialog()
        NomeFonteTXT = varsys.NomeFonteTXT
        DimSimboliTopo = varsys.DimSimboliTopo
        DimTestiFonte = varsys.DimTestiFonte
        ColoreTestiFonte = varsys.ColoreTestiFonte

        LayerFixed = varsys.LayerFixed
        LayerFloat = varsys.LayerFloat
        LayerSbas = varsys.LayerSbas
        LayerDgps = varsys.LayerDgps
        LayerSingle = varsys.LayerSingle
        LayerPPP = varsys.LayerPPP

        ColoreFixed = varsys.ColoreFixed
        ColoreFloat = varsys.ColoreFloat
        ColoreSbas = varsys.ColoreSbas
        ColoreDgps = varsys.ColoreDgps
        ColoreSingle = varsys.ColoreSingle
        ColorePPP = varsys.ColorePPP

        NumeroSimboloFixed = varsys.NumeroSimboloFixed
        NumeroSimboloFloat = varsys.NumeroSimboloFloat
        NumeroSimboloSbas = varsys.NumeroSimboloSbas
        NumeroSimboloDGps = varsys.NumeroSimboloDGps
        NumeroSimboloSingle = varsys.NumeroSimboloSingle
        NumeroSimboloPPP = varsys.NumeroSimboloPPP
        varsys.Close()
        varsys.Dispose()

        Me.Cursor = Cursors.WaitCursor

        ' An extension other than rw5 or raw loads nothing and ends in the no-points message
        ' below.
        Select Case Estensione
            Case "rw5"
                Call CaricaFileRW5()
            Case "raw"
                Call CaricaFileRaw()
        End Select

        Me.Cursor = Cursors.Default
        If ContaPuntiGPS = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2507), MsgLoader.GetMsg(1379), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Annulla = True
            Me.Hide()
            Exit Sub
        End If

        'gestione dei punti caricati in base alle coordinate scelte
        If RadioButtonCoordinateDefiniteInCampo.Checked Then 'coordinate calcolate in campo
            ' The field option needs grid coordinates in the file. Without them the user can
            ' switch to datum projection or cancel.
            If Not exCoord Then
                If MessageBox.Show(MsgLoader.GetMsg(10062), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Annulla = True
                    Me.Hide()
                    Exit Sub
                Else
                    RadioButtonDatumProiezione.Checked = True
                End If
            End If
        End If

        If RadioButtonCoordinateDefiniteInCampo.Checked Then 'coordinate calcolate in campo
            'deve prendere il fo di scala del documento
            Call FattoreScalaPixel()
            Me.Hide()
        ElseIf RadioButtonDatumProiezione.Checked Then '<---- Datum proiezione
            Dim refposinput As CubeDoc.CubeRefSys.RefSysParams
            refposinput = cr.GetRefSysParams(True)
            refposinput.refSysType = CubeDoc.CubeRefSys.RefSysTypeEnum.rstPredefined
            refposinput.InitPredefinedParams()
            'Impostazione parametri riferimento per il documento attivo
            Geodesia.VerificaSistemaRiferimento(refposinput.gps_predef, Latitudine, Longitudine)
            Dim dlgParams As New Frm_refDatum.RefDatumDlgParams()
            dlgParams.SistemaRiferimento = refposinput.gps_predef
            Dim RefDim As New Frm_refDatum(dlgParams)
            RefDim.DaDoveViene = "Rw5"
            RefDim.ShowDialog()
            If RefDim.Annulla Then
                RefDim.Close()
                RefDim.Dispose()
                Annulla = True

                Me.Hide()
                Exit Sub
            Else
                RefDim.Close()
                RefDim.Dispose()
                refposinput.gps_predef = dlgParams.SistemaRiferimento

                cr.SetRefSysParams(refposinput)

                Me.Cursor = Cursors.WaitCursor

                If Not TrasformaCoordinate(TotLib) Then
                    Me.Cursor = Cursors.Default
                    Annulla = True
                    Me.Hide()
                    Exit Sub
                Else

                    Me.Cursor = Cursors.Default
                    Me.Hide()
                End If
            End If

        Else '<---- era "SistemaLocale"
            Dim sistema_locale As New CubeDoc.GeoPlusLocalsPtList
            If RadioButtonSistemaLocale.Checked Then
                Me.Cursor = Cursors.WaitCursor
                ' Points are listed base by base and point by point, and JI33 counts them. The
                ' read-back loop must walk them in the same order so that GetAt(JI33 - 1) returns
                ' the matching point.
                Dim JI33 As Integer = 0
                For ip1 As Integer = 1 To LibrettiMisure(TotLib).PuntiGPS.GetUpperBound(0)
                    For ip2 As Integer = 1 To LibrettiMisure(TotLib).PuntiGPS(ip1).gpsNomiP.GetUpperBound(0)
                        JI33 += 1
                        Dim pgl As CubeDoc.GeoPlusLocalsPtList.GeoPlusLocalsPtRec = sistema_locale.AddNewPtAndGetRefToIt()
                        pgl.name = LibrettiMisure(TotLib).PuntiGPS(ip1).gpsNomiP(ip2)
                        pgl.geo = LibrettiMisure(TotLib).PuntiGPS(ip1).gpsCoordg(ip2)
                        pgl.loc = LibrettiMisure(TotLib).PuntiGPS(ip1).gpsCoord(ip2)
                    Next
                Next

                Me.Cursor = Cursors.Default

                'chiamo finestra di posizionamento punti e piazzio i punti
                Dim frml As New ArchPunti.frm_Locale(False, doc, sistema_locale)
                frml.ShowDialog()
                Dim Ricevi_ANNULLA As Boolean = frml.Annulla
                frml.Close()
                frml.Dispose()
                If Ricevi_ANNULLA Then 'premuto annulla nel dialog di piazzamento
                    Annulla = True
                    Me.Hide()
                    Exit Sub
                Else
                    Me.Cursor = Cursors.WaitCursor
                    JI33 = 0
                    ' The extent is rebuilt from the placed coordinates alone. The elevation
                    ' becomes the placed z minus the point's stored antenna height.
                    FattoMinMax = False
                    For ip1 As Integer = 1 To LibrettiMisure(TotLib).PuntiGPS.GetUpperBound(0)
                        For ip2 As Integer = 1 To LibrettiMisure(TotLib).PuntiGPS(ip1).gpsNomiP.GetUpperBound(0)
                            JI33 += 1
                            Dim pglnew As CubeDoc.GeoPlusLocalsPtList.GeoPlusLocalsPtRec = sistema_locale.GetAt(JI33 - 1, False)
                            Est = pglnew.loc.x
                            Nord = pglnew.loc.y
                            LibrettiMisure(TotLib).PuntiGPS(ip1).gpsCoord(ip2).x = Est
                            LibrettiMisure(TotLib).PuntiGPS(ip1).gpsCoord(ip2).y = Nord
                            LibrettiMisure(TotLib).PuntiGPS(ip1).gpsCoord(ip2).z = pglnew.loc.z - LibrettiMisure(TotLib).PuntiGPS(ip1).gpsHantenna(ip2)
                            If Not FattoMinMax Then
                                MinX = Est 'vecchio ox
                                MinY = Nord 'vecchio oy
                                MaxX = Est 'vecchio ox
                                MaxY = Nord 'vecchio oy
                                FattoMinMax = True
                            End If
                            If Est < MinX Then MinX = Est ' Nord int = y
                            If Nord < MinY Then MinY = Nord ' Est int = x
                            If Est > MaxX Then MaxX = Est
                            If Nord > MaxY Then MaxY = Nord
                        Next
                    Next
                    Call FattoreScalaPixel()
                    Me.Cursor = Cursors.Default
                    Me.Hide() 'default "sistema di riferimento del lavoro"
                End If
            End If 'fine selezione sistema locale

            ' This option is disabled at load; when selected it keeps the coordinates as imported.
            If RadioButtonSistRefLavoro.Checked Then
                Me.Hide()
            End If

        End If 'fine controllo selezione sistema di riferimento

    End Sub

    Sub SetParamGeo()

    End Sub

#Region " Subs & Functions "

    'visualizza i messaggi secondo la lingua corrente (enum Language)
    Private Sub ApplicaMessaggi()
        RadioButtonSistRefLavoro.Text = MsgLoader.GetMsg(10066)

        'titolo
        Me.Text = MsgLoader.GetMsg(10051)
        lbl_istruz.Text = MsgLoader.GetMsg(10052)
        Label4.Text = MsgLoader.GetMsg(10053)

        RadioButtonSistemaLocale.Text = MsgLoader.GetMsg(10055)
        RadioButtonCoordinateDefiniteInCampo.Text = MsgLoader.GetMsg(10056)
        RadioButtonDatumProiezione.Text = MsgLoader.GetMsg(10057)
        CheckBoxControllaCRD.Text = MsgLoader.GetMsg(10058)

        btnAvanti.Text = MsgLoader.GetMsg(10006)
        btnAnnulla.Text = MsgLoader.GetMsg(10007)
        btnUSB.Text = MsgLoader.GetMsg(10065)
    End Sub


#End Region

    ''' <summary>
    ''' UsbClass receives the working, photo and database folders and returns the chosen file name
    ''' through nomefile, which goes into the text box together with the updated working folder. Any
    ''' exception leaves both unchanged.
    ''' </summary>
    Private Sub btnUSB_Click(sender As System.Object, e As System.EventArgs) Handles btnUSB.Click
        Try
            Dim nomefile As String = ""
            Dim uffo As New USBConnection.UsbClass
            uffo.CartellaLavoroAttuale = CartellaLavoroAttuale
            uffo.TipoImportazione = "rw5"
            uffo.CartellaFoto = CartellaFoto
            uffo.CartellaDB = CartellaDB
            uffo.usb("rw5", nomefile)
            CartellaLavoroAttuale = uffo.CartellaLavoroAttuale
            txt_file.Text = nomefile
            uffo.Dispose()
        Catch ex As Exception
        End Try
    End Sub
End Class
