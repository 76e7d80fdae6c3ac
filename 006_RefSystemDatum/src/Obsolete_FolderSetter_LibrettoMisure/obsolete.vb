Namespace Obsolete_FolderSetter_LibrettoMisure
    ''' <summary>
    ''' Signature only: a parameterless function returning a folder path.
    ''' </summary>
    Public Delegate Function ExternalGetFolderDelegate() As String
End Namespace

' Il delegato ExternalGtMessage è già dichiarato in Obsolete_MsgLoader_LibrettoMisure.vb: una sola copia
'Namespace Obsolete_MsgLoader_LibrettoMisure
'    Public Delegate Function ExternalGtMessage(ByVal Id As Integer) As String
'End Namespace
