Imports System.IO

Namespace Global.ThEditor

    ''' <summary>
    ''' Mostra un report del programma (file .prt o .rep: comandi PAGESIZE, PAGEMARGIN, ADDTABLE,
    ''' ROWMERGE, ROWFORMAT, CELLTEXT e ADDTEXT, ognuno seguito dai suoi valori uno per riga) come
    ''' tabella, ogni ADDTEXT una riga col suo testo nell'ordine scritto, o un altro file come testo, e
    ''' permette di salvarlo e di stamparlo sulla stampante predefinita. Nomereport è il file salvato,
    ''' vuoto se non si salva.
    ''' </summary>
    Public Class ShowEditor
        Inherits System.Windows.Forms.Form

        Public Nomereport As String = ""
        Public ThpResDir As String = ""

        Private FileAperto As String = ""
        Private WithEvents Griglia As New DataGridView
        Private WithEvents Testo As New TextBox
        Private WithEvents btnSalva As New Button
        Private WithEvents btnChiudi As New Button
        Private WithEvents btnStampa As New Button
        Private WithEvents Documento As New Printing.PrintDocument
        Private RigaStampa As Integer
        Private ColonneStampa() As Single

        Public Sub New()
            Dim Piede As New Panel
            Piede.Dock = DockStyle.Bottom
            Piede.Height = 44
            btnSalva.Text = AppShared.MsgLoader.GetMsg(3)
            btnSalva.Location = New Point(8, 8)
            btnSalva.Size = New Size(120, 28)
            btnChiudi.Text = AppShared.MsgLoader.GetMsg(165)
            btnChiudi.Location = New Point(136, 8)
            btnChiudi.Size = New Size(120, 28)
            btnStampa.Text = AppShared.MsgLoader.GetMsg(215)
            btnStampa.Location = New Point(264, 8)
            btnStampa.Size = New Size(120, 28)
            Piede.Controls.Add(btnSalva)
            Piede.Controls.Add(btnChiudi)
            Piede.Controls.Add(btnStampa)
            Griglia.Dock = DockStyle.Fill
            Griglia.ReadOnly = True
            Griglia.AllowUserToAddRows = False
            Griglia.RowHeadersVisible = False
            Griglia.ColumnHeadersVisible = False
            Griglia.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            Testo.Dock = DockStyle.Fill
            Testo.Multiline = True
            Testo.ReadOnly = True
            Testo.ScrollBars = ScrollBars.Both
            Testo.WordWrap = False
            Testo.Font = New Font("Courier New", 9.0!)
            Controls.Add(Griglia)
            Controls.Add(Testo)
            Controls.Add(Piede)
            Text = "Report"
            ClientSize = New Size(820, 600)
            StartPosition = FormStartPosition.CenterScreen
        End Sub

        ''' <summary>
        ''' Apre NomeFile in una finestra modale, rilasciata alla chiusura. Modo dice da dove viene il
        ''' file (2 report temporaneo, 6 report già salvato); Posizione e DimX, DimY, se dati,
        ''' collocano la finestra.
        ''' </summary>
        Public Sub VisualizzaEditor(ByVal NomeFile As String, ByVal Modo As Short, ByVal Posizione As Point, ByVal DimX As Integer, ByVal DimY As Integer)
            Nomereport = ""
            FileAperto = NomeFile
            If Not File.Exists(NomeFile) Then Exit Sub
            Text = NomeFile
            If LCase(Path.GetExtension(NomeFile)) = ".prt" Or LCase(Path.GetExtension(NomeFile)) = ".rep" Then
                CaricaTabella(NomeFile)
                Testo.Visible = False
            Else
                Testo.Text = File.ReadAllText(NomeFile, System.Text.Encoding.Default)
                Griglia.Visible = False
            End If
            If DimX > 0 And DimY > 0 Then Size = New Size(DimX, DimY)
            If Not Posizione.IsEmpty Then
                StartPosition = FormStartPosition.Manual
                Location = Posizione
            End If
            ShowDialog()
            'la finestra si rilascia qui: i chiamanti leggono poi solo Nomereport
            Dispose()
        End Sub

        ''' <summary>
        ''' Mette in griglia il testo delle celle; righe e colonne si allargano a quanto serve.
        ''' </summary>
        Private Sub CaricaTabella(ByVal NomeFile As String)
            Dim Righe() As String = File.ReadAllLines(NomeFile, System.Text.Encoding.Default)
            Dim i As Integer = 0
            Do While i < Righe.Length
                Select Case Righe(i)
                    Case "PAGESIZE" : i += 3
                    Case "PAGEMARGIN" : i += 5
                    Case "ADDTABLE"
                        If i + 2 < Righe.Length Then DimensionaGriglia(CInt(Val(Righe(i + 1))), CInt(Val(Righe(i + 2))))
                        i += 4
                    Case "ROWMERGE" : i += 2
                    Case "ROWFORMAT"
                        If i + 5 < Righe.Length AndAlso Righe(i + 5) = "1" Then
                            Dim r As Integer = CInt(Val(Righe(i + 1)))
                            DimensionaGriglia(r, 1)
                            Griglia.Rows(r - 1).DefaultCellStyle.Font = New Font(Griglia.Font, FontStyle.Bold)
                        End If
                        i += 9
                    Case "CELLTEXT"
                        If i + 3 < Righe.Length Then
                            Dim r As Integer = CInt(Val(Righe(i + 1)))
                            Dim c As Integer = CInt(Val(Righe(i + 2)))
                            If r > 0 And c > 0 Then
                                DimensionaGriglia(r, c)
                                Griglia.Rows(r - 1).Cells(c - 1).Value = Righe(i + 3)
                            End If
                        End If
                        i += 4
                    Case "ADDTEXT"
                        If i + 1 < Righe.Length Then
                            DimensionaGriglia(Griglia.RowCount + 1, 1)
                            Griglia.Rows(Griglia.RowCount - 1).Cells(0).Value = Righe(i + 1)
                        End If
                        i += 10
                    Case Else : i += 1
                End Select
            Loop
            ' Mono non applica AutoSizeColumnsMode: le colonne si allargano qui al loro testo
            Griglia.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Sub

        Private Sub DimensionaGriglia(ByVal NumRighe As Integer, ByVal NumColonne As Integer)
            If Griglia.ColumnCount < NumColonne Then Griglia.ColumnCount = NumColonne
            If Griglia.RowCount < NumRighe Then Griglia.RowCount = NumRighe
        End Sub

        Private Sub btnSalva_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSalva.Click
            Dim s As New SaveFileDialog()
            Dim Estensione As String = Path.GetExtension(FileAperto)
            s.Filter = "(*" & Estensione & ")|*" & Estensione
            s.FileName = Path.GetFileName(FileAperto)
            If s.ShowDialog() = DialogResult.OK Then
                If String.Compare(Path.GetFullPath(s.FileName), Path.GetFullPath(FileAperto), True) <> 0 Then File.Copy(FileAperto, s.FileName, True)
                Nomereport = s.FileName
            End If
            s.Dispose()
        End Sub

        Private Sub btnStampa_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStampa.Click
            RigaStampa = 0
            Documento.DocumentName = Path.GetFileName(FileAperto)
            Documento.Print()
        End Sub

        ''' <summary>
        ''' Stampa le righe del report dall'alto di ogni pagina, tra i margini; ogni colonna della tabella
        ''' è larga quanto il suo testo più largo misurato sulla stampante, più 8 punti; il testo ha il
        ''' carattere della finestra. Si stampa in punti (1/72 di pollice): sotto Mono il testo si colloca
        ''' in punti qualunque sia l'unità della pagina; i margini sono in centesimi di pollice. Una tabella
        ''' più larga dei margini si stampa ridotta alla loro larghezza.
        ''' </summary>
        Private Sub Documento_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs) Handles Documento.PrintPage
            e.Graphics.PageUnit = GraphicsUnit.Point
            If RigaStampa = 0 Then
                ReDim ColonneStampa(Griglia.ColumnCount)
                For Each Riga As DataGridViewRow In Griglia.Rows
                    For Each Cella As DataGridViewCell In Riga.Cells
                        ColonneStampa(Cella.ColumnIndex) = Math.Max(ColonneStampa(Cella.ColumnIndex), e.Graphics.MeasureString(CStr(Cella.Value), If(Riga.DefaultCellStyle.Font, Griglia.Font)).Width + 8)
                    Next
                Next
            End If
            Dim Scala As Single = Math.Min(1.0F, e.MarginBounds.Width * 0.72F / Math.Max(1.0F, ColonneStampa.Sum()))
            e.Graphics.ScaleTransform(Scala, Scala)
            Dim Margini As New RectangleF(e.MarginBounds.Left * 0.72F / Scala, e.MarginBounds.Top * 0.72F / Scala, e.MarginBounds.Width * 0.72F / Scala, e.MarginBounds.Height * 0.72F / Scala)
            Dim Righe() As String = Testo.Lines
            Dim NumRighe As Integer = If(Griglia.Visible, Griglia.RowCount, Righe.Length)
            Dim y As Single = Margini.Top
            Do While RigaStampa < NumRighe
                Dim Carattere As Font = If(Griglia.Visible, If(Griglia.Rows(RigaStampa).DefaultCellStyle.Font, Griglia.Font), Testo.Font)
                If y > Margini.Top And y + Carattere.GetHeight(e.Graphics) > Margini.Bottom Then Exit Do
                If Griglia.Visible Then
                    Dim x As Single = Margini.Left
                    For Each Cella As DataGridViewCell In Griglia.Rows(RigaStampa).Cells
                        e.Graphics.DrawString(CStr(Cella.Value), Carattere, Brushes.Black, x, y)
                        x += ColonneStampa(Cella.ColumnIndex)
                    Next
                Else
                    e.Graphics.DrawString(Righe(RigaStampa), Carattere, Brushes.Black, Margini.Left, y)
                End If
                y += Carattere.GetHeight(e.Graphics)
                RigaStampa += 1
            Loop
            e.HasMorePages = RigaStampa < NumRighe
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnChiudi.Click
            Close()
        End Sub

    End Class

End Namespace
