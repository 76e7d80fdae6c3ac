
Module MsgLoader
    'il record che contiene le funzioni di caricamento e di gestione delle stringhe

    Public msgLoaderInstance As New MessageStore
    Public Function GetMsg(id As Integer) As String
        Dim s As String

        s = msgLoaderInstance.GetMsg(id)
        s = s.Replace("\n", vbCrLf)
        If s.IndexOf("%") >= 0 Then
            s = s.Replace("%appname%", var_globalGPS.NomeProdotto)
        End If
        Return s
    End Function

    'specifica una lingua, cercando un file di testo messaggi nella lingua specificata
    Public Function SelectLanguage(langId As Integer) As Boolean
        Dim d As String
        Dim f As String

        'registra la funzione di lettura dei messaggi nella libreria condivisa
        AppShared.MsgLoader.setExternalGetMsg(New AppShared.ExternalGtMessage(AddressOf GetMsg))
        ActivationCube.Obsolete_MsgLoader_ActivationCube.MsgLoader.setExternalGetMsg(New ActivationCube.Obsolete_MsgLoader_ActivationCube.ExternalGtMessage(AddressOf GetMsg))

        ' ricostruisce il percorso al file di testo con le traduzioni usato come sorgente
        d = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Obsato\Cube-link\Language"
        Select Case langId
            Case 0
                f = "Italiano.txt"
            Case 1
                f = "English.txt"
            Case Else
                f = "messaggi.ita"
        End Select
        f = d & "\" & f

        Return msgLoaderInstance.LoadMessages(f)
    End Function

    'archivio dei messaggi caricati, indicizzati per id
    Public Class MessageStore
        Private msgStore As Dictionary(Of Integer, String)

        Public Sub New()
            msgStore = New Dictionary(Of Integer, String)
        End Sub

        Public Function GetMsg(id As Integer) As String
            Dim s As String = ""
            Try
                If Not msgStore.TryGetValue(id, s) Then
                    s = "(" & id.ToString() & ")?"
                End If
            Catch ex As Exception
                s = "(" & id.ToString() & ")?"
            End Try
            Return s
        End Function

        'carica i messaggi da un file di testo con righe nel formato <id>=<testo>
        Public Function LoadMessages(path As String) As Boolean
            Clear()
            Try
                Dim line As String
                Dim id As Integer
                Using sr As New System.IO.StreamReader(path)
                While Not sr.EndOfStream
                    line = sr.ReadLine()
                    Dim p As Integer = line.IndexOf("=")
                    If p > 0 And p < 8 Then
                        id = CInt(Val(Mid(line, 1, p)))
                        line = Trim(Mid(line, p + 2))
                        'rimuove le tabulazioni iniziali
                        Do While line.Length > 0
                            If line.First() <> vbTab Then Exit Do
                            line = Trim(Mid(line, 2))
                        Loop
                        'rimuove le tabulazioni finali
                        Do While line.Length > 0
                            If line.Last() <> vbTab Then Exit Do
                            line = Trim(Mid(line, 1, line.Length - 1))
                        Loop
                        msgStore(id) = line
                    End If
                End While
                End Using
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        Private Sub Clear()
            msgStore.Clear()
        End Sub
    End Class
End Module
