''' <summary>
''' Returns the version string stored in version.ini in the data folder, picking the entry by
''' whether the process is 64-bit.
''' </summary>
Module VersionCheck
    Public Function getVersion() As String
        Dim iniFile As String = var_globalGPS.GetDataFolder() & "version.ini"
        Dim entryKey As String

        ' A 64-bit process reads the key Version and a 32-bit one reads Version32, both under the
        ' section Version.
        If System.Environment.Is64BitProcess Then
            entryKey = "Version"
        Else
            entryKey = "Version32"
        End If

        Return AppShared.IniFile.IniFileReadStrValue(iniFile, "Version", entryKey, "4.1.20180224")
    End Function
End Module
