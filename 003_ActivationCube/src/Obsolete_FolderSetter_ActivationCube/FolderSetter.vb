Namespace Obsolete_FolderSetter_ActivationCube
    Public Class FolderSetter

        Private Shared GetDataFolderDelegate As ExternalSTfolder = Nothing

        ' setExternalGetDataFolder
        ' Scopo: Settaggio funzione esterna per il prelevamento della
        '        cartella dei dati del programma (dove sta il file di attivazione)
        ' Parametri:
        '            - extGetFolder - delega ad una funzione esterna che
        '                             restituisce la cartella dei dati
        ' Valore di ritorno:
        Public Shared Sub setExternalGetDataFolder(ByVal extGetFolder As ExternalSTfolder)
            GetDataFolderDelegate = extGetFolder
        End Sub

        Public Shared Function GetDataFolder() As String
            Return GetDataFolderDelegate()
        End Function
    End Class
End Namespace
