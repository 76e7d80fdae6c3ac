' Parametri e utilita' comuni che le librerie chiamano nello spazio dei nomi AppSharedCS.
Namespace Global.AppSharedCS

    Public NotInheritable Class AppParameterSet

        ''' <summary>Cartella dei dati impostata dal programma (FolderSetter), terminata dal separatore.</summary>
        Public Shared Function GetDataFolder() As String
            Return AppShared.FolderSetter.GetDataFolder()
        End Function

        ''' <summary>Cartella dei grigliati italiani, dentro la cartella dei dati.</summary>
        Public Shared Function GetItalyGridsFolder() As String
            Return GetDataFolder() & "Grigliati\"
        End Function
    End Class

    Public NotInheritable Class NumFormat

        ''' <summary>
        ''' Numero con decimali cifre decimali e il punto come separatore, allungato con spazi a
        ''' destra fino a campo caratteri (0 = nessun allungamento).
        ''' </summary>
        Public Shared Function UnitlessMyOutFormat(ByVal valore As Double, ByVal decimali As Integer, ByVal campo As Integer) As String
            Dim s As String = valore.ToString("F" & decimali.ToString(), Globalization.CultureInfo.InvariantCulture)
            If s.Length < campo Then s &= Space(campo - s.Length)
            Return s
        End Function
    End Class

    Public NotInheritable Class StringUtils

        ''' <summary>Raddoppia gli apici, per scrivere il testo fra apici in un comando SQL.</summary>
        Public Shared Function FixStringForSQL(ByVal testo As String) As String
            If testo Is Nothing Then Return ""
            Return testo.Replace("'", "''")
        End Function

        ''' <summary>
        ''' Divide il testo sul separatore; a richiesta toglie gli spazi ai pezzi e scarta quelli vuoti.
        ''' </summary>
        Public Shared Function SplitStrToList(ByVal separatore As String, ByVal testo As String, ByVal togliVuoti As Boolean, ByVal togliSpazi As Boolean) As List(Of String)
            Dim lista As New List(Of String)
            If testo Is Nothing Then Return lista
            For Each pezzo As String In testo.Split(New String() {separatore}, StringSplitOptions.None)
                If togliSpazi Then pezzo = pezzo.Trim()
                If togliVuoti AndAlso pezzo = "" Then Continue For
                lista.Add(pezzo)
            Next
            Return lista
        End Function
    End Class

End Namespace
