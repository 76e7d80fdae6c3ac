''' <summary>
''' Defines serializable holders of survey objects and the wrappers that carry them through the
''' Windows clipboard, plus two document-side classes. CubePasteableGPSStation,
''' CubePasteableTSStation and CubePasteableTSMeasure are filled field by field from live objects.
''' DatiClpGPSStn and DatiClpTSStn each hold one such station with a list of DatiClpMs measurement
''' wrappers, and DatiClpFB holds a list of stations. DatiClpElements walks a station list to count
''' stations and their measurements. Contorno holds attributes and a vertex array, registering with
''' its CubeContorni owner on creation and unregistering on Dispose, while CubeEntProgSez owns an
''' append-only list of CubePoliProgSez.
''' </summary>
<Serializable()> _
Public Class CubePasteableGPSStation
    Public antennaModel As String 'antenna model and height, used for vectors
    Public centerPhaseZ_of_baselines As Double
    Public antennaHeight As Double
    Public name As String
    Public ecefCoordsAtGround As Types.co3d
    Public tiltDeltas As Types.co3d
    Public correctionType As String
    Public strumento As String
    Public snStrumento As String
    Public modem As String
    Public ntripServer As String
    Public ntripMountPoint As String
    Public dataInizio As Date
    Public oraInizio As String
    Public dataFine As Date
    Public oraFine As String
    Public info As String 'information

    'Campi punto:
    Public gpsColoreSimb As Short
    Public gpsColoreTxt As Short
    Public gpsDimSimb As Single
    Public gpsRotSimb As Single
    Public gpsHFont As Single
    Public gpsNomeFont As String
    Public gpsOffset As Types.co2d
    Public gpsSimbolo As Short
    Public gpsLayer As Short
    Public gpsIdLib As Short
    Public gpsAttivo As Short
    Public gpsScheda As Short
    Public gpsPhoto As Short

    Public PDOP As Double
    Public VDOP As Double
    Public HDOP As Double
    Public GDOP As Double
    Public TDOP As Double
    Public GpsErr As Types.co3d 'errori stimati
    Public solutionStatus As String
    Public satLockedCount As SatCountInfo
    Public satTrackedCount As SatCountInfo
    Public gpsEpoche As Short
    Public gpsMat As String
    Public startWeek As Short
    Public startSeconds As Double
    Public endWeek As Short
    Public endSeconds As Double
    Public gridCoordsAtGround As Types.co3d 'Coordinate gestionali
    Public gpsGeocentrica As Types.co3d

    Public gpsTipo As Short
    ''' <summary>
    ''' Fills each field from the given station; antenna height, ground ECEF coordinates and the
    ''' start and end dates are read through the station's getter methods rather than its fields, so
    ''' whatever those methods compute is what gets stored.
    ''' </summary>
    Public Sub New(ByVal gpsStn As CubeGPSStation)
        'antenna model and height
        Me.antennaModel = gpsStn.antennaModel
        Me.centerPhaseZ_of_baselines = gpsStn.centerPhaseZ_of_baselines
        Me.antennaHeight = gpsStn.GetAntennaHeight
        Me.name = gpsStn.name
        Me.ecefCoordsAtGround = gpsStn.GetECEFAtGround
        Me.tiltDeltas = gpsStn.tiltDeltas
        Me.correctionType = gpsStn.correctionType
        Me.strumento = gpsStn.strumento
        Me.snStrumento = gpsStn.snStrumento
        Me.modem = gpsStn.modem
        Me.ntripServer = gpsStn.ntripServer
        Me.ntripMountPoint = gpsStn.ntripMountPoint
        ' dataInizio and dataFine take the UTC values returned by GetStartDateUTC and
        ' GetEndDateUTC, while oraInizio and oraFine are taken as the station's own strings.
        Me.dataInizio = gpsStn.GetStartDateUTC
        Me.oraInizio = gpsStn.oraInizio
        Me.dataFine = gpsStn.GetEndDateUTC
        Me.oraFine = gpsStn.oraFine
        Me.info = gpsStn.info

        'Campi punto:
        Me.gpsColoreSimb = gpsStn.gpsColoreSimb
        Me.gpsColoreTxt = gpsStn.gpsColoreTxt
        Me.gpsDimSimb = gpsStn.gpsDimSimb
        Me.gpsRotSimb = gpsStn.gpsRotSimb
        Me.gpsHFont = gpsStn.gpsHFont
        Me.gpsNomeFont = gpsStn.gpsNomeFont
        Me.gpsOffset = gpsStn.gpsOffset
        Me.gpsSimbolo = gpsStn.gpsSimbolo
        Me.gpsLayer = gpsStn.gpsLayer
        Me.gpsIdLib = gpsStn.gpsIdLib
        Me.gpsAttivo = gpsStn.gpsAttivo
        Me.gpsScheda = gpsStn.gpsScheda
        Me.gpsPhoto = gpsStn.gpsPhoto

        Me.PDOP = gpsStn.PDOP
        Me.VDOP = gpsStn.VDOP
        Me.HDOP = gpsStn.HDOP
        Me.GDOP = gpsStn.GDOP
        Me.TDOP = gpsStn.TDOP
        Me.GpsErr = gpsStn.GpsErr
        Me.solutionStatus = gpsStn.solutionStatus
        Me.satLockedCount = gpsStn.satLockedCount
        Me.satTrackedCount = gpsStn.satTrackedCount
        Me.gpsEpoche = gpsStn.gpsEpoche
        Me.gpsMat = gpsStn.gpsMat
        Me.startWeek = gpsStn.startWeek
        Me.startSeconds = gpsStn.startSeconds
        Me.endWeek = gpsStn.endWeek
        Me.endSeconds = gpsStn.endSeconds
        'Coordinate gestionali:
        Me.gridCoordsAtGround = gpsStn.gridCoordsAtGround
    End Sub
End Class

''' <summary>
''' Summary of what a clipboard payload holds: how many GPS and total-station stations, and how many
''' measurements hang under them. All four counts start at zero and grow only through UpDateCount.
''' </summary>
<Serializable()> _
Public Class DatiClpElements
    ''' <summary>
    ''' GetFormat with the type's full name registers, or looks up, a clipboard format of that name,
    ''' giving an identifier unique to this class; the other clipboard classes do the same with
    ''' their own names.
    ''' </summary>
    Public Shared format As DataFormats.Format = System.Windows.Forms.DataFormats.GetFormat(GetType(DatiClpElements).FullName)
    Public GPSStnCount As Integer
    Public GPSBsCount As Integer
    Public TSStnCount As Integer
    Public TSMsCount As Integer
    Public Sub New()
        GPSStnCount = 0
        GPSBsCount = 0
        TSStnCount = 0
        TSMsCount = 0
    End Sub
    ''' <summary>
    ''' Adds to the four totals from a list of station wrappers; counts are not reset first, so
    ''' calling twice over the same list doubles them. Example: one GPS station with 3 measurements
    ''' and one total-station station with 2 gives GPSStnCount 1, GPSBsCount 3, TSStnCount 1,
    ''' TSMsCount 2. An empty list changes nothing, and a Nothing list throws.
    ''' </summary>
    Public Sub UpDateCount(ByVal Counts As List(Of DatiClpStz))
        'Aggiorna i conteggi
        'Passa in rassegna i tipi di Stazioni e aggiorna i conteggi
        For a = 0 To Counts.Count - 1
            ' The type tag decides which wrapper the item is cast to; GPSBs and TPSMs tags are not
            ' station types and fall through the Select without being counted.
            Dim MyType As DatiClpFB.DataType = Counts.ElementAt(a).GetMyType
            Select Case MyType
                Case DatiClpFB.DataType.GPSStn
                    GPSStnCount += 1
                    ' Assigning from the base type relies on an implicit narrowing cast, so an
                    ' item whose GetMyType returns GPSStn but which is not a DatiClpGPSStn throws
                    ' InvalidCastException here. Every entry of its measurement list counts as one
                    ' GPS measurement.
                    Dim GPSStation As DatiClpGPSStn = Counts.ElementAt(a)
                    GPSBsCount += GPSStation.MData1.Count
                Case DatiClpFB.DataType.TPSStn
                    TSStnCount += 1
                    Dim TSStation As DatiClpTSStn = Counts.ElementAt(a)
                    TSMsCount += TSStation.MData1.Count
            End Select
        Next
    End Sub
