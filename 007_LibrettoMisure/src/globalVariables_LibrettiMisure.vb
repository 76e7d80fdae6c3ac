Public Module globalVariables_LibrettiMisure

    Public Class globalVariables

        Public Shared NomeProdotto As String
        Public Shared fileExtens As String
        Public Shared templateExtens As String
        Public Shared backupExtens As String
        Public Shared ThpTempDir As String
        Public Shared Lingua As Integer

        ''' <summary>
        ''' Ids 0 to 3 as for the other libraries; id 4 is the temporary folder. Any other id
        ''' returns False and changes nothing.
        ''' </summary>
        Public Shared Function setExternalStrValue(ByVal ValueId As Integer, ByVal Value As String) As Boolean
            Select Case ValueId
                Case 0 : NomeProdotto = Value
                Case 1 : fileExtens = Value
                Case 2 : templateExtens = Value
                Case 3 : backupExtens = Value
                Case 4 : ThpTempDir = Value
                Case Else : Return False
            End Select
            Return True
        End Function

        ''' <summary>
        ''' Id 0 is the interface language (0 Italian, any other English).
        ''' </summary>
        Public Shared Function setExternalIntValue(ByVal ValueId As Integer, ByVal Value As Integer) As Boolean
            Select Case ValueId
                Case 0 : Lingua = Value
                Case Else : Return False
            End Select
            Return True
        End Function

    End Class

End Module
