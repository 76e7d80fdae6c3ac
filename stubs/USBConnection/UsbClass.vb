' Stand-in for the USBConnection library that downloads field books from an instrument over USB: no instrument can be reached here, so none is ever found.
Namespace Global.USBConnection

    Public Class UsbClass
        Implements IDisposable

        Public CartellaLavoroAttuale As String
        Public TipoImportazione As String
        Public CartellaFoto As String
        Public CartellaDB As String

        ''' <summary>
        ''' Looks for the instrument Periferica: none is found, the user is told and FileLavoro
        ''' stays empty.
        ''' </summary>
        Public Sub usb(ByVal Periferica As String, ByRef FileLavoro As String)
            FileLavoro = ""
            MessageBox.Show(Periferica & ": nessuno strumento collegato", "USB", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
