Namespace Global.Pregeo1060

    ''' <summary>
    ''' Firma digitale dei PDF: serve il dispositivo di firma, che qui non c'e'.
    ''' </summary>
    Public Class frm_firma
    End Class

End Namespace
