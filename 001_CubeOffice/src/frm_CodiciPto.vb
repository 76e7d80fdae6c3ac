' Edits point-code tables. Each row of a grid maps a code and description to a layer, a color
' index, a line type and a symbol number, and a second tab holds ten free-text control fields.
' Each of ten codings is stored in its own pipe-separated text file under ThpResDir, named thcodep
' plus the coding index, and My.Settings.CodificaAttiva picks which one the grid shows; the
' control fields share one thcodecont.dat. Choosing another coding writes the grid to the old
' coding's file before reading the new one, and closing the form writes both the grid and the
' control fields. Rows can also be exported to and imported from .cubecode files in the same line
' format, and the symbol column is edited through an owner-drawn combo box floated over the
' clicked cell.
Imports System.IO
Imports AppShared.GlobalColorTable

Public Class frm_CodiciPto

    ''' <summary>
    ''' Paints each item of ListSimboli; ListSimboli_DrawItem hands every draw request to it.
    ''' </summary>
    Dim drawSimb As DrawSimbManager = New DrawSimbManager

    ''' <summary>
    ''' True while the constructor fills the lists, so ListCodifiche_SelectedIndexChanged returns
    ''' without saving or loading; it is cleared before the initial coding selection so that
    ''' selection does load the grid.
    ''' </summary>
    Dim Caricamento As Boolean
    ''' <summary>
    ''' Grid row index that the floating symbol list is editing, or -1 when none;
    ''' ListSimboli_SelectedIndexChanged ignores changes while it is -1.
    ''' </summary>
    Dim RowSel As Int16

    ''' <summary>
    ''' Rebuilds the grid columns and fills the rows from the active coding's file. Columns are
    ''' added in the fixed order code, descr, layer, colore, tl, simb, so their indexes are 0 to 5;
    ''' GridCodici_CellMouseUp depends on colore being 3 and simb being 5.
    ''' </summary>
    Private Sub CaricaListaCodici()

        Dim I As Int16
        Dim II As Int16
        Dim NumCod As Int16
        Dim LineaStr As String
        Dim NomeFileCod As String

        ' The active document's line table supplies the combo items and the mapping between stored
        ' line-type numbers and shown names; the save methods use the same table for the reverse
        ' mapping.
        Dim ClTp As CubeDoc.CubeLineTable = getActiveDocument.GetLineTable

        ' Columns are cleared and recreated on every load so the tl combo always lists the line
        ' types of the document that is active now.
        GridCodici.SuspendLayout()

        GridCodici.Rows.Clear()
        GridCodici.Columns.Clear()
        GridCodici.RowHeadersWidth = 55
        GridCodici.MultiSelect = True
        GridCodici.SelectionMode = DataGridViewSelectionMode.CellSelect
        GridCodici.AllowUserToAddRows = False
        GridCodici.AllowUserToDeleteRows = False
        GridCodici.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", My.Settings.DimFontGrid, FontStyle.Regular)

        GridCodici.Columns.Add("code", MsgLoader.GetMsg(664))
        GridCodici.Columns("code").Width = 95
        GridCodici.Columns("code").SortMode = DataGridViewColumnSortMode.Automatic
        GridCodici.Columns.Add("descr", MsgLoader.GetMsg(663))
        GridCodici.Columns("descr").Width = 200
        GridCodici.Columns("descr").SortMode = DataGridViewColumnSortMode.Automatic
        GridCodici.Columns.Add("layer", MsgLoader.GetMsg(2121))
        GridCodici.Columns("layer").Width = 200
        GridCodici.Columns("layer").SortMode = DataGridViewColumnSortMode.NotSortable
        GridCodici.Columns.Add("colore", MsgLoader.GetMsg(1375))
        GridCodici.Columns("colore").Width = 45
        ' Read-only because the color is changed only through the color dialog opened from
        ' GridCodici_CellMouseUp; the cell text is either a color index or "Layer".
        GridCodici.Columns("colore").ReadOnly = True
        GridCodici.Columns("colore").SortMode = DataGridViewColumnSortMode.NotSortable

        Dim LtCol As New DataGridViewComboBoxColumn
        ' With DisplayStyle Nothing the cell looks like plain text and shows its drop-down only
        ' while being edited.
        LtCol.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
        LtCol.HeaderText = MsgLoader.GetMsg(2122)
        LtCol.Name = "tl"
        LtCol.Width = 185
        ' The message 10327 text is the first item and is the fallback for rows whose stored
        ' line-type number matches no entry; a DataGridView combo cell's value must be one of its
        ' items, so the fallback has to be in the list.
        LtCol.Items.Add(MsgLoader.GetMsg(10327))
        Dim TipoLinea As CubeDoc.Types.TipoLinea
        For II = 0 To ClTp.GetCount - 1 Step 1
            TipoLinea = ClTp.LineTypeByIndex(II)
            LtCol.Items.Add(TipoLinea.Nome)
        Next II
        LtCol.ReadOnly = False
        LtCol.SortMode = DataGridViewColumnSortMode.NotSortable
        LtCol.DefaultCellStyle.Font = New Font("Courier New", 10)
        GridCodici.Columns.Add(LtCol)

        ' The image column only shows the symbol picture; the symbol number that gets saved is
        ' kept in each cell's Tag.
        Dim SbImc As New DataGridViewImageColumn
        SbImc.HeaderText = MsgLoader.GetMsg(2123)
        SbImc.Name = "simb"
        SbImc.Width = 50
        SbImc.ReadOnly = True
        SbImc.SortMode = DataGridViewColumnSortMode.NotSortable
        GridCodici.Columns.Add(SbImc)

        GridCodici.RowHeadersVisible = True

        ' The coding index becomes part of the file name, for example index 2 gives
        ' ThpResDir\thcodep2.dat.
        NomeFileCod = ThpResDir & "\thcodep" & My.Settings.CodificaAttiva.ToString.Trim & ".dat"

        ' When FileReady is False the grid keeps its new columns and has no rows.
        If FileReady(NomeFileCod) = True Then

            NumCod = 0
            Using CPorte As New System.IO.StreamReader(NomeFileCod, System.Text.Encoding.Default)
                While CPorte.EndOfStream = False
                    LineaStr = CPorte.ReadLine
                    ' Lines for which estrai returns 6 or less add no row and do not advance
                    ' NumCod, so header numbers stay consecutive; StrEstr(0) to StrEstr(5) are
                    ' then read as code, description, layer, color, line-type number and symbol
                    ' number, the order the save methods write.
                    If estrai("|", LineaStr) > 6 Then
                        NumCod = NumCod + 1
                        GridCodici.Rows.Add()
                        ' NumCod counts accepted lines, so the new row's index is NumCod - 1 and
                        ' its header shows the 1-based NumCod.
                        GridCodici.Rows.Item(NumCod - 1).HeaderCell.Value = NumCod.ToString.Trim
                        GridCodici.Item("code", NumCod - 1).Value = StrEstr(0)
                        GridCodici.Item("descr", NumCod - 1).Value = StrEstr(1)
                        GridCodici.Item("layer", NumCod - 1).Value = StrEstr(2)
                        ' A color of -1 means by-layer and is shown as a white cell reading
                        ' "Layer", which the save methods turn back into -1; otherwise "5" gives
                        ' ColorTable(5) as background and "5" as text, and text with no leading
                        ' number makes Val return 0, which is ColorTable(0).
                        If CType(Val(StrEstr(3)), System.Int32) <> -1 Then
                            GridCodici.Item("colore", NumCod - 1).Style.BackColor = GlobalColorTable.ColorTable(CType(Val(StrEstr(3)), System.Int32))
                            GridCodici.Item("colore", NumCod - 1).Value = StrEstr(3)
                        Else
                            GridCodici.Item("colore", NumCod - 1).Style.BackColor = Color.White
                            GridCodici.Item("colore", NumCod - 1).Value = "Layer"
                        End If
                        ' The fallback is preset and then replaced by the name of the first line
                        ' type whose Tipo equals the stored number; a stored 3 with no type 3
                        ' keeps the fallback, which a later save writes as -1.
                        GridCodici.Item("tl", NumCod - 1).Value = MsgLoader.GetMsg(10327)
                        For I = 0 To ClTp.GetCount - 1 Step 1
                            TipoLinea = ClTp.LineTypeByIndex(I)
                            If TipoLinea.Tipo = CType(Val(StrEstr(4)), System.Int32) Then
                                GridCodici.Item("tl", NumCod - 1).Value = TipoLinea.Nome
                                Exit For
                            End If
                        Next I
                        ' The symbol field is matched as exact text, so "02" or " 2" fall to Case
                        ' Else; the Tag set in each branch is the number written back on save.
                        Select Case StrEstr(5)
                            Case "0"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.simb_vuoto
                                GridCodici.Item("simb", NumCod - 1).Tag = 0
                            Case "1"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.crocetta
                                GridCodici.Item("simb", NumCod - 1).Tag = 1
                            Case "2"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.cerchietto
                                GridCodici.Item("simb", NumCod - 1).Tag = 2
                            Case "3"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.triangolo
                                GridCodici.Item("simb", NumCod - 1).Tag = 3
                            Case "4"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.quadrato
                                GridCodici.Item("simb", NumCod - 1).Tag = 4
                            Case "5"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.cerchietto_croce
                                GridCodici.Item("simb", NumCod - 1).Tag = 5
                            Case "6"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.quadrato_croce
                                GridCodici.Item("simb", NumCod - 1).Tag = 6
                            Case "7"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.triangolo_croce
                                GridCodici.Item("simb", NumCod - 1).Tag = 7
                            Case "8"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.stella
                                GridCodici.Item("simb", NumCod - 1).Tag = 8
                            Case "9"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.stella_cerchio
                                GridCodici.Item("simb", NumCod - 1).Tag = 9
                            Case "10"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.fiocco
                                GridCodici.Item("simb", NumCod - 1).Tag = 10
                            Case "11"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.cerchietto_p_croce
                                GridCodici.Item("simb", NumCod - 1).Tag = 11
                            Case "12"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.quadrato_p_croce
                                GridCodici.Item("simb", NumCod - 1).Tag = 12
                            Case "13"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.cerchio_doppio
                                GridCodici.Item("simb", NumCod - 1).Tag = 13
                            Case "14"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.quadrato_doppio
                                GridCodici.Item("simb", NumCod - 1).Tag = 14
                            Case "15"
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.triangolo_doppio
                                GridCodici.Item("simb", NumCod - 1).Tag = 15
                            ' A missing or unknown symbol number becomes the cross image with Tag
                            ' 1, the same default AggiungiCodice uses.
                            Case Else
                                GridCodici.Item("simb", NumCod - 1).Value = My.Resources.crocetta
                                GridCodici.Item("simb", NumCod - 1).Tag = 1
                        End Select
                    End If
                End While
                CPorte.Close()
            End Using

        End If
        LtCol.Dispose()
        SbImc.Dispose()

        ' Layout was suspended during the whole rebuild so the grid redraws once with all rows in
        ' place.
        GridCodici.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Copies the first ten lines of thcodecont.dat into the ten text boxes by position. Lines
    ''' after the tenth are read and ignored, and if the file has fewer lines or is not ready, the
    ''' remaining boxes keep their current text. The order must match SalvaCodiciControllo.
    ''' </summary>
    Private Sub CaricaCodiciControllo()

        Dim NomeFileCodCont As String
        Dim LineaStr As String
        Dim NumLinea As Int16

        NomeFileCodCont = ThpResDir & "\thcodecont.dat"
        If FileReady(NomeFileCodCont) = True Then
            Using CFileCod As New System.IO.StreamReader(NomeFileCodCont, System.Text.Encoding.Default)
                NumLinea = 0
                While CFileCod.EndOfStream = False
                    ' The counter is raised before the checks, so the first line read is number 1.
                    NumLinea = NumLinea + 1
                    LineaStr = CFileCod.ReadLine
                    If NumLinea = 1 Then TxtIL.Text = LineaStr
                    If NumLinea = 2 Then TxtFL.Text = LineaStr
                    If NumLinea = 3 Then TxtFIL.Text = LineaStr
                    If NumLinea = 4 Then TxtFILNC.Text = LineaStr
                    If NumLinea = 5 Then TxtIP.Text = LineaStr
                    If NumLinea = 6 Then TxtFP.Text = LineaStr
                    If NumLinea = 7 Then TxtFIP.Text = LineaStr
                    If NumLinea = 8 Then TxtFIPNC.Text = LineaStr
                    If NumLinea = 9 Then TxtFPNP.Text = LineaStr
                    If NumLinea = 10 Then TxtCarSep.Text = LineaStr
                End While
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Writes every grid row to the file of the coding currently in CodificaAttiva, one line per
    ''' row in display order, so a column sort changes the saved order. Each line is
    ''' code|descr|layer|color|linetype|symbol| with a trailing pipe, the layout CaricaListaCodici
    ''' and ApriFileCodici parse.
    ''' </summary>
    Private Sub SalvaListaCodici()

        Dim II As Int16
        Dim I As Int16
        Dim LineaStr As String
        Dim NomeFileCod As String
        Dim NumeroTP As String

        Dim ClTp As CubeDoc.CubeLineTable = getActiveDocument.GetLineTable

        ' With no rows it returns before deleting anything, so an existing file is left as it is;
        ' the constructor relies on this, because the initial coding selection calls this method
        ' while the grid is still empty.
        If GridCodici.Rows.Count = 0 Then
            Exit Sub
        End If

        ' The name comes from CodificaAttiva, which is why ListCodifiche_SelectedIndexChanged
        ' calls this before changing the setting.
        NomeFileCod = ThpResDir & "\thcodep" & My.Settings.CodificaAttiva.ToString.Trim & ".dat"

        If FileReady(NomeFileCod) = True Then
            File.Delete(NomeFileCod)
        End If

        Using CPorte As New System.IO.StreamWriter(NomeFileCod, False, System.Text.Encoding.Default)
            For II = 1 To GridCodici.Rows.Count Step 1
                LineaStr = GridCodici.Item("code", II - 1).Value & "|" & GridCodici.Item("descr", II - 1).Value & "|" & GridCodici.Item("layer", II - 1).Value & "|"
                ' The by-layer marker goes back to -1; any other cell text is written unchanged as
                ' the color index.
                If GridCodici.Item("colore", II - 1).Value.ToString.Trim = "Layer" Then
                    LineaStr = LineaStr & "-1" & "|"
                Else
                    LineaStr = LineaStr & GridCodici.Item("colore", II - 1).Value & "|"
                End If
                ' The shown name is mapped back to the number of the first line type with that
                ' Nome; the fallback text, or any name not in the table, is written as -1.
                NumeroTP = "-1"
                For I = 0 To ClTp.GetCount - 1 Step 1
                    Dim TipoLinea As CubeDoc.Types.TipoLinea = ClTp.LineTypeByIndex(I)
                    If TipoLinea.Nome = GridCodici.Item("tl", II - 1).Value Then
                        NumeroTP = TipoLinea.Tipo.ToString.Trim
                        Exit For
                    End If
                Next
                ' The symbol comes from the cell's Tag, not from its image; every path that
                ' creates or edits a row sets that Tag.
                LineaStr = LineaStr & NumeroTP & "|" & GridCodici.Item("simb", II - 1).Tag.ToString.Trim & "|"
                CPorte.WriteLine(LineaStr)
            Next II
            CPorte.Close()
        End Using


    End Sub

    ''' <summary>
    ''' Writes the ten text boxes, trimmed, one per line in the order CaricaCodiciControllo reads
    ''' them, replacing the previous file; trimming means a box holding only spaces, such as a space
    ''' in TxtCarSep, is stored as an empty line.
    ''' </summary>
    Private Sub SalvaCodiciControllo()

        Dim StrScrittura As String
        Dim NomeFileCodCont As String

        NomeFileCodCont = ThpResDir & "\thcodecont.dat"
        If FileReady(NomeFileCodCont) = True Then
            File.Delete(NomeFileCodCont)
        End If

        Using CFileCod As New System.IO.StreamWriter(NomeFileCodCont, False, System.Text.Encoding.Default)
            StrScrittura = TxtIL.Text.Trim
            CFileCod.WriteLine(StrScrittura)
            StrScrittura = TxtFL.Text.Trim
            CFileCod.WriteLine(StrScrittura)
            StrScrittura = TxtFIL.Text.Trim
            CFileCod.WriteLine(StrScrittura)
            StrScrittura = TxtFILNC.Text.Trim
            CFileCod.WriteLine(StrScrittura)
            StrScrittura = TxtIP.Text.Trim
            CFileCod.WriteLine(StrScrittura)
            StrScrittura = TxtFP.Text.Trim
            CFileCod.WriteLine(StrScrittura)
            StrScrittura = TxtFIP.Text.Trim
            CFileCod.WriteLine(StrScrittura)
            StrScrittura = TxtFIPNC.Text.Trim
            CFileCod.WriteLine(StrScrittura)
            StrScrittura = TxtFPNP.Text.Trim
            CFileCod.WriteLine(StrScrittura)
            StrScrittura = TxtCarSep.Text.Trim
            CFileCod.WriteLine(StrScrittura)
        End Using

    End Sub

    ''' <summary>
    ''' Appends one row with placeholder values. The row count taken before Add is the new row's
    ''' index, so with 3 rows the new row gets index 3 and header "4"; header numbers are not
    ''' recomputed here or in EliminaCodice.
    ''' </summary>
    Private Sub AggiungiCodice()

        Dim NumeroRighe As Int16

        ' LineTypeByIndex(0) below needs the document's line table to hold at least one entry.
        Dim ClTp As CubeDoc.CubeLineTable = getActiveDocument.GetLineTable

        NumeroRighe = GridCodici.Rows.Count

        GridCodici.Rows.Add()
        GridCodici.Rows.Item(NumeroRighe).HeaderCell.Value = (NumeroRighe + 1).ToString.Trim
        GridCodici.Item("code", NumeroRighe).Value = "CODE"
        GridCodici.Item("descr", NumeroRighe).Value = "Descrizione"
        GridCodici.Item("layer", NumeroRighe).Value = "Nuovo_layer"
        ' New rows start with color index 7, shown with that table color as background and "7" as
        ' text.
        GridCodici.Item("colore", NumeroRighe).Style.BackColor = GlobalColorTable.ColorTable(7)
        GridCodici.Item("colore", NumeroRighe).Value = "7"
        GridCodici.Item("tl", NumeroRighe).Value = ClTp.LineTypeByIndex(0).Nome
        GridCodici.Item("simb", NumeroRighe).Value = My.Resources.crocetta
        GridCodici.Item("simb", NumeroRighe).Tag = 1

    End Sub

    ''' <summary>
    ''' Removes the row holding the current cell and does nothing when there is none. RowSel is
    ''' reset and the symbol list hidden so a later symbol pick cannot write into a removed or
    ''' shifted row index.
    ''' </summary>
    Private Sub EliminaCodice()

        If GridCodici.CurrentRow Is Nothing Then Exit Sub
        GridCodici.Rows.Remove(GridCodici.CurrentRow)
        RowSel = -1
        ListSimboli.Visible = False

    End Sub

    ''' <summary>
    ''' After a confirmation naming the current coding, replaces the grid with rows read from a
    ''' chosen .cubecode file, using the same column setup and parsing as CaricaListaCodici. Nothing
    ''' is written to the coding file here; the imported rows reach it when SalvaListaCodici runs on
    ''' a coding change or on close.
    ''' </summary>
    Private Sub ApriFileCodici()

        Dim I As Int16
        Dim II As Int16
        Dim NumCod As Int16
        Dim LineaStr As String

        ' Answering No leaves the grid untouched.
        If MessageBox.Show(MsgLoader.GetMsg(2124) & " (" & ListCodifiche.Text & ") " & MsgLoader.GetMsg(2125), MsgLoader.GetMsg(2126), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub

        Dim ClTp As CubeDoc.CubeLineTable = getActiveDocument.GetLineTable

        Using ApriFile As New OpenFileDialog
            ApriFile.FileName = ""
            ApriFile.Filter = MsgLoader.GetMsg(20064) & " (*.cubecode)|*.cubecode"
            ApriFile.FilterIndex = 0
            If ApriFile.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' Columns and rows are cleared only after the dialog returns OK, so cancelling the
                ' file choice also keeps the current grid.
                GridCodici.SuspendLayout()

                GridCodici.Rows.Clear()
                GridCodici.Columns.Clear()
                GridCodici.RowHeadersWidth = 55
                GridCodici.MultiSelect = True
                GridCodici.SelectionMode = DataGridViewSelectionMode.CellSelect
                GridCodici.AllowUserToAddRows = False
                GridCodici.AllowUserToDeleteRows = False
                GridCodici.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", My.Settings.DimFontGrid, FontStyle.Regular)

                GridCodici.Columns.Add("code", MsgLoader.GetMsg(664))
                GridCodici.Columns("code").Width = 95
                GridCodici.Columns("code").SortMode = DataGridViewColumnSortMode.Automatic
                GridCodici.Columns.Add("descr", MsgLoader.GetMsg(663))
                GridCodici.Columns("descr").Width = 200
                GridCodici.Columns("descr").SortMode = DataGridViewColumnSortMode.Automatic
                GridCodici.Columns.Add("layer", MsgLoader.GetMsg(2121))
                GridCodici.Columns("layer").Width = 200
                GridCodici.Columns("layer").SortMode = DataGridViewColumnSortMode.NotSortable
                GridCodici.Columns.Add("colore", MsgLoader.GetMsg(1375))
                GridCodici.Columns("colore").Width = 45
                GridCodici.Columns("colore").ReadOnly = True
                GridCodici.Columns("colore").SortMode = DataGridViewColumnSortMode.NotSortable

                Dim LtCol As New DataGridViewComboBoxColumn
                LtCol.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                LtCol.HeaderText = MsgLoader.GetMsg(2122)
                LtCol.Name = "tl"
                LtCol.Width = 185
                LtCol.Items.Add(MsgLoader.GetMsg(10327))
                Dim TipoLinea As CubeDoc.Types.TipoLinea
                For II = 0 To ClTp.GetCount - 1 Step 1
                    TipoLinea = ClTp.LineTypeByIndex(II)
                    LtCol.Items.Add(TipoLinea.Nome)
                Next II
                LtCol.ReadOnly = False
                LtCol.SortMode = DataGridViewColumnSortMode.NotSortable
                LtCol.DefaultCellStyle.Font = New Font("Courier New", 10)
                GridCodici.Columns.Add(LtCol)

                Dim SbImc As New DataGridViewImageColumn
                SbImc.HeaderText = MsgLoader.GetMsg(2123)
                SbImc.Name = "simb"
                SbImc.Width = 50
                SbImc.ReadOnly = True
                SbImc.SortMode = DataGridViewColumnSortMode.NotSortable
                GridCodici.Columns.Add(SbImc)

                GridCodici.RowHeadersVisible = True

                ' If the chosen file is not ready, the grid is left with fresh columns and no
                ' rows.
                If FileReady(ApriFile.FileName) = True Then

                    NumCod = 0
                    Using CPorte As New System.IO.StreamReader(ApriFile.FileName, System.Text.Encoding.Default)
                        While CPorte.EndOfStream = False
                            LineaStr = CPorte.ReadLine
                            ' This parsing duplicates the one in CaricaListaCodici; a change to
                            ' the line format has to be made here, there and in both save methods.
                            If estrai("|", LineaStr) > 6 Then
                                NumCod = NumCod + 1
                                GridCodici.Rows.Add()
                                GridCodici.Rows.Item(NumCod - 1).HeaderCell.Value = NumCod.ToString.Trim
                                GridCodici.Item("code", NumCod - 1).Value = StrEstr(0)
                                GridCodici.Item("descr", NumCod - 1).Value = StrEstr(1)
                                GridCodici.Item("layer", NumCod - 1).Value = StrEstr(2)
                                If CType(Val(StrEstr(3)), System.Int32) <> -1 Then
                                    GridCodici.Item("colore", NumCod - 1).Style.BackColor = GlobalColorTable.ColorTable(CType(Val(StrEstr(3)), System.Int32))
                                    GridCodici.Item("colore", NumCod - 1).Value = StrEstr(3)
                                Else
                                    GridCodici.Item("colore", NumCod - 1).Style.BackColor = Color.White
                                    GridCodici.Item("colore", NumCod - 1).Value = "Layer"
                                End If
                                GridCodici.Item("tl", NumCod - 1).Value = MsgLoader.GetMsg(10327)
                                For I = 0 To ClTp.GetCount - 1 Step 1
                                    TipoLinea = ClTp.LineTypeByIndex(I)
                                    If TipoLinea.Tipo = CType(Val(StrEstr(4)), System.Int32) Then
                                        GridCodici.Item("tl", NumCod - 1).Value = TipoLinea.Nome
                                        Exit For
                                    End If
                                Next I
                                Select Case StrEstr(5)
                                    Case "0"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.simb_vuoto
                                        GridCodici.Item("simb", NumCod - 1).Tag = 0
                                    Case "1"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.crocetta
                                        GridCodici.Item("simb", NumCod - 1).Tag = 1
                                    Case "2"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.cerchietto
                                        GridCodici.Item("simb", NumCod - 1).Tag = 2
                                    Case "3"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.triangolo
                                        GridCodici.Item("simb", NumCod - 1).Tag = 3
                                    Case "4"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.quadrato
                                        GridCodici.Item("simb", NumCod - 1).Tag = 4
                                    Case "5"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.cerchietto_croce
                                        GridCodici.Item("simb", NumCod - 1).Tag = 5
                                    Case "6"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.quadrato_croce
                                        GridCodici.Item("simb", NumCod - 1).Tag = 6
                                    Case "7"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.triangolo_croce
                                        GridCodici.Item("simb", NumCod - 1).Tag = 7
                                    Case "8"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.stella
                                        GridCodici.Item("simb", NumCod - 1).Tag = 8
                                    Case "9"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.stella_cerchio
                                        GridCodici.Item("simb", NumCod - 1).Tag = 9
                                    Case "10"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.fiocco
                                        GridCodici.Item("simb", NumCod - 1).Tag = 10
                                    Case "11"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.cerchietto_p_croce
                                        GridCodici.Item("simb", NumCod - 1).Tag = 11
                                    Case "12"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.quadrato_p_croce
                                        GridCodici.Item("simb", NumCod - 1).Tag = 12
                                    Case "13"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.cerchio_doppio
                                        GridCodici.Item("simb", NumCod - 1).Tag = 13
                                    Case "14"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.quadrato_doppio
                                        GridCodici.Item("simb", NumCod - 1).Tag = 14
                                    Case "15"
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.triangolo_doppio
                                        GridCodici.Item("simb", NumCod - 1).Tag = 15
                                    Case Else
                                        GridCodici.Item("simb", NumCod - 1).Value = My.Resources.crocetta
                                        GridCodici.Item("simb", NumCod - 1).Tag = 1
                                End Select
                            End If
                        End While
                        CPorte.Close()
                    End Using
                End If
                LtCol.Dispose()
                SbImc.Dispose()
                GridCodici.ResumeLayout()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Exports the grid to a chosen .cubecode file in the same line format as SalvaListaCodici, so
    ''' ApriFileCodici can read it back. There is no empty-grid check here, so an empty grid
    ''' produces an empty file, and no coding file is touched.
    ''' </summary>
    Private Sub SalvaFileCodici()

        Dim I As Int32
        Dim II As Int32
        Dim LineaStr As String
        Dim NumeroTP As String

        Dim ClTp As CubeDoc.CubeLineTable = getActiveDocument.GetLineTable

        Using SalvaFile As New SaveFileDialog
            SalvaFile.FileName = ""
            SalvaFile.Filter = MsgLoader.GetMsg(20064) & " (*.cubecode)|*.cubecode"
            SalvaFile.FilterIndex = 0
            If SalvaFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Using CPorte As New System.IO.StreamWriter(SalvaFile.FileName, False, System.Text.Encoding.Default)
                    For II = 1 To GridCodici.Rows.Count Step 1
                        LineaStr = GridCodici.Item("code", II - 1).Value & "|" & GridCodici.Item("descr", II - 1).Value & "|" & GridCodici.Item("layer", II - 1).Value & "|"
                        If GridCodici.Item("colore", II - 1).Value.ToString.Trim = "Layer" Then
                            LineaStr = LineaStr & "-1" & "|"
                        Else
                            LineaStr = LineaStr & GridCodici.Item("colore", II - 1).Value & "|"
                        End If
                        NumeroTP = "-1"
                        For I = 0 To ClTp.GetCount - 1 Step 1
                            Dim TipoLinea As CubeDoc.Types.TipoLinea = ClTp.LineTypeByIndex(I)
                            If TipoLinea.Nome = GridCodici.Item("tl", II - 1).Value Then
                                NumeroTP = TipoLinea.Tipo.ToString.Trim
                                Exit For
                            End If
                        Next I
                        LineaStr = LineaStr & NumeroTP & "|" & GridCodici.Item("simb", II - 1).Tag.ToString.Trim & "|"
                        CPorte.WriteLine(LineaStr)
                    Next II
                    CPorte.Close()
                End Using
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Fills ListCodifiche with ten entries whose indexes 0 to 9 are the coding numbers used in the
    ''' file names, and ListSimboli with "0" to "15", whose indexes equal the symbol numbers stored
    ''' in cell Tags.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Caricamento = True
        ' No grid row is being edited when the form opens.
        RowSel = -1

        ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) & " 1")
        ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) & " 2")
        ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) & " 3")
        ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) & " 4")
        ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) & " 5")
        ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) & " 6")
        ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) & " 7")
        ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) & " 8")
        ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) & " 9")
        ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) & " 10")

        ' Owner drawing lets drawSimb paint each symbol item, and DropDownList stops the user from
        ' typing a value that is not in the list.
        ListSimboli.DrawMode = DrawMode.OwnerDrawVariable
        ListSimboli.DropDownStyle = ComboBoxStyle.DropDownList
        ListSimboli.Font = New Font("Arial", 10)
        ListSimboli.Items.Add("0")
        ListSimboli.Items.Add("1")
        ListSimboli.Items.Add("2")
        ListSimboli.Items.Add("3")
        ListSimboli.Items.Add("4")
        ListSimboli.Items.Add("5")
        ListSimboli.Items.Add("6")
        ListSimboli.Items.Add("7")
        ListSimboli.Items.Add("8")
        ListSimboli.Items.Add("9")
        ListSimboli.Items.Add("10")
        ListSimboli.Items.Add("11")
        ListSimboli.Items.Add("12")
        ListSimboli.Items.Add("13")
        ListSimboli.Items.Add("14")
        ListSimboli.Items.Add("15")

        ' Cleared before the next assignment so its SelectedIndexChanged runs: SalvaListaCodici
        ' returns on the empty grid, CodificaAttiva is set to the same value and CaricaListaCodici
        ' fills the grid. The list starts with no selection, so any valid setting changes the
        ' index and raises the event.
        Caricamento = False

        ListCodifiche.SelectedIndex = My.Settings.CodificaAttiva
        ' Control fields are loaded once here; they are shared by all codings and are not reloaded
        ' on a coding change.
        CaricaCodiciControllo()

    End Sub

    ''' <summary>
    ''' The order save, switch, load matters because the file name is built from the setting;
    ''' switching from index 1 to index 4 writes the grid to thcodep1.dat and then reads
    ''' thcodep4.dat.
    ''' </summary>
    Private Sub ListCodifiche_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListCodifiche.SelectedIndexChanged
        If Caricamento = True Then
            Exit Sub
        End If
        SalvaListaCodici()
        My.Settings.CodificaAttiva = CType(ListCodifiche.SelectedIndex, System.Int16)
        CaricaListaCodici()
    End Sub

    Private Sub btn_new_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_new.Click
        AggiungiCodice()
    End Sub

    ''' <summary>
    ''' Closing runs FormClosing, so the grid and control fields are saved on this path as well.
    ''' </summary>
    Private Sub btn_annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every way of closing saves the grid to the active coding's file and the control fields to
    ''' thcodecont.dat.
    ''' </summary>
    Private Sub frm_CodiciPto_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SalvaListaCodici()
        SalvaCodiciControllo()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' A click on the color column opens the color picker and a click on the symbol column floats
    ''' the symbol list over the cell; any other cell hides the list. Header clicks have RowIndex -1
    ''' and are ignored.
    ''' </summary>
    Private Sub GridCodici_CellMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GridCodici.CellMouseUp

        Dim FrmClr As New AppShared.frm_colori
        Dim IndCol As Int16

        If e.RowIndex < 0 Then Exit Sub

        If e.ColumnIndex = 3 Then
            ListSimboli.Visible = False
            RowSel = -1
            ' A result of -10 leaves the cell unchanged, -1 stores the by-layer marker, and any
            ' other value is used as a ColorTable index for the background and as the cell text.
            IndCol = FrmClr.IndexColorSel(0)
            If IndCol <> -10 Then
                If IndCol = -1 Then
                    GridCodici.Item("colore", e.RowIndex).Style.BackColor = Color.White
                    GridCodici.Item("colore", e.RowIndex).Value = "Layer"
                Else
                    GridCodici.Item("colore", e.RowIndex).Style.BackColor = GlobalColorTable.ColorTable(IndCol)
                    GridCodici.Item("colore", e.RowIndex).Value = IndCol.ToString.Trim
                End If
            End If
        ElseIf e.ColumnIndex = 5 Then
            ' RowSel is -1 while SelectedIndex is set below, so the SelectedIndexChanged that
            ' assignment raises returns early instead of rewriting a row and hiding the list.
            RowSel = -1
            ' Making the grid the parent lets the cell rectangle, which is in grid coordinates,
            ' place the list exactly over the clicked cell.
            ListSimboli.Parent = GridCodici
            ListSimboli.Left = GridCodici.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False).Left
            ListSimboli.Top = GridCodici.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False).Top
            ListSimboli.Width = GridCodici.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False).Width
            ListSimboli.BringToFront()
            ' Tags are always 0 to 15 here, matching list indexes; for a row whose Tag is 9 the
            ' list opens on item 9.
            ListSimboli.SelectedIndex = GridCodici.Item("simb", e.RowIndex).Tag
            ListSimboli.Visible = True
            ' From now on a user pick applies to this row; choosing item 2 for row 4 writes the
            ' small-circle image and Tag 2 into row 4.
            RowSel = e.RowIndex
        Else
            ListSimboli.Visible = False
            RowSel = -1
        End If
        FrmClr = Nothing

    End Sub

    Private Sub btn_elim_code_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_elim_code.Click
        EliminaCodice()
    End Sub

    ''' <summary>
    ''' Painting of each symbol item is done entirely by the DrawSimbManager instance.
    ''' </summary>
    Private Sub ListSimboli_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListSimboli.DrawItem
        drawSimb.ListSimboli_DrawItem(ListSimboli, sender, e)
    End Sub

    ''' <summary>
    ''' Maps the chosen list index to the symbol image and Tag of row RowSel, then hides the list,
    ''' so the floating editor closes after every accepted choice.
    ''' </summary>
    Private Sub ListSimboli_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListSimboli.SelectedIndexChanged

        If RowSel = -1 Then Exit Sub

        Select Case ListSimboli.SelectedIndex
            Case Is = 0 'nessun simbolo
                GridCodici.Item("simb", RowSel).Value = My.Resources.simb_vuoto
                GridCodici.Item("simb", RowSel).Tag = 0
            Case Is = 1 'crocetta
                GridCodici.Item("simb", RowSel).Value = My.Resources.crocetta
                GridCodici.Item("simb", RowSel).Tag = 1
            Case Is = 2 'cerchietto
                GridCodici.Item("simb", RowSel).Value = My.Resources.cerchietto
                GridCodici.Item("simb", RowSel).Tag = 2
            Case Is = 3 'triangolo
                GridCodici.Item("simb", RowSel).Value = My.Resources.triangolo
                GridCodici.Item("simb", RowSel).Tag = 3
            Case Is = 4 'quadrato
                GridCodici.Item("simb", RowSel).Value = My.Resources.quadrato
                GridCodici.Item("simb", RowSel).Tag = 4
            Case Is = 5 'cerchietto_croce
                GridCodici.Item("simb", RowSel).Value = My.Resources.cerchietto_croce
                GridCodici.Item("simb", RowSel).Tag = 5
            Case Is = 6 'quadrato con croce
                GridCodici.Item("simb", RowSel).Value = My.Resources.quadrato_croce
                GridCodici.Item("simb", RowSel).Tag = 6
            Case Is = 7 'triangolo con croce
                GridCodici.Item("simb", RowSel).Value = My.Resources.triangolo_croce
                GridCodici.Item("simb", RowSel).Tag = 7
            Case Is = 8 'stella
                GridCodici.Item("simb", RowSel).Value = My.Resources.stella
                GridCodici.Item("simb", RowSel).Tag = 8
            Case Is = 9 'stella con cerchio
                GridCodici.Item("simb", RowSel).Value = My.Resources.stella_cerchio
                GridCodici.Item("simb", RowSel).Tag = 9
            Case Is = 10 'fiocco
                GridCodici.Item("simb", RowSel).Value = My.Resources.fiocco
                GridCodici.Item("simb", RowSel).Tag = 10
            Case Is = 11 'cerchietto picc con croce
                GridCodici.Item("simb", RowSel).Value = My.Resources.cerchietto_p_croce
                GridCodici.Item("simb", RowSel).Tag = 11
            Case Is = 12 'quadrato picc con croce
                GridCodici.Item("simb", RowSel).Value = My.Resources.quadrato_p_croce
                GridCodici.Item("simb", RowSel).Tag = 12
            Case Is = 13 'cerchio doppio
                GridCodici.Item("simb", RowSel).Value = My.Resources.cerchio_doppio
                GridCodici.Item("simb", RowSel).Tag = 13
            Case Is = 14 'quadrato doppio
                GridCodici.Item("simb", RowSel).Value = My.Resources.quadrato_doppio
                GridCodici.Item("simb", RowSel).Tag = 14
            Case Is = 15 'triangolo doppio
                GridCodici.Item("simb", RowSel).Value = My.Resources.triangolo_doppio
                GridCodici.Item("simb", RowSel).Tag = 15
            ' An index outside 0 to 15 falls back to symbol 1, matching the default used when
            ' loading.
            Case Else
                GridCodici.Item("simb", RowSel).Value = My.Resources.crocetta
                GridCodici.Item("simb", RowSel).Tag = 1
        End Select
        ListSimboli.Visible = False

    End Sub

    ''' <summary>
    ''' Applies the localized texts and then sizes the form so its client area ends 6 pixels past
    ''' btn_annulla's right and bottom edges. DifW and DifH are the border and title-bar sizes; with
    ''' the button at Left 500, Width 90 and DifW 16, the form width becomes 612.
    ''' </summary>
    Private Sub frm_CodiciPto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplicaMessaggi()
        Dim DifW As Int16 = Me.Width - Me.ClientRectangle.Width
        Dim DifH As Int16 = Me.Height - Me.ClientRectangle.Height
        Me.Width = btn_annulla.Left + btn_annulla.Width + DifW + 6
        Me.Height = btn_annulla.Top + btn_annulla.Height + DifH + 6
        ' In tablet mode the window is moved to the top edge of the screen.
        If TabletMode Then
            Me.Top = 0
        End If
    End Sub

    Private Sub BtnSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSalva.Click
        SalvaFileCodici()
    End Sub

    Private Sub BtnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOpen.Click
        ApriFileCodici()
    End Sub

    ''' <summary>
    ''' Fills a band from 6 pixels above btn_annulla to the bottom of the client area with a
    ''' white-to-gray gradient, and draws a dark gray line along the top edge; angle 90 makes the
    ''' gradient run from top to bottom.
    ''' </summary>
    Private Sub frm_CodiciPto_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        Dim r As Rectangle = New Rectangle(0, btn_annulla.Top - 6, Me.ClientRectangle.Width, Me.ClientRectangle.Height - btn_annulla.Top + 6)
        Using b = New Drawing2D.LinearGradientBrush(r, Color.FromArgb(255, 255, 255, 255), Color.FromArgb(255, 180, 180, 180), 90.0F, False)
            e.Graphics.FillRectangle(b, r)
        End Using

        Using p As Pen = New Pen(Color.DarkGray, 1)
            e.Graphics.DrawLine(p, 0, 0, Me.ClientRectangle.Width, 0)
        End Using

    End Sub

    ''' <summary>
    ''' Sets every caption from MsgLoader message numbers; Chr(13) &amp; Chr(10) splits some label
    ''' texts over two lines, and Label17 and Label15 get the same pair of messages.
    ''' </summary>
    Private Sub ApplicaMessaggi()

        btn_annulla.Text = MsgLoader.GetMsg(2128)

        TabPageCodeP.Text = MsgLoader.GetMsg(2129)
        BtnOpen.Text = MsgLoader.GetMsg(2130)
        BtnSalva.Text = MsgLoader.GetMsg(2131)
        Label1.Text = MsgLoader.GetMsg(2132)
        btn_elim_code.Text = MsgLoader.GetMsg(2133)
        btn_new.Text = MsgLoader.GetMsg(2134)

        TabPageCodeC.Text = MsgLoader.GetMsg(2135)
        Label17.Text = "(" & MsgLoader.GetMsg(2136) & _
            Chr(13) & Chr(10) & MsgLoader.GetMsg(2137) & ")"
        Label16.Text = "(" & MsgLoader.GetMsg(2138) & _
            Chr(13) & Chr(10) & MsgLoader.GetMsg(2139) & ")"
        Label15.Text = "(" & MsgLoader.GetMsg(2136) & _
            Chr(13) & Chr(10) & MsgLoader.GetMsg(2137) & ")"
        Label14.Text = MsgLoader.GetMsg(2140)
        Label13.Text = MsgLoader.GetMsg(2141) & Chr(13) & Chr(10)
        Label12.Text = MsgLoader.GetMsg(2142) & Chr(13) & Chr(10)
        Label11.Text = "(" & MsgLoader.GetMsg(2143) & ")"
        Label10.Text = MsgLoader.GetMsg(2144)
        Label6.Text = MsgLoader.GetMsg(2145)
        Label7.Text = MsgLoader.GetMsg(2142)
        Label8.Text = MsgLoader.GetMsg(2146)
        Label9.Text = MsgLoader.GetMsg(2147)
        Label5.Text = MsgLoader.GetMsg(2148)
        Label4.Text = MsgLoader.GetMsg(2141)
        Label3.Text = MsgLoader.GetMsg(2149)
        Label2.Text = MsgLoader.GetMsg(2150)
        LabelTit.Text = MsgLoader.GetMsg(2151)

        Me.Text = MsgLoader.GetMsg(2152)

    End Sub

End Class