End Class

''' <summary>
''' Top-level clipboard container: a list of station wrappers, each carrying its own measurements.
''' The DataType enum is the tag every wrapper returns from GetMyType.
''' </summary>
<Serializable()> _
Public Class DatiClpFB
    Public Shared format As DataFormats.Format = System.Windows.Forms.DataFormats.GetFormat(GetType(DatiClpFB).FullName)
    ''' <summary>
    ''' Backing list exposed through MData1; the constructor starts it empty, but the setter can
    ''' replace it with any list, including Nothing.
    ''' </summary>
    Private mData As List(Of DatiClpStz)
    Public Enum DataType
        GPSStn
        GPSBs
        TPSStn
        TPSMs
    End Enum
    Public Sub New()
        Me.MData1 = New List(Of DatiClpStz)
    End Sub
    Public Property MData1() As List(Of DatiClpStz)
        Get
            Return Me.mData
        End Get
        Set(ByVal value As List(Of DatiClpStz))
            Me.mData = value
        End Set
    End Property
End Class
'Definizione delle classe di Acquisizione Stazione:
<Serializable()> _
Public MustInherit Class DatiClpStz
    ''' <summary>
    ''' Each concrete station wrapper returns its DataType tag here, so readers such as UpDateCount
    ''' can pick the cast from the tag.
    ''' </summary>
    MustOverride Function GetMyType() As DatiClpFB.DataType
