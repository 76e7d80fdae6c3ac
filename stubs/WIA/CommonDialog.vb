' Stand-in for Windows Image Acquisition (WIA): the acquisition dialog finds no scanner or camera. The interfaces and enums are in 001_CubeOffice/src/WIA/WIA.vb.
Imports System.Runtime.InteropServices

Namespace WIA

    ''' <summary>
    ''' Immagine acquisita da una periferica.
    ''' </summary>
    Public Interface ImageFile
        Sub SaveFile(ByVal Filename As String)
    End Interface

    ''' <summary>
    ''' Finestra di acquisizione: senza periferiche WIA solleva la COMException di WIA
    ''' "nessuna periferica disponibile" (WIA_S_NO_DEVICE_AVAILABLE).
    ''' </summary>
    <ProgId("WIA.CommonDialog")>
    Public Class CommonDialog

        Public Function ShowAcquireImage(Optional ByVal DeviceType As Integer = 0, Optional ByVal Intent As Integer = 0,
                                         Optional ByVal Bias As Integer = &H20000,
                                         Optional ByVal FormatID As String = "{00000000-0000-0000-0000-000000000000}",
                                         Optional ByVal AlwaysSelectDevice As Boolean = False, Optional ByVal UseCommonUI As Boolean = True,
                                         Optional ByVal CancelError As Boolean = False) As ImageFile
            Throw New COMException("No WIA device of the selected type is available.", &H80210015)
        End Function

    End Class

End Namespace
