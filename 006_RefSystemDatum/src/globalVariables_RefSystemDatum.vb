''' <summary>
''' Keeps product-wide string settings as shared fields that outside code assigns by numeric id
''' through setExternalStrValue.
''' </summary>
Public Module globalVariables_RefSystemDatum

    Public Class globalVariables

        Public Shared NomeProdotto As String
        Public Shared fileExtens As String
        Public Shared templateExtens As String
        Public Shared backupExtens As String

        ''' <summary>
        ''' Ids 0 to 3 set the four fields in declaration order; any other id leaves every field
        ''' unchanged and returns False, so callers can detect an unsupported id.
        ''' </summary>
        Public Shared Function setExternalStrValue(ByVal ValueId As Integer, ByVal Value As String) As Boolean
            Select Case ValueId
                Case 0 : NomeProdotto = Value
                Case 1 : fileExtens = Value
                Case 2 : templateExtens = Value
                Case 3 : backupExtens = Value
                Case Else : Return False
            End Select
            Return True
        End Function

    End Class

End Module