End Class

''' <summary>
''' Base for measurement wrappers stored in a station's MData1 list; it mirrors DatiClpStz so
''' measurements also carry their own DataType tag.
''' </summary>
<Serializable()> _
Public MustInherit Class DatiClpMs
    MustOverride Function GetMyType() As DatiClpFB.DataType
End Class
''' <summary>
''' Clipboard wrapper for one GPS station: the pasteable station in MStn1 and its measurement
''' wrappers in MData1, which the constructor starts empty for the caller to fill.
''' </summary>
<Serializable()> _
Public Class DatiClpGPSStn
    Inherits DatiClpStz
    'Definisco il formato del clipboard
    Public Shared format As DataFormats.Format = System.Windows.Forms.DataFormats.GetFormat(GetType(DatiClpGPSStn).FullName)

    'Dati dell'oggetto: 
    Private mData As List(Of DatiClpMs)
    Private mStn As CubePasteableGPSStation
    Public Overrides Function GetMyType() As DatiClpFB.DataType
        Return DatiClpFB.DataType.GPSStn
    End Function
    Public Sub New(ByVal GpsStn As CubePasteableGPSStation)
        Me.MData1 = New List(Of DatiClpMs)
        Me.MStn1 = GpsStn
    End Sub
    Public Property MData1() As List(Of DatiClpMs)
        Get
            Return Me.mData
        End Get
        Set(ByVal value As List(Of DatiClpMs))
            Me.mData = value
        End Set
    End Property
    Public Property MStn1() As CubePasteableGPSStation
        Get
            Return Me.mStn
        End Get
        Set(ByVal value As CubePasteableGPSStation)
            Me.mStn = value
        End Set
    End Property
