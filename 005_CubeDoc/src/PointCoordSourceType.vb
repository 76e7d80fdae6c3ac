''' <summary>
''' Lists the possible sources of a point's coordinates; related sources share a tens group, such as
''' GPS at 20 and 21.
''' </summary>
Public Enum PointCoordSourceType As Integer
    Invalid = 0
    FixedPoint = 10
    GPSStation = 20
    GPSBaseline = 21
    TSStation = 30
    TSMeasure = 31
End Enum
