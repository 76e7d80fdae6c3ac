Namespace Global.MappeInternet

    Public Module globalVariables_MappeInternet

        Public Class globalVariables

            Public Shared NomeProdotto As String
            Public Shared fileExtens As String
            Public Shared templateExtens As String
            Public Shared backupExtens As String

            ' setExternalStrValue
            ' Scopo: Assegnare un valore a delle variabili stringa
            '        globali dove non è possibile definirle direttamente
            ' Valore di ritorno: True se il valore è stato assegnato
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

    ''' <summary>
    ''' Allineamento orizzontale di una riga di testo della stampa (scritto come campo corsivo: 0).
    ''' </summary>
    Public Enum AllignHor As Short
        Sinistra = 0
    End Enum

    ''' <summary>
    ''' Allineamento verticale di una riga di testo della stampa (scritto come campo sottolineato: 0).
    ''' </summary>
    Public Enum AllignVert As Short
        TestoSoloIn = 0
    End Enum

End Namespace
