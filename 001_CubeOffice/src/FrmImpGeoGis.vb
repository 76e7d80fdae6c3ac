Option Strict Off
Option Explicit On
Imports CubeDoc
Imports RefSystemDatum
Imports CaratteristichePuntiGPS
Imports ArchPunti
Imports LibrettoMisure
Imports PostProcessing
Imports System.IO

''' <summary>
''' Form for importing a .gps file, chosen by hand or fetched through the USB helper. The Legge*
''' routines read its records field by field from the shared binary_r, and btnAvanti_Click then asks
''' for display settings and applies the chosen coordinate option.
''' </summary>
Public Class FrmImpGeoGis


    ''' <summary>
    ''' Set True when the import is abandoned: by the cancel button, a refused duplicate, no GPS
    ''' points counted, or a cancelled child dialog. In each of these cases the form is hidden, not
    ''' closed, so the flag stays readable.
    ''' </summary>
    Public Annulla As Boolean
    ''' <summary>
    ''' Read by the datum branch of btnAvanti_Click. LeggeSimbolo does not fill it, because its own
    ''' Latitudine, Longitudine and Altitudine parameters shadow these fields inside that method.
    ''' </summary>
    Private Latitudine As Double
    Private Longitudine As Double
    Private Altitudine As Double
    Private AllPoint As Integer
    Dim Language As Short
    Private FilesqLite As String
    Private DataInizio As String
    Private OraInizio As String
    Private DataFine As String
    Private OraFine As String
    Dim QuotaMedia As Double = 0
    Dim ctqm As Integer = 0

    Private memop As Boolean

    ''' <summary>
    ''' Planar vertices of the last path read by LeggePercorso. polig holds the matching geographic
    ''' vertex at the same index, which is filled only for format version 14093 or later.
    ''' </summary>
    Private poli() As CubeDoc.Types.co3d

    Private polig() As CubeDoc.Types.co3g
    ''' <summary>
    ''' Last used index in GPSDataBase. CollegamentoDB increments it before each append, so index 0
    ''' stays unused.
    ''' </summary>
    Dim TotDB As Integer
    ''' <summary>
    ''' Last used index in GPSPhoto, advanced the same way for each photo that passes
    ''' FotoInCartella.
    ''' </summary>
    Public TotPH As Integer
    Public TotPHStart As Integer
    Dim TotLib As Integer
    Dim TotLib0 As Integer

    ''' <summary>
    ''' Set by DefinisceSimbolo to the layer picked for a fix status.
    ''' </summary>
    Dim IdLayer As Short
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
    Dim PrevalenzaFieldBook As Boolean

    Dim ContaPuntiGPS As Integer
    Dim ContaBasiGPS As Integer

    Dim ElementiMemo As Integer

    ''' <summary>
    ''' Format version of the file being read. LeggeLinea, LeggeSimbolo and LeggePercorso compare it
    ''' with 14075, 14093, 14097 and 15000 to decide which optional fields are present, so it must
    ''' hold the right value before any of them runs.
    ''' </summary>
    Dim NumeroversioneLavoro As Integer
    Dim Xmin As Double
    Dim Ymin As Double
    Dim Xmax As Double
    Dim Ymax As Double
    Dim Qmin As Double
    Dim Qmax As Double

    ''' <summary>
    ''' Reader shared by every Legge* routine. Each read advances it, so records must be read in
    ''' stream order, and one skipped or extra field shifts every later value.
    ''' </summary>
    Private binary_r As BinaryReader
    ''' <summary>
    ''' Filled by LeggeSchede and consumed by CollegamentoDB. Schede, Stitolo and Srisposta are
    ''' parallel arrays with one entry per form, and ContaSchede and ContaFotografie give their
    ''' current lengths.
    ''' </summary>
    Dim Fotografie() As String
    Dim Schede() As String
    Dim Stitolo() As String
    Dim Srisposta() As String
    Dim ContaSchede As Integer
    Dim ContaFotografie As Integer
    ''' <summary>
    ''' Phase-centre value of the latest type-4 point. It is forced to 0 when the Cfx flag byte that
    ''' follows it is 0.
    ''' </summary>
    Private CentroFase As Double
    Dim Cfx As Byte
    Private inLatitudineInclinata As Double
    Private inLongitudineInclinata As Double
    ''' <summary>
    ''' IdBase through AltitudeStandardDeviation hold base, timing and quality data of the most
    ''' recently read point. Each LeggeSimbolo call that reaches those fields overwrites them
    ''' instead of returning them through parameters.
    ''' </summary>
    Dim IdBase As String
    Dim Tbase As String

    Dim BaseGx As Double
    Dim BaseGy As Double
    Dim BaseGz As Double

    Private StartWeek As Short
    Private EndWeek As Short
    Private StartSeconds As Double
    Private EndSeconds As Double
    Private Covxx As Double
    Private Covxy As Double
    Private Covxz As Double
    Private Covyy As Double
    Private Covyz As Double
    Private Covzz As Double
    Private LatitudeStandardDeviation As Double
    Private LongitudeStandardDeviation As Double
    Private AltitudeStandardDeviation As Double

    Dim NomePq() As String
    Dim Cpq() As CubeDoc.Types.co3d
    Dim CtPq As Integer

    Dim ContaAree As Integer
    ''' <summary>
    ''' Layer names looked up by a record's layer number, with ControllaLayer using Nomely(npiano -
    ''' 1).
    ''' </summary>
    Dim Nomely() As String
    Dim ctly As Integer

    ''' <summary>
    ''' Start state: working-system option disabled, field-defined coordinates selected, GeoTIFF box
    ''' ticked, then localized captions applied.
    ''' </summary>
    Private Sub FrmImpGeoGis_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        RadioButtonSistRefLavoro.Enabled = False
        RadioButtonCoordinateDefiniteInCampo.Checked = True
        CheckBoxGeoTif.Checked = True
        ApplicaMessaggi()
    End Sub

    ''' <summary>
    ''' Paints a 60-pixel white header band with the GPS icon. The instruction label gets the same
    ''' background colour so it blends into the band.
    ''' </summary>
    Private Sub FrmImpGeoGis_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim SFondo As New SolidBrush(Color.White)
        e.Graphics.FillRectangle(SFondo, 0, 0, Me.ClientRectangle.Width, 60)
        lbl_istruz.BackColor = SFondo.Color
        e.Graphics.DrawImage(My.Resources.GPS48, 10, 4, 47, 53)
        SFondo.Dispose()
    End Sub
    ''' <summary>
    ''' Cancel only hides the form, so the form object and its Annulla flag remain available
    ''' afterwards.
    ''' </summary>
    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        Annulla = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Reads a string stored as an Int16 length followed by that many characters, and keeps the
    ''' first il - 1 of them; a length of 6 yields 5 characters and a length of 1 yields "". A
    ''' length of 0 or less, or any failed read, raises inside the Try, so S becomes empty instead
    ''' of the error propagating.
    ''' </summary>
    Sub LeggeStringa(ByRef S As String)
        Try
            Dim il As Short
            il = binary_r.ReadInt16
            S = Mid((New String(binary_r.ReadChars(il))), 1, il - 1)

        Catch ex As Exception
            S = ""
        End Try


    End Sub
    ''' <summary>
    ''' Reads a block of forms: an Int16 entry count, then per entry a name string. A name
    ''' containing "**" marks the picture list, which carries an Int16 count, a title and a file
    ''' name. Any other name is a form followed by an Int16 number of title/answer pairs. Both
    ''' counters are reset first, so after the call they describe only this record.
    ''' </summary>
    Sub LeggeSchede(ByRef ContaSchede As Integer, ByRef ContaFotografie As Integer)

        Dim contaTitoliRisposte As Short
        contaTitoliRisposte = binary_r.ReadInt16
        ContaSchede = 0
        ContaFotografie = 0
        Dim t As Integer
        If contaTitoliRisposte = 0 Then Exit Sub
        Dim titolo As String = ""
        Dim risposta As String = ""
        Dim Nomefootografia As String = ""
        Dim stringa As String = ""
        For t = 1 To contaTitoliRisposte
            LeggeStringa(stringa)
            ' InStr returns the match position, and with Option Strict Off any nonzero position is
            ' treated as True.
            If InStr(stringa, "**") Then stringa = "**Picture list**"
            If stringa = "**Picture list**" Then
                ' The count read from the stream sets the array length and the file name goes into
                ' its last slot; a count of 3 resizes Fotografie to indices 0..2 and fills index
                ' 2.
                ContaFotografie = binary_r.ReadInt16
                ReDim Preserve Fotografie(ContaFotografie - 1)
                LeggeStringa(titolo)
                LeggeStringa(Nomefootografia)
                Fotografie(ContaFotografie - 1) = Nomefootografia
            Else
                ContaSchede = ContaSchede + 1
                ReDim Preserve Schede(ContaSchede - 1)
                ReDim Preserve Stitolo(ContaSchede - 1)
                ReDim Preserve Srisposta(ContaSchede - 1)
                Schede(ContaSchede - 1) = stringa
                Dim tit As String = ""
                Dim ris As String = ""
                Dim codici As Integer
                codici = binary_r.ReadInt16
                ' Titles and answers are joined with "|" in matching order. Pairs ("Type","Oak")
                ' and ("Height","") give "Type|Height" and "Oak| ", because an empty answer
                ' becomes a space so every answer slot is non-empty.
                For x As Integer = 1 To codici
                    LeggeStringa(titolo)
                    tit = tit & titolo
                    LeggeStringa(risposta)
                    If risposta = "" Then risposta = " "
                    ris = ris & risposta
                    If x < codici Then
                        tit = tit & "|"
                        ris = ris & "|"
                    End If
                Next
                Stitolo(ContaSchede - 1) = tit
                Srisposta(ContaSchede - 1) = ris

            End If
        Next

    End Sub
    ''' <summary>
    ''' Reads one line record: two 3D endpoints, then their geographic coordinates for version 14093
    ''' and later (zeros otherwise), then colour, line type, layer number, name and, when requested,
    ''' the forms block.
    ''' </summary>
    Sub LeggeLinea(ByRef X1 As Double, ByRef Y1 As Double, ByRef Q1 As Double, _
                        ByRef X2 As Double, ByRef Y2 As Double, ByRef Q2 As Double, _
                        ByRef Lati1 As Double, ByRef Longi1 As Double, ByRef Alti1 As Double, _
                        ByRef Lati2 As Double, ByRef Longi2 As Double, ByRef Alti2 As Double, _
                         ByRef Ncolore As Short, ByRef Nlinea As Short, _
                         ByRef Npiano As Short, ByRef Nome As String, ByVal MetteSchedaInFile As Boolean)

        X1 = binary_r.ReadDouble
        Y1 = binary_r.ReadDouble
        Q1 = binary_r.ReadDouble
        X2 = binary_r.ReadDouble
        Y2 = binary_r.ReadDouble
        Q2 = binary_r.ReadDouble

        If NumeroversioneLavoro >= 14093 Then
            Lati1 = binary_r.ReadDouble
            Longi1 = binary_r.ReadDouble
            Alti1 = binary_r.ReadDouble
            Lati2 = binary_r.ReadDouble
            Longi2 = binary_r.ReadDouble
            Alti2 = binary_r.ReadDouble
        Else
            Lati1 = 0
            Longi1 = 0
            Alti1 = 0
            Lati2 = 0
            Longi2 = 0
            Alti2 = 0
        End If

        Ncolore = binary_r.ReadInt16
        ' Colour values below 1 are raised to 1, the same clamp LeggeSimbolo applies.
        If Ncolore < 1 Then Ncolore = 1
        Nlinea = binary_r.ReadInt16
        Npiano = binary_r.ReadInt16
        LeggeStringa(Nome)
        If MetteSchedaInFile Then
            LeggeSchede(ContaSchede, ContaFotografie)
        End If

    End Sub
    ''' <summary>
    ''' Reads one point record whose layout depends on PuntoCome. Type 4 carries a full GNSS block.
    ''' Other types share PDOP, position, antenna height and a time string, then: 1 adds timing and
    ''' standard deviations above version 15000, 2 adds base, timing and covariance data, 3 adds
    ''' alignment references and offsets, and 0 adds nothing. Symbol, size, colour, layer, image,
    ''' name and info end every record.
    ''' </summary>
    Sub LeggeSimbolo(ByRef X1 As Double, ByRef Y1 As Double, ByRef Q1 As Double, _
                   ByRef PuntoCome As Short, ByRef ValorePdop As Double, ByRef ValoreHdop As Double, ByRef ValoreVdop As Double, _
                   ByRef Latitudine As Double, ByRef Longitudine As Double, ByRef Altitudine As Double, ByRef HAntenna As Double, _
                   ByRef Nsimbolo As Short, ByRef Dimensione As Double, _
                   ByRef Ncolore As Short, ByRef NPiano As Short, ByRef NImmagine As Short, _
                   ByRef Nome As String, ByRef Info As String, ByRef StringaTempo As String, _
                   ByRef AllineaPunto1 As String, ByRef AllineaPunto2 As String, _
                   ByRef AngoloDiDeviazione As Double, ByRef DistanzaDaPunto As Double, ByRef DistanzaPerSquadro As Double, _
                   ByVal MetteSchedaInFile As Boolean, _
                   ByRef TipoStrumento As Short, ByRef ValoreTdop As Double, _
                   ByRef DxLevel As Double, ByRef DyLevel As Double, ByRef DhLevel As Double, _
                   ByRef qualità As Short, ByRef satellitivisti As Integer, ByRef conteggiopunti As Integer, _
                   ByRef tempogpsstart As String, ByRef tempogpsend As String)

        X1 = binary_r.ReadDouble
        Y1 = binary_r.ReadDouble
        Q1 = binary_r.ReadDouble

        PuntoCome = binary_r.ReadInt16
        If PuntoCome = 4 Then

            TipoStrumento = binary_r.ReadInt16
            Latitudine = binary_r.ReadDouble
            Longitudine = binary_r.ReadDouble
            Altitudine = binary_r.ReadDouble
            HAntenna = binary_r.ReadDouble
            CentroFase = binary_r.ReadDouble
            Cfx = binary_r.ReadByte
            If Cfx = 0 Then CentroFase = 0
            ValorePdop = binary_r.ReadDouble
            ValoreHdop = binary_r.ReadDouble
            ValoreVdop = binary_r.ReadDouble
            ValoreTdop = binary_r.ReadDouble
            ' Instrument types 10 and 102 carry five extra doubles. TipoStrumento is read first
            ' because it decides whether they are present.
            If TipoStrumento = 10 Or TipoStrumento = 102 Then
                DxLevel = binary_r.ReadDouble
                DyLevel = binary_r.ReadDouble
                DhLevel = binary_r.ReadDouble
                inLatitudineInclinata = binary_r.ReadDouble
                inLongitudineInclinata = binary_r.ReadDouble
            End If
            qualità = binary_r.ReadInt16
            satellitivisti = binary_r.ReadInt32
            conteggiopunti = binary_r.ReadInt32

            LeggeStringa(tempogpsstart)
            LeggeStringa(tempogpsend)
            LeggeStringa(IdBase)
            LeggeStringa(Tbase)
            ' Only the text before the first "|" is kept, so "BASE01|extra" becomes "BASE01".
            If Tbase <> "" Then
                Try
                    Dim Parti() As String = Split(Tbase, "|")
                    If Parti.Length > 0 Then Tbase = Parti(0)
                Catch ex As Exception

                End Try

            End If
            BaseGx = binary_r.ReadDouble
            BaseGy = binary_r.ReadDouble
            BaseGz = binary_r.ReadDouble

            StartWeek = binary_r.ReadInt16
            StartSeconds = binary_r.ReadDouble
            EndWeek = binary_r.ReadInt16
            EndSeconds = binary_r.ReadDouble

            Covxx = binary_r.ReadDouble
            Covyy = binary_r.ReadDouble
            Covzz = binary_r.ReadDouble
            Covxy = binary_r.ReadDouble
            Covxz = binary_r.ReadDouble
            Covyz = binary_r.ReadDouble
            LatitudeStandardDeviation = binary_r.ReadDouble
            LongitudeStandardDeviation = binary_r.ReadDouble
            AltitudeStandardDeviation = binary_r.ReadDouble
        Else
            ValorePdop = binary_r.ReadDouble
            Latitudine = binary_r.ReadDouble
            Longitudine = binary_r.ReadDouble
            Altitudine = binary_r.ReadDouble
            HAntenna = binary_r.ReadDouble
            LeggeStringa(StringaTempo)
            ' From version 14097 on, HDOP, VDOP and a third double follow. The third is read only
            ' to keep the stream aligned and is then discarded.
            If NumeroversioneLavoro >= 14097 Then
                ValoreHdop = binary_r.ReadDouble
                ValoreVdop = binary_r.ReadDouble
                Dim fixcode As Double
                fixcode = binary_r.ReadDouble
            Else
                ValoreHdop = 0
                ValoreVdop = 0
            End If

            If PuntoCome = 0 Then
            ElseIf PuntoCome = 1 Then
                If NumeroversioneLavoro > 15000 Then
                    StartWeek = binary_r.ReadInt16
                    StartSeconds = binary_r.ReadDouble
                    EndWeek = binary_r.ReadInt16
                    EndSeconds = binary_r.ReadDouble
                    LatitudeStandardDeviation = binary_r.ReadDouble
                    LongitudeStandardDeviation = binary_r.ReadDouble
                    AltitudeStandardDeviation = binary_r.ReadDouble
                End If

            ElseIf PuntoCome = 2 Then
                LeggeStringa(IdBase)
                LeggeStringa(Tbase)

                BaseGx = binary_r.ReadDouble
                BaseGy = binary_r.ReadDouble
                BaseGz = binary_r.ReadDouble

                StartWeek = binary_r.ReadInt16
                StartSeconds = binary_r.ReadDouble
                EndWeek = binary_r.ReadInt16
                EndSeconds = binary_r.ReadDouble

                Covxx = binary_r.ReadDouble
                Covyy = binary_r.ReadDouble
                Covzz = binary_r.ReadDouble
                Covxy = binary_r.ReadDouble
                Covxz = binary_r.ReadDouble
                Covyz = binary_r.ReadDouble
                LatitudeStandardDeviation = binary_r.ReadDouble
                LongitudeStandardDeviation = binary_r.ReadDouble
                AltitudeStandardDeviation = binary_r.ReadDouble
            ElseIf PuntoCome = 3 Then
                LeggeStringa(AllineaPunto1)
                LeggeStringa(AllineaPunto2)
                AngoloDiDeviazione = binary_r.ReadDouble
                DistanzaDaPunto = binary_r.ReadDouble
                DistanzaPerSquadro = binary_r.ReadDouble
            End If


        End If

        Nsimbolo = binary_r.ReadInt16
        ' Size is stored as an Int32 in thousandths, so 2500 becomes 2.5.
        Dimensione = binary_r.ReadInt32 / 1000
        Ncolore = binary_r.ReadInt16
        If Ncolore < 1 Then Ncolore = 1
        NPiano = binary_r.ReadInt16
        NImmagine = binary_r.ReadInt16
        LeggeStringa(Nome)
        LeggeStringa(Info)
        If MetteSchedaInFile Then
            LeggeSchede(ContaSchede, ContaFotografie)
        End If
    End Sub
    ''' <summary>
    ''' Reads one path header: name, layer and colour. For version 14075 and later it also reads
    ''' separate DGPS and RTK colours; otherwise both copy the main colour. The bounding box,
    ''' centroid and point count follow. Vertices are read into poli/polig only when Lettura is
    ''' True; otherwise they remain unread in the stream. Any exception is swallowed, and the
    ''' outputs keep whatever was read before it.
    ''' </summary>
    Sub LeggePercorso(ByRef Nome As String, ByRef Ncolore As Short, ByRef NColoreDGPS As Short, _
                      ByRef NColoreRTK As Short, ByRef Npiano As Short, _
                     ByVal Lettura As Boolean, ByRef NumeroPunti As Integer, _
                     ByRef EstMinPercorso As Double, ByRef NordMinPercorso As Double, _
                     ByRef QuotaMinPercorso As Double, _
                     ByRef EstMaxPercorso As Double, ByRef NordMaxPercorso As Double, _
                     ByRef QuotaMaxPercorso As Double, _
                     ByRef EstBaricentro As Double, ByRef NordBaricentro As Double, _
                     ByVal LetturaSchede As Boolean, ByRef iFase As Short, _
                       ByVal Week As Integer, ByRef Seconds As Double)
        Try
            LeggeStringa(Nome)
            Npiano = binary_r.ReadInt16
            Ncolore = binary_r.ReadInt16
            If NumeroversioneLavoro >= 14075 Then
                NColoreDGPS = binary_r.ReadInt16
                NColoreRTK = binary_r.ReadInt16
            Else
                NColoreDGPS = Ncolore
                NColoreRTK = Ncolore
            End If
            EstMinPercorso = binary_r.ReadDouble
            NordMinPercorso = binary_r.ReadDouble
            QuotaMinPercorso = binary_r.ReadDouble
            EstMaxPercorso = binary_r.ReadDouble
            NordMaxPercorso = binary_r.ReadDouble
            QuotaMaxPercorso = binary_r.ReadDouble

            EstBaricentro = binary_r.ReadDouble
            NordBaricentro = binary_r.ReadDouble

            NumeroPunti = binary_r.ReadInt32
            If LetturaSchede Then
                LeggeSchede(ContaSchede, ContaFotografie)
            End If

            If Lettura Then
                ' A NumeroPunti of 0 gives ReDim to -1, which makes empty arrays, and the loop
                ' does not run.
                ReDim poli(NumeroPunti - 1)
                ReDim polig(NumeroPunti - 1)
                Dim i As Integer
                For i = 1 To NumeroPunti
                    ' Each vertex starts with an Int16 phase code. iFase is overwritten per
                    ' vertex, so it returns the last vertex's value.
                    iFase = binary_r.ReadInt16
                    poli(i - 1).x = binary_r.ReadDouble
                    poli(i - 1).y = binary_r.ReadDouble
                    poli(i - 1).z = binary_r.ReadDouble
                    If NumeroversioneLavoro >= 14093 Then
                        polig(i - 1).Lat = binary_r.ReadDouble
                        polig(i - 1).Lon = binary_r.ReadDouble
                        polig(i - 1).Alt = binary_r.ReadDouble
                    End If

                Next i
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Attaches the forms and photos from the last LeggeSchede call to the global GPSDataBase and
    ''' GPSPhoto lists, tagging each with the record kind and the three indices passed in. Counters
    ''' are incremented before ReDim Preserve, so with TotDB at 0 the first form lands at index 1.
    ''' </summary>
    Sub CollegamentoDB(ByVal Tipo As Short, ByVal Ind1 As Integer, ByVal Ind2 As Integer, ByVal ind3 As Integer)

        If ContaSchede = 0 And ContaFotografie = 0 Then Exit Sub
        Dim i As Integer
        If ContaSchede > 0 Then
            For i = 1 To ContaSchede
                TotDB += 1
                ReDim Preserve GPSDataBase(TotDB)
                GPSDataBase(TotDB).Tipo = Tipo
                GPSDataBase(TotDB).IndLibretto = Ind1
                GPSDataBase(TotDB).IndBase = Ind2
                GPSDataBase(TotDB).IndPunto = ind3
                GPSDataBase(TotDB).NomeScheda = Schede(i - 1)
                GPSDataBase(TotDB).Titolo = Stitolo(i - 1)
                GPSDataBase(TotDB).Risposta = Srisposta(i - 1)
                GPSDataBase(TotDB).Delete = 0
            Next i
        End If

        If ContaFotografie > 0 Then
            For i = 1 To ContaFotografie
                ' Photos whose resolved path falls outside CartellaFoto are skipped and do not
                ' advance TotPH.
                If Not FotoInCartella(Fotografie(i - 1)) Then Continue For
                TotPH += 1
                ReDim Preserve GPSPhoto(TotPH)
                GPSPhoto(TotPH).Tipo = Tipo
                GPSPhoto(TotPH).IndLibretto = Ind1
                GPSPhoto(TotPH).IndBase = Ind2
                GPSPhoto(TotPH).IndPunto = ind3
                GPSPhoto(TotPH).Photo = CartellaFoto & "\" & Fotografie(i - 1)
                GPSPhoto(TotPH).Delete = 0
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Returns True only if CartellaFoto joined with the name resolves, after GetFullPath
    ''' normalizes any "..", to a path starting with the folder's own full path, compared
    ''' case-insensitively. "a.jpg" passes, while "..\a.jpg" resolves to the parent folder and
    ''' fails. Any exception during resolution also gives False.
    ''' </summary>
    Private Function FotoInCartella(ByVal NomeFoto As String) As Boolean
        Try
            Dim Base As String = Path.GetFullPath(CartellaFoto & "\")
            Dim Completo As String = Path.GetFullPath(CartellaFoto & "\" & NomeFoto)
            Return Completo.StartsWith(Base, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps a file layer number to a document layer by name. A positive index from LayerIndexByName
    ''' counts as found and is stored in npiano minus one. Otherwise a new layer is created with the
    ''' given colour, made visible, with line-type scale and thickness 1, and its index minus one is
    ''' stored. Any exception leaves npiano as it was.
    ''' </summary>
    Sub ControllaLayer(ByRef npiano As Short, ByVal Ncolore As Short)
        Try
            Dim gll_Lay As CubeLayers = getActiveDocument.GetLayers
            Dim Nome As String = Nomely(npiano - 1)
            Dim idxLayer As Integer = gll_Lay.LayerIndexByName(Nome)
            If idxLayer > 0 Then
                npiano = idxLayer - 1
            Else
                Dim lay As CubeDoc.Types.Layer = gll_Lay.AddNewLayer(Nome)
                lay.colore = Ncolore
                lay.visibile = True
                lay.LineTypeScale = 1
                lay.spessore = 1
                npiano = gll_Lay.LayerIndexByLayerRef(lay) - 1

            End If
        Catch ex As Exception

        End Try
    End Sub
   
    ''' <summary>
    ''' Picks layer, colour and symbol by a case-insensitive substring test in the order fixed,
    ''' float, sbas, dgps, single, ppp. The first match wins, so "DGPS Float" lands in the float
    ''' branch. Unmatched text gets colour 1, symbol 1 and the "GPSpoint" layer.
    ''' </summary>
    Sub DefinisceSimbolo(ByVal Status As String, ByRef idColor As Short, ByRef idSymbol As Short)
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
        ElseIf InStr(Status.ToLower, "dgps") Then
            IdLayer = InOutData.LayerByName(LayerDgps, True)
            idColor = ColoreDgps
            idSymbol = NumeroSimboloDGps
        ElseIf InStr(Status.ToLower, "single") Then
            IdLayer = InOutData.LayerByName(LayerSingle, True)
            idColor = ColoreSingle
            idSymbol = NumeroSimboloSingle
        ElseIf InStr(Status.ToLower, "ppp") Then
            IdLayer = InOutData.LayerByName(LayerPPP, True)
            idColor = ColorePPP
            idSymbol = NumeroSimboloPPP
        Else
            idColor = 1
            idSymbol = 1
            IdLayer = InOutData.LayerByName("GPSpoint", True)
        End If

    End Sub

    ''' <summary>
    ''' Requires a file path, then asks for point display settings, calls CaricaFileGeoGis, and
    ''' abandons the import if ContaPuntiGPS is 0. The checked option then decides placement:
    ''' field-defined coordinates, a datum/projection transform, a local-system fit, or the working
    ''' system. Every exit hides the form rather than closing it.
    ''' </summary>
    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click
        If txt_file.Text.Trim = "" Then
            MessageBox.Show(MsgLoader.GetMsg(10102), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Dim ActiveDoc As CubeDoc.CubeDocument = GetActiveDocument()
        Dim Ly As CubeLayers = ActiveDoc.GetLayers
        Dim RefSys As CubeRefSys = ActiveDoc.GetRefSys
        With RefSys
            Dim RefSysP As CubeRefSys.RefSysParams = .GetRefSysParams(True)
            ' Only the local RefSysP copy changes here. It reaches the document only if the datum
            ' branch calls SetRefSysParams.
            If RefSysP.refSysType = CubeRefSys.RefSysTypeEnum.rstLocal Then
                RefSysP.refSysType = CubeRefSys.RefSysTypeEnum.rstPredefined
                RefSysP.InitPredefinedParams()
            End If
            Me.Cursor = Cursors.WaitCursor
            ' Settings are copied out of the dialog before it is disposed. Its dialog result is
            ' not checked, so the import continues with whatever values it holds.
            Dim CaratteristicaGps As New CaratteristichePuntiGPS.frm_caratteristichePuntiGPS(ActiveDoc)
            CaratteristicaGps.ShowDialog()
            NomeFonteTXT = CaratteristicaGps.NomeFonteTXT
            DimSimboliTopo = CaratteristicaGps.DimSimboliTopo
            DimTestiFonte = CaratteristicaGps.DimTestiFonte
            ColoreTestiFonte = CaratteristicaGps.ColoreTestiFonte
            LayerFixed = CaratteristicaGps.LayerFixed
            LayerFloat = CaratteristicaGps.LayerFloat
            LayerSbas = CaratteristicaGps.LayerSbas
            LayerDgps = CaratteristicaGps.LayerDgps
            LayerSingle = CaratteristicaGps.LayerSingle
            LayerPPP = CaratteristicaGps.LayerPPP

            ColoreFixed = CaratteristicaGps.ColoreFixed
            ColoreFloat = CaratteristicaGps.ColoreFloat
            ColoreSbas = CaratteristicaGps.ColoreSbas
            ColoreDgps = CaratteristicaGps.ColoreDgps
            ColoreSingle = CaratteristicaGps.ColoreSingle
            ColorePPP = CaratteristicaGps.ColorePPP
            NumeroSimboloFixed = CaratteristicaGps.NumeroSimboloFixed
            NumeroSimboloFloat = CaratteristicaGps.NumeroSimboloFloat
            NumeroSimboloSbas = CaratteristicaGps.NumeroSimboloSbas
            NumeroSimboloDGps = CaratteristicaGps.NumeroSimboloDGps
            NumeroSimboloSingle = CaratteristicaGps.NumeroSimboloSingle
            NumeroSimboloPPP = CaratteristicaGps.NumeroSimboloPPP

            PrevalenzaFieldBook = CaratteristicaGps.PrevalenzaFieldBook
            CaratteristicaGps.Close()
            CaratteristicaGps.Dispose()
            CaricaFileGeoGis()
            Me.Cursor = Cursors.Default
            If ContaPuntiGPS = 0 Then
                Annulla = True
                Me.Hide()
                Exit Sub
            End If

            If RadioButtonCoordinateDefiniteInCampo.Checked Then
                FattoreScalaPixel()
                Me.Hide()
                Exit Sub
            End If
            If RadioButtonDatumProiezione.Checked Then
                Geodesia.VerificaSistemaRiferimento(RefSysP.gps_predef, Latitudine, Longitudine)
                Dim Dialogo As New Frm_refDatum.RefDatumDlgParams
                Dialogo.SistemaRiferimento = RefSysP.gps_predef
                Dim DlgRefDatum As New Frm_refDatum(Dialogo)
                DlgRefDatum.DaDoveViene = "GeoGis"
                DlgRefDatum.ShowDialog()
                ' Cancelling the datum dialog abandons the import. Otherwise the chosen system is
                ' written into RefSysP and the document before TrasformaCoordinate runs on field
                ' book TotLib, and a False result also counts as cancelled.
                If DlgRefDatum.Annulla Then
                    DlgRefDatum.Close()
                    DlgRefDatum.Dispose()
                    Annulla = True
                    Me.Hide()
                    Exit Sub
                End If
                Try
                    DlgRefDatum.Close()
                    DlgRefDatum.Dispose()
                Catch ex As Exception

                End Try
                RefSysP.gps_predef = Dialogo.SistemaRiferimento
                RefSys.SetRefSysParams(RefSysP)
                Me.Cursor = Cursors.WaitCursor
                If TrasformaCoordinate(TotLib) = False Then
                    Me.Cursor = Cursors.Default
                    Annulla = True
                    Me.Hide()
                    Exit Sub
                End If
                Me.Hide()
                Exit Sub
            End If

            ' The local-system branch makes two passes over LibrettiMisure(TotLib).PuntiGPS with
            ' identical loop order. The first builds the list shown by frm_Locale, and the second
            ' reads back the fitted coordinates by counter, so point (i, J) maps to list index
            ' AllPoint - 1 and both loops must stay in step.
            Dim AllPointLoc As New CubeDoc.GeoPlusLocalsPtList
            If RadioButtonSistemaLocale.Checked Then
                Me.Cursor = Cursors.WaitCursor
                Dim Annulla0 As Boolean
                AllPoint = 0

                ' Loops start at 1, so index 0 of PuntiGPS and of each gpsNomiP is never visited.
                For i = 1 To LibrettiMisure(TotLib).PuntiGPS.GetUpperBound(0)
                    For J = 1 To LibrettiMisure(TotLib).PuntiGPS(i).gpsNomiP.GetUpperBound(0)
                        AllPoint += 1
                        '   codice punti rilevati
                        Dim P As CubeDoc.GeoPlusLocalsPtList.GeoPlusLocalsPtRec = AllPointLoc.AddNewPtAndGetRefToIt
                        P.name = LibrettiMisure(TotLib).PuntiGPS(i).gpsNomiP(J)
                        P.geo = LibrettiMisure(TotLib).PuntiGPS(i).gpsCoordg(J)
                        P.loc = LibrettiMisure(TotLib).PuntiGPS(i).gpsCoord(J)
                    Next J
                Next i

                Me.Cursor = Cursors.Default
                Dim DlgArea As New ArchPunti.frm_Locale(False, ActiveDoc, AllPointLoc)
                DlgArea.ShowDialog()
                Annulla0 = DlgArea.Annulla
                DlgArea.Close()
                DlgArea.Dispose()
                If Annulla0 Then
                    Annulla = True
                    Me.Hide()
                    Exit Sub
                End If
                Me.Cursor = Cursors.WaitCursor
                AllPoint = 0
                FattoMinMax = False
                For i = 1 To LibrettiMisure(TotLib).PuntiGPS.GetUpperBound(0)
                    For J = 1 To LibrettiMisure(TotLib).PuntiGPS(i).gpsNomiP.GetUpperBound(0)
                        AllPoint += 1
                        Dim X As Double
                        Dim Y As Double
                        Dim P As CubeDoc.GeoPlusLocalsPtList.GeoPlusLocalsPtRec = AllPointLoc.GetAt(AllPoint - 1, False)
                        X = P.loc.x
                        Y = P.loc.y
                        LibrettiMisure(TotLib).PuntiGPS(i).gpsCoord(J).x = X
                        LibrettiMisure(TotLib).PuntiGPS(i).gpsCoord(J).y = Y
                        ' Antenna height is subtracted from the local height before storing;
                        ' 105.30 with a 1.80 antenna stores 103.50.
                        LibrettiMisure(TotLib).PuntiGPS(i).gpsCoord(J).z = P.loc.z - LibrettiMisure(TotLib).PuntiGPS(i).gpsHantenna(J)

                        ' The first point seeds MinX, MaxX, MinY and MaxY, and later points widen
                        ' them. FattoreScalaPixel runs only after the extent is complete.
                        If FattoMinMax = False Then
                            MinX = X
                            MaxX = X
                            MinY = Y
                            MaxY = Y
                            FattoMinMax = True
                        End If
                        If X < MinX Then MinX = X
                        If Y < MinY Then MinY = Y
                        If X > MaxX Then MaxX = X
                        If Y > MaxY Then MaxY = Y

                    Next J
                Next i

                FattoreScalaPixel()
                Me.Cursor = Cursors.Default
                Me.Hide()
            End If
            If RadioButtonSistRefLavoro.Checked Then
                Me.Hide()
            End If
        End With
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' After a file is picked, the working folder becomes that file's directory. An existing field
    ''' book with the same file name (case-insensitive) triggers a prompt: No sets Annulla and hides
    ''' the form, and Yes deletes that book through CancellaLavoro.
    ''' </summary>
    Private Sub btnSelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelFile.Click


        Dim DlgApriImportMap As New OpenFileDialog
        DlgApriImportMap.FileName = ""
        DlgApriImportMap.Filter = MsgLoader.GetMsg(1340) & " (*.GPS)|*.gps"
        DlgApriImportMap.InitialDirectory = CartellaLavoroAttuale
        If DlgApriImportMap.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            txt_file.Text = DlgApriImportMap.FileName
        End If
        DlgApriImportMap.Dispose()
        If txt_file.Text.Trim = "" Then Exit Sub
        Dim Titolo As String
        Titolo = txt_file.Text.Trim
        ' The folder path is stored with a trailing separator.
        CartellaLavoroAttuale = Path.GetDirectoryName(Titolo) & CStr(Path.DirectorySeparatorChar)
        Titolo = Path.GetFileName(Titolo)
        For ix = 1 To LibrettiMisure.GetUpperBound(0)
            If String.Compare(LibrettiMisure(ix).Titolo, Titolo, True) = 0 Then
                If MessageBox.Show(MsgLoader.GetMsg(1579) & " - " & MsgLoader.GetMsg(40273) & " " & LibrettiMisure(ix).Titolo, _
                                   MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Annulla = True
                    Exit For
                Else
                    Dim Cancellazione As New InOutData
                    Cancellazione.CancellaLavoro(ix, True)
                    Exit For

                End If

            End If
        Next ix
        If Annulla Then Me.Hide()

    End Sub
    ''' <summary>
    ''' Captions come from MsgLoader by numeric id, so the form text follows the loaded message set.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        Me.RadioButtonSistRefLavoro.Text = MsgLoader.GetMsg(10109)
        Text = MsgLoader.GetMsg(10101)
        Me.lbl_istruz.Text = MsgLoader.GetMsg(10102)
        Me.Label4.Text = MsgLoader.GetMsg(10103)
        RadioButtonSistemaLocale.Text = MsgLoader.GetMsg(10104)
        RadioButtonCoordinateDefiniteInCampo.Text = MsgLoader.GetMsg(10105)
        RadioButtonDatumProiezione.Text = MsgLoader.GetMsg(10106)
        btnAvanti.Text = MsgLoader.GetMsg(10006)
        btnAnnulla.Text = MsgLoader.GetMsg(10007)
        btnUSB.Text = MsgLoader.GetMsg(10107)
        CheckBoxGeoTif.Text = MsgLoader.GetMsg(10108)


    End Sub
   
    ''' <summary>
    ''' Hands the current work, photo and database folders to the USB helper for a "geogis"
    ''' transfer. It takes back the file name and the possibly changed work folder, and any
    ''' exception is swallowed.
    ''' </summary>
    Private Sub btnUSB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUSB.Click
        Try
            Dim ftxt As String = ""

            Dim AppDev As New USBConnection.UsbClass
            AppDev.CartellaLavoroAttuale = CartellaLavoroAttuale
            AppDev.TipoImportazione = "geogis"
            AppDev.CartellaFoto = CartellaFoto
            AppDev.CartellaDB = CartellaDB
            AppDev.usb("geogis", ftxt)
            CartellaLavoroAttuale = AppDev.CartellaLavoroAttuale
            txt_file.Text = ftxt
            AppDev.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click

    End Sub

    Private Sub txt_file_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_file.TextChanged

    End Sub
End Class
