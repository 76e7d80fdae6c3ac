Partial Public Class PtiTopo

    ''' <summary>
    ''' Lingua dell'interfaccia (0 italiano): come rito.checkLanguage, dal file Obsato.ini.
    ''' </summary>
    Private Function checkLanguage() As Integer
        Return rito.checkLanguage()
    End Function

End Class
