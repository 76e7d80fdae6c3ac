Namespace Global.ThpCubeForm

    Public Module ModuloLingua

        ''' <summary>
        ''' Lingua dell'interfaccia, la stessa di rito.checkLanguage (0 italiano).
        ''' </summary>
        Public Function checkLanguage() As Integer
            Return Global.CubeOffice.rito.checkLanguage()
        End Function

    End Module

End Namespace
