' ExternalGtMessage
' Scopo: Funzione esterna evocata dal programma generico per
'        prendere i messaggi da visualizzare
' Parametri:
'            - Id - identifica il messaggio richiesto
' Valore di ritorno:
'            - Stringa contenente il messaggio
Public Delegate Function ExternalGtMessage(ByVal Id As Integer) As String

Public Class MsgLoader

    Private Shared GetMsgDelegate As ExternalGtMessage = Nothing

    ' setExternalGetMsg
    ' Scopo: Settaggio funzione esterna per il prelevamento dei
    '        messaggi (il programma registra qui il suo GetMsg)
    ' Parametri:
    '            - extGetMsg - delega ad una funzione esterna per
    '                          il prelevamento dei messaggi
    Public Shared Sub setExternalGetMsg(ByVal extGetMsg As ExternalGtMessage)
        GetMsgDelegate = extGetMsg
    End Sub

    ' Va impostata con setExternalGetMsg prima di ogni GetMsg.
    Public Shared Function GetMsg(ByVal id As Integer) As String
        Return GetMsgDelegate(id).Replace("\n", Chr(13) & Chr(10))
    End Function
End Class
