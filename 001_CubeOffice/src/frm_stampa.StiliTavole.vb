' Manages the print form's table of per-colour pen styles, named print settings kept in a shared
' file, and a few geometry helpers for triangles and planes. The 256-row GridStili mirrors the
' shared ColorPrint, WidthPrint, CapsPrint and JoinPrint arrays: ImpostaTabellaStili fills the
' grid from the arrays and RecuperaStili copies grid edits back. SalvaStili and ApriStili move the
' arrays to and from .ths files. Named settings are appended as bracketed sections to tavprint.tdl
' in ThpTempDir, listed in ListTavole, loaded back field by field, and removed by rewriting the
' file.
Imports System.Drawing.Printing
Imports System.IO
Imports CubeDoc
Imports CubeDoc.Types
Imports AppShared.GlobalColorTable

Partial Public Class frm_stampa
    Inherits System.Windows.Forms.Form

    '----Tabella Stili
    Private Sub ImpostaTabellaStili()
        Dim StileCaps As DataGridViewComboBoxColumn
        Dim StileJoin As DataGridViewComboBoxColumn
        Dim ColSpess As DataGridViewComboBoxColumn
        Dim i As Short
        ' The grid is rebuilt from scratch on every call, so loading a saved entry can call this
        ' again to refresh all 256 rows from the arrays.
        GridStili.Rows.Clear()
        GridStili.Columns.Clear()
        GridStili.RowHeadersWidth = 55
        GridStili.MultiSelect = False
        GridStili.SelectionMode = DataGridViewSelectionMode.CellSelect
        GridStili.Columns.Add("video", MsgLoader.GetMsg(14041))              ' "Stile a video"
        GridStili.Columns("video").Width = 60
        GridStili.Columns("video").ReadOnly = True
        GridStili.Columns.Add("stampa", MsgLoader.GetMsg(14042))           '"colore"
        GridStili.Columns("stampa").Width = 60
        GridStili.Columns("stampa").ReadOnly = True
        '----spessore di stampa
        ColSpess = New DataGridViewComboBoxColumn()
        ColSpess.HeaderText = MsgLoader.GetMsg(14043)           ' "spessore (mm)"
        ColSpess.Name = "spess"
        ColSpess.Width = 85
        ' The width list runs from 0.10 to 5.00 mm in steps of 0.10 (i/10 for i = 1..50), so a
        ' stored width must be a whole number of tenths to match an item.
        For i = 1 To 50
            ColSpess.Items.Add(MyOutFormat(i / 10, "0.00", 0))
        Next
        ColSpess.ReadOnly = False
        ColSpess.DefaultCellStyle.Font = New System.Drawing.Font("Courier New", 10.0!)
        GridStili.Columns.Add(ColSpess)
        '----Estremità
        StileCaps = New DataGridViewComboBoxColumn()
        StileCaps.HeaderText = MsgLoader.GetMsg(14044)           ' "Estremità"
        StileCaps.Name = "caps"
        StileCaps.Width = 105
        ' The order of these four items matches the codes 0 to 3 used for CapsPrint below and in
        ' RecuperaStili.
        StileCaps.Items.Add(MsgLoader.GetMsg(1312))       'piatto
        StileCaps.Items.Add(MsgLoader.GetMsg(1313))       'tondo
        StileCaps.Items.Add(MsgLoader.GetMsg(1314))       'quadro
        StileCaps.Items.Add(MsgLoader.GetMsg(1315))       'triangolo
        StileCaps.ReadOnly = False
        StileCaps.DefaultCellStyle.Font = New System.Drawing.Font("Courier New", 10.0!)
        GridStili.Columns.Add(StileCaps)
        '----Raccordo
        StileJoin = New DataGridViewComboBoxColumn()
        StileJoin.HeaderText = MsgLoader.GetMsg(14045)           ' "Raccordo"
        StileJoin.Name = "join"
        StileJoin.Width = 105
        ' The order of these four items matches the codes 0 to 3 used for JoinPrint below and in
        ' RecuperaStili.
        StileJoin.Items.Add(MsgLoader.GetMsg(1316))       '"smussato"
        StileJoin.Items.Add(MsgLoader.GetMsg(1317))        '"rotondo"
        StileJoin.Items.Add(MsgLoader.GetMsg(1318))        '"acuminato"
        StileJoin.Items.Add(MsgLoader.GetMsg(1319))   '"ottagonale"
        StileJoin.ReadOnly = False
        StileJoin.DefaultCellStyle.Font = New System.Drawing.Font("Courier New", 10.0!)
        GridStili.Columns.Add(StileJoin)
        GridStili.RowHeadersVisible = True
        ' One row per palette index from 0 to 255, and the row header shows the index.
        For i = 0 To 255
            GridStili.Rows.Add()
            GridStili.Rows.Item(i).HeaderCell.Value = i.ToString.Trim
            ' The Load handler makes palette entry 7 black, so on backgrounds 0, 256, 257 and 258
            ' the video cells of rows 0 and 7 are painted white instead of taking the palette
            ' colour.
            If i = 0 Or i = 7 Then
                If SfondoGrafica = 0 Or SfondoGrafica = 256 Or SfondoGrafica = 257 Or SfondoGrafica = 258 Then
                    GridStili.Item("video", i).Style.BackColor = Color.White                '---- selezione sulla tavola nera
                    GridStili.Item("video", i).Value = i.ToString.Trim
                Else                                                              '---- tavola bianca
                    GridStili.Item("video", i).Style.BackColor = GlobalColorTable.ColorTable(i)
                    GridStili.Item("video", i).Value = i.ToString.Trim
                End If
            Else
                GridStili.Item("video", i).Style.BackColor = GlobalColorTable.ColorTable(i)
                GridStili.Item("video", i).Value = i.ToString.Trim
            End If
            ' The stampa column shows the mapped print colour both as a background and as its
            ' index number, which RecuperaStili reads back with Val.
            GridStili.Item("stampa", i).Style.BackColor = GlobalColorTable.ColorTable(ColorPrint(i))
            GridStili.Item("stampa", i).Value = ColorPrint(i).ToString.Trim
            ' WidthPrint holds tenths of a millimetre. For example, a stored 5 is shown as 0.5
            ' formatted with "0.00", and RecuperaStili multiplies it back to 5.
            GridStili.Item("spess", i).Value = MyOutFormat(WidthPrint(i) / 10, "0.00", 0)
            ' Codes outside 0 to 3 match no case and leave the cell empty.
            Select Case CapsPrint(i)
                Case 0
                    GridStili.Item("caps", i).Value = MsgLoader.GetMsg(1312)             '"piatto"
                Case 1
                    GridStili.Item("caps", i).Value = MsgLoader.GetMsg(1313)                    '"tondo"
                Case 2
                    GridStili.Item("caps", i).Value = MsgLoader.GetMsg(1314)                  '"quadro"
                Case 3
                    GridStili.Item("caps", i).Value = MsgLoader.GetMsg(1315)             '"triangolo"
            End Select
            Select Case JoinPrint(i)
                Case 0
                    GridStili.Item("join", i).Value = MsgLoader.GetMsg(1316)            '"smussato"
                Case 1
                    GridStili.Item("join", i).Value = MsgLoader.GetMsg(1317)          '"rotondo"
                Case 2
                    GridStili.Item("join", i).Value = MsgLoader.GetMsg(1318)      '"acuminato"
                Case 3
                    GridStili.Item("join", i).Value = MsgLoader.GetMsg(1319)     '"ottagonale"
            End Select
        Next
        ' The starting cell is the stampa column of row 0.
        GridStili.CurrentCell = GridStili.Rows(0).Cells(1)
        ColSpess.Dispose()
        StileCaps.Dispose()
        StileJoin.Dispose()
    End Sub
    ''' <summary>
    ''' Copies the grid back into the four style arrays and undoes the display conversions of
    ''' ImpostaTabellaStili. Widths are multiplied by 10, and caps and join texts are matched
    ''' against the same messages used to fill the combos.
    ''' </summary>
    Private Sub RecuperaStili()
        For i As Short = 0 To 255
            ColorPrint(i) = Val(GridStili.Item("stampa", i).Value)
            WidthPrint(i) = Val(GridStili.Item("spess", i).Value) * 10
            ' A cell text that matches none of the four messages, such as an empty cell, leaves
            ' the previous array value unchanged.
            Select Case GridStili.Item("caps", i).Value
                Case MsgLoader.GetMsg(1312)      '"piatto"
                    CapsPrint(i) = 0
                Case MsgLoader.GetMsg(1313)     '"tondo"
                    CapsPrint(i) = 1
                Case MsgLoader.GetMsg(1314)       '"quadro"
                    CapsPrint(i) = 2
                Case MsgLoader.GetMsg(1315)       '"triangolo"
                    CapsPrint(i) = 3
            End Select
            Select Case GridStili.Item("join", i).Value
                Case MsgLoader.GetMsg(1316)        '"smussato"
                    JoinPrint(i) = 0
                Case MsgLoader.GetMsg(1317)     '"rotondo"
                    JoinPrint(i) = 1
                Case MsgLoader.GetMsg(1318)    '"acuminato"
                    JoinPrint(i) = 2
                Case MsgLoader.GetMsg(1319)      '"ottagonale"
                    JoinPrint(i) = 3
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Writes the four style arrays as they stand, so edits that exist only in the grid reach the
    ''' file only after RecuperaStili has copied them.
    ''' </summary>
    Private Sub SalvaStili()
        Dim Salvalavoro As New SaveFileDialog()
        Dim RecordSalva, NomeFile As String
        Salvalavoro.FileName = ""
        Salvalavoro.Filter = MsgLoader.GetMsg(14046) + NomeProdotto + " (*.ths)|*.ths" ' "Stili di stampa (*.ths)|*.ths"
        Salvalavoro.FilterIndex = 0
        If Salvalavoro.ShowDialog = Windows.Forms.DialogResult.OK Then
            NomeFile = Salvalavoro.FileName
            ' The extension is appended when the user typed a name without it, so the file always
            ' ends in .ths.
            If Not NomeFile.ToLower.EndsWith(".ths") Then
                NomeFile = NomeFile + ".ths"
            End If
            Dim sw As New System.IO.StreamWriter(NomeFile)
            For i As Short = 0 To 255
                ' Each line i holds palette index i as "colour;width;caps;join". For example,
                ' "7;5;1;0" is colour 7, width 5 tenths, round caps and the first join style.
                RecordSalva = ColorPrint(i).ToString + ";" + WidthPrint(i).ToString + ";" + CapsPrint(i).ToString + ";" + JoinPrint(i).ToString
                sw.WriteLine(RecordSalva)
            Next
            sw.Close()
            sw.Dispose()
        End If
        Salvalavoro.Dispose()
    End Sub
    ''' <summary>
    ''' Reads a .ths file written by SalvaStili straight into the style arrays, matching line n to
    ''' palette index n.
    ''' </summary>
    Private Sub ApriStili()
        Dim ApriFile As New OpenFileDialog()
        Dim RecordApri, NomeFile As String
        Dim i As Short
        ApriFile.FileName = ""
        ApriFile.Filter = MsgLoader.GetMsg(14046) + NomeProdotto + " (*.ths)|*.ths"           ' "Stili di stampa (*.ths)|*.ths"
        ApriFile.FilterIndex = 0
        If ApriFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            NomeFile = ApriFile.FileName
            If Not NomeFile.ToLower.EndsWith(".ths") Then
                NomeFile = NomeFile + ".ths"
            End If
            Dim sr As New System.IO.StreamReader(NomeFile)
            ' i starts at -1 so the first line read becomes index 0. Lines past the 256th stop the
            ' loop.
            i = -1
            Do While sr.EndOfStream = False
                RecordApri = sr.ReadLine
                i += 1
                If i > 255 Then Exit Do
                ' A line is used only when estrai returns 4 fields, taken from StrEstr(0) to
                ' StrEstr(3). A malformed line still uses up its index, which keeps its old
                ' values.
                If estrai(";", RecordApri) = 4 Then
                    ColorPrint(i) = Val(StrEstr(0))
                    WidthPrint(i) = Val(StrEstr(1))
                    CapsPrint(i) = Val(StrEstr(2))
                    JoinPrint(i) = Val(StrEstr(3))
                End If
            Loop
            sr.Close()
            sr.Dispose()
        End If
        ApriFile.Dispose()
    End Sub
    '----Tavola di stampa
    Private Sub SalvaTavolaStampa()
        Dim Record, NomeTav As String
        NomeTav = ""
        NomeTav = TxtNomeTav.Text.Trim
        ' A blank name is refused, and so is a name already in ListTavole, because loading and
        ' deleting find a section by its header text.
        If NomeTav = "" Then
            MessageBox.Show(MsgLoader.GetMsg(14047), MsgLoader.GetMsg(14038), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)   '  "Inserire il nome della tavola di stampa" , "Avviso"
            Exit Sub
        End If                          '----- controllo omonimia
        Dim i As Short
        For i = 0 To ListTavole.Items.Count - 1
            If ListTavole.Items(i).Text = NomeTav Then
                MessageBox.Show(MsgLoader.GetMsg(14048), MsgLoader.GetMsg(14038), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)     '"nome di tavola già utilizzato" , "Avviso"
                Exit Sub
            End If
        Next
        ' Opening with append True adds the section to the end of the file and creates the file
        ' when it does not yet exist.
        Using sw As New System.IO.StreamWriter(ThpTempDir + "\tavprint.tdl", True, System.Text.Encoding.Default)
            'carattere di intestazione
            sw.WriteLine("[" + NomeTav + "]")
            sw.WriteLine(ListScale.Text)
            sw.WriteLine(txt_orX.Text)
            sw.WriteLine(txt_orY.Text)
            ' The check box states are written with Boolean.ToString as "True" or "False", which
            ' Convert.ToBoolean reads back on load.
            sw.WriteLine(op_limiti.Checked.ToString)
            sw.WriteLine(op_finestra.Checked.ToString)
            sw.WriteLine(txt_maxX.Text)
            sw.WriteLine(txt_maxY.Text)
            sw.WriteLine(txt_minX.Text)
            sw.WriteLine(txt_minY.Text)
            sw.WriteLine(op_layer.Checked.ToString)
            sw.WriteLine(op_stili.Checked.ToString)
            ' This label line is only skipped on load, so its localized text does not matter for
            ' reading.
            sw.WriteLine(MsgLoader.GetMsg(14049))                                       '  "stili"
            ' The grid is copied into the arrays first, so the saved styles include edits not yet
            ' applied.
            RecuperaStili()
            For i = 0 To 255
                Record = ColorPrint(i).ToString + ";" + WidthPrint(i).ToString + ";" + CapsPrint(i).ToString + ";" + JoinPrint(i).ToString
                sw.WriteLine(Record)
            Next
            sw.Close()
            ' The new name is added to the list with image index 0, as CaricaTavoleStampa does.
            ListTavole.Items.Add(NomeTav, 0)
        End Using
    End Sub
    ''' <summary>
    ''' Deletes a named section by copying tavprint.tdl to tavprint.tmp without that section and
    ''' then replacing the original with the copy. Any answer other than No proceeds.
    ''' </summary>
    Private Sub CancellaTavolaStampa(ByVal NomeTavola As String)
        If MessageBox.Show(MsgLoader.GetMsg(14050) + " " + NomeTavola + MsgLoader.GetMsg(14051), MsgLoader.GetMsg(14052), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.No Then     ' "La cancellazione della tavola" " è definitiva"     "Conferma cancellazione"
            Dim sr As IO.StreamReader
            Dim sw As IO.StreamWriter
            Dim Record As String
            ' scrivi starts True, so any lines before the first header are kept.
            Dim scrivi As Boolean = True
            sr = New IO.StreamReader(ThpTempDir + "\tavprint.tdl", System.Text.Encoding.Default)
            Using sr
                'tabella
                If System.IO.File.Exists(ThpTempDir + "\tavprint.tmp") Then File.Delete(ThpTempDir + "\tavprint.tmp")
                sw = New IO.StreamWriter(ThpTempDir + "\tavprint.tmp", True, System.Text.Encoding.Default)
                Using sw
                    Do While Not sr.EndOfStream
                        Record = sr.ReadLine
                        ' Only header lines change scrivi. The matching header switches copying
                        ' off until the next header switches it back on, so the whole section (its
                        ' settings and 256 style lines) is dropped.
                        If Record.StartsWith("[") Then
                            If "[" + NomeTavola + "]" = Record Then
                                scrivi = False
                            Else
                                scrivi = True
                            End If
                        End If
                        If scrivi Then
                            sw.WriteLine(Record)
                        End If
                    Loop
                End Using
            End Using
            ' The readers and writers are closed by their Using blocks before the files are
            ' swapped.
            If File.Exists(ThpTempDir + "\tavprint.tdl") Then System.IO.File.Delete(ThpTempDir + "\tavprint.tdl")
            File.Move(ThpTempDir + "\tavprint.tmp", ThpTempDir + "\tavprint.tdl")
            ' The list is reloaded from the rewritten file. If no sections remain, the file is
            ' removed so that later loads find no file at all.
            CaricaTavoleStampa()
            If ListTavole.Items.Count = 0 Then
                File.Delete(ThpTempDir + "\tavprint.tdl")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills ListTavole with one entry per "[...]" header line in tavprint.tdl, with the brackets
    ''' removed. A missing file leaves the list empty.
    ''' </summary>
    Private Sub CaricaTavoleStampa()
        Dim Record As String
        ListTavole.Items.Clear()
        If System.IO.File.Exists(ThpTempDir + "\tavprint.tdl") Then
            Dim sr As New IO.StreamReader(ThpTempDir + "\tavprint.tdl", System.Text.Encoding.Default)
            Using sr
                Do While sr.EndOfStream = False
                    Record = sr.ReadLine
                    If Record.StartsWith("[") Then
                        Record = Record.Replace("[", "").Replace("]", "")
                        ListTavole.Items.Add(Record, 0)
                    End If
                Loop
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Finds the first section whose header equals NomeTavola and applies its settings, reading
    ''' lines in the order SalvaTavolaStampa wrote them. Lines inside other sections are skipped
    ''' because only lines starting with "[" are tested.
    ''' </summary>
    Private Sub ImpostaTavolaDiStampa(ByVal NomeTavola As String)
        Dim Record As String
        Dim id As Short
        If System.IO.File.Exists(ThpTempDir + "\tavprint.tdl") Then
            Dim sr As New IO.StreamReader(ThpTempDir + "\tavprint.tdl", System.Text.Encoding.Default)
            Using sr
                Do While sr.EndOfStream = False
                    Record = sr.ReadLine
                    If Record.StartsWith("[") Then
                        Record = Record.Replace("[", "").Replace("]", "")
                        If Record = NomeTavola Then
                            Try
                                ' The fields are read in order: scale, origin X and Y, the two
                                ' range options, max X, max Y, min X and min Y, then the layer and
                                ' styles options.
                                Record = sr.ReadLine
                                ListScale.Text = Record
                                Record = sr.ReadLine
                                txt_orX.Text = Record
                                Record = sr.ReadLine
                                txt_orY.Text = Record
                                op_limiti.Checked = Convert.ToBoolean(sr.ReadLine)
                                op_finestra.Checked = Convert.ToBoolean(sr.ReadLine)
                                Record = sr.ReadLine
                                txt_maxX.Text = Record
                                Record = sr.ReadLine
                                txt_maxY.Text = Record
                                Record = sr.ReadLine
                                txt_minX.Text = Record
                                Record = sr.ReadLine
                                txt_minY.Text = Record
                                op_layer.Checked = Convert.ToBoolean(sr.ReadLine)
                                op_stili.Checked = Convert.ToBoolean(sr.ReadLine)
                                'legge la riga di intestazione degli stili
                                Record = sr.ReadLine
                                For id = 0 To 255
                                    Record = sr.ReadLine
                                    ' A style line must have 4 fields to be used. Otherwise that
                                    ' index keeps its current values.
                                    If estrai(";", Record) = 4 Then
                                        ColorPrint(id) = Val(StrEstr(0))
                                        WidthPrint(id) = Val(StrEstr(1))
                                        CapsPrint(id) = Val(StrEstr(2))
                                        JoinPrint(id) = Val(StrEstr(3))
                                    End If
                                Next
                                ' The grid is rebuilt so that it shows the styles just loaded.
                                ImpostaTabellaStili()
                                ' When the window option is set, the limit boxes and the area
                                ' button are enabled, and the page is redrawn only if
                                ' ImpostaLimitiStampa accepts the limits.
                                If op_finestra.Checked Then
                                    txt_maxX.Enabled = True
                                    txt_minX.Enabled = True
                                    txt_maxY.Enabled = True
                                    txt_minY.Enabled = True
                                    btn_sel_area.Enabled = True
                                    If ImpostaLimitiStampa() Then
                                        DisegnaPagina()
                                    End If
                                End If
                                MessageBox.Show(MsgLoader.GetMsg(14053), MsgLoader.GetMsg(14054), MessageBoxButtons.OK, MessageBoxIcon.Information)           '"Impostazioni tavola caricate" , "Conferma"
                            Catch ex As Exception
                                MessageBox.Show(MsgLoader.GetMsg(14055) + vbCrLf + ex.Message, MsgLoader.GetMsg(14038), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)     '"Errore in caricamento impostazioni tavola: " , "Avviso"
                            End Try
                            ' The method stops after the first matching section, so a later
                            ' section with the same name is never read.
                            Exit Sub
                        End If
                    End If
                Loop
            End Using
        End If
    End Sub
    '--------------------Calcolo Aree facce 3D
    Private Sub AreaFaccia3D(ByVal EntCAd As Disegno, ByRef AreaProiez As Double, ByRef AreaReal As Double, Optional ByRef Baric As co3d = Nothing)
        ' The triangle's vertices are Vertex(1) to Vertex(3). AreaProiez returns the signed area
        ' of the XY projection, AreaReal returns the true 3D area, and Baric returns the centroid.
        Dim i, j As Short
        Dim a, b, c As Double
        AreaProiez = 0
        Baric.x = 0 : Baric.y = 0 : Baric.z = 0
        i = 1                                                                       'calcolo area di proiezione
        Do
            ' j follows i and wraps from 4 back to 1, so the edges visited are 1-2, 2-3 and 3-1.
            j = i + 1 : If j = 4 Then j = 1
            ' This is the trapezoid sum over the projected edges, so the sign depends on vertex
            ' order. For example, (0,0), (1,0), (0,1) gives 0 - 0.5 + 0 = -0.5, and the reverse
            ' order gives +0.5.
            AreaProiez = AreaProiez + (EntCAd.Vertex(j).y + EntCAd.Vertex(i).y) * (EntCAd.Vertex(j).x - EntCAd.Vertex(i).x) / 2
            Baric.x = Baric.x + EntCAd.Vertex(i).x                               'coordinate X baricentro
            Baric.y = Baric.y + EntCAd.Vertex(i).y                               'coordinate Y baricentro
            Baric.z = Baric.z + EntCAd.Vertex(i).z                               '  coordinate Z baricentro
            i = i + 1
        Loop Until i > 3
        ' a, b and c are the 3D lengths of the edges 1-2, 2-3 and 3-1.
        a = Math.Sqrt(((EntCAd.Vertex(2).x - EntCAd.Vertex(1).x) ^ 2) + ((EntCAd.Vertex(2).y - EntCAd.Vertex(1).y) ^ 2) + ((EntCAd.Vertex(2).z - EntCAd.Vertex(1).z) ^ 2))
        b = Math.Sqrt(((EntCAd.Vertex(3).x - EntCAd.Vertex(2).x) ^ 2) + ((EntCAd.Vertex(3).y - EntCAd.Vertex(2).y) ^ 2) + ((EntCAd.Vertex(3).z - EntCAd.Vertex(2).z) ^ 2))
        c = Math.Sqrt(((EntCAd.Vertex(1).x - EntCAd.Vertex(3).x) ^ 2) + ((EntCAd.Vertex(1).y - EntCAd.Vertex(3).y) ^ 2) + ((EntCAd.Vertex(1).z - EntCAd.Vertex(3).z) ^ 2))
        ' This is Heron's formula written as sqrt of the product of the four terms, divided by 4.
        ' For the triangle above at z = 0, with sides 1, √2 and 1, it gives 0.5.
        AreaReal = Math.Sqrt((a + b + c) * (-a + b + c) * (a - b + c) * (a + b - c)) / 4 'calcolo area effettiva superficie 
        ' The centroid is the plain mean of the three vertices.
        Baric.x = Baric.x / 3
        Baric.y = Baric.y / 3
        Baric.z = Baric.z / 3
    End Sub
    '--------------------Calcolo Quota da faccia 3D
    Private Function QuotaDaFaccia3DSottostante(ByRef Pto3D As co3d) As Boolean
        Dim doc As CubeDocument = getActiveDocument()
        Dim ListaLayer As CubeLayers = doc.GetLayers
        Dim ListaEnt3D As CubeEntDisPianta = doc.GetEntDisPianta
        Dim c1, c2, c3 As Double
        Dim i As Integer
        With ListaEnt3D
            ' Entities are indexed from 1 to GetCount. The scan stops at the first containing
            ' triangle, so where triangles overlap the one with the lower index wins.
            For i = 1 To .GetCount
                With .EntDisPiantaByIndex(i)
                    Dim l As Layer = ListaLayer.LayerByIndex(.Layer)
                    If (.Tipo = 9 And _
                        l.visibile) Then
                        If CubeGeomUtils.PointInsideTriangle(.Vertex(1).x, .Vertex(1).y, .Vertex(2).x, .Vertex(2).y, .Vertex(3).x, .Vertex(3).y, Pto3D.x, Pto3D.y) Then
                            ' Piano3Pti gives coefficients of z = c1·x + c2·y + c3 through the
                            ' three vertices, which are then evaluated at the point's X and Y.
                            Piano3Pti(.Vertex(1), .Vertex(2), .Vertex(3), c1, c2, c3)
                            Pto3D.z = (Pto3D.x * c1) + (Pto3D.y * c2) + c3
                            QuotaDaFaccia3DSottostante = True
                            Exit Function
                        End If
                    End If
                End With
            Next
        End With
        QuotaDaFaccia3DSottostante = False
    End Function
    '--------------------Calcolo Quota da Piano 
    Private Function QuotaDaPianoAttivoSottostante(ByRef Pto3D As co3d) As Boolean
        ' An idPianoAttivo of 0 or beyond the array bound means there is no usable plane. A plane
        ' with an empty Nome is also treated as absent.
        If idPianoAttivo = 0 Or idPianoAttivo > PianiProgetto.GetUpperBound(0) Then
            Return False
        Else
            If PianiProgetto(idPianoAttivo).Nome = "" Then Return False
            ' The height comes from the stored plane coefficients: z = c1·x + c2·y + c3.
            Pto3D.z = Pto3D.x * PianiProgetto(idPianoAttivo).c1 + Pto3D.y * PianiProgetto(idPianoAttivo).c2 + PianiProgetto(idPianoAttivo).c3
            Return True
        End If
    End Function
    ''' <summary>
    ''' Solves z = c1·x + c2·y + c3 through three points using 2×2 determinants. For example,
    ''' (0,0,0), (1,0,2) and (0,1,3) give c1 = -2/-1 = 2, c2 = 3/1 = 3 and c3 = 0, so z = 2x + 3y.
    ''' </summary>
    Private Sub Piano3Pti(ByVal p1 As co3d, ByVal p2 As co3d, ByVal p3 As co3d, ByRef c1 As Double, ByRef c2 As Double, ByRef c3 As Double)
        Dim num, denom As Double
        ' calcolo coeff c1 da equazione X
        num = (p3.z - p1.z) * (p2.y - p1.y) - (p2.z - p1.z) * (p3.y - p1.y)
        denom = (p3.x - p1.x) * (p2.y - p1.y) - (p2.x - p1.x) * (p3.y - p1.y)
        ' The denominator is zero when the XY projections of the three points lie on one line. In
        ' that case c1 is set to 1.0E+30, the other coefficients are set to zero, and the method
        ' returns early.
        If denom <> 0 Then
            c1 = num / denom
        Else
            c1 = 1.0E+30
            c2 = 0
            c3 = 0
            Exit Sub
        End If
        'calcolo coeff c2 
        num = (p3.z - p1.z) * (p2.x - p1.x) - (p2.z - p1.z) * (p3.x - p1.x)
        denom = (p3.y - p1.y) * (p2.x - p1.x) - (p2.y - p1.y) * (p3.x - p1.x)
        If denom <> 0 Then
            c2 = num / denom
        Else
            c1 = 0
            c2 = 1.0E+30
            c3 = 0
            Exit Sub
        End If
        ' c3 is found from p1 once c1 and c2 are known, so the plane passes through p1 exactly.
        c3 = p1.z - (c1 * p1.x) - (c2 * p1.y)
    End Sub
    Private Sub frm_stampa_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' This reverses the black palette entry 7 set in the Load handler, for the same four
        ' background values that ImpostaTabellaStili checks.
        If SfondoGrafica = 0 Or SfondoGrafica = 256 Or SfondoGrafica = 257 Or SfondoGrafica = 258 Then
            GlobalColorTable.ColorTable(7) = Color.White
        End If
        MyBase.Dispose()
    End Sub
    Private Sub frm_stampa_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' DiffLarg and DiffAlt are the border and title sizes, so the form is sized to end 12
        ' pixels past BtnClose in both directions.
        Dim DiffLarg As Short = Me.Width - Me.ClientRectangle.Width
        Dim DiffAlt As Short = Me.Height - Me.ClientRectangle.Height
        Me.Width = BtnClose.Left + BtnClose.Width + DiffLarg + 12
        Me.Height = BtnClose.Top + BtnClose.Height + DiffAlt + 12
        If TabletMode Then
            Me.Top = 0
        End If
        ' Palette entry 7 stays black while the form is open, and FormClosed restores it.
        GlobalColorTable.ColorTable(7) = Color.Black
        Dim NomeStampante, StampantePredef As String
        ' A non-empty scale list means setup has already run. In that case only the limits are
        ' checked and the page is redrawn, and the first-time setup below is skipped.
        If ListScale.Items.Count > 0 Then
            If ImpostaLimitiStampa() Then
                DisegnaPagina()
                Exit Sub
            End If
        Else
            Me.Cursor = Cursors.WaitCursor
            For Each NomeStampante In PrinterSettings.InstalledPrinters
                ListPrinter.Items.Add(NomeStampante)
            Next
            Dim DocStampa As New PrintDocument()
            ' A new PrintDocument starts with the default printer, so its name is read here and
            ' selected in the list.
            StampantePredef = DocStampa.PrinterSettings.PrinterName
            MyPrinterSetting.PrinterName = StampantePredef
            ListPrinter.SelectedIndex = ListPrinter.Items.IndexOf(StampantePredef)
            DocStampa.Dispose()
            ' PaperSize always gives portrait width and height, so in landscape they are swapped
            ' so that the label reads in the page's actual orientation.
            If Not MyPrinterSetting.DefaultPageSettings.Landscape Then
                LblPaperName.Text = MyPrinterSetting.DefaultPageSettings.PaperSize.PaperName + " " + MsgLoader.GetMsg(14056)
                LblPaperOrient.Text = MyOutFormat(MyPrinterSetting.DefaultPageSettings.PaperSize.Width * inchTOmm, "0", 0) + " x " + MyOutFormat(MyPrinterSetting.DefaultPageSettings.PaperSize.Height * inchTOmm, "0", 0)
            Else
                LblPaperName.Text = MyPrinterSetting.DefaultPageSettings.PaperSize.PaperName + " " + MsgLoader.GetMsg(14057)
                LblPaperOrient.Text = MyOutFormat(MyPrinterSetting.DefaultPageSettings.PaperSize.Height * inchTOmm, "0", 0) + " x " + MyOutFormat(MyPrinterSetting.DefaultPageSettings.PaperSize.Width * inchTOmm, "0", 0)
            End If
            ' FattUniMis is 1000 divided by UniMisDist. For example, a UniMisDist of 1000 gives 1.
            FattUniMis = 1000 / UniMisDist
            ListScale.Items.Clear()
            ListScale.Items.Add("1:50")
            ListScale.Items.Add("1:100")
            ListScale.Items.Add("1:200")
            ListScale.Items.Add("1:400")
            ListScale.Items.Add("1:500")
            ListScale.Items.Add("1:800")
            ListScale.Items.Add("1:1000")
            ListScale.Items.Add("1:1500")
            ListScale.Items.Add("1:2000")
            ListScale.Items.Add("1:2500")
            ListScale.Items.Add("1:3000")
            ListScale.Items.Add("1:4000")
            ListScale.Items.Add("1:5000")
            ListScale.Items.Add("1:10000")
            ListScale.Items.Add("1:20000")
            ListScale.Items.Add("1:25000")
            ListScale.Items.Add("1:50000")
            ListTavole.View = View.Tile
            ListTavole.MultiSelect = False
            ListTavole.LargeImageList = ImageList
            ' These calls run in order: the saved list, then the stored limits, then the scale
            ' chosen from the list, then the styles, and only then the page drawing.
            ' ImpostaTabellaStili comes last, so the grid shows the style arrays as the earlier
            ' calls left them.
            CaricaTavoleStampa()
            MemorizzaLimiti()
            ' ImpostaScala legge la scala dalla casella, che senza una scelta è vuota: l'indice 2 è "1:200".
            ListScale.SelectedIndex = 2
            ImpostaScala()
            StiliDefault()
            DisegnaPagina()
            ImpostaTabellaStili()
            Me.Cursor = Cursors.Default
        End If
    End Sub
    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        ' The MaxX, MinX, MaxY and MinY limits are restored from their _St copies before closing,
        ' so changes made in this form do not carry over.
        MaxX = MaxX_St
        MinX = MinX_St
        MaxY = MaxY_St
        MinY = MinY_St
        Close()
        MyBase.Dispose()
    End Sub
    Private Sub BtnStampa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnStampa.Click
        ' When the window option is off, the preview opens without checking limits. When it is on,
        ' the preview opens only if ImpostaLimitiStampa accepts the limits.
        If Not op_finestra.Checked OrElse ImpostaLimitiStampa() Then
            Dim Anteprima As New PrintPreviewDialog()
            Anteprima.Document = PreparePrintDocument(MyPrinterSetting)
            ' Sotto Mono il pulsante di stampa dell'anteprima (il primo della sua ToolBar) non stampa, e
            ' l'anteprima lascia al documento il suo PrintController: qui il documento va alla stampante,
            ' come su Windows (dove la barra è una ToolStrip).
            For Each Barra As ToolBar In Anteprima.Controls.OfType(Of ToolBar)()
                ' The handler acts only on the bar's first button. It sets
                ' StandardPrintController, which prints without a progress dialog, and then sends
                ' the document to the printer.
                AddHandler Barra.ButtonClick, Sub(s, ev)
                                                  If ev.Button IsNot Barra.Buttons(0) Then Exit Sub
                                                  Anteprima.Document.PrintController = New StandardPrintController()
                                                  Anteprima.Document.Print()
                                              End Sub
            Next
            ' The preview takes the size of the main form rito, opening maximized when rito is
            ' maximized and otherwise at the top-left corner.
            If My.Forms.rito.WindowState = FormWindowState.Maximized Then
                Anteprima.WindowState = FormWindowState.Maximized
            Else
                Anteprima.Width = My.Forms.rito.Width
                Anteprima.Height = My.Forms.rito.Height
                Anteprima.Top = 0
                Anteprima.Left = 0
            End If
            Anteprima.ShowDialog()
            Anteprima.Dispose()
        End If
    End Sub
End Class
