Namespace Global.ThEditor.LocalizedFileSetter

    ''' <summary>
    ''' Restituisce il nome della copia localizzata di un file, come "\simbpto.cat.ita".
    ''' </summary>
    Public Delegate Function ExternalGetLocalized(ByVal file As String) As String

    Public Class LocalizedFileSetter

        Private Shared GetLocalizedDelegate As ExternalGetLocalized = Nothing

        Public Shared Sub setExternalGetLocalized(ByVal extGetLocalized As ExternalGetLocalized)
            GetLocalizedDelegate = extGetLocalized
        End Sub

        ''' <summary>
        ''' Nome localizzato del file; senza delegate il nome resta com'è.
        ''' </summary>
        Friend Shared Function GetLocalized(ByVal file As String) As String
            If GetLocalizedDelegate Is Nothing Then Return file
            Return GetLocalizedDelegate(file)
        End Function

    End Class

End Namespace