End Class
''' <summary>
''' Wraps one pasteable GPS baseline so it can sit in a station's measurement list under the GPSBs
''' tag.
''' </summary>
<Serializable()> _
Public Class DatiClpGPSBs
    Inherits DatiClpMs
    'Definisco il formato del clipboard
    Public Shared format As DataFormats.Format = System.Windows.Forms.DataFormats.GetFormat(GetType(DatiClpGPSBs).FullName)

    'Dati dell'oggetto: 
    Private mData As CubePasteableGPSBaseline
    Public Sub New(ByVal PasteableGpsBs As CubePasteableGPSBaseline)
        Me.MData1 = PasteableGpsBs
    End Sub
    Public Overrides Function GetMyType() As DatiClpFB.DataType
        Return DatiClpFB.DataType.GPSBs
    End Function
    Public Property MData1() As CubePasteableGPSBaseline
        Get
            Return Me.mData
        End Get
        Set(ByVal value As CubePasteableGPSBaseline)
            Me.mData = value
        End Set
    End Property

End Class
''' <summary>
''' Serializable holder of a total-station station's name, height, codes, coordinates and display
''' settings; the constructor reads each from the CubeTPSStation member of the same name.
''' </summary>
<Serializable()> _
Public Class CubePasteableTSStation
    Public NomeStazione As String
    Public HsStazione As Double
    Public InfoStazione As String
    Public CodiceStazione As String
    Public TipoStazione As Short
    Public CoordinateStazione As Types.co3d
    Public GeograficheStazione As Types.co3g
    Public AttivoStazione As Short
    Public LayerStazione As Short
    Public ColoreSimbStazione As Short
    Public ColoreTxtStazione As Short
    Public DimSimbStazione As Single
    Public RotSimbStazione As Single
    Public HFontStazione As Single
    Public NomeFontStazione As String
    Public OffsetStazione As Types.co2d
    Public SimboloStazione As Short
    Public Sub New(ByVal TpsStn As CubeTPSStation)
        Me.NomeStazione = TpsStn.NomeStazione
        Me.HsStazione = TpsStn.HsStazione
        Me.InfoStazione = TpsStn.InfoStazione
        Me.CodiceStazione = TpsStn.CodiceStazione
        Me.TipoStazione = TpsStn.TipoStazione
        Me.CoordinateStazione = TpsStn.CoordinateStazione
        Me.GeograficheStazione = TpsStn.GeograficheStazione
        Me.AttivoStazione = TpsStn.AttivoStazione
        Me.LayerStazione = TpsStn.LayerStazione
        Me.ColoreSimbStazione = TpsStn.ColoreSimbStazione
        Me.ColoreTxtStazione = TpsStn.ColoreTxtStazione
        Me.DimSimbStazione = TpsStn.DimSimbStazione
        Me.RotSimbStazione = TpsStn.RotSimbStazione
        Me.HFontStazione = TpsStn.HFontStazione
        Me.NomeFontStazione = TpsStn.NomeFontStazione
        Me.OffsetStazione = TpsStn.OffsetStazione
        Me.SimboloStazione = TpsStn.SimboloStazione
    End Sub
