' Models GPS time as a week number plus seconds into the week, and a GPS survey station with its
' baselines, plus a terrain-map vertex container. CubeGPSTime orders values by week first, then
' time of week, and treats two fixed field pairs as minimum and maximum sentinels for running
' min/max searches. CubeGPSStation stores one position, the ground ECEF point, together with the
' antenna height; antenna-phase-centre and geographic forms are derived from it through ECEFvsGeog
' when requested. A station and its baselines are deleted logically by blanking their name, while
' baselines can also be removed physically; public baseline indexes are 1-based. Recalc turns the
' ECEF point into grid coordinates through a CubeRefSys and then asks every baseline to
' recalculate itself.
Imports AppShared.DateTimeUtils
Imports System.Collections.Generic
''' <summary>
''' Value type, so assignments copy both fields; comparisons and IComparable all use the same
''' week-then-seconds order, with no conversion to total seconds.
''' </summary>
Public Structure CubeGPSTime
    Implements IComparable

    Public Const SecondsInOneWeek As Double = 7 * 86400 ' ovvero 604800 secondi

    ''' <summary>
    ''' Whole GPS weeks; after normalisation of a positive total this is the floor of total seconds
    ''' divided by SecondsInOneWeek.
    ''' </summary>
    Private mWeek As Integer
    ''' <summary>
    ''' Seconds into the week; after normalisation of a positive total it lies in [0, 604800).
    ''' </summary>
    Private mTimeOfWeek As Double

    Public Property Week As Integer
        Set
            ' Unlike the TimeOfWeek setter this does not normalise, so the pair is stored exactly
            ' as set.
            mWeek = Value
        End Set
        Get
            Return mWeek
        End Get
    End Property
    Public Property TimeOfWeek As Double
        Set
            mTimeOfWeek = Value
            NormalizeValues()
        End Set
        Get
            Return mTimeOfWeek
        End Get
    End Property
    ''' <summary>
    ''' Same behaviour as the Double overload; the Single is widened to Double before normalising.
    ''' </summary>
    Public Sub New(week As Integer, seconds As Single)
        mWeek = week
        mTimeOfWeek = seconds
        NormalizeValues()
    End Sub
    Public Sub New(week As Integer, seconds As Double)
        mWeek = week
        mTimeOfWeek = seconds
        NormalizeValues()
    End Sub
    Public Sub New(other As CubeGPSTime)
        mWeek = other.mWeek
        mTimeOfWeek = other.mTimeOfWeek
        NormalizeValues()
    End Sub
    ''' <summary>
    ''' Folds any time-of-week overflow into the week count via total seconds, e.g. week 10 with
    ''' 700000 s gives total 6748000, floor(6748000 / 604800) = 11 and 6748000 Mod 604800 = 95200,
    ''' so week 11, 95200 s. Week 1 with -10 s gives 604790, so week 0, 604790 s. A negative total
    ''' uses Ceiling and VB's Mod, which keeps the dividend's sign: week 0 with -10 s stays week 0,
    ''' -10 s, which IsValid rejects.
    ''' </summary>
    Public Sub NormalizeValues()
        ' Sentinel pairs are left alone so HasMinValues and HasMaxValues still recognise them
        ' afterwards.
        If Not HasMinValues() And Not HasMaxValues() Then
            Dim t As Double = mWeek * SecondsInOneWeek + mTimeOfWeek
            ' A total of exactly zero takes the Else branch and also ends as week 0, 0 s.
            If t > 0 Then
                mWeek = CInt(Math.Floor(t / SecondsInOneWeek))
                mTimeOfWeek = t Mod SecondsInOneWeek
            Else
                mWeek = CInt(Math.Ceiling(t / SecondsInOneWeek))
                mTimeOfWeek = t Mod SecondsInOneWeek
            End If
        End If
    End Sub
    ''' <summary>
    ''' (0, 0) is the natural start before a series of AssignIfAfter calls, and unlike the maximum
    ''' sentinel it still passes IsValid.
    ''' </summary>
    Public Sub SetMinValues()
        mWeek = 0
        mTimeOfWeek = 0.0
    End Sub
    ''' <summary>
    ''' 604799 is the last whole second of a week, SecondsInOneWeek - 1. IsValid rejects this
    ''' sentinel, and TotalSeconds returns 0 for it. It is the natural starting value before a series of
    ''' AssignIfBefore calls.
    ''' </summary>
    Public Sub SetMaxValues()
        mWeek = Integer.MaxValue
        mTimeOfWeek = SecondsInOneWeek - 1
    End Sub
    Public Function HasMinValues() As Boolean
        Return mWeek = 0 And mTimeOfWeek = 0
    End Function
    Public Function HasMaxValues() As Boolean
        Return mWeek = Integer.MaxValue And mTimeOfWeek = SecondsInOneWeek - 1
    End Function
    ''' <summary>
    ''' Valid means week in [0, Integer.MaxValue) and time of week in [0, 604800); the maximum
    ''' sentinel fails on its week.
    ''' </summary>
    Public Function IsValid() As Boolean
        If mWeek < 0 Or
           mWeek = Integer.MaxValue Then Return False
        If mTimeOfWeek < 0 Or
           mTimeOfWeek >= SecondsInOneWeek Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Stores the pair verbatim without normalising, so out-of-range seconds remain until something
    ''' calls NormalizeValues.
    ''' </summary>
    Public Sub Assign(week As Integer, timeOfWeek As Double)
        mWeek = week
        mTimeOfWeek = timeOfWeek
    End Sub
    Public Sub Assign(other As CubeGPSTime)
        mWeek = other.mWeek
        mTimeOfWeek = other.mTimeOfWeek
    End Sub
    ''' <summary>
    ''' Strict week-then-seconds comparison; an equal time does not replace the stored one and
    ''' returns False. Starting from the maximum sentinel, the first call with any week below
    ''' Integer.MaxValue replaces it.
    ''' </summary>
    Public Function AssignIfBefore(week As Integer, timeOfWeek As Double) As Boolean
        If week < mWeek Then
            mWeek = week
            mTimeOfWeek = timeOfWeek
            Return True
        ElseIf week = mWeek And timeOfWeek < mTimeOfWeek Then
            mWeek = week
            mTimeOfWeek = timeOfWeek
            Return True
        Else
            Return False
        End If
    End Function
    Public Function AssignIfBefore(other As CubeGPSTime) As Boolean
        If other.mWeek < mWeek Then
            mWeek = other.mWeek
            mTimeOfWeek = other.mTimeOfWeek
            Return True
        ElseIf other.mWeek = mWeek And other.mTimeOfWeek < mTimeOfWeek Then
            mWeek = other.mWeek
            mTimeOfWeek = other.mTimeOfWeek
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Mirror of AssignIfBefore for running maxima; ties leave the current value and return False.
    ''' </summary>
    Public Function AssignIfAfter(week As Integer, timeOfWeek As Double) As Boolean
        If week > mWeek Then
            mWeek = week
            mTimeOfWeek = timeOfWeek
            Return True
        ElseIf week = mWeek And timeOfWeek > mTimeOfWeek Then
            mWeek = week
            mTimeOfWeek = timeOfWeek
            Return True
        Else
            Return False
        End If
    End Function
    Public Function AssignIfAfter(other As CubeGPSTime) As Boolean
        If other.mWeek > mWeek Then
            mWeek = other.mWeek
            mTimeOfWeek = other.mTimeOfWeek
            Return True
        ElseIf other.mWeek = mWeek And other.mTimeOfWeek > mTimeOfWeek Then
            mWeek = other.mWeek
            mTimeOfWeek = other.mTimeOfWeek
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Inclusive at both ends in week-then-seconds order; if minT is after maxT no value can
    ''' satisfy both tests, so the result is False.
    ''' </summary>
    Public Function InRange(minT As CubeGPSTime, maxT As CubeGPSTime) As Boolean
        If mWeek < minT.mWeek Then
            Return False
        ElseIf mWeek = minT.mWeek And mTimeOfWeek < minT.mTimeOfWeek Then
            Return False
        ElseIf mWeek > maxT.mWeek Then
            Return False
        ElseIf mWeek = maxT.mWeek And mTimeOfWeek > maxT.mTimeOfWeek Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Compares fields directly, so sentinels and un-normalised values are ordered by week first,
    ''' e.g. week 5 with 700000 s is still before week 6 with 0 s.
    ''' </summary>
    Public Function IsBefore(other As CubeGPSTime) As Boolean
        If mWeek < other.mWeek Then
            Return True
        ElseIf mWeek = other.mWeek Then
            Return mTimeOfWeek < other.mTimeOfWeek
        Else
            Return False
        End If
    End Function
    Public Function IsSameOrBefore(other As CubeGPSTime) As Boolean
        If mWeek < other.mWeek Then
            Return True
        ElseIf mWeek = other.mWeek Then
            Return mTimeOfWeek <= other.mTimeOfWeek
        Else
            Return False
        End If
    End Function
    Public Function IsAfter(other As CubeGPSTime) As Boolean
        If mWeek > other.mWeek Then
            Return True
        ElseIf mWeek = other.mWeek Then
            Return mTimeOfWeek > other.mTimeOfWeek
        Else
            Return False
        End If
    End Function
    Public Function IsSameOrAfter(other As CubeGPSTime) As Boolean
        If mWeek > other.mWeek Then
            Return True
        ElseIf mWeek = other.mWeek Then
            Return mTimeOfWeek >= other.mTimeOfWeek
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Example: week 2 at 100 s gives 2 * 604800 + 100 = 1209700.
    ''' </summary>
    Public Function TotalSeconds() As Double
        If Not IsValid() Then Return 0.0
        Return mWeek * SecondsInOneWeek + mTimeOfWeek
    End Function
    ''' <summary>
    ''' Signed difference this minus other; the ByRef argument is only read. A result of 0 can mean
    ''' equal times or that either side is invalid.
    ''' </summary>
    Public Function SecondsFrom(ByRef other As CubeGPSTime) As Double
        If (Not IsValid) Or (Not other.IsValid()) Then Return 0.0
        Return TotalSeconds() - other.TotalSeconds()
    End Function
    ''' <summary>
    ''' Inclusive duration that does not depend on argument order because of Math.Abs, e.g. 10 s to
    ''' 15 s in the same week gives 5 + 1 = 6.
    ''' </summary>
    Public Shared Function OccupyTimeSecs(ByRef startTime As CubeGPSTime, ByRef endTime As CubeGPSTime) As Double
        If (Not startTime.IsValid) Or (Not endTime.IsValid()) Then Return 0.0
        Return Math.Abs(endTime.TotalSeconds() - startTime.TotalSeconds()) + 1.0 ' se inizia e finisce nello stesso secondo vale 1!
    End Function
    ''' <summary>
    ''' Negative seconds move backwards across week boundaries through NormalizeValues, e.g. week 1
    ''' at 5 s plus -10 gives week 0 at 604795 s.
    ''' </summary>
    Public Sub AddSeconds(seconds As Double)
        mTimeOfWeek += seconds
        NormalizeValues()
    End Sub
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        ' Nothing is compared as the default (0, 0) value; a non-Nothing object that is not a
        ' CubeGPSTime makes CType throw InvalidCastException.
        Dim _ct As CubeGPSTime = If(obj Is Nothing, New CubeGPSTime(), CType(obj, CubeGPSTime))
        If mWeek < _ct.mWeek Then
            Return -1
        ElseIf mWeek > _ct.mWeek Then
            Return 1
        Else
            If mTimeOfWeek < _ct.mTimeOfWeek Then
                Return -1
            ElseIf mTimeOfWeek > _ct.mTimeOfWeek Then
                Return 1
            Else
                Return 0
            End If
        End If
    End Function
End Structure

''' <summary>
''' GPS station attached to a CubeSurvey; also owns the baselines measured from it and keeps
''' display, receiver and quality metadata.
''' </summary>
Public Class CubeGPSStation
    Inherits CubeBaseStationType

    Public antennaModel As String
    Public centerPhaseZ_of_baselines As Double
    ''' <summary>
    ''' Changed only together with the position, through the SetECEF and SetGeog methods or when
    ''' created from pasteable data.
    ''' </summary>
    Private antennaHeight As Double
    Public name As String                    ' station name

    ''' <summary>
    ''' The single stored position; APC and geographic values are derived from it on demand, and NaN
    ''' components mark it as unknown.
    ''' </summary>
    Private ecefCoordsAtGround As Types.co3d          ' stored in the RF of the running ECEF REAL data

    Public tiltDeltas As Types.co3d                ' rotazioni ENU in radiani, (0,0,0=up), longitudinal/transversal/0

    Public correctionType As String
    Public strumento As String                 ' di proprieta'
    Public snStrumento As String               ' number of 'strumento'
    Public OggettoAssociato As New List(Of String)           ' (MISSING IN DBE)
    Public ValoreOggetto As New List(Of String)             ' (MISSING IN DBE)
    Public modem As String
    Public ntripServer As String
    Public ntripMountPoint As String

    ''' <summary>
    ''' Kept private and reached only through the date methods further down, which validate, decode
    ''' and encode it.
    ''' </summary>
    Private dataInizio As DateTimeClass
    Public oraInizio As String
    Private dataFine As DateTimeClass
    Public oraFine As String
    Public info As String

    Public gpsColoreSimb As Short            ' int16 (MISSING IN DBE)
    Public gpsColoreTxt As Short             ' int16
    Public gpsDimSimb As Single          ' real32
    Public gpsRotSimb As Single           ' real32 (MISSING IN DBE)
    Public gpsHFont As Single            ' real32
    Public gpsNomeFont As String          ' 10 char (MISSING IN DBE)
    Public gpsOffset As Types.co2d            ' 2 x real32 = 8 bytes
    Public gpsSimbolo As Short       ' int16 (MISSING IN DBE)
    Public gpsLayer As Short         ' int16 (MISSING IN DBE)
    Public gpsIdLib As Short         ' int16 (MISSING IN DBE)
    Public gpsAttivo As Short        ' int16 (MISSING IN DBE)
    Public gpsScheda As Short        ' int16 (MISSING IN DBE)
    Public gpsPhoto As Short         ' int16 (MISSING IN DBE)

    Public PDOP As Double          ' float (MISSING IN DBE)
    Public VDOP As Double          ' float (MISSING IN DBE)
    Public HDOP As Double          ' float (MISSING IN DBE)
    Public GDOP As Double          ' float (MISSING IN DBE)
    Public TDOP As Double          ' float (MISSING IN DBE)
    Public GpsErr As Types.co3d          ' 3*float (MISSING IN DBE)

    Public solutionStatus As String
    Public satLockedCount As SatCountInfo
    Public satTrackedCount As SatCountInfo

    Public gpsEpoche As Int16       ' .dbs: word (MISSING IN DBE)
    Public gpsMat As String
    Public startWeek As Int16
    Public startSeconds As Double
    Public endWeek As Int16
    Public endSeconds As Double

    Public gridCoordsAtGround As Types.co3d
    Public gpsGeocentrica As Types.co3d       ' da integrare nel .dbs

    ''' <summary>
    ''' Baselines stay in the list after logical deletion, with an empty name; only
    ''' DeleteGPSBaselineByIndex and DeleteAllGPSBaselinesAfterIndex remove entries.
    ''' </summary>
    Private gpsBaselines As List(Of CubeGPSBaseline)
    Public gpsTipo As Short           ' aggiunto gpsTipo per salvare il tipo di QuantumLevel
    '*****************
    '** operazioni  **
    '*****************

    Public Sub New(Owner As CubeSurvey, uidValue As Int64)
        ' Registration with the owning survey happens right after the base constructor, before the
        ' defaults below are assigned.
        MyBase.New(Owner, uidValue)
        mOwner.RegisterGPSStation(Me)
        antennaModel = ""
        centerPhaseZ_of_baselines = 0
        antennaHeight = 0
        name = ""
        ' Starts as NaN, so HasValidGPSCoords is False until a position is set.
        ecefCoordsAtGround.SetAllNaNs()   ' .dbs: 3*real64
        tiltDeltas.setxyz(0.0, 0.0, 0.0)
        correctionType = ""
        strumento = ""
        snStrumento = ""
        modem = ""
        ntripServer = ""
        ntripMountPoint = ""
        dataInizio = New DateTimeClass()
        oraInizio = ""
        dataFine = New DateTimeClass()
        oraFine = ""
        info = ""
        gpsColoreSimb = 7
        gpsColoreTxt = 7
        gpsDimSimb = 2.0
        gpsRotSimb = 0.0
        gpsHFont = 4.0
        gpsNomeFont = "Arial"
        gpsOffset.setxy(0.0, 0.0)
        gpsSimbolo = 1
        gpsLayer = 1
        gpsIdLib = 0
        gpsAttivo = 0
        gpsScheda = 0
        gpsPhoto = 0
        PDOP = 0.0
        VDOP = 0.0
        HDOP = 0.0
        GDOP = 0.0
        TDOP = 0.0
        GpsErr.setxyz(0.0, 0.0, 0.0)
        solutionStatus = "SINGLE"
        satLockedCount.setAllTo(0)
        satTrackedCount.setAllTo(0)
        gpsEpoche = 1
        gpsMat = "0,0,0,0,0,0"
        startWeek = 0
        startSeconds = 0.0
        endWeek = 0
        endSeconds = 0.0
        gridCoordsAtGround.setxyz(0.0, 0.0, 0.0)
        ' 8 is only the initial capacity; the list starts empty.
        gpsBaselines = New List(Of CubeGPSBaseline)(8)
    End Sub
    Public Function HasValidGridCoords() As Boolean
        If Not gridCoordsAtGround.IsValid Then Return False
        Return True
    End Function

    Public Function HasValidGPSCoords() As Boolean
        If Not ecefCoordsAtGround.IsValid Then Return False
        Return True
    End Function

    Public Function GetAntennaHeight() As Double
        Return antennaHeight
    End Function

    Public Function GetECEFAtGround() As Types.co3d
        Return ecefCoordsAtGround
    End Function

    ''' <summary>
    ''' When the ground point is invalid or the antenna height is zero the stored point is returned
    ''' unchanged, without calling the conversion.
    ''' </summary>
    Public Function GetECEFAtAPC() As Types.co3d
        Dim ecef As Types.co3d = ecefCoordsAtGround
        If ecef.IsValid() And antennaHeight <> 0 Then
            ecef = ECEFvsGeog.ChangeECEFRefPoint(ecef, 0, antennaHeight)
        End If
        Return ecef
    End Function

    ''' <summary>
    ''' Stores the point as given, with no NaN handling, unlike SetECEFAtAPC.
    ''' </summary>
    Public Sub SetECEFAtGround(ecefAtGround As Types.co3d, antHeight As Double)
        ecefCoordsAtGround = ecefAtGround
        antennaHeight = antHeight
    End Sub

    ''' <summary>
    ''' Reverses GetECEFAtAPC by passing the heights the other way round; an invalid input clears
    ''' the position to NaN but the antenna height is still stored.
    ''' </summary>
    Public Sub SetECEFAtAPC(ecefAtAPC As Types.co3d, antHeight As Double)
        If Not ecefAtAPC.IsValid() Then
            ecefCoordsAtGround.SetAllNaNs()
        Else
            ecefCoordsAtGround = ECEFvsGeog.ChangeECEFRefPoint(ecefAtAPC, antHeight, 0.0)
        End If
        antennaHeight = antHeight
    End Sub

    Public Function GetGeogDegAtGround(ByRef out_llh As Types.co3g) As Boolean
        If Not ecefCoordsAtGround.IsValid() Then
            out_llh.SetAllNaNs()
            Return False
        End If
        out_llh = ECEFvsGeog.ECEF2GeogDeg(ecefCoordsAtGround)
        Return True
    End Function

    ''' <summary>
    ''' APC altitude is the ground conversion plus the antenna height, e.g. ground altitude 120.5
    ''' with height 1.8 gives 122.3.
    ''' </summary>
    Public Function GetGeogDegAtAPC(ByRef out_llh As Types.co3g) As Boolean
        If Not ecefCoordsAtGround.IsValid() Then
            out_llh.SetAllNaNs()
            Return False
        End If
        out_llh = ECEFvsGeog.ECEF2GeogDeg(ecefCoordsAtGround)
        out_llh.Alt += antennaHeight
        Return True
    End Function

    ''' <summary>
    ''' No validity check; whatever GeogDeg2ECEF returns becomes the stored ground point.
    ''' </summary>
    Public Sub SetGeogDegAtGround(llhAtGround As Types.co3g, antHeight As Double)
        Dim ecef As Types.co3d = ECEFvsGeog.GeogDeg2ECEF(llhAtGround)
        SetECEFAtGround(ecef, antHeight)
    End Sub

    ''' <summary>
    ''' Converts to ground by lowering the altitude, e.g. APC altitude 122.3 with height 1.8 stores
    ''' 120.5, then follows the ground path.
    ''' </summary>
    Public Sub SetGeogDegAtAPC(llhAtAPC As Types.co3g, antHeight As Double)
        Dim llhAtGnd As Types.co3g = llhAtAPC
        llhAtGnd.Alt -= antHeight
        SetGeogDegAtGround(llhAtGnd, antHeight)
    End Sub

    Public Function CreatePasteableData() As CubePasteableGPSStation
        Return New CubePasteableGPSStation(Me)
    End Function

    ''' <summary>
    ''' Adds a new station to the survey under the pasteable name with UID -1, then copies the
    ''' fields. Baselines, gpsGeocentrica, gpsTipo and the two string lists are not copied here.
    ''' </summary>
    Public Shared Function CreatefromPasteable(survey As CubeSurvey, PasteableGPSStn As CubePasteableGPSStation) As CubeGPSStation
        Dim NewGPSStn As CubeGPSStation
        NewGPSStn = survey.AddNewGPSStation(PasteableGPSStn.name, -1)
        NewGPSStn.antennaModel = PasteableGPSStn.antennaModel
        NewGPSStn.centerPhaseZ_of_baselines = PasteableGPSStn.centerPhaseZ_of_baselines

        NewGPSStn.antennaHeight = PasteableGPSStn.antennaHeight
        NewGPSStn.ecefCoordsAtGround = PasteableGPSStn.ecefCoordsAtGround

        NewGPSStn.tiltDeltas = PasteableGPSStn.tiltDeltas
        NewGPSStn.correctionType = PasteableGPSStn.correctionType

        NewGPSStn.strumento = PasteableGPSStn.strumento
        NewGPSStn.snStrumento = PasteableGPSStn.snStrumento

        NewGPSStn.modem = PasteableGPSStn.modem
        NewGPSStn.ntripServer = PasteableGPSStn.ntripServer
        NewGPSStn.ntripMountPoint = PasteableGPSStn.ntripMountPoint

        ' Dates are sent through a ymd text encode and decode instead of assigning the pasteable's
        ' DateTimeClass objects directly.
        Dim t_d As String = EncodeFormattedDate(DateFormatEnum.ymd, PasteableGPSStn.dataInizio, "/"c)
        NewGPSStn.dataInizio = DecodeFormattedDate(DateFormatEnum.ymd, t_d, True, "/"c)
        Dim t_f As String = EncodeFormattedDate(DateFormatEnum.ymd, PasteableGPSStn.dataFine, "/"c)
        NewGPSStn.dataFine = DecodeFormattedDate(DateFormatEnum.ymd, t_f, True, "/"c)

        NewGPSStn.oraInizio = PasteableGPSStn.oraInizio
        NewGPSStn.oraFine = PasteableGPSStn.oraFine

        NewGPSStn.info = PasteableGPSStn.info

        NewGPSStn.gpsColoreSimb = PasteableGPSStn.gpsColoreSimb
        NewGPSStn.gpsColoreTxt = PasteableGPSStn.gpsColoreTxt
        NewGPSStn.gpsDimSimb = PasteableGPSStn.gpsDimSimb
        NewGPSStn.gpsRotSimb = PasteableGPSStn.gpsRotSimb
        NewGPSStn.gpsHFont = PasteableGPSStn.gpsHFont
        NewGPSStn.gpsNomeFont = PasteableGPSStn.gpsNomeFont
        NewGPSStn.gpsOffset = PasteableGPSStn.gpsOffset
        NewGPSStn.gpsSimbolo = PasteableGPSStn.gpsSimbolo
        NewGPSStn.gpsLayer = PasteableGPSStn.gpsLayer
        NewGPSStn.gpsIdLib = PasteableGPSStn.gpsIdLib
        NewGPSStn.gpsAttivo = PasteableGPSStn.gpsAttivo
        NewGPSStn.gpsScheda = PasteableGPSStn.gpsScheda
        NewGPSStn.gpsPhoto = PasteableGPSStn.gpsPhoto

        NewGPSStn.PDOP = PasteableGPSStn.PDOP
        NewGPSStn.VDOP = PasteableGPSStn.VDOP
        NewGPSStn.HDOP = PasteableGPSStn.HDOP
        NewGPSStn.GDOP = PasteableGPSStn.GDOP
        NewGPSStn.TDOP = PasteableGPSStn.TDOP
        NewGPSStn.GpsErr = PasteableGPSStn.GpsErr
        NewGPSStn.solutionStatus = PasteableGPSStn.solutionStatus
        NewGPSStn.satLockedCount = PasteableGPSStn.satLockedCount
        NewGPSStn.satTrackedCount = PasteableGPSStn.satTrackedCount
        NewGPSStn.gpsEpoche = PasteableGPSStn.gpsEpoche
        NewGPSStn.gpsMat = PasteableGPSStn.gpsMat
        NewGPSStn.startWeek = PasteableGPSStn.startWeek
        NewGPSStn.startSeconds = PasteableGPSStn.startSeconds
        NewGPSStn.endWeek = PasteableGPSStn.endWeek
        NewGPSStn.endSeconds = PasteableGPSStn.endSeconds
        NewGPSStn.gridCoordsAtGround = PasteableGPSStn.gridCoordsAtGround

        Return NewGPSStn
    End Function

    ''' <summary>
    ''' Cascades a logical station deletion by blanking each baseline name; it does nothing while
    ''' the station still has a name.
    ''' </summary>
    Public Sub DeleteGPSBaselinesIfTheirBaseIsDeleted()
        If IsDeleted() Then
            For Each item As CubeGPSBaseline In gpsBaselines
                item.name = ""
            Next
        End If
    End Sub

    ''' <summary>
    ''' -1 asks the survey's owner to reserve the next baseline UID. The new baseline is appended,
    ''' so its 1-based index equals the new count.
    ''' </summary>
    Public Function AddNewGPSBaseline(name As String, Optional useThisUID As Int64 = -1) As CubeGPSBaseline
        Dim actualUIDToUse As Int64
        If useThisUID <> -1 Then
            actualUIDToUse = useThisUID
        Else
            actualUIDToUse = mOwner.GetOwner().GetGPSBaselinesUIDDB.ReserveNextID()
        End If
        Dim gpsBase As New CubeGPSBaseline(Me, actualUIDToUse)
        gpsBase.name = name
        gpsBaselines.Add(gpsBase)
        Return gpsBase
    End Function

    ''' <summary>
    ''' index receives the new 1-based position, e.g. 4 when the list held 3 baselines before the
    ''' call.
    ''' </summary>
    Public Function AddNewGPSBaselineEx(name As String, ByRef index As Integer, Optional useThisUID As Int64 = -1) As CubeGPSBaseline
        Dim actualUIDToUse As Int64
        If useThisUID <> -1 Then
            actualUIDToUse = useThisUID
        Else
            actualUIDToUse = mOwner.GetOwner().GetGPSBaselinesUIDDB.ReserveNextID()
        End If
        Dim gpsBase As New CubeGPSBaseline(Me, actualUIDToUse)
        gpsBase.name = name
        gpsBaselines.Add(gpsBase)
        index = gpsBaselines.Count
        Return gpsBase
    End Function

    '-----------------------------------------------------------------
    Public Function GetGPSBaselineCount() As Integer
        Return gpsBaselines.Count
    End Function

    ''' <summary>
    ''' 1-based and includes deleted baselines; an index outside 1..count makes ElementAt throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GPSBaselineByIndex(index As Integer) As CubeGPSBaseline
        Return gpsBaselines.ElementAt(index - 1)
    End Function

    ''' <summary>
    ''' Counts only non-deleted entries, e.g. for [A, deleted, B] index 2 returns B; an index of 0
    ''' or less, or one beyond the live count, returns Nothing.
    ''' </summary>
    Public Function GPSBaselineByIndexSkipDeleted(index As Integer) As CubeGPSBaseline
        Dim b As CubeGPSBaseline
        Dim nBase As Integer = GetGPSBaselineCount()
        For cnt As Integer = 1 To nBase
            b = GPSBaselineByIndex(cnt)
            If Not b.IsDeleted() Then
                index -= 1
                If index = 0 Then Return b
            End If
        Next
        Return Nothing
    End Function
    '-----------------------------------------------------------------
    Public Function GetGPSBaselineDeletedCount() As Integer
        Dim cntDeleted As Integer = 0
        Dim nBase As Integer = GetGPSBaselineCount()
        For cnt As Integer = 1 To nBase
            Dim b As CubeGPSBaseline = Me.GPSBaselineByIndex(cnt)
            If b.IsDeleted() Then
                cntDeleted += 1
            End If
        Next
        Return cntDeleted
    End Function
    '-----------------------------------------------------------------
    Public Function GetGPSBaselineNotDeletedCount() As Integer
        Dim cntBase As Integer = Me.GetGPSBaselineCount()
        Dim cntDeleted As Integer = Me.GetGPSBaselineDeletedCount()
        Return cntBase - cntDeleted
    End Function
    '
    Public Function IsDeleted() As Boolean
        Return name = ""
    End Function
    '
    Public Overrides Function DeleteLogically() As Boolean
        If Not IsDeleted() Then
            If mOwner.DeleteGPSStationLogically(Me) Then
                name = ""   ' logically deleted
            End If
        End If
        Return IsDeleted()
    End Function

    ''' <summary>
    ''' Same 1-based mapping as GPSBaselineByIndex, but an index out of range returns Nothing
    ''' instead of throwing.
    ''' </summary>
    Public Function GPSBaselineByIndexNoThrow(index As Integer) As CubeGPSBaseline
        If (index < 1) Or (index > gpsBaselines.Count) Then
            Return Nothing
        Else
            Return gpsBaselines(index - 1)  ' Indici 1-based simili a VisualBasic
        End If
    End Function


    ''' <summary>
    ''' Case-insensitive match that also includes deleted baselines, so searching for "" finds one.
    ''' With duplicate names, scan order decides between the first and the last match; index
    ''' receives the 1-based position, or -1.
    ''' </summary>
    Public Function GPSBaselineByName(name As String, Optional scanOrder As GPSBaselineScanOrder = GPSBaselineScanOrder.soFromFirstToLast, Optional ByRef index As Integer = -1) As CubeGPSBaseline
        Dim tot As Integer = Me.GetGPSBaselineCount
        Dim it As CubeGPSBaseline
        If scanOrder = GPSBaselineScanOrder.soFromFirstToLast Then
            For cnt = 0 To tot - 1
                it = gpsBaselines.ElementAt(cnt)
                If String.Compare(it.name, name, True) = 0 Then
                    index = cnt + 1
                    Return it
                End If
            Next
        Else
            For cnt = tot - 1 To 0 Step -1
                it = gpsBaselines.ElementAt(cnt)
                If String.Compare(it.name, name, True) = 0 Then
                    index = cnt + 1
                    Return it
                End If
            Next
        End If
        index = -1
        Return Nothing
    End Function

    ''' <summary>
    ''' Renames every case-insensitive match and returns how many changed; a newName of "" logically
    ''' deletes them all.
    ''' </summary>
    Public Function RenameGPSBaselines(oldName As String, newName As String) As Integer
        Dim nDoppie As Integer = 0
        Dim tot As Integer = Me.GetGPSBaselineCount
        For cnt = 0 To tot - 1
            Dim vect As CubeGPSBaseline = gpsBaselines.ElementAt(cnt)
            If String.Compare(vect.name, oldName, True) = 0 Then
                vect.name = newName
                nDoppie += 1
            End If
        Next
        Return nDoppie
    End Function

    ''' <summary>
    ''' index is the 0-based count of entries to keep, e.g. with 5 baselines and index 2 the entries
    ''' at positions 2 to 4 are disposed and removed. Nothing slots are removed without Dispose.
    ''' </summary>
    Public Sub DeleteAllGPSBaselinesAfterIndex(index As Integer)
        Dim ntt As Integer = gpsBaselines.Count - index
        If ntt > 0 Then                      ' ci sono elementi da cancellare

            For cnt = 0 To ntt - 1
                If gpsBaselines(index + cnt) IsNot Nothing Then
                    gpsBaselines(index + cnt).Dispose()  ' libera memoria
                End If
            Next

            gpsBaselines.RemoveRange(index, ntt)

        End If
    End Sub

    ''' <summary>
    ''' Physical removal: the 1-based index is converted, the entry disposed, later entries shift
    ''' down one place so their indexes drop by one, and the emptied last slot is trimmed through
    ''' DeleteAllGPSBaselinesAfterIndex.
    ''' </summary>
    Public Function DeleteGPSBaselineByIndex(index As Integer) As Boolean
        index -= 1              ' converto da 1-based VB a 0-based
        Dim tot As Integer = Me.GetGPSBaselineCount
        If (index < 0) Or (index >= tot) Then Return False
        gpsBaselines(index).Dispose()  ' libera memoria
        For cnt = index + 1 To tot - 1
            gpsBaselines(cnt - 1) = gpsBaselines(cnt)   ' shift ogni elemento dopo "index" di -1 posizioni
        Next
        ' Clearing the last slot first means the trim call skips Dispose on it; it now holds the
        ' shifted baseline's old position, whose object is still in use.
        gpsBaselines(tot - 1) = Nothing
        DeleteAllGPSBaselinesAfterIndex(tot - 1)
        Return True
    End Function

    ''' <summary>
    ''' Returns False if any conversion fails but still processes everything, including deleted
    ''' baselines.
    ''' </summary>
    Public Function Recalc(refSys As CubeRefSys) As Boolean
        Dim recalc_ok As Boolean = True

        'transform the GPSStation's section
        Dim g As Types.co3d
        If Me.HasValidGPSCoords() Then
            If Not refSys.ConvertGPSECEFToGrid(Me.ecefCoordsAtGround, g) Then recalc_ok = False
            ' Assigned even when the conversion reports failure, so grid coordinates then hold
            ' whatever the converter left in g.
            Me.gridCoordsAtGround = g
        End If

        'transform the GPSStation's baselines
        Dim nbases As Integer = Me.GetGPSBaselineCount
        For cnt As Integer = 1 To nbases
            Dim a_base As CubeGPSBaseline = Me.GPSBaselineByIndex(cnt)
            If Not a_base.Recalc(refSys) Then recalc_ok = False
        Next
        Return recalc_ok
    End Function

    Public Function HasValidStartDate() As Boolean
        Return dataInizio.IsValid
    End Function

    Public Sub SetStartDateNotValid()
        dataInizio.SetNotValid()
    End Sub

    Public Function GetStartDateUTC() As DateTime
        Return dataInizio.dt
    End Function

    Public Sub SetStartDateUTC(inDate As DateTime)
        dataInizio.dt = inDate
    End Sub

    ''' <summary>
    ''' An impossible date such as day 31 of month 2 makes the DateTime constructor throw; it is
    ''' caught, the date marked not valid, and False returned.
    ''' </summary>
    Public Function SetStartDateUTC(inDay As Integer, inMonth As Integer, inYear As Integer) As Boolean
        Try
            dataInizio.dt = New DateTime(inYear, inMonth, inDay)
        Catch ex As Exception
            dataInizio.SetNotValid()
            Return False
        End Try
        Return True
    End Function

    Public Function HasValidEndDate() As Boolean
        Return dataFine.IsValid
    End Function

    Public Sub SetEndDateNotValid()
        dataFine.SetNotValid()
    End Sub

    Public Function GetEndDateUTC() As DateTime
        Return dataFine.dt
    End Function

    Public Sub SetEndDateUTC(inDate As DateTime)
        dataFine.dt = inDate
    End Sub

    ''' <summary>
    ''' Same validation path as the start-date overload, applied to the end date.
    ''' </summary>
    Public Function SetEndDateUTC(inDay As Integer, inMonth As Integer, inYear As Integer) As Boolean
        Try
            dataFine.dt = New DateTime(inYear, inMonth, inDay)
        Catch ex As Exception
            dataFine.SetNotValid()
            Return False
        End Try
        Return True
    End Function

    Public Function SetFormattedStartDateUTC(inFmt As DateFormatEnum, inSD As String, Optional inSep As Char = "/"c) As Boolean
        ' Decodes the text straight into the existing start-date object; the Boolean result comes
        ' from DecodeFormattedDate.
        Return DecodeFormattedDate(inFmt, inSD, dataInizio, True, inSep)
    End Function

    Public Function SetFormattedEndDateUTC(inFmt As DateFormatEnum, inED As String, Optional inSep As Char = "/"c) As Boolean
        Return DecodeFormattedDate(inFmt, inED, dataFine, True, inSep)
    End Function

    Public Function GetFormattedStartDateUTC(inFmt As DateFormatEnum, inSep As Char) As String
        Return EncodeFormattedDate(inFmt, dataInizio, inSep)
    End Function

    Public Function GetFormattedEndDateUTC(inFmt As DateFormatEnum, inSep As Char) As String
        Return EncodeFormattedDate(inFmt, dataFine, inSep)
    End Function

    ''' <summary>
    ''' Matches by object reference, not name; returns the 1-based index, or 0 when the baseline is
    ''' absent.
    ''' </summary>
    Public Function GetGPSBaselineIndex(baseline As CubeGPSBaseline) As Integer    ' indice 1-based
        Dim cnt As Integer
        Dim lastIndex As Integer = Me.GetGPSBaselineCount - 1
        For cnt = 0 To lastIndex
            If Object.ReferenceEquals(gpsBaselines.ElementAt(cnt), baseline) Then
                Return cnt + 1
            End If
        Next
        Return 0
    End Function

    Public Overrides Sub Unregister()
        '   Note: when called from Dispose(), c++ methods references
        '   to the object are considered as dangling, so do as little
        '   as possible.
        If Not IsNothing(mOwner) And mUIDValue <> -1 Then
            mOwner.UnregisterGPSStation(Me)
        End If
    End Sub

    ''' <summary>
    ''' For each case-insensitive name match, links from points in the top-level document are
    ''' removed before the baseline name is blanked; returns the number of baselines deleted.
    ''' </summary>
    Friend Function LogicDeleteOfSurveyElementsByPtName(ptName As String) As Integer
        Dim cnt As Integer
        Dim ndeleted As Integer = 0
        Dim owner As CubeBaseDocument = mOwner.GetOwner().GetOwner()
        Dim lastIndex As Integer = Me.GetGPSBaselineCount - 1
        For cnt = 0 To lastIndex
            Dim et As CubeGPSBaseline = gpsBaselines.ElementAt(cnt)
            If String.Compare(et.name, ptName, True) = 0 Then
                owner.UnlinkPointsFromThisGPSBaseline(et)
                et.name = ""   ' logically deleted
                ndeleted += 1
            End If
        Next
        Return ndeleted
    End Function

    ''' <summary>
    ''' Extent covers the station and the far end of each live baseline; each uses the named topo
    ''' point's average position when one is found and allowed, otherwise stored grid coordinates.
    ''' </summary>
    Public Overrides Function CalcBounds(Optional useTopoPointIfPossible As Boolean = True) As Types.coRect3d
        ' attenzione: se la gpsStation e' gia' cancellata logicamente
        ' il nome e' "", pertanto non restituira' il PuntoTopo associato!

        Dim rct As New Types.coRect3d()
        rct.SetAllNaNs()
        Dim t As CubePuntiTopo = mOwner.GetOwner().GetOwner().GetPuntiTopo()
        Dim pt As CubePuntoTopo = Nothing
        If useTopoPointIfPossible Then
            pt = t.PointByName(name)
        End If
        If Not IsNothing(pt) Then
            rct.Add(pt.avgPos)
        Else
            rct.Add(gridCoordsAtGround)
        End If
        For cnt = 0 To gpsBaselines.Count - 1
            Dim b_obj As CubeGPSBaseline = gpsBaselines.ElementAt(cnt)
            If Not IsNothing(b_obj) Then
                If Not b_obj.IsDeleted() Then
                    pt = Nothing
                    If useTopoPointIfPossible Then pt = t.PointByName(b_obj.name)
                    If Not IsNothing(pt) Then
                        rct.Add(pt.avgPos)   ' aggiungo un PuntoTopo
                    Else
                        rct.Add(b_obj.gridCoordsAtGround)  ' Aggiungo il secondo estremo della baseline
                    End If
                End If
            End If
        Next
        Return rct
    End Function

