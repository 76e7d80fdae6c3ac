''' <summary>
''' Reads a catalogue of cards, their titles and each title's list of choices from text files into
''' the NomeSchedaDB array. The main file repeats groups of lines: a card name, a title count, then
''' that many title names; a non-numeric count line makes Convert.ToInt32 throw. Choices for a title
''' come from CartellaSchede\&lt;card&gt;_&lt;title&gt;.gfd, keeping trimmed non-empty lines;
''' without that file ListaScelte is Nothing and NumeroScelte is 0. ContaSchede is not reset when
''' loading, so each call appends cards after those already held, and a missing main file changes
''' nothing. Dispose drops the array and zeroes the count.
''' </summary>
Public Class CubeDbf
    Implements IDisposable
#Region "DB rischedato"
    Public NomeSchedaDB() As schedadb
    Public ContaSchede As Integer
    Public Structure schedadb
        Public NomeScheda As String
        Public NumeroTitoli As Integer
        Public NomeTitoloDB() As titolodb
    End Structure
    Public Structure titolodb
        Public NomeTitolo As String
        Public ListaScelte() As String
        Public NumeroScelte As Integer
    End Structure
    Public Sub CaricaFileDB(ByVal FileP As String, _
                            ByVal CartellaSchede As String)
        If System.IO.File.Exists(FileP) = True Then
            Dim ProssimoTitolo As String
            Dim ContaTitoli As Integer
            Dim RifNomeScheda As String
            Dim ContaScelte As Integer
            Using fd As New System.IO.StreamReader(FileP)
            Do While fd.EndOfStream = False
                RifNomeScheda = fd.ReadLine
                ContaTitoli = Convert.ToInt32(fd.ReadLine)
                ContaSchede += 1
                ReDim Preserve NomeSchedaDB(ContaSchede - 1)
                NomeSchedaDB(ContaSchede - 1).NomeScheda = RifNomeScheda
                NomeSchedaDB(ContaSchede - 1).NumeroTitoli = ContaTitoli
                ReDim NomeSchedaDB(ContaSchede - 1).NomeTitoloDB(ContaTitoli - 1)
                For a = 1 To ContaTitoli
                    ProssimoTitolo = fd.ReadLine
                    NomeSchedaDB(ContaSchede - 1).NomeTitoloDB(a - 1).NomeTitolo = ProssimoTitolo
                    Dim FileName As String = CartellaSchede + "\" + RifNomeScheda + "_" + ProssimoTitolo + ".gfd"
                    ContaScelte = 0
                    If System.IO.File.Exists(FileName) = True Then
                        Dim fd2 As New System.IO.StreamReader(FileName)
                        Do While fd2.EndOfStream = False
                            Dim _TrimmedLine As String = fd2.ReadLine.Trim
                            If _TrimmedLine <> "" Then
                                ContaScelte += 1
                                ReDim Preserve NomeSchedaDB(ContaSchede - 1).NomeTitoloDB(a - 1).ListaScelte(ContaScelte - 1)
                                NomeSchedaDB(ContaSchede - 1).NomeTitoloDB(a - 1).ListaScelte(ContaScelte - 1) = _TrimmedLine
                            End If
                        Loop
                        NomeSchedaDB(ContaSchede - 1).NomeTitoloDB(a - 1).NumeroScelte = ContaScelte
                        fd2.Close()
                        fd2.Dispose()
                    Else
                        ContaScelte += 1
                        NomeSchedaDB(ContaSchede - 1).NomeTitoloDB(a - 1).ListaScelte = Nothing
                        NomeSchedaDB(ContaSchede - 1).NomeTitoloDB(a - 1).NumeroScelte = 0
                    End If
                Next
            Loop
            fd.Close()
            fd.Dispose()
            End Using
        End If
    End Sub
#End Region

    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.NomeSchedaDB = Nothing
                Me.ContaSchede = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
    End Sub
End Class
