' ExternalGetFolderDelegate
' Scopo: Funzione esterna evocata dal programma generico per
'        restituire la cartella dei dati del programma
' Valore di ritorno:
'            - percorso assoluto della cartella, terminato dal separatore
Public Delegate Function ExternalGetFolderDelegate() As String

Public Class FolderSetter

    Private Shared GetDataFolderDelegate As ExternalGetFolderDelegate = Nothing

    ' setExternalGetDataFolder
    ' Scopo: Settaggio funzione esterna per il prelevamento della
    '        cartella dei dati del programma
    Public Shared Sub setExternalGetDataFolder(ByVal extGetFolder As ExternalGetFolderDelegate)
        GetDataFolderDelegate = extGetFolder
    End Sub

    ' Va impostata con setExternalGetDataFolder prima di ogni GetDataFolder.
    Public Shared Function GetDataFolder() As String
        Return GetDataFolderDelegate()
    End Function
End Class