End Class

''' <summary>
''' Terrain-map polygon held by a CubeMappeTerreno, with vertex list, colour and a Boolean flag.
''' </summary>
Public Class CubeMappaTerreno
    Implements IDisposable
    Private disposed As Boolean = False
    Private mOwner As CubeMappeTerreno
    ''' <summary>
    ''' Kept separately from Vertex.Count; Get3DLimits trusts it, so a value larger than the list
    ''' makes indexing throw ArgumentOutOfRangeException.
    ''' </summary>
    Public NumV As Integer
    Public Vertex As List(Of Types.co3d)
    Public Colore As Drawing.Color
    Public Sotto As Boolean

    Public Sub New(Owner As CubeMappeTerreno)
        mOwner = Owner
        NumV = 0
        Vertex = New List(Of Types.co3d)
        Colore = Drawing.Color.Black
        Sotto = True
    End Sub
    Public Function GetOwner() As CubeMappeTerreno
        Return mOwner
    End Function
    ''' <summary>
    ''' Entries of this type report not deleted in every case.
    ''' </summary>
    Public Function IsDeleted() As Boolean
        Return False
    End Function
    Public Function Get3DLimits() As Types.coRect3d
        ' Uses the implicit function-name variable as the result; it starts as NaN, then each of
        ' the first NumV vertices is added and the variable is returned at End Function.
        Get3DLimits.SetAllNaNs()
        For cnt As Integer = 0 To NumV - 1
            Get3DLimits.Add(Vertex(cnt))
        Next
    End Function
#Region "IDisposable Support"
    ''' <summary>
    ''' Guards Dispose so that the references are cleared on the first call only.
    ''' </summary>
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                ' Dispose only drops references to the vertex list and owner; later use of Vertex
                ' on this object fails with a null reference.
                Vertex = Nothing
                mOwner = Nothing
            End If
        End If
        disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
    End Sub
#End Region
End Class
