Namespace Obsolete_FolderSetter_ActivationCube
    ' ExternalSTfolder
    ' Scopo: Funzione esterna evocata dal programma generico per 
    '        settare il percorso della cartella da aprire nella
    '        finestra della navigazione
    ' Parametri:
    ' Valore di ritorno:
    '            - Stringa contenente il percorso assoluto della cartella
    '              da aprire
    Public Delegate Function ExternalSTfolder() As String
End Namespace

Namespace Obsolete_MsgLoader_ActivationCube
    ' ExternalGtMessage
    ' Scopo: Funzione esterna evocata dal programma generico per 
    '        prendere i messaggi da visualizzare nella barra di stato
    ' Parametri:
    '            - Id - identifica il messaggio richiesto
    ' Valore di ritorno:
    '            - Stringa contenente il messaggio di stato
    Public Delegate Function ExternalGtMessage(ByVal Id As Integer) As String
End Namespace
