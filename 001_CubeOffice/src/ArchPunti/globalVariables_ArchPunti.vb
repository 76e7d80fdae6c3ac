Namespace Global.ArchPunti

    Public Module globalVariables_ArchPunti

        Public Class globalVariables

            Public Shared NomeProdotto As String
            Public Shared fileExtens As String
            Public Shared templateExtens As String
            Public Shared backupExtens As String

            ' setExternalStrValue
            ' Scopo: Assegnare un valore a delle variabili stringa
            '        globali dove non è possibile definirle direttamente
            ' Parametri:
            '            - ValueId - identifica di quale variabile occorre
            '                        modificare il valore
            '            - Value - nuovo valore
            ' Valore di ritorno:
            '            - True - il valore è stato assegnato
            '            - False - il valore non è stato assegnato
            Public Shared Function setExternalStrValue(ByVal ValueId As Integer, ByVal Value As String) As Boolean
                Select Case ValueId
                    Case 0
                        NomeProdotto = Value
                    Case 1
                        fileExtens = Value
                    Case 2
                        templateExtens = Value
                    Case 3
                        backupExtens = Value
                    Case Else
                        Return False
                End Select
                Return True
            End Function

        End Class

    End Module

End Namespace
