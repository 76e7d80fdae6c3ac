''' <summary>
''' Reads and writes single string values in INI files through the kernel32 profile-string
''' functions. A read passes a string of 255 spaces as the output buffer and keeps only the first
''' ret characters, the count the API reports copying. A missing key yields lpDefault, and a longer
''' value comes back cut to fit the buffer. A write returns True when the API returns nonzero.
''' </summary>
Public Module IniFile
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32.dll" ( _
        ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As String, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer
    Private Declare Auto Function WritePrivateProfileString Lib "kernel32.dll" ( _
        ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, _
        ByVal lpString As String, _
        ByVal lpFileName As String) As Integer

    Public Function IniFileReadStrValue(Filename As String, Section As String, Key As String, Optional lpDefault As String = "") As String
        Const MAX_BUFF As Integer = 255
        Dim buffer As String = New String(" "c, MAX_BUFF)
        Dim ret As Integer = GetPrivateProfileString(Section, Key, lpDefault, buffer, buffer.Length, Filename)
        Return buffer.Substring(0, ret)
    End Function
    Public Function IniFileWriteStrValue(Filename As String, Section As String, Key As String, Value As String, Optional bRaiseError As Boolean = False) As Boolean
        Return IIf(WritePrivateProfileString(Section, Key, Value, Filename) = 0, False, True)
    End Function
End Module
