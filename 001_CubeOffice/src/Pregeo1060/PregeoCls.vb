Imports System.Data.SQLite
Imports System.IO
Imports System.Text

Namespace Global.Pregeo1060

    ''' <summary>
    ''' Archivio dei lavori di Pregeo 10.60 (arch\arch2.db nella cartella di Pregeo, SQLite):
    '''   Lavori (ID, Nome, Libretto)   Libretto e' il testo del libretto delle misure (.dat)
    '''   Punti (IDLavoro, Nome, X, Y, Z, SqmX, SqmY, SqmZ, Descrizione, Simbolo)
    '''   Raster (IDLavoro, NomeFile, ScalaX, ScalaY, OrigineX, OrigineY)
    ''' ImportaLavoroPregeo scrive per rito.ImportaLavoroPregeo il libretto del lavoro scelto (in
    ''' FileDat e in ThoposDirTemp\dattemp.tmp) e i suoi punti, raster e dati del lavoro in FilePunti:
    ''' sezioni [punti], [raster], [base], righe "dm" ... "eob", campi separati da ChrW(1).
    ''' </summary>
    Public Class PregeoCls
        Implements IDisposable

        Public Property ThoposDirRes As String = ""
        ''' <summary>
        ''' This folder receives the extra copy dattemp.tmp. If it is left empty, Path.Combine
        ''' yields just "dattemp.tmp", which is written to the process's current directory.
        ''' </summary>
        Public Property ThoposDirTemp As String = ""
        Public Property CartellaPregeo As String = ""

        Private Const Titolo As String = "Pregeo"

        Public Sub ImportaLavoroPregeo(ByVal Archivio As String, ByVal FileDat As String, ByVal FilePunti As String)
            ' The path is checked first because System.Data.SQLite by default creates a new empty
            ' database when the file does not exist, and the queries would then fail with a less
            ' clear message.
            If Not File.Exists(Archivio) Then
                MessageBox.Show("Archivio Pregeo non trovato:" & vbCrLf & Archivio, Titolo, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' Any exception from reading or writing, including a non-numeric value in a numeric
            ' column, ends the import with a warning and is not passed on to the caller.
            Try
                ScriveLavoro(Archivio, FileDat, FilePunti)
            Catch ex As Exception
                MessageBox.Show("Archivio Pregeo non leggibile:" & vbCrLf & ex.Message, Titolo, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        Private Sub ScriveLavoro(ByVal Archivio As String, ByVal FileDat As String, ByVal FilePunti As String)
            Using con As New SQLiteConnection("Data Source=" & Archivio & ";Version=3")
                con.Open()
                ' The user picks the job first. A result of -1 (empty archive or dialog not
                ' confirmed) ends the import before any file is created or overwritten.
                Dim idLavoro As Long = ScegliLavoro(con, True)
                If idLavoro < 0 Then Exit Sub

                Dim nome As String = "", libretto As String = ""
                Using cmd As SQLiteCommand = con.CreateCommand
                    cmd.CommandText = "SELECT Nome, Libretto FROM Lavori WHERE ID = @id;"
                    cmd.Parameters.AddWithValue("@id", idLavoro)
                    Using rd As SQLiteDataReader = cmd.ExecuteReader()
                        ' If the chosen ID has no row, the name and the book text stay empty and
                        ' both book files are written empty.
                        If rd.Read() Then
                            nome = Testo(rd, 0)
                            libretto = Testo(rd, 1)
                        End If
                    End Using
                End Using
                ' Encoding.Default is the system's ANSI code page, so the book text is written in
                ' that encoding rather than UTF-8.
                File.WriteAllText(FileDat, libretto, Encoding.Default)
                File.WriteAllText(Path.Combine(ThoposDirTemp, "dattemp.tmp"), libretto, Encoding.Default)

                Dim sep As String = ChrW(1)
                ' Append is False, so an existing FilePunti is replaced. Each section is a header
                ' line, a "dm" line, one line per row with fields joined by ChrW(1), and an "eob"
                ' line.
                Using sw As New StreamWriter(FilePunti, False, Encoding.Default)
                    sw.WriteLine("[punti]")
                    sw.WriteLine("dm" & sep)
                    Using cmd As SQLiteCommand = con.CreateCommand
                        cmd.CommandText = "SELECT Nome, X, Y, Z, SqmX, SqmY, SqmZ, Descrizione, Simbolo FROM Punti WHERE IDLavoro = @id;"
                        cmd.Parameters.AddWithValue("@id", idLavoro)
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            While rd.Read()
                                ' The nine fields follow the query order. A null text becomes an
                                ' empty field and a null number becomes "0", so every row has the
                                ' same field count.
                                sw.WriteLine(String.Join(sep, Testo(rd, 0), Numero(rd, 1), Numero(rd, 2), Numero(rd, 3), Numero(rd, 4), Numero(rd, 5), Numero(rd, 6), Testo(rd, 7), Numero(rd, 8)))
                            End While
                        End Using
                    End Using
                    sw.WriteLine("eob" & sep)
                    sw.WriteLine("[raster]")
                    sw.WriteLine("dm" & sep)
                    Using cmd As SQLiteCommand = con.CreateCommand
                        cmd.CommandText = "SELECT NomeFile, ScalaX, ScalaY, OrigineX, OrigineY FROM Raster WHERE IDLavoro = @id;"
                        cmd.Parameters.AddWithValue("@id", idLavoro)
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            ' Each raster gets a running number from 1 as its first field; for
                            ' example, the second raster of the job starts with "2", followed by
                            ' its file name, scales and origin.
                            Dim n As Integer = 0
                            While rd.Read()
                                n += 1
                                sw.WriteLine(String.Join(sep, n.ToString, Testo(rd, 0), Numero(rd, 1), Numero(rd, 2), Numero(rd, 3), Numero(rd, 4)))
                            End While
                        End Using
                    End Using
                    sw.WriteLine("eob" & sep)
                    sw.WriteLine("[base]")
                    sw.WriteLine("dm" & sep)
                    ' The job ID is written both before and after the name; for example, ID 7
                    ' gives "7", the name and "7", separated by ChrW(1).
                    sw.WriteLine(String.Join(sep, idLavoro.ToString, nome, idLavoro.ToString))
                    sw.WriteLine("eob" & sep)
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Elenco dei libretti (lavori) dell'archivio.
        ''' </summary>
        Public Sub GestioneLibretti(ByVal Archivio As String)
            If Not File.Exists(Archivio) Then
                MessageBox.Show("Archivio Pregeo non trovato:" & vbCrLf & Archivio, Titolo, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            Try
                Using con As New SQLiteConnection("Data Source=" & Archivio & ";Version=3")
                    con.Open()
                    ' ScegliLavoro is called with scelta False, so the list is only shown and the
                    ' returned value is not used.
                    ScegliLavoro(con, False)
                End Using
            Catch ex As Exception
                MessageBox.Show("Archivio Pregeo non leggibile:" & vbCrLf & ex.Message, Titolo, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        ''' <summary>
        ''' Apre nel browser la monografia del punto fiduciale: l'indirizzo del servizio seguito dal
        ''' nome del punto.
        ''' </summary>
        Public Sub MonografiaWEB(ByVal NomePunto As String, ByVal Indirizzo As String)
            Try
                ' EscapeDataString percent-encodes the name, so "AB 12" is appended as "AB%2012".
                ' Nothing is inserted between the address and the name, so Indirizzo must end
                ' exactly where the name begins.
                Process.Start(Indirizzo & Uri.EscapeDataString(NomePunto))
            Catch ex As Exception
                MessageBox.Show(ex.Message, Titolo, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        ' Mostra i lavori dell'archivio; con scelta restituisce l'ID di quello scelto, -1 altrimenti.
        Private Function ScegliLavoro(ByVal con As SQLiteConnection, ByVal scelta As Boolean) As Long
            ' The two lists run in parallel: the position chosen in the dialog indexes both, which
            ' keeps the names, sorted by Nome, matched to their IDs.
            Dim ids As New List(Of Long), nomi As New List(Of String)
            Using cmd As SQLiteCommand = con.CreateCommand
                cmd.CommandText = "SELECT ID, Nome FROM Lavori ORDER BY Nome;"
                Using rd As SQLiteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        ids.Add(rd.GetInt64(0))
                        nomi.Add(Testo(rd, 1))
                    End While
                End Using
            End Using
            ' An empty archive is reported and returns -1 even when only listing, so no empty
            ' dialog is shown.
            If ids.Count = 0 Then
                MessageBox.Show("L'archivio Pregeo non contiene lavori.", Titolo, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return -1
            End If
            ' Leaving the Using block by Return still disposes the dialog. Indice is -1 unless the
            ' dialog closed with OK.
            Using f As New frm_sceltaLavoro(nomi, scelta)
                f.ShowDialog()
                If f.Indice < 0 Then Return -1
                Return ids(f.Indice)
            End Using
        End Function

        Private Shared Function Testo(ByVal rd As SQLiteDataReader, ByVal i As Integer) As String
            ' Values go through the invariant culture, so numbers or dates stored in a text column
            ' never pick up the local decimal separator.
            If rd.IsDBNull(i) Then Return ""
            Return Convert.ToString(rd.GetValue(i), Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Numero(ByVal rd As SQLiteDataReader, ByVal i As Integer) As String
            ' Format "R" round-trips the double with a dot separator; for example, 0.1 is written
            ' as "0.1" on any locale. A text value that is not a number throws FormatException,
            ' which ImportaLavoroPregeo catches.
            If rd.IsDBNull(i) Then Return "0"
            Return Convert.ToDouble(rd.GetValue(i), Globalization.CultureInfo.InvariantCulture).ToString("R", Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' There is nothing to release here: each connection, command, reader and writer is opened
        ''' and disposed inside a Using block of the method that needs it.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
