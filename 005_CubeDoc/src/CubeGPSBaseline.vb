' Represents one GPS baseline measured from a GPS station, storing its position only as an ECEF
' delta from the owning station's antenna phase center (APC). Absolute APC coordinates come from
' adding that delta to the station's own ECEF at APC. Ground coordinates then come from lowering
' the APC point by the antenna height plus the station's centerPhaseZ_of_baselines. The setters
' invert this chain back into the delta. Recalc turns the ground position into grid coordinates
' through a CubeRefSys, and the pasteable pair copies a baseline onto another station while
' keeping its ground point fixed.
Option Strict Off
Option Explicit On

Imports System.Math

Imports CubeCore.Types

Imports AppShared.DateTimeUtils
Imports CubePasteable
Imports CubeGeogDataModel

Public Class CubeGPSBaseline
    Inherits CubeBaseMeasureType

    ' attributi

    Public name As String
    ''' <summary>
    ''' Two parallel string lists that the shown code creates empty and never fills or reads.
    ''' </summary>
    Public OggettoAssociato As New List(Of String)
    Public ValoreOggetto As New List(Of String)
    Public pointType As PointTypeEnum
    Public antennaHeight As Double
    Public unused_AntennaHeightMode As Short
    ''' <summary>
    ''' Grid coordinates of the ground point; only Recalc and pasting write them, so they go stale
    ''' after the ECEF delta changes until Recalc runs again.
    ''' </summary>
    Public gridCoordsAtGround As Types.co3d
    ''' <summary>
    ''' The stored position: a vector from the station's ECEF at APC to this baseline's APC. Every
    ''' absolute coordinate getter derives from it.
    ''' </summary>
    Public ecefDeltaCoordsAtAPC As Types.co3d
    Public GpsErr As Types.co3d
    Public info As String
    Public startWeek As Short
    Public startSeconds As Double
    Public endWeek As Short
    Public endSeconds As Double
    Public tiltDeltas As Types.co3d
    ''' <summary>
    ''' Raw local timestamp text that DecodeLocalTime parses as DDMMYYYY_HHMMSS with "/" as the date
    ''' separator.
    ''' </summary>
    Public localTime_DDMMYYYY_HHMMSS As String
    Public PDOP As Double
    Public VDOP As Double
    Public HDOP As Double
    Public GDOP As Double
    Public TDOP As Double
    Public solutionStatus As String
    Public satLockedCount As SatCountInfo
    Public satTrackedCount As SatCountInfo


    Public gpsEpoche As Integer
    Public gpsMat As String
    Public gpsColoreSimb As Short
    Public gpsColoreTxt As Short
    Public gpsDimSimb As Single
    Public gpsRotSimb As Single
    Public gpsHFont As Single
    Public gpsNomeFont As String
    Public gpsOffset As co2d
    Public gpsSimbolo As Short
    Public gpsLayer As Short
    Public gpsIdLib As Short
    Public gpsAttivo As Short
    Public gpsScheda As Short
    Public gpsPhoto As Short

    Public gpsGeocentrica As co3d


    Public Enum PointTypeEnum
        Surveyed = 0
        Calculated = 1
    End Enum

    ' costruttore
    Public Sub New(Owner As CubeBaseStationType, uidValue As Long)
        MyBase.New(Owner, uidValue)
        ' Registration happens right after the base constructor, before any field is initialised;
        ' Unregister undoes it.
        mOwner.RegisterMeasure(Me)

        name = ""
        pointType = PointTypeEnum.Surveyed
        antennaHeight = 0.0#
        unused_AntennaHeightMode = 0
        gridCoordsAtGround.setxyz(0.0#, 0.0#, 0.0#)
        ecefDeltaCoordsAtAPC.setxyz(0.0#, 0.0#, 0.0#)
        GpsErr.setxyz(0.0#, 0.0#, 0.0#)
        info = ""
        startWeek = 0
        startSeconds = 0.0#
        endWeek = 0
        endSeconds = 0.0#
        tiltDeltas.setxyz(0.0#, 0.0#, 0.0#)
        localTime_DDMMYYYY_HHMMSS = ""
        PDOP = 0.0#
        VDOP = 0.0#
        HDOP = 0.0#
        GDOP = 0.0#
        TDOP = 0.0#
        ' New baselines start with no fix and zero DOP and satellite counts until measured values
        ' are copied in.
        solutionStatus = "NOFIX"
        satLockedCount.setAllTo(0)
        satTrackedCount.setAllTo(0)

        ' Default display values for a new baseline; CreatefromPasteable overwrites all of them.
        gpsEpoche = 1
        gpsMat = "0,0,0,0,0,0"
        gpsColoreSimb = 7
        gpsColoreTxt = 7
        gpsDimSimb = 2
        gpsRotSimb = 0
        gpsHFont = 4
        gpsNomeFont = "Arial"
        gpsOffset.setxy(0.0#, 0.0#)
        gpsSimbolo = 1
        gpsLayer = 1
        gpsIdLib = 0
        gpsAttivo = 0
        gpsScheda = 0
        gpsPhoto = 0


    End Sub


    Public Overrides Sub Unregister()
        mOwner.UnregisterMeasure(Me)
    End Sub


    ' metodi
    Public Function GetGPSStation() As CubeGPSStation
        ' Throws InvalidCastException if the owner is not a CubeGPSStation; every coordinate
        ' method depends on this cast.
        GetGPSStation = DirectCast(mOwner, CubeGPSStation)
    End Function

    Public Function IsDeleted() As Boolean
        ' An empty name is the deleted marker, so a baseline created with an empty name already
        ' counts as deleted.
        Return (name = "")  ' la baseGPS è deleted se non ha il nome
    End Function

    ''' <summary>
    ''' Already deleted returns True without asking the owner; otherwise the name is cleared only
    ''' when the owner accepts, and the result reports the final state.
    ''' </summary>
    Public Overrides Function DeleteLogically() As Boolean
        If IsDeleted() Then
        Else
            If mOwner.DeleteMeasureLogically(Me) Then name = ""
        End If
        Return IsDeleted()
    End Function

    ' Non deve più esistere l'altezza dall'APC al ground
    Public Function GetAntennaHeightGroundToARP() As Double
        Return antennaHeight
    End Function

    ''' <summary>
    ''' Adds the station's phase-center offset to the ground-to-ARP height, e.g. antennaHeight 1.5
    ''' and centerPhaseZ_of_baselines 0.1 give 1.6.
    ''' </summary>
    Public Function GetAntennaHeightGroundToAPC() As Double
        Dim stn As CubeGPSStation = GetGPSStation()

        Return antennaHeight + stn.centerPhaseZ_of_baselines
    End Function


    Public Function HasValidGridCoords() As Boolean
        If Not gridCoordsAtGround.IsValid() Then Return False
        Return True
    End Function

    Public Function HasValidGPSCoords() As Boolean
        If Not ecefDeltaCoordsAtAPC.IsValid() Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Works in geographic space so the height shift is purely vertical: e.g. an APC altitude of
    ''' 102.0 with height 1.5 and offset 0.1 gives a ground altitude of 100.4 before converting back
    ''' to ECEF.
    ''' </summary>
    Public Function GetECEFAtGround(ByRef out_ecef As Types.co3d) As Boolean
        Dim ecef_At_APC As Types.co3d
        If GetECEFAtAPC(ecef_At_APC) Then
            Dim geog_At_APC As Types.co3g = ECEFvsGeog.ECEF2GeogDeg(ecef_At_APC)
            ' tolgo da alt le distanze APC 4x4, ARP-APC e hAntenna
            Dim stn As CubeGPSStation = GetGPSStation
            geog_At_APC.Alt -= (antennaHeight + stn.centerPhaseZ_of_baselines)
            out_ecef = ECEFvsGeog.GeogDeg2ECEF(geog_At_APC)
            Return out_ecef.IsValid()
        Else
            ' On any failure the output is filled with NaNs and False is returned; the other
            ' getters follow the same pattern.
            out_ecef.SetAllNaNs()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Needs both a valid stored delta and a valid station ECEF at APC; the result is station plus
    ''' delta.
    ''' </summary>
    Public Function GetECEFAtAPC(ByRef out_ecef As Types.co3d) As Boolean
        If HasValidGPSCoords() Then
            Dim stn As CubeGPSStation = GetGPSStation()
            Dim baseECEF As Types.co3d = stn.GetECEFAtAPC()
            If baseECEF.IsValid() Then
                out_ecef = baseECEF.opAdd(ecefDeltaCoordsAtAPC)
                Return out_ecef.IsValid()
            End If
        End If
        out_ecef.SetAllNaNs()
        Return False
    End Function

    ''' <summary>
    ''' Composes GetECEFAtGround with a geographic conversion, so it fails whenever the ground ECEF
    ''' cannot be built.
    ''' </summary>
    Public Function GetGeogDegAtGround(ByRef out_llh As Types.co3g) As Boolean
        Dim ecef_AtGround As Types.co3d
        If GetECEFAtGround(ecef_AtGround) Then
            out_llh = ECEFvsGeog.ECEF2GeogDeg(ecef_AtGround)
            Return out_llh.IsValid()
        Else
            out_llh.SetAllNaNs()
            Return False
        End If
    End Function

    Public Function GetGeogDegAtAPC(ByRef out_llh As Types.co3g) As Boolean
        Dim ecefAtAPC As Types.co3d
        If GetECEFAtAPC(ecefAtAPC) Then
            out_llh = ECEFvsGeog.ECEF2GeogDeg(ecefAtAPC)
            Return out_llh.IsValid()
        Else
            out_llh.SetAllNaNs()
            Return False
        End If
    End Function

    ''' <summary>
    ''' No validity check: whatever is passed becomes the stored delta.
    ''' </summary>
    Public Sub SetDeltaECEFFromBaseAtAPC(deltaECEF As Types.co3d)
        ecefDeltaCoordsAtAPC = deltaECEF
    End Sub

    ''' <summary>
    ''' Returns the stored delta as is, with validity as the result, without consulting the station.
    ''' </summary>
    Public Function GetDeltaECEFFromBaseAtAPC(ByRef out_deltaECEF As Types.co3d) As Boolean
        out_deltaECEF = ecefDeltaCoordsAtAPC
        Return out_deltaECEF.IsValid()
    End Function

    ''' <summary>
    ''' Componentwise difference between this baseline's absolute APC and an arbitrary reference
    ''' point, e.g. APC x 100 minus xRef 40 gives 60.
    ''' </summary>
    Public Function GetDeltaECEFFromGivenRefECEFAtAPC(xRef As Double, yRef As Double, zRef As Double, ByRef out_deltaECEF As Types.co3d) As Boolean
        Dim ecef_At_APC As Types.co3d
        If GetECEFAtAPC(ecef_At_APC) Then
            out_deltaECEF.x = ecef_At_APC.x - xRef
            out_deltaECEF.y = ecef_At_APC.y - yRef
            out_deltaECEF.z = ecef_At_APC.z - zRef
            Return out_deltaECEF.IsValid()
        Else
            out_deltaECEF.SetAllNaNs()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same as the scalar overload, with the reference point given as a co3d.
    ''' </summary>
    Public Function GetDeltaECEFFromGivenRefECEFAtAPC(ecefRefAtAPC As Types.co3d, ByRef out_deltaECEF As Types.co3d) As Boolean
        Dim ecefAtAPC As Types.co3d
        If GetECEFAtAPC(ecefAtAPC) Then
            out_deltaECEF = ecefAtAPC.opSub(ecefRefAtAPC)
            Return out_deltaECEF.IsValid()
        Else
            out_deltaECEF.SetAllNaNs()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Inverse of GetECEFAtGround: lifts the ground point to the APC, then stores its difference
    ''' from the station's APC.
    ''' </summary>
    Public Function SetECEFAtGround(ecefAtGround As Types.co3d, hAnt As Double) As Boolean
        If ecefAtGround.IsValid() Then
            Dim stn As CubeGPSStation = GetGPSStation()
            Dim ecef_At_APC As Types.co3d = stn.GetECEFAtAPC()
            If ecef_At_APC.IsValid() Then
                ' A NaN height means keep the current antennaHeight; any other value replaces it
                ' before it is used.
                If Double.IsNaN(hAnt) Then hAnt = antennaHeight
                Me.antennaHeight = hAnt
                ' The ground point is shifted by the same total height that GetECEFAtGround
                ' subtracts, so reading back gives the given ground point.
                Dim ecefAt4x4 As Types.co3d = ECEFvsGeog.ChangeECEFRefPoint(ecefAtGround, 0.0#, hAnt + stn.centerPhaseZ_of_baselines)
                ecefDeltaCoordsAtAPC = ecefAt4x4.opSub(ecef_At_APC)
                Return ecefDeltaCoordsAtAPC.IsValid()
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' A NaN hAnt leaves antennaHeight unchanged. The height never affects the delta here, because
    ''' the APC point is given directly.
    ''' </summary>
    Public Function SetECEFAtAPC(ecefAtAPC As Types.co3d, hAnt As Double) As Boolean
        If ecefAtAPC.IsValid() Then
            Dim stn As CubeGPSStation = GetGPSStation()
            Dim baseECEF As Types.co3d = stn.GetECEFAtAPC()
            If baseECEF.IsValid() Then
                If Not Double.IsNaN(hAnt) Then Me.antennaHeight = hAnt
                ecefDeltaCoordsAtAPC = ecefAtAPC.opSub(baseECEF)
                Return ecefDeltaCoordsAtAPC.IsValid()
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Converts the geographic APC point to ECEF and hands it to SetECEFAtAPC, which applies the
    ''' station and height rules.
    ''' </summary>
    Public Function SetGeogDegAtAPC(llhAtAPC As Types.co3g, hAnt As Double) As Boolean
        If llhAtAPC.IsValid() Then
            Dim targetECEFAtAPC As Types.co3d = ECEFvsGeog.GeogDeg2ECEF(llhAtAPC)
            Return SetECEFAtAPC(targetECEFAtAPC, hAnt)
        End If
        Return False
    End Function

    Public Function SetGeogDegAtAPC(lat As Double, lon As Double, alt As Double, hAnt As Double) As Boolean
        Dim llh As Types.co3g
        llh.setllh(lat, lon, alt)
        Return SetGeogDegAtAPC(llh, hAnt)
    End Function


    ''' <summary>
    ''' Raises the ground altitude by antenna height plus phase-center offset to reach the APC, then
    ''' stores it through SetECEFAtAPC.
    ''' </summary>
    Public Function SetGeogDegAtGround(llhAtGround As Types.co3g, hAnt As Double) As Boolean
        If llhAtGround.IsValid() Then
            ' The same NaN rule as SetECEFAtGround, applied here so the lift and the stored height
            ' use one value.
            If Double.IsNaN(hAnt) Then hAnt = antennaHeight
            Dim stn As CubeGPSStation = GetGPSStation()
            Dim targetECEFAtAPC As Types.co3d = ECEFvsGeog.GeogDeg2ECEF(llhAtGround.opAdd(0.0#, 0.0#, hAnt + stn.centerPhaseZ_of_baselines))
            Return SetECEFAtAPC(targetECEFAtAPC, hAnt)
        End If
        Return False
    End Function

    Public Function SetGeogDegAtGround(lat As Double, lon As Double, alt As Double, hAnt As Double) As Boolean
        Dim llh As Types.co3g
        llh.setllh(lat, lon, alt)
        Return SetGeogDegAtGround(llh, hAnt)
    End Function


    ''' <summary>
    ''' inKeepTime is passed negated to DecodeFormattedDate.
    ''' </summary>
    Public Function DecodeLocalTime(Optional inKeepTime As Boolean = True) As DateTimeClass
        Try
            Dim timeStr As String
            timeStr = localTime_DDMMYYYY_HHMMSS.Trim()
            Return DecodeFormattedDate(DateFormatEnum.DDMMYYYY_HHMMSS, timeStr, Not inKeepTime, "/"c)

        Catch ex As Exception
            ' Any parsing exception yields a default DateTimeClass instead of propagating.
            Return New DateTimeClass
        End Try
    End Function

    ''' <summary>
    ''' gridCoordsAtGround is overwritten only when every step succeeds; on any failure the previous
    ''' grid value stays.
    ''' </summary>
    Public Function Recalc(refSys As CubeRefSys) As Boolean
        If Not HasValidGPSCoords() Then Return False
        Dim siteGeogRef As co3g
        ' Grid coordinates are derived from the ground point, not the APC.
        If Not GetGeogDegAtGround(siteGeogRef) Then Return False

        Dim newGridCoords As co3d
        If Not refSys.ConvertGPSLLHToGrid(siteGeogRef, newGridCoords, False) Then Return False
        If Not newGridCoords.IsValid Then Return False
        gridCoordsAtGround = newGridCoords
        Return True
    End Function

    Public Function CreatePasteableData() As CubePasteableGPSBaseline
        Return New CubePasteableGPSBaseline(Me)
    End Function

    ''' <summary>
    ''' Adds a new baseline with the same name to the destination station. It moves the antenna
    ''' height between the two stations' phase-center offsets so the APC keeps the same height above
    ''' ground, then copies the remaining fields.
    ''' </summary>
    Public Shared Function CreatefromPasteable(
               GPSOriginStn As CubePasteableGPSStation,
               GPSDestinationStn As CubeGPSStation,
               pasteableData As CubePasteableGPSBaseline
           ) As CubeGPSBaseline

        ' The -1 uid is passed to AddNewGPSBaseline.
        Dim newBaseline As CubeGPSBaseline = GPSDestinationStn.AddNewGPSBaseline(pasteableData.name, -1L)

        newBaseline.pointType = pasteableData.pointType

        ' Keeps the APC height above ground unchanged across stations, e.g. height 1.5, origin
        ' offset 0.1 and destination offset 0.15 give 1.45. The adjusted value is also written
        ' back into pasteableData.
        pasteableData.antennaHeight += GPSOriginStn.centerPhaseZ_of_baselines - GPSDestinationStn.centerPhaseZ_of_baselines
        newBaseline.antennaHeight = pasteableData.antennaHeight
        ' -100 is written into this field only on paste; the constructor sets 0.
        newBaseline.unused_AntennaHeightMode = -100
        ' le coordinate grid e geog sono ragionate al ground e non all'apc
        newBaseline.gridCoordsAtGround = pasteableData.gridCoordsAtGround
        ' maintain parent coordinate fixed to ground
        newBaseline.SetECEFAtGround(pasteableData.ECEFatground, newBaseline.antennaHeight)
        ' Quality, timing and display fields are copied verbatim, after the position has been
        ' rebuilt from the ground ECEF.
        newBaseline.GpsErr = pasteableData.GpsErr
        newBaseline.info = pasteableData.info
        newBaseline.startWeek = pasteableData.startWeek
        newBaseline.startSeconds = pasteableData.startSeconds
        newBaseline.endWeek = pasteableData.endWeek
        newBaseline.endSeconds = pasteableData.endSeconds
        newBaseline.tiltDeltas = pasteableData.tiltDeltas
        newBaseline.localTime_DDMMYYYY_HHMMSS = pasteableData.localTime_DDMMYYYY_HHMMSS
        newBaseline.PDOP = pasteableData.PDOP
        newBaseline.VDOP = pasteableData.VDOP
        newBaseline.HDOP = pasteableData.HDOP
        newBaseline.GDOP = pasteableData.GDOP
        newBaseline.TDOP = pasteableData.TDOP
        newBaseline.solutionStatus = pasteableData.solutionStatus
        newBaseline.satLockedCount = pasteableData.satLockedCount
        newBaseline.satTrackedCount = pasteableData.satTrackedCount

        newBaseline.gpsEpoche = pasteableData.gpsEpoche
        newBaseline.gpsMat = pasteableData.gpsMat
        newBaseline.gpsColoreSimb = pasteableData.gpsColoreSimb
        newBaseline.gpsColoreTxt = pasteableData.gpsColoreTxt
        newBaseline.gpsDimSimb = pasteableData.gpsDimSimb
        newBaseline.gpsRotSimb = pasteableData.gpsRotSimb
        newBaseline.gpsHFont = pasteableData.gpsHFont
        newBaseline.gpsNomeFont = pasteableData.gpsNomeFont
        newBaseline.gpsOffset = pasteableData.gpsOffset
        newBaseline.gpsSimbolo = pasteableData.gpsSimbolo
        newBaseline.gpsLayer = pasteableData.gpsLayer
        newBaseline.gpsIdLib = pasteableData.gpsIdLib
        newBaseline.gpsAttivo = pasteableData.gpsAttivo
        newBaseline.gpsScheda = pasteableData.gpsScheda
        newBaseline.gpsPhoto = pasteableData.gpsPhoto

        newBaseline.gpsGeocentrica = pasteableData.gpsGeocentrica ' dato non utilizzato in Cube

        Return newBaseline
    End Function


End Class
