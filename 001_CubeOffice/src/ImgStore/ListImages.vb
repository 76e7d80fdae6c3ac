Namespace Global.ImgStore

    ''' <summary>
    ''' Archivio delle immagini della finestra di avvio; si libera con Dispose insieme alla finestra.
    ''' </summary>
    Public Class ListImages
        Inherits System.ComponentModel.Component
    End Class

End Namespace
