''' <summary>
''' Libretto delle misure del lavoro, come il programma lo tiene in LibrettiMisure(): i dati di
''' testata e della trasformazione GPS, le misure di campagna (FieldBook, dal modulo LibrettoMisure),
''' le stazioni GPS (PuntiGPS) e i libretti per tipo di strumento (Types di CubeDoc).
''' </summary>
Friend Structure LibrettoMisureTot
    Public Titolo As String
    Public idLibretto As Short
    Public idLibPregeo As Integer
    Public Elaborato As Boolean
    Public daRielaborare As Boolean
    Public Annotazioni As String
    Public DirImmagini As String
    Public TipoTrasfGPS As Short
    Public TipoAltiGPS As Short
    Public RifGPS As Short
    Public FusoUTM As Short
    Public Param1 As Double
    Public Param2 As Double
    Public Param3 As Double
    Public Param4 As Double
    Public Param5 As Double
    Public Param6 As Double
    Public Param7 As Double
    Public OndulMedia As Double
    Public FattScala As Double
    Public Rotazione As Double
    Public Traslazione As CubeDoc.Types.co3d
    Public FileGrid As String
    Public FieldBook() As LibrettoMisure.VarGlobal.PuntoLib_L
    Public PuntiGPS() As var_globalGPS.PuntoGPS
    Public LibStaz() As CubeDoc.Types.LibrettoTPS
    Public LibGPS() As CubeDoc.Types.LibrettoGPS
    Public LibSelvabex() As CubeDoc.Types.LibrettoSelvabex
    Public LibXYZ() As CubeDoc.Types.LibrettoXYZ
    Public LibLatLong() As CubeDoc.Types.LibrettoLatLong
    Public LibLivell() As CubeDoc.Types.LibrettoLivell
    Public Inquadramenti() As CubeDoc.Types.LibrettoInquadramenti
    Public Poligonali() As String
End Structure
