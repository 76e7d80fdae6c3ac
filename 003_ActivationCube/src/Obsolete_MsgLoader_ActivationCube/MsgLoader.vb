Namespace Obsolete_MsgLoader_ActivationCube
    Public Class MsgLoader

        Private Shared GetMsgDelegate As ExternalGtMessage = Nothing

        ' setExternalGetMsg
        ' Scopo: Settaggio funzione esterna per il prelevamento dei
        '        messaggi di stato
        ' Parametri:
        '            - extGetMsg - delega ad una funzione esterna per
        '                          il prelevamento dei messaggi
        ' Valore di ritorno:
        Public Shared Sub setExternalGetMsg(ByVal extGetMsg As ExternalGtMessage)
            GetMsgDelegate = extGetMsg
        End Sub

        Public Shared Function GetMsg(ByVal id As Integer) As String
            Return GetMsgDelegate(id).Replace("\n", Chr(13) & Chr(10))
        End Function
    End Class
End Namespace