End Class
''' <summary>
''' Serializable holder of one total-station measurement's values, point coordinates and display
''' settings. The constructor reads every field from the CubeTPSMeasure member of the same name, so
''' a field added to one side needs a matching line here to travel through the clipboard.
''' </summary>
<Serializable()> _
Public Class CubePasteableTSMeasure
    Public NomePunto As String
    Public HpPunto As Double
    Public InfoPunto As String
    Public CodicePunto As String
    Public LOdiritta As Double
    Public LOrovescia As Double
    Public LOmedia As Double
    Public LOcorretta As Double
    Public LOcalcolo As Double
    Public LVdiritta As Double
    Public LVrovescia As Double
    Public LVmedia As Double
    Public LVcorretta As Double
    Public LVcalcolo As Double
    Public DTdiritta As Double
    Public DTrovescia As Double
    Public DTmedia As Double
    Public DTcorretta As Double
    Public DTcalcolo As Double
    Public DTorizzontale As Double
    Public Dislivello As Double
    Public Temperatura As Single
    Public Pressione As Single
    Public ECCtrasversale As Single
    Public ECCorizzontale As Single
    Public CostantePrisma As Single
    Public _TipoPunto As CubeTPSMeasure.PointTypeEnum
    Public CoordinatePunto As Types.co3d
    Public GeografichePunto As Types.co3g
    Public SchedaPunto As Short
    Public PhotoPunto As Short
    Public StratoPunto As Short
    Public AttivoPunto As Short
    Public LayerPunto As Short
    Public ColoreSimbPunto As Short
    Public ColoreTxtPunto As Short
    Public DimSimbPunto As Single
    Public RotSimbPunto As Single
    Public HFontPunto As Single
    Public NomeFontPunto As String
    Public OffsetPunto As Types.co2d
    Public SimboloPunto As Short
    Public TempoMisura As String
    Public Sub New(ByVal tpsMeasure As CubeTPSMeasure)
        Me.NomePunto = tpsMeasure.NomePunto
        Me.HpPunto = tpsMeasure.HpPunto
        Me.InfoPunto = tpsMeasure.InfoPunto
        Me.CodicePunto = tpsMeasure.CodicePunto
        Me.LOdiritta = tpsMeasure.LOdiritta
        Me.LOrovescia = tpsMeasure.LOrovescia
        Me.LOmedia = tpsMeasure.LOmedia
        Me.LOcorretta = tpsMeasure.LOcorretta
        Me.LOcalcolo = tpsMeasure.LOcalcolo
        Me.LVdiritta = tpsMeasure.LVdiritta
        Me.LVrovescia = tpsMeasure.LVrovescia
        Me.LVmedia = tpsMeasure.LVmedia
        Me.LVcorretta = tpsMeasure.LVcorretta
        Me.LVcalcolo = tpsMeasure.LVcalcolo
        Me.DTdiritta = tpsMeasure.DTdiritta
        Me.DTrovescia = tpsMeasure.DTrovescia
        Me.DTmedia = tpsMeasure.DTmedia
        Me.DTcorretta = tpsMeasure.DTcorretta
        Me.DTcalcolo = tpsMeasure.DTcalcolo
        Me.DTorizzontale = tpsMeasure.DTorizzontale
        Me.Dislivello = tpsMeasure.Dislivello
        Me.Temperatura = tpsMeasure.Temperatura
        Me.Pressione = tpsMeasure.Pressione
        Me.ECCtrasversale = tpsMeasure.ECCtrasversale
        Me.ECCorizzontale = tpsMeasure.ECCorizzontale
        Me.CostantePrisma = tpsMeasure.CostantePrisma
        Me._TipoPunto = tpsMeasure._TipoPunto
        Me.CoordinatePunto = tpsMeasure.CoordinatePunto
        Me.GeografichePunto = tpsMeasure.GeografichePunto
        Me.SchedaPunto = tpsMeasure.SchedaPunto
        Me.PhotoPunto = tpsMeasure.PhotoPunto
        Me.StratoPunto = tpsMeasure.StratoPunto
        Me.AttivoPunto = tpsMeasure.AttivoPunto
        Me.LayerPunto = tpsMeasure.LayerPunto
        Me.ColoreSimbPunto = tpsMeasure.ColoreSimbPunto
        Me.ColoreTxtPunto = tpsMeasure.ColoreTxtPunto
        Me.DimSimbPunto = tpsMeasure.DimSimbPunto
        Me.RotSimbPunto = tpsMeasure.RotSimbPunto
        Me.HFontPunto = tpsMeasure.HFontPunto
        Me.NomeFontPunto = tpsMeasure.NomeFontPunto
        Me.OffsetPunto = tpsMeasure.OffsetPunto
        Me.SimboloPunto = tpsMeasure.SimboloPunto
        Me.TempoMisura = tpsMeasure.TempoMisura
    End Sub
End Class

''' <summary>
''' Wraps one pasteable total-station measurement for a station's MData1 list under the TPSMs tag;
''' UpDateCount counts these through their station rather than directly.
''' </summary>
<Serializable()> _
Public Class DatiClpTSMs
    Inherits DatiClpMs
    'Definisco il formato del clipboard
    Public Shared format As DataFormats.Format = System.Windows.Forms.DataFormats.GetFormat(GetType(DatiClpTSMs).FullName)

    'Dati dell'oggetto: 
    Private mData As CubePasteableTSMeasure
    Public Sub New(ByVal TPSMs As CubePasteableTSMeasure)
        Me.MData1 = TPSMs
    End Sub
    Public Overrides Function GetMyType() As DatiClpFB.DataType
        Return DatiClpFB.DataType.TPSMs
    End Function
    Public Property MData1() As CubePasteableTSMeasure
        Get
            Return Me.mData
        End Get
        Set(ByVal value As CubePasteableTSMeasure)
            Me.mData = value
        End Set
    End Property
End Class

''' <summary>
''' Clipboard wrapper for one total-station station: MStn1 holds the pasteable station and MData1,
''' started empty, holds its measurement wrappers, each counted as one measurement by
''' DatiClpElements.UpDateCount.
''' </summary>
<Serializable()> _
Public Class DatiClpTSStn
    Inherits DatiClpStz
    'Definisco il formato del clipboard
    Public Shared format As DataFormats.Format = System.Windows.Forms.DataFormats.GetFormat(GetType(DatiClpTSStn).FullName)

    'Dati dell'oggetto: 
    Private mStn As CubePasteableTSStation
    Private mData As List(Of DatiClpMs)
    Public Sub New(ByVal Stn As CubePasteableTSStation)
        Me.MStn1 = Stn
        Me.MData1 = New List(Of DatiClpMs)
    End Sub
    Public Property MData1() As List(Of DatiClpMs)
        Get
            Return Me.mData
        End Get
        Set(ByVal value As List(Of DatiClpMs))
            Me.mData = value
        End Set
    End Property
    Public Property MStn1() As CubePasteableTSStation
        Get
            Return Me.mStn
        End Get
        Set(ByVal value As CubePasteableTSStation)
            Me.mStn = value
        End Set
    End Property
    Public Overrides Function GetMyType() As DatiClpFB.DataType
        Return DatiClpFB.DataType.TPSStn
    End Function
