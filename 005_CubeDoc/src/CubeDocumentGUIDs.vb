''' <summary>
''' Holds the fixed GUID string that identifies the main document.
''' </summary>
Public Module CubeDocumentGUIDs
    Public Const guidMainDocument As String = "{B347C13F-45BC-4863-81B9-2E423EBD516C}"
End Module
