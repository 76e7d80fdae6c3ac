''' <summary>
''' Handler per operazioni con interfacce C/C++ per USAGeOid.
''' </summary>
Public Class USAGeodInterop
    ''' <summary>Indica modello geoidico GEOID12B</summary>
    Public Const ModelGeoid12B As Integer = 13

    ''' <summary>
    ''' Imposta la cartella radice dei geoidi memorizzati.
    ''' </summary>
    ''' <param name="Folder">Cartella con file</param>
    Private Declare Sub obsato_usageoid_setGeoidsRootFolder Lib "USAGeoid.dll" (ByVal Folder As String)

    ''' <summary>
    ''' Ottiene il valore di undulazione.
    ''' Il valore viene restituito in funzione della posizione geografica richiesta.
    ''' </summary>
    ''' <param name="iModel">Modello geoidico. Per il modello GEOID12B (ModelGeoid12B)</param>
    ''' <param name="latDeg">Latitudine [Gradi.decimi]</param>
    ''' <param name="lonDeg">Longitudine [Gradi.decimi]</param>
    ''' <returns>Undulazione in metri, double.NaN se non ci sono dati nel punto</returns>
    Private Declare Function obsato_usageoid_getUndulation Lib "USAGeoid.dll" (ByVal iModel As Integer, ByVal latDeg As Double, ByVal lonDeg As Double) As Double

    ''' <summary>
    ''' Impostazione della cartella che contiene i file geoidici.
    ''' </summary>
    ''' <param name="Folder">Cartella con file</param>
    Public Shared Sub SetGeoidsRootFolder(ByVal Folder As String)
        ' Declare without Ansi or Unicode marshals Folder as an ANSI string, so characters outside
        ' the system code page may not reach the library intact.
        obsato_usageoid_setGeoidsRootFolder(Folder)
    End Sub

    ''' <summary>
    ''' Ottiene il valore dell'undulazione da un modello.
    ''' </summary>
    ''' <param name="iModel">Modello geoidico. Per il modello GEOID12B (ModelGeoid12B)</param>
    ''' <param name="latDeg">Latitudine [Gradi.decimi]</param>
    ''' <param name="lonDeg">Longitudine [Gradi.decimi]</param>
    ''' <param name="ErrorValue">Valore da restituire in caso di errore o altre condizioni anomale</param>
    ''' <returns>Undulazione in metri</returns>
    Public Shared Function GetUndulation(ByVal iModel As Integer, ByVal latDeg As Double, ByVal lonDeg As Double,
                                         ByVal ErrorValue As Double) As Double

        Dim undulazione As Double
        ' The native call reports no data as NaN or as a large negative value, which is why both
        ' are checked below.
        undulazione = obsato_usageoid_getUndulation(iModel, latDeg, lonDeg)
        ' Both tests run on every call. A result of -999.0 or lower returns ErrorValue, for
        ' example -9999 gives ErrorValue while -998.9 passes through unchanged.
        If Double.IsNaN(undulazione) = True Or undulazione <= -999 Then
            undulazione = ErrorValue
        End If

        Return undulazione
    End Function
End Class