End Class
''' <summary>
''' Item owned by a CubeContorni, made of attributes plus the vertex and ColTl arrays. Creating one
''' registers it with the owner and Dispose unregisters it, so registration lasts until Dispose.
''' </summary>
Public Class Contorno
    Implements System.IDisposable
    Protected mOwner As CubeContorni
    ''' <summary>
    ''' Identifier set at construction and -1 after ResetUIDValue; being public, it can also be
    ''' written directly without SetUIDValue.
    ''' </summary>
    Public mUIDValue As Long
    Public Nome As String
    Public Tipo As Short
    Public layer As Short
    Public NumV As Short
    Public Qualita As String
    Public Classe As Short
    Public RD As Single
    Public RA As Single
    Public SupCens As Single
    Public Madre As String
    Public Ditta As Short
    Public StriPunti As String
    Public ColTl() As Short
    Public vertex() As Types.co3d
    Public Sel As Boolean
    Public idLibretto As Short
    Public Proprietario As String
    Public Località As String
    Public SupCensEsposta As Double
    Public Perimetro As Double
    Public PerimetroInclinato As Double
    Public Nota1 As String
    Public Nota2 As String
    Public AreeInterne As String
    Public PhotoCT As String   'separate PhotoId with | 


    ''' <summary>
    ''' Registration happens before the other fields are set, so Nome and the arrays are still at
    ''' default values while RegisterContorno runs. The arrays start with a single slot at index 0;
    ''' Clone and Get3DLimits read vertices from index 1 upward.
    ''' </summary>
    Public Sub New(ByVal owner As CubeContorni, ByVal uidValue As Long)
        mOwner = owner
        mUIDValue = uidValue
        mOwner.RegisterContorno(Me)
        Nome = ""
        Qualita = ""
        StriPunti = ""
        ' The layer defaults to the active layer of the owner's document at the moment of
        ' creation.
        layer = owner.GetDocument().GetActiveLayerIndex()
        ReDim ColTl(0)
        ReDim vertex(0)
        Proprietario = ""
        Località = ""
        Nota1 = ""
        Nota2 = ""
        AreeInterne = ""
        PhotoCT = ""
    End Sub

    Public ReadOnly Property Owner() As CubeContorni
        Get
            Return mOwner
        End Get
    End Property

    Public Function GetUIDValue() As Long
        Return mUIDValue
    End Function

    ''' <summary>
    ''' Replaces the identifier and returns the previous one, e.g. old 12 and new 40 returns 12;
    ''' Friend limits callers to this assembly.
    ''' </summary>
    Friend Function SetUIDValue(ByVal uidValue As Long) As Long
        Dim oldValue As Long = mUIDValue
        mUIDValue = uidValue
        Return oldValue
    End Function
    ''' <summary>
    ''' Marks the item as having no identifier (-1) and returns the value it had.
    ''' </summary>
    Public Function ResetUIDValue() As Long
        Dim oldValue As Long = mUIDValue
        mUIDValue = -1L
        Return oldValue
    End Function

    ''' <summary>
    ''' The clone is created through the owner's AddNewContorno_AutoUID, so it gets its own
    ''' identifier instead of this one, then every attribute is assigned. Array elements are
    ''' assigned one by one from index 1 up, so slot 0 of the clone keeps its default; if a source
    ''' array is Nothing the clone's array stays Nothing.
    ''' </summary>
    Public Function Clone() As Contorno
        'clona un contorno
        Clone = mOwner.AddNewContorno_AutoUID()
        Clone.Nome = Nome
        Clone.Tipo = Tipo
        Clone.layer = layer
        Clone.NumV = NumV
        Clone.Qualita = Qualita
        Clone.Classe = Classe
        Clone.RD = RD
        Clone.RA = RA
        Clone.SupCens = SupCens
        Clone.Madre = Madre
        Clone.Ditta = Ditta
        Clone.StriPunti = StriPunti
        Clone.ColTl = Nothing
        If IsNothing(ColTl) = False Then
            Dim Upb As Integer = ColTl.GetUpperBound(0)
            ReDim Clone.ColTl(Upb)
            For a = 1 To Upb
                Clone.ColTl(a) = ColTl(a)
            Next
        End If
        Clone.vertex = Nothing
        If IsNothing(vertex) = False Then
            Dim Upb As Integer = vertex.GetUpperBound(0)
            ReDim Clone.vertex(Upb)
            For a = 1 To Upb
                Clone.vertex(a) = vertex(a)
            Next
        End If
        Clone.Sel = Sel
        Clone.idLibretto = idLibretto
        Clone.Proprietario = Proprietario
        Clone.Località = Località
        Clone.SupCensEsposta = SupCensEsposta
        Clone.Perimetro = Perimetro
        Clone.PerimetroInclinato = PerimetroInclinato
        Clone.Nota1 = Nota1
        Clone.Nota2 = Nota2
        Clone.AreeInterne = AreeInterne
        Clone.PhotoCT = PhotoCT
    End Function
    ''' <summary>
    ''' Splits AreeInterne on "|" and returns True on the first entry equal to AreaName, compared
    ''' case-insensitively through String.Compare with ignoreCase True; no match, or an empty list,
    ''' gives False.
    ''' </summary>
    Public Function HasInternArea(ByVal AreaName As String) As Boolean
        Dim AreeInterneList As List(Of String)
        AreeInterneList = AppSharedCS.StringUtils.SplitStrToList("|", AreeInterne, False, False)
        For a = 0 To AreeInterneList.Count - 1
            If String.Compare(AreaName, AreeInterneList.ElementAt(a), True) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' A Tipo of 0 is what marks an item as deleted; any other value counts as live.
    ''' </summary>
    Public Function IsDeleted() As Boolean
        Return Tipo = 0
    End Function
    ''' <summary>
    ''' Returns the full array length including slot 0, so a freshly built item reports 1; a Nothing
    ''' vertex array makes Count throw.
    ''' </summary>
    Public Function VertexCount() As Integer
        Return vertex.Count
    End Function
    ''' <summary>
    ''' Starts from an all-NaN rectangle and adds vertices 1 to the upper bound; with only slot 0,
    ''' as after construction, or with Nothing, the result stays as SetAllNaNs left it.
    ''' </summary>
    Public Function Get3DLimits() As Types.coRect3d
        Get3DLimits.SetAllNaNs()
        If IsNothing(vertex) = False Then
            Dim upb As Integer = vertex.GetUpperBound(0)
            For a = 1 To upb
                Get3DLimits.Add(vertex(a))
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns True as soon as any vertex, slot 0 included, lies within 0.001 of the point's avgPos
    ''' by Dist3D; the tolerance is in the coordinates' own units.
    ''' </summary>
    Public Function HasAVertexOnTopoPts(ByVal Pt As CubePuntoTopo) As Boolean
        Dim Limit As Single = 0.001
        For a = 0 To VertexCount() - 1
            If vertex(a).Dist3D(Pt.avgPos) < Limit Then
                Return True
            End If
        Next
        Return False
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Unregisters from the owner only once and only on an explicit Dispose; disposedValue is
        ' set even when disposing is False, so a later explicit call does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                mOwner.UnregisterContorno(Me)
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
    End Sub
