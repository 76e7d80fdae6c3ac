Imports System.IO

Public Class IniFile

    ''' <summary>
    ''' Valore della chiave nella sezione [sezione] del file ini (nomi senza distinzione fra
    ''' maiuscole e minuscole); restituisce valDefault se il file, la sezione o la chiave mancano.
    ''' </summary>
    Public Shared Function IniFileReadStrValue(ByVal nomeFile As String, ByVal sezione As String, ByVal chiave As String, ByVal valDefault As String) As String
        If Not File.Exists(nomeFile) Then Return valDefault
        Dim sezioneCorrente As String = ""
        For Each riga As String In File.ReadAllLines(nomeFile)
            riga = riga.Trim()
            If riga.StartsWith("[") AndAlso riga.EndsWith("]") Then
                sezioneCorrente = riga.Substring(1, riga.Length - 2).Trim()
            ElseIf String.Compare(sezioneCorrente, sezione, True) = 0 AndAlso riga.Contains("=") Then
                Dim p As Integer = riga.IndexOf("="c)
                If String.Compare(riga.Substring(0, p).Trim(), chiave, True) = 0 Then Return riga.Substring(p + 1).Trim()
            End If
        Next
        Return valDefault
    End Function
End Class
