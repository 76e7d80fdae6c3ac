Imports System.Data.SQLite

Namespace Global.CubeADriver

    ''' <summary>
    ''' Funzioni di servizio sul database del controller Cube-a (.pd, SQLite).
    ''' </summary>
    Public Class SQLiteUtils

        ''' <summary>
        ''' Vero se il database ha la tabella Covariance (i file delle versioni precedenti non l'hanno).
        ''' </summary>
        Public Shared Function CheckIfCovarianceTablesExist(ByVal conn As SQLiteConnection) As Boolean
            ' Only the table's existence is checked, not its columns.
            Return EsisteTabella(conn, "Covariance")
        End Function

        ''' <summary>
        ''' Vero se il database ha tutte e tre le tabelle CAD: CADLayers, CADEntities e CADEntityVertices.
        ''' </summary>
        Public Shared Function CheckIfCADTablesExist(ByVal conn As SQLiteConnection) As Boolean
            ' AndAlso stops at the first missing table, so the result is True only when all three
            ' exist.
            Return EsisteTabella(conn, "CADLayers") AndAlso EsisteTabella(conn, "CADEntities") AndAlso EsisteTabella(conn, "CADEntityVertices")
        End Function

        Private Shared Function EsisteTabella(ByVal conn As SQLiteConnection, ByVal nome As String) As Boolean
            Using cmd As SQLiteCommand = conn.CreateCommand
                ' type = 'table' leaves out views and indexes. The name comparison uses SQLite's
                ' default case-sensitive text match.
                cmd.CommandText = "SELECT count(*) FROM sqlite_master WHERE type = 'table' AND name = @nome;"
                cmd.Parameters.AddWithValue("@nome", nome)
                ' count(*) comes back as a boxed Int64, and Convert handles it without a cast.
                Return Convert.ToInt64(cmd.ExecuteScalar()) > 0
            End Using
        End Function

        ' Lettura di una colonna per nome: un campo assente o NULL da' il valore di default.
        Friend Shared Function LeggeStringa(ByVal rd As IDataRecord, ByVal colonna As String) As String
            ' A column that is absent or NULL reaches here as Nothing and gives "".
            Dim v As Object = LeggeValore(rd, colonna)
            If v Is Nothing Then Return ""
            Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function LeggeDouble(ByVal rd As IDataRecord, ByVal colonna As String) As Double
            Dim v As Object = LeggeValore(rd, colonna)
            If v Is Nothing Then Return 0
            If TypeOf v Is String Then
                Dim d As Double
                ' Commas become points, so "12,5" reads as 12.5. Text that does not parse gives 0,
                ' because TryParse leaves d at 0.
                Double.TryParse(CStr(v).Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d)
                Return d
            End If
            Return Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function LeggeLong(ByVal rd As IDataRecord, ByVal colonna As String) As Long
            ' Math.Round uses ties-to-even, so 2.5 gives 2 and 3.5 gives 4. A value beyond the
            ' Long range makes CLng throw.
            Return CLng(Math.Round(LeggeDouble(rd, colonna)))
        End Function

        Friend Shared Function LeggeData(ByVal rd As IDataRecord, ByVal colonna As String) As Date
            Dim v As Object = LeggeValore(rd, colonna)
            ' Date.MinValue stands for both a missing value and a value that cannot be parsed.
            If v Is Nothing Then Return Date.MinValue
            If TypeOf v Is Date Then Return CDate(v)
            Dim d As Date
            ' The text is parsed with invariant culture rules, whatever the machine's regional
            ' settings.
            If Date.TryParse(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
            Return Date.MinValue
        End Function

        Private Shared Function LeggeValore(ByVal rd As IDataRecord, ByVal colonna As String) As Object
            For i As Integer = 0 To rd.FieldCount - 1
                ' Columns are found by a case-insensitive linear scan, so each call costs one pass
                ' over the fields. If two columns share a name, the first one wins.
                If String.Compare(rd.GetName(i), colonna, True) = 0 Then
                    If rd.IsDBNull(i) Then Return Nothing
                    Return rd.GetValue(i)
                End If
            Next
            Return Nothing
        End Function

    End Class

End Namespace