#End Region

End Class
''' <summary>
''' Holds the CubePoliProgSez items of a CubeBaseDocument in creation order; items are addressed by
''' list position, and only the tail can be removed.
''' </summary>
Public Class CubeEntProgSez
    Implements System.IDisposable
    Private disposed As Boolean = False 'to detect redundant calls
    Private mOwner As CubeBaseDocument
    Private mSez As List(Of CubePoliProgSez)
    Public Sub New(ByVal Owner As CubeBaseDocument)
        mOwner = Owner
        mSez = New List(Of CubePoliProgSez)
    End Sub

    Public Function GetCount() As Integer
        Return mSez.Count
    End Function

    ''' <summary>
    ''' Each new item receives this collection as its owner and is appended at the end of the list.
    ''' </summary>
    Public Function AddNewProgSez() As CubePoliProgSez
        AddNewProgSez = New CubePoliProgSez(Me)
        mSez.Add(AddNewProgSez)
    End Function

    ''' <summary>
    ''' The index is Count - 1 after the append, e.g. 0 for the first item added to an empty list.
    ''' </summary>
    Public Function AddNewProgSezAndReturnIndex() As Integer
        'add new element and return its index
        AddNewProgSez()
        Return mSez.Count - 1
    End Function

    ''' <summary>
    ''' An index outside 0 to GetCount() - 1 makes List.Item throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Function ProgSezByIndex(ByVal index As Integer) As CubePoliProgSez
        ProgSezByIndex = mSez.Item(index)
    End Function

    ''' <summary>
    ''' Keeps the first count items and removes the rest: with 5 items and count 2, indices 2 to 4
    ''' go. A count equal to GetCount() removes nothing; a count above it or below 0 throws.
    ''' </summary>
    Public Sub DeleteAllAfterCount(ByVal count As Integer)
        mSez.RemoveRange(count, mSez.Count - count)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Drops the list and owner references, after which GetCount and the other members
                ' throw NullReferenceException.
                mSez = Nothing
                mOwner = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region
End Class
