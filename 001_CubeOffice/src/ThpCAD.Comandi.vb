Partial Public Class ThpCAD

    ''' <summary>
    ''' Codici di rito.ExternalCommand usati da ThpCAD: 2 ricarica la lista dei layer.
    ''' </summary>
    Private Enum myCommands As Short
        CmpLayer = 2
    End Enum

End Class
