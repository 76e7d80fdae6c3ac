' Holds a flat copy of a GPS baseline's data in a serializable class, filled field by field by its
' one constructor from a CubeGPSBaseline. Most fields take the baseline's value as it is. The ECEF
' position is obtained through GetECEFAtGround, and the antenna-height mode is always written as
' -100.
Imports CubeDoc.Parsing.TextParsing

''' <summary>
''' Serializable lets formatters that honour this attribute write every field, which also requires
''' field types such as co3d, co2d and SatCountInfo to be serializable.
''' </summary>
<Serializable()>
Public Class CubePasteableGPSBaseline
    Public name As String
    Public pointType As CubeGPSBaseline.PointTypeEnum
    Public antennaHeight As Double
    Public unused_AntennaHeightMode As Int16 '=-100=Aggiorna, =0=non aggiorna
    Public gridCoordsAtGround As Types.co3d
    Public ECEFatground As Types.co3d
    Public GpsErr As Types.co3d
    Public info As String
    Public startWeek As Int16
    Public startSeconds As Double
    Public endWeek As Int16
    Public endSeconds As Double
    Public tiltDeltas As Types.co3d
    Public localTime_DDMMYYYY_HHMMSS As String
    Public PDOP As Double
    Public VDOP As Double
    Public HDOP As Double
    Public GDOP As Double
    Public TDOP As Double
    Public solutionStatus As String
    Public satLockedCount As SatCountInfo
    Public satTrackedCount As SatCountInfo
    Public gpsEpoche As Int32
    Public gpsMat As String
    Public gpsColoreSimb As Int16
    Public gpsColoreTxt As Int16
    Public gpsDimSimb As Single
    Public gpsRotSimb As Single
    Public gpsHFont As Single
    Public gpsNomeFont As String
    Public gpsOffset As Types.co2d
    Public gpsSimbolo As Int16
    Public gpsLayer As Int16
    Public gpsIdLib As Int16
    Public gpsAttivo As Int16
    Public gpsScheda As Int16
    Public gpsPhoto As Int16
    Public gpsGeocentrica As Types.co3d

    Public Sub New(gpsBs As CubeGPSBaseline)
        Me.name = gpsBs.name
        Me.pointType = gpsBs.pointType
        Me.antennaHeight = gpsBs.antennaHeight
        ' Always set to -100 here, whatever the source baseline holds.
        Me.unused_AntennaHeightMode = -100
        Me.gridCoordsAtGround = gpsBs.gridCoordsAtGround
        ' The field is passed to GetECEFAtGround to be filled, rather than assigned from a
        ' baseline member like the other fields.
        gpsBs.GetECEFAtGround(ECEFatground)
        Me.GpsErr = gpsBs.GpsErr
        Me.info = gpsBs.info
        Me.startWeek = gpsBs.startWeek
        Me.startSeconds = gpsBs.startSeconds
        Me.endWeek = gpsBs.endWeek
        Me.endSeconds = gpsBs.endSeconds
        Me.tiltDeltas = gpsBs.tiltDeltas
        Me.localTime_DDMMYYYY_HHMMSS = gpsBs.localTime_DDMMYYYY_HHMMSS
        Me.PDOP = gpsBs.PDOP
        Me.VDOP = gpsBs.VDOP
        Me.HDOP = gpsBs.HDOP
        Me.GDOP = gpsBs.GDOP
        Me.TDOP = gpsBs.TDOP
        Me.solutionStatus = gpsBs.solutionStatus
        Me.satLockedCount = gpsBs.satLockedCount
        Me.satTrackedCount = gpsBs.satTrackedCount
        Me.gpsEpoche = gpsBs.gpsEpoche
        Me.gpsMat = gpsBs.gpsMat
        Me.gpsColoreSimb = gpsBs.gpsColoreSimb
        Me.gpsColoreTxt = gpsBs.gpsColoreTxt
        Me.gpsDimSimb = gpsBs.gpsDimSimb
        Me.gpsRotSimb = gpsBs.gpsRotSimb
        Me.gpsHFont = gpsBs.gpsHFont
        Me.gpsNomeFont = gpsBs.gpsNomeFont
        Me.gpsOffset = gpsBs.gpsOffset
        Me.gpsSimbolo = gpsBs.gpsSimbolo
        Me.gpsLayer = gpsBs.gpsLayer
        Me.gpsIdLib = gpsBs.gpsIdLib
        Me.gpsAttivo = gpsBs.gpsAttivo
        Me.gpsScheda = gpsBs.gpsScheda
        Me.gpsPhoto = gpsBs.gpsPhoto
        Me.gpsGeocentrica = gpsBs.gpsGeocentrica
    End Sub
End Class
