Imports System.IO
Imports Xunit

' La scelta della lingua (rito checkLanguage / writeOnFileLang) passa per le chiamate INI di
' kernel32, dichiarate qui come in 001_CubeOffice IniFile.vb.
Public Class IniFileTests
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

    ' come IniFile.IniFileReadStrValue
    Private Function Leggi(Filename As String, Section As String, Key As String, lpDefault As String) As String
        ' The buffer holds 255 spaces, and its length is passed as nSize. The API returns the
        ' number of characters it copied, so Substring drops the padding. For example, the value
        ' "0" gives ret 1 and the result "0".
        Dim buffer As String = New String(" "c, 255)
        Dim ret As Integer = GetPrivateProfileString(Section, Key, lpDefault, buffer, buffer.Length, Filename)
        Return buffer.Substring(0, ret)
    End Function

    <Fact>
    Public Sub LinguaScrittaERilettaDalFileIni()
        Dim cartella As String = Path.Combine(Path.GetTempPath(), "ini" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(cartella)
        ' percorso con la barra rovesciata, come lo compone checkLanguage
        Dim fileIni As String = cartella & "\Obsato.ini"
        Try
            ' The file does not exist yet, so the read returns the default passed in.
            Assert.Equal("1", Leggi(fileIni, "Languages", "CubeLink4", "1"))
            ' A non-zero return means the write succeeded and the file was created.
            Assert.NotEqual(0, WritePrivateProfileString("Languages", "CubeLink4", "0", fileIni))
            Assert.Equal("0", Leggi(fileIni, "Languages", "CubeLink4", "1"))
            ' riscrivere la chiave la sostituisce, un'altra sezione non la tocca
            WritePrivateProfileString("Altro", "CubeLink4", "7", fileIni)
            WritePrivateProfileString("Languages", "CubeLink4", "1", fileIni)
            ' The key now exists, so the default "9" is ignored.
            Assert.Equal("1", Leggi(fileIni, "Languages", "CubeLink4", "9"))
            Assert.Equal("7", Leggi(fileIni, "Altro", "CubeLink4", "9"))
            ' A key that is missing from an existing section still returns the default.
            Assert.Equal("9", Leggi(fileIni, "Languages", "CubeLink3", "9"))
        Finally
            ' Finally removes the folder even when an assertion fails.
            Directory.Delete(cartella, True)
        End Try
    End Sub
End Class
