Namespace LocalizedFileSetter

    ''' <summary>
    ''' Returns the name of the localized copy of a file, such as "help.txt.ita".
    ''' </summary>
    Public Delegate Function ExternalGetLocalized(ByVal file As String) As String

    Public Class LocalizedFileSetter

        Private Shared GetLocalizedDelegate As ExternalGetLocalized = Nothing

        Public Shared Sub setExternalGetLocalized(ByVal extGetLocalized As ExternalGetLocalized)
            GetLocalizedDelegate = extGetLocalized
        End Sub

    End Class

End Namespace
