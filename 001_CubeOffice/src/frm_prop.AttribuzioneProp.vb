' Applies the values edited in this properties form to every selected entity of the active
' document's plan drawing. It records undo data as it goes, then closes the form. AttribuzioneProp
' reads layer and colour once, then walks the entities by index. For each selected one it saves
' undo data through MemorizzaDatiUndoCAD, applies layer and colour, and branches on Ent.Tipo to
' read only the controls that matter for that kind of entity. Throughout, -10 means "leave as is":
' a disabled control, or the text returned by MsgLoader.GetMsg(10253), keeps the entity's current
' value. The undo stream gets its header before the loop and its entity count after it, so that
' order must be kept.
Imports CubeDoc.Types
Imports CubeDoc
Partial Public Class frm_prop
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must run while the form's controls still hold the user's edits. It reads them, writes them
    ''' to each selected entity, finalises the undo record, and then closes and disposes the form,
    ''' so nothing on the form may be used after it returns. Many kinds of entity keep extra
    ''' settings in fixed Vertex slots rather than in points. Dimensions and some filled polygons
    ''' are rebuilt by CostruisciQuotatura, CostruisciQuotaturaAltim or GeneraCampitura after their
    ''' edits.
    ''' </summary>
    Private Sub AttribuzioneProp()
        ' Entities are fetched by index from 1 to GetCount, so the collection is addressed 1-based
        ' throughout the loop below.
        Dim EntX As CubeDoc.CubeEntDisPianta = var_global.getActiveDocument.GetEntDisPianta()

        ' Ent is reassigned for every index and used for both reading the current state and
        ' writing the new values.
        Dim Ent As CubeDoc.Types.Disegno
        Dim i As Integer
        ' Nsel starts at zero before the loop and is passed to MemorizzaDatiUndoCAD for every
        ' selected entity. Its final value is the count patched into the undo header.
        Dim Nsel As Integer
        ' Holds the part count returned by estrai when the text of a Tipo 12 dimension is split on
        ' the '·' separator.
        Dim n As Short
        ' Only Tipo 10 uses thp, to pass a converted angle to AzimutToDirez. It is set to Nothing
        ' before the form closes.
        Dim thp As New CubeOffice.ThpCAD


        'Modifica per correggere il problema segnalato il 18\11\2008
        If DataGridCoord.Enabled Then
            ' Normalises every non-Nothing grid cell before any entity is touched, because Val
            ' only accepts '.' as the decimal point. '12,5' would read as 12, while '12.5' reads
            ' as 12.5. Every such cell becomes a string here, and each Case later parses it back
            ' with Val.
            For ii As Integer = 0 To DataGridCoord.Rows.Count - 1
                For jj As Integer = 0 To DataGridCoord.Columns.Count - 1
                    If DataGridCoord.Item(jj, ii).Value IsNot Nothing Then
                        ' ToString is applied to whatever the cell holds, so numeric cell values
                        ' are turned into text with commas swapped for dots.
                        DataGridCoord.Item(jj, ii).Value = DataGridCoord.Item(jj, ii).Value.ToString.Replace(",", ".")
                    End If
                Next
            Next
        End If
        'Fine modifica per correggere il problema segnalato il 18\11\2008

        If lbl_layer.Text = MsgLoader.GetMsg(10253) Then
            ' -10 is the "unchanged" sentinel. While the label shows the GetMsg(10253) text, no
            ' entity receives a new layer.
            Layer = -10
        Else
            Layer = LayerByNameS(lbl_layer.Text)
            ' A -1 result from LayerByNameS is mapped to -10 as well, so -1 is never written to an
            ' entity as a layer.
            If Layer = -1 Then Layer = -10
        End If
        ' Colour uses the same sentinel plus one extra case. The GetMsg(10327) text maps to -1,
        ' which is not -10 and is therefore written to each entity's Colore.
        If lbl_colore.Text = MsgLoader.GetMsg(10253) Then  'CICLA ANCHE TRA I COLORI SEE RIPETI
            Colore = -10
        ElseIf lbl_colore.Text = MsgLoader.GetMsg(10327) Then 'MODIFICA 05/03/2013
            Colore = -1 'cicla anche tra i colori
        Else
            ' Any other label text must be a whole number in Int16 range. Convert.ToInt16 raises
            ' an exception otherwise, and because this runs before the undo stream is touched, no
            ' undo data is written in that case.
            Colore = Convert.ToInt16(lbl_colore.Text)
        End If

        ' Undo setup comes before the loop: the undo stream is prepared by ReindirFileUndo and
        ' then receives a header.
        var_global.ReindirFileUndo()
        ' The header starts with a Short 17 written through Convert.ToInt16, so exactly two bytes
        ' are used for it.
        var_global.MemUndo.Write(Convert.ToInt16(17))
        ' ThpFinCAD follows the Short in the header. Its byte size depends on its type, which this
        ' method does not change.
        var_global.MemUndo.Write(var_global.ThpFinCAD)
        ' Four bytes are skipped as a placeholder for the entity count. The count is only known
        ' after the loop, when the stream returns to absolute offset 4 to fill it in.
        var_global.MemUndo.Seek(4, System.IO.SeekOrigin.Current)
        ' Nsel is reset here so the count only reflects entities saved in this run.
        Nsel = 0

        ' Every entity is visited, but only selected ones are changed. Unselected entities are
        ' neither edited nor recorded for undo.
        For i = 1 To EntX.GetCount()
            Ent = EntX.EntDisPiantaByIndex(i)
            ' Sel is cleared at the end of each processed entity, so a second run over the same
            ' drawing would find nothing selected.
            If Ent.Sel Then
                'MemorizzaDatiUndo per poter fare l'undo multiplo
                MemorizzaDatiUndoCAD(Nsel, Ent, i)
                ' Layer and colour apply to every Tipo, including values without a Case below,
                ' which receive nothing else.
                If Layer <> -10 Then Ent.Layer = Layer
                If Colore <> -10 Then Ent.Colore = Colore
                ' Each Case reads only the controls relevant to that kind of entity. Tipo values
                ' with no Case here keep everything except layer and colour.
                Select Case Ent.Tipo
                    ' Lines take line type, thickness and, when the grid holds exactly two rows,
                    ' both end vertices.
                    Case 1   ' linea
                        If ListLinee.Enabled Then
                            ' Line-type decoding shared by most cases: a disabled list or the
                            ' 10253 text gives -10 (unchanged), the 10327 text gives -1, which is
                            ' written, and any other text is looked up by name.
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI DI LINEA SEE RIPETI
                                TipoLin = -10
                            ElseIf ListLinee.Text = MsgLoader.GetMsg(10327) Then  'MODIFICA 05/03/2013
                                TipoLin = -1 'cicla anche tra i tipi di linea
                            Else
                                TipoLin = TipolinByName(ListLinee.Text)
                                ' A failed name lookup (-1) is folded into -10, so an unrecognised
                                ' name keeps the entity's line type rather than storing -1.
                                If TipoLin = -1 Then TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        If TipoLin <> -10 Then
                            Ent.TipoLin = TipoLin
                        End If
                        ' Thickness follows the same three-way scheme as the line type: disabled
                        ' or 10253 text gives unchanged, and 10327 text gives -1.
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then   'MODIFICA 05/03/2013
                                Spessore = -1 'cicla anche tra gli spessori
                            Else
                                ' Thickness is stored as ten times the typed value: '0.35' gives
                                ' 3.5 and '1' gives 10. Val stops at the first character it cannot
                                ' read, so '0,35' gives 0 here, since the list text gets no comma
                                ' replacement.
                                Spessore = Val(list_spess.Text) * 10
                            End If
                        Else
                            Spessore = -10
                        End If
                        If Spessore <> -10 Then
                            Ent.Spessore = Spessore
                        End If

                        If DataGridCoord.Enabled = True Then
                            ' Exactly two rows are required. Row 0 goes to Vertex(1) and row 1 to
                            ' Vertex(2), with columns 0, 1 and 2 as x, y and z; any other row
                            ' count leaves both points untouched.
                            If DataGridCoord.Rows.Count = 2 Then
                                Ent.Vertex(1).x = Val(DataGridCoord.Item(0, 0).Value)
                                Ent.Vertex(1).y = Val(DataGridCoord.Item(1, 0).Value)
                                Ent.Vertex(1).z = Val(DataGridCoord.Item(2, 0).Value)
                                Ent.Vertex(2).x = Val(DataGridCoord.Item(0, 1).Value)
                                Ent.Vertex(2).y = Val(DataGridCoord.Item(1, 1).Value)
                                Ent.Vertex(2).z = Val(DataGridCoord.Item(2, 1).Value)
                            End If
                        End If


                    ' Symbols take the same line-type and thickness handling as lines, plus a size
                    ' in Vertex(2).x and a single point in Vertex(1).
                    Case 3  ' simbolo
                        If ListLinee.Enabled Then
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI DI LINEA SEE RIPETI
                                TipoLin = -10
                            ElseIf ListLinee.Text = MsgLoader.GetMsg(10327) Then  'MODIFICA 05/03/2013
                                TipoLin = -1 'cicla anche tra i tipi di linea
                            Else
                                TipoLin = TipolinByName(ListLinee.Text)
                                If TipoLin = -1 Then TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        If TipoLin <> -10 Then
                            Ent.TipoLin = TipoLin
                        End If
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then   'MODIFICA 05/03/2013
                                Spessore = -1 'cicla anche tra gli spessori
                            Else
                                ' Same scaling as for lines: '0.5' is stored as 5.
                                Spessore = Val(list_spess.Text) * 10
                            End If
                        Else
                            Spessore = -10
                        End If
                        If Spessore <> -10 Then
                            Ent.Spessore = Spessore
                        End If

                        ' A size that Val reads as 0, such as empty or non-numeric text, is
                        ' ignored, so the symbol keeps its current Vertex(2).x.
                        If Val(txt_dim_font.Text) <> 0 Then
                            Ent.Vertex(2).x = Val(txt_dim_font.Text)
                        End If

                        If DataGridCoord.Enabled = True Then
                            ' Only one grid row is expected, and it maps to Vertex(1); Vertex(2)
                            ' is reserved for the size set above.
                            If DataGridCoord.Rows.Count = 1 Then
                                Ent.Vertex(1).x = Val(DataGridCoord.Item(0, 0).Value)
                                Ent.Vertex(1).y = Val(DataGridCoord.Item(1, 0).Value)
                                Ent.Vertex(1).z = Val(DataGridCoord.Item(2, 0).Value)
                            End If
                        End If

                    ' Texts take line type, thickness, size in Vertex(2).x, two angles in
                    ' Vertex(2).y and Vertex(2).z, and one point in Vertex(1).
                    Case 4  ' testi
                        If ListLinee.Enabled Then
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI DI LINEA SEE RIPETI
                                TipoLin = -10
                            ElseIf ListLinee.Text = MsgLoader.GetMsg(10327) Then
                                TipoLin = -1 'cicla anche tra i tipi di linea
                            Else
                                TipoLin = TipolinByName(ListLinee.Text)
                                If TipoLin = -1 Then TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        If TipoLin <> -10 Then
                            Ent.TipoLin = TipoLin
                        End If
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then   'MODIFICA 05/03/2013
                                Spessore = -1 'cicla anche tra gli spessori
                            Else
                                Spessore = Val(list_spess.Text) * 10
                            End If
                        Else
                            Spessore = -10
                        End If
                        If Spessore <> -10 Then
                            Ent.Spessore = Spessore
                        End If

                        ' As with symbols, a size of 0 leaves the stored size unchanged.
                        If Val(txt_dim_font.Text) <> 0 Then
                            Ent.Vertex(2).x = Val(txt_dim_font.Text)
                        End If
                        ' Unlike the size, both angles are written unconditionally, whatever the
                        ' Enabled state of their boxes. An empty box is read by Val as 0 before
                        ' UAngToRad converts it.
                        Ent.Vertex(2).y = var_global.UAngToRad(Val(txt_dim_testo_qt.Text))
                        Ent.Vertex(2).z = var_global.UAngToRad(Val(txt_rotaz_qt.Text))

                        If DataGridCoord.Enabled = True Then
                            ' One grid row, mapped to Vertex(1), because Vertex(2) carries size
                            ' and angles rather than a point.
                            If DataGridCoord.Rows.Count = 1 Then
                                Ent.Vertex(1).x = Val(DataGridCoord.Item(0, 0).Value)
                                Ent.Vertex(1).y = Val(DataGridCoord.Item(1, 0).Value)
                                Ent.Vertex(1).z = Val(DataGridCoord.Item(2, 0).Value)
                            End If
                        End If

                    ' Open polylines take line type and thickness, but only their first vertex can
                    ' be edited from the grid, and only when the grid holds exactly one row.
                    Case 5 ' poligoni aperti
                        If ListLinee.Enabled Then
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI DI LINEA SEE RIPETI
                                TipoLin = -10
                            ElseIf ListLinee.Text = MsgLoader.GetMsg(10327) Then
                                TipoLin = -1 'cicla anche tra i tipi di linea
                            Else
                                TipoLin = TipolinByName(ListLinee.Text)
                                If TipoLin = -1 Then TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        If TipoLin <> -10 Then
                            Ent.TipoLin = TipoLin
                        End If
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then   'MODIFICA 05/03/2013
                                Spessore = -1 'cicla anche tra gli spessori
                            Else
                                ' Scaled by ten as in the other cases, so '2' is stored as 20.
                                Spessore = Val(list_spess.Text) * 10
                            End If
                        Else
                            Spessore = -10
                        End If
                        If Spessore <> -10 Then
                            Ent.Spessore = Spessore
                        End If

                        If DataGridCoord.Enabled = True Then
                            ' A grid listing every vertex of a longer polyline has more than one
                            ' row and is therefore ignored here.
                            If DataGridCoord.Rows.Count = 1 Then
                                Ent.Vertex(1).x = Val(DataGridCoord.Item(0, 0).Value)
                                Ent.Vertex(1).y = Val(DataGridCoord.Item(1, 0).Value)
                                Ent.Vertex(1).z = Val(DataGridCoord.Item(2, 0).Value)
                            End If
                        End If
                    ' Closed polylines add an open/closed flag that resizes the vertex array, a
                    ' value from 0 to 1 in Vertex(0).x, and editing of all Num vertices.
                    Case 6 ' poligoni chiusi
                        If ListLinee.Enabled Then
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI DI LINEA SEE RIPETI
                                TipoLin = -10
                            ElseIf ListLinee.Text = MsgLoader.GetMsg(10327) Then  'MODIFICA 05/03/2013
                                TipoLin = -1 'cicla anche tra i tipi di linea
                            Else
                                TipoLin = TipolinByName(ListLinee.Text)
                                If TipoLin = -1 Then TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        If TipoLin <> -10 Then
                            Ent.TipoLin = TipoLin
                        End If
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then   'MODIFICA 05/03/2013
                                Spessore = -1 'cicla anche tra gli spessori
                            Else
                                Spessore = Val(list_spess.Text) * 10
                            End If
                        Else
                            Spessore = -10
                        End If
                        If Spessore <> -10 Then
                            Ent.Spessore = Spessore
                        End If
                        ' The 10328 text gives 1 and the 10329 text gives 0. Any other text apart
                        ' from the 10253 one also gives 0 rather than leaving the flag unchanged.
                        If list_flag.Enabled Then
                            If list_flag.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D FLAG SEE RIPETI
                                Flag = -10
                            ElseIf list_flag.Text = MsgLoader.GetMsg(10328) Then 'MODIFICA 05/03/2013
                                Flag = 1 'cicla anche tra i flag
                            ElseIf list_flag.Text = MsgLoader.GetMsg(10329) Then
                                Flag = 0
                            Else
                                Flag = 0
                                '; ripeti
                            End If
                        Else
                            Flag = -10
                        End If

                        If Flag <> -10 Then
                            ' Changing the flag resizes the outline. Going from 0 to 1 appends a
                            ' copy of Vertex(1): Num = 4 becomes Num = 5 with Vertex(5) =
                            ' Vertex(1). Going from 1 to 0 drops that last point. Choosing the
                            ' flag the entity already has changes nothing.
                            If Ent.Flag = 0 And Flag = 1 Then
                                Ent.Num += 1
                                ' ReDim Preserve keeps the existing vertices. Since Num has just
                                ' grown, index Num is the new slot filled on the next line.
                                ReDim Preserve Ent.Vertex(Ent.Num)
                                Ent.Vertex(Ent.Num) = Ent.Vertex(1)
                            ElseIf Ent.Flag = 1 And Flag = 0 Then
                                Ent.Num -= 1
                                ' Shrinking discards only the highest index, which is the closing
                                ' copy added when the outline was closed.
                                ReDim Preserve Ent.Vertex(Ent.Num)
                            End If
                            ' Flag is stored only after the resize, so the two comparisons above
                            ' still see the entity's previous value.
                            Ent.Flag = Flag
                        End If

                        If txt_scala_campit.Enabled Then
                            If txt_scala_campit.Text <> MsgLoader.GetMsg(10253) Then
                                ' Commas are replaced before Val, and only values from 0 to 1
                                ' inclusive are stored: '0,5' becomes 0.5 and is kept, while '2'
                                ' is ignored.
                                If Val(txt_scala_campit.Text.Replace(",", ".")) >= 0 And Val(txt_scala_campit.Text.Replace(",", ".")) <= 1 Then
                                    Ent.Vertex(0).x = Val(txt_scala_campit.Text.Replace(",", ".")) ' n (tutte le altre linee insieme sulla stessa impilazione che significa un colore unico, così ho definito il profilo di altezza (0<=n<1)
                                End If
                            End If
                        End If

                        If DataGridCoord.Enabled = True Then
                            ' The row count is compared with Num after any open/close resize, so
                            ' the grid must already match the new vertex count. Rows map to
                            ' vertices 1..Num in order, and Vertex(0) keeps its stored value.
                            If DataGridCoord.Rows.Count = Ent.Num Then
                                For j = 1 To Ent.Num
                                    Ent.Vertex(j).x = Val(DataGridCoord.Item(0, j - 1).Value)
                                    Ent.Vertex(j).y = Val(DataGridCoord.Item(1, j - 1).Value)
                                    Ent.Vertex(j).z = Val(DataGridCoord.Item(2, j - 1).Value)
                                Next
                            End If
                        End If

                    ' For filled polygons, the existing Ent.TipoLin selects the fill mode, and
                    ' ListLinee is never read, so the mode itself is not changed here. In every
                    ' branch Vertex(0) carries fill settings rather than a point.
                    Case 7  ' poligoni pieni
                        ' Positive TipoLin: thickness, a code in Flag, a scale in Vertex(0).x, and
                        ' regeneration of the fill after the vertices change.
                        If Ent.TipoLin > 0 Then        ' pieno no trasp
                            If list_spess.Enabled Then
                                If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                    Spessore = -10
                                ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then   'MODIFICA 05/03/2013
                                    Spessore = -1 'cicla anche tra gli spessori
                                Else
                                    Spessore = Val(list_spess.Text) * 10
                                End If
                            Else
                                Spessore = -10
                            End If
                            If Spessore <> -10 Then
                                Ent.Spessore = Spessore
                            End If
                            ' The texts '0', '90', '180' and '270' map to 0, 1, 2 and 3. Any other
                            ' text except the 10253 one falls back to 0 instead of leaving Flag
                            ' unchanged.
                            If list_flag.Enabled Then
                                If list_flag.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D FLAG SEE RIPETI
                                    Flag = -10
                                ElseIf list_flag.Text = "0" Then '; ripeti
                                    Flag = 0
                                ElseIf list_flag.Text = "90" Then '; ripeti
                                    Flag = 1
                                ElseIf list_flag.Text = "180" Then '; ripeti
                                    Flag = 2
                                ElseIf list_flag.Text = "270" Then '; ripeti
                                    Flag = 3
                                Else '; ripeti
                                    Flag = 0
                                End If
                            Else
                                Flag = -10
                            End If
                            If Flag <> -10 Then
                                Ent.Flag = Flag
                            End If

                            If txt_scala_campit.Enabled Then
                                ' Only positive values are stored, and this read does no comma
                                ' replacement, so '1,5' is stored as 1.
                                If Val(txt_scala_campit.Text) > 0 Then
                                    Ent.Vertex(0).x = Val(txt_scala_campit.Text)
                                End If
                            End If

                            If DataGridCoord.Enabled = True Then
                                ' GeneraCampitura runs only when the grid is enabled and has
                                ' exactly Num rows, after all vertices are written, so the fill is
                                ' rebuilt from the new outline. Thickness, flag or scale changes
                                ' alone do not trigger it.
                                If DataGridCoord.Rows.Count = Ent.Num Then
                                    For j = 1 To Ent.Num
                                        Ent.Vertex(j).x = Val(DataGridCoord.Item(0, j - 1).Value)
                                        Ent.Vertex(j).y = Val(DataGridCoord.Item(1, j - 1).Value)
                                        Ent.Vertex(j).z = Val(DataGridCoord.Item(2, j - 1).Value)
                                    Next
                                    'Per rigenerare la campitura collegato alla modifica di 
                                    'proprietà dell'entità sia per le linee chiuse che estruse
                                    GeneraCampitura(Ent)
                                    ''END MODIFICA
                                End If
                            End If
                        ElseIf Ent.TipoLin = 0 Then        '  trasparente
                            ' TipoLin 0 reads only a value for Vertex(0).y, accepted from 1 to
                            ' 255, and the vertices.
                            If list_trasp.Enabled Then
                                If list_trasp.Text <> MsgLoader.GetMsg(10253) Then 'cicla anche tra gli spessori
                                    ' Zero, values above 255, and text that Val cannot read all
                                    ' fall outside the range and leave Vertex(0).y as it was.
                                    If Val(list_trasp.Text) > 0 And Val(list_trasp.Text) <= 255 Then
                                        Ent.Vertex(0).y = Val(list_trasp.Text)
                                    End If
                                End If
                            End If
                            If DataGridCoord.Enabled = True Then
                                If DataGridCoord.Rows.Count = Ent.Num Then
                                    For j = 1 To Ent.Num
                                        Ent.Vertex(j).x = Val(DataGridCoord.Item(0, j - 1).Value)
                                        Ent.Vertex(j).y = Val(DataGridCoord.Item(1, j - 1).Value)
                                        Ent.Vertex(j).z = Val(DataGridCoord.Item(2, j - 1).Value)
                                    Next
                                End If
                            End If

                        ElseIf Ent.TipoLin = -1 Then '  pieno con gradazione
                            ' TipoLin -1 applies the same 1 to 255 rule, but the 10253 text is not
                            ' tested first. It is stored only if Val reads a number in that range
                            ' from its start.
                            If list_trasp.Enabled Then
                                If Val(list_trasp.Text) > 0 And Val(list_trasp.Text) <= 255 Then
                                    Ent.Vertex(0).y = Val(list_trasp.Text)
                                End If
                            End If
                            If lbl_colore_grad.Enabled Then
                                ' Vertex(0).z takes whatever Val reads from the lbl_colore_grad
                                ' label, with no range check; non-numeric text gives 0.
                                Ent.Vertex(0).z = Val(lbl_colore_grad.Text)
                            End If

                            If DataGridCoord.Enabled = True Then
                                If DataGridCoord.Rows.Count = Ent.Num Then
                                    For j = 1 To Ent.Num
                                        Ent.Vertex(j).x = Val(DataGridCoord.Item(0, j - 1).Value)
                                        Ent.Vertex(j).y = Val(DataGridCoord.Item(1, j - 1).Value)
                                        Ent.Vertex(j).z = Val(DataGridCoord.Item(2, j - 1).Value)
                                    Next
                                End If
                            End If

                        ElseIf Ent.TipoLin = -2 Then '  pieno con gradazione + testurizzazione
                            ' TipoLin -2 repeats the -1 handling and adds a value in Vertex(0).x.
                            If list_trasp.Enabled Then
                                If Val(list_trasp.Text) > 0 And Val(list_trasp.Text) <= 255 Then
                                    Ent.Vertex(0).y = Val(list_trasp.Text)
                                End If
                            End If
                            If lbl_colore_grad.Enabled Then
                                Ent.Vertex(0).z = Val(lbl_colore_grad.Text)
                            End If

                            ' The value is gated by the Enabled state of the label
                            ' lbl_scala_campit, not of the text box. The 0 to 360 test reads the
                            ' text without comma replacement, while the stored value is read with
                            ' it, so '10,5' passes as 10 and is stored as 10.5.
                            If lbl_scala_campit.Enabled Then
                                If Val(txt_scala_campit.Text) >= 0 And Val(txt_scala_campit.Text) <= 360 Then
                                    Ent.Vertex(0).x = Val(txt_scala_campit.Text.Replace(",", "."))
                                End If
                            End If

                            If DataGridCoord.Enabled = True Then
                                If DataGridCoord.Rows.Count = Ent.Num Then
                                    For j = 1 To Ent.Num
                                        Ent.Vertex(j).x = Val(DataGridCoord.Item(0, j - 1).Value)
                                        Ent.Vertex(j).y = Val(DataGridCoord.Item(1, j - 1).Value)
                                        Ent.Vertex(j).z = Val(DataGridCoord.Item(2, j - 1).Value)
                                    Next
                                End If
                            End If
                        End If


                    ' Extruded solids use the same open/closed flag resize as closed polylines,
                    ' without the Vertex(0).x value. The grid must again match Num after any
                    ' resize.
                    Case 8  ' solidi estrusi
                        If ListLinee.Enabled Then
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI DI LINEA SEE RIPETI
                                TipoLin = -10
                            ElseIf ListLinee.Text = MsgLoader.GetMsg(10327) Then  'MODIFICA 05/03/2013
                                TipoLin = -1 'cicla anche tra i tipi di linea
                            Else
                                TipoLin = TipolinByName(ListLinee.Text)
                                If TipoLin = -1 Then TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        If TipoLin <> -10 Then
                            Ent.TipoLin = TipoLin
                        End If
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then   'MODIFICA 05/03/2013
                                Spessore = -1 'cicla anche tra gli spessori
                            Else
                                Spessore = Val(list_spess.Text) * 10
                            End If
                        Else
                            Spessore = -10
                        End If
                        If Spessore <> -10 Then
                            Ent.Spessore = Spessore
                        End If
                        If list_flag.Enabled Then
                            If list_flag.Text = MsgLoader.GetMsg(10253) Then 'CICLA ANCHE TRA I TIPI D FLAG SEE RIPETI
                                Flag = -10
                            ElseIf list_flag.Text = MsgLoader.GetMsg(10328) Then 'MODIFICA 05/03/2013
                                Flag = 1 'cicla anche tra i flag
                            ElseIf list_flag.Text = MsgLoader.GetMsg(10329) Then
                                Flag = 0
                            Else
                                Flag = 0
                                '; ripeti
                            End If
                        Else
                            Flag = -10
                        End If
                        If Flag <> -10 Then
                            ' As for closed polylines: 0 to 1 appends a copy of Vertex(1), and 1
                            ' to 0 removes the last vertex.
                            If Ent.Flag = 0 And Flag = 1 Then
                                Ent.Num += 1
                                ReDim Preserve Ent.Vertex(Ent.Num)
                                Ent.Vertex(Ent.Num) = Ent.Vertex(1)
                            ElseIf Ent.Flag = 1 And Flag = 0 Then
                                Ent.Num -= 1
                                ReDim Preserve Ent.Vertex(Ent.Num)
                            End If
                            Ent.Flag = Flag
                        End If

                        If DataGridCoord.Enabled = True Then
                            If DataGridCoord.Rows.Count = Ent.Num Then
                                For j = 1 To Ent.Num
                                    Ent.Vertex(j).x = Val(DataGridCoord.Item(0, j - 1).Value)
                                    Ent.Vertex(j).y = Val(DataGridCoord.Item(1, j - 1).Value)
                                    Ent.Vertex(j).z = Val(DataGridCoord.Item(2, j - 1).Value)
                                Next
                            End If
                        End If

                    ' Circles take line type, thickness and, when the grid has exactly Num rows,
                    ' all their stored vertices.
                    Case 9 ' cerchio
                        If ListLinee.Enabled Then
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI DI LINEA SEE RIPETI
                                TipoLin = -10
                            ElseIf ListLinee.Text = MsgLoader.GetMsg(10327) Then  'MODIFICA 05/03/2013
                                TipoLin = -1 'cicla anche tra i tipi di linea
                            Else
                                TipoLin = TipolinByName(ListLinee.Text)
                                If TipoLin = -1 Then TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        If TipoLin <> -10 Then
                            Ent.TipoLin = TipoLin
                        End If
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then   'MODIFICA 05/03/2013
                                Spessore = -1 'cicla anche tra gli spessori
                            Else
                                Spessore = Val(list_spess.Text) * 10
                            End If
                        Else
                            Spessore = -10
                        End If
                        If Spessore <> -10 Then
                            Ent.Spessore = Spessore
                        End If

                        If DataGridCoord.Enabled = True Then
                            If DataGridCoord.Rows.Count = Ent.Num Then
                                For j = 1 To Ent.Num
                                    Ent.Vertex(j).x = Val(DataGridCoord.Item(0, j - 1).Value)
                                    Ent.Vertex(j).y = Val(DataGridCoord.Item(1, j - 1).Value)
                                    Ent.Vertex(j).z = Val(DataGridCoord.Item(2, j - 1).Value)
                                Next
                            End If
                        End If

                    ' Terrain labels reuse the generic lists with different meanings. ListLinee,
                    ' list_spess and list_flag each choose 1 (10328 text) or 0 (10329 text), and
                    ' any other text leaves the value unchanged instead of being looked up or
                    ' parsed.
                    Case 10   ' loc del terreno
                        If ListLinee.Enabled Then
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI DI LINEA SEE RIPETI
                                TipoLin = -10
                            ElseIf ListLinee.Text = MsgLoader.GetMsg(10328) Then '1 '  scritto sulla linea
                                TipoLin = 1
                            ElseIf ListLinee.Text = MsgLoader.GetMsg(10329) Then '0  ' centrati in prossim del punto
                                TipoLin = 0
                            Else
                                TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        ' Unlike lines and polygons, no -1 can reach TipoLin here, because only 1,
                        ' 0 or the sentinel are produced.
                        If TipoLin <> -10 Then Ent.TipoLin = TipoLin
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10328) Then   '1 '+ riga superiore
                                Spessore = 1
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10329) Then   '0 ' + riga superiore
                                Spessore = 0
                            Else
                                Spessore = -10
                            End If
                        Else
                            Spessore = -10
                        End If

                        If Spessore <> -10 Then Ent.Spessore = Spessore

                        If list_flag.Enabled Then
                            If list_flag.Text = MsgLoader.GetMsg(10253) Then  ' CICLA ANCHE TRA I TIPI D FLAG SEE RIPETI
                                Flag = -10
                            ElseIf list_flag.Text = MsgLoader.GetMsg(10328) Then  '1 '
                                Flag = 1
                            ElseIf list_flag.Text = MsgLoader.GetMsg(10329) Then  '0  '
                                Flag = 0
                            Else
                                Flag = -10
                            End If
                        Else
                            Flag = -10
                        End If

                        If Flag <> -10 Then Ent.Flag = Flag

                        If list_trasp.Enabled Then
                            '12/03/2013
                            If list_trasp.Text <> MsgLoader.GetMsg(10253) Then '; cicla anche tra le trasparenze
                                ' list_trasp chooses 0 or 1 for Vertex(2).z from the 30008 and
                                ' 30009 texts. Any other text except the 10253 one gives 0.
                                If list_trasp.Text = MsgLoader.GetMsg(30008) Then ' ;coordinata relativa a Est (X)
                                    Ent.Vertex(2).z = 0
                                ElseIf list_trasp.Text = MsgLoader.GetMsg(30009) Then ' ;coordinata relativa a Nord (Y)
                                    Ent.Vertex(2).z = 1
                                Else
                                    Ent.Vertex(2).z = 0
                                End If
                            End If
                            '12/03/2013
                        End If

                        If txt_scala_campit.Enabled Then
                            If txt_scala_campit.Text <> MsgLoader.GetMsg(10253) Then
                                ' Accepts 0 to 400 after comma replacement. The value is converted
                                ' by UAngToRad into Vertex(2).y, which is then passed to
                                ' thp.AzimutToDirez.
                                If Val(txt_scala_campit.Text.Replace(",", ".")) >= 0 And Val(txt_scala_campit.Text.Replace(",", ".")) <= 400 Then
                                    Ent.Vertex(2).y = UAngToRad(Val(txt_scala_campit.Text.Replace(",", ".")))
                                    thp.AzimutToDirez(Ent.Vertex(2).y)
                                End If
                            End If
                        End If
                        If txt_dim_font.Enabled Then
                            If txt_dim_font.Text <> MsgLoader.GetMsg(10253) Then
                                If Val(txt_dim_font.Text.Replace(",", ".")) > 0 Then
                                    ' Only positive sizes are taken, and they are divided by 1000:
                                    ' '2,5' becomes 2.5 and is stored as 0.0025.
                                    Ent.Vertex(2).x = Val(txt_dim_font.Text.Replace(",", ".")) / 1000 'dimenisone font espressa in mm
                                End If
                            End If
                        End If
                        If txt_testo.Enabled Then
                            ' An empty box keeps the current label text; only a non-empty entry
                            ' replaces Ent.Stri.
                            If txt_testo.Text <> "" Then
                                Ent.Stri = txt_testo.Text
                            End If
                        End If
                        If lbl_font.Enabled Then
                            ' The font name is written unless the label shows the 10253 text.
                            If lbl_font.Text <> MsgLoader.GetMsg(10253) Then
                                Ent.StriNomi = lbl_font.Text
                            End If
                        End If

                        If DataGridCoord.Enabled = True Then
                            ' A single grid row maps to Vertex(1), since Vertex(2) carries size,
                            ' angle and axis choice.
                            If DataGridCoord.Rows.Count = 1 Then
                                Ent.Vertex(1).x = Val(DataGridCoord.Item(0, 0).Value)
                                Ent.Vertex(1).y = Val(DataGridCoord.Item(1, 0).Value)
                                Ent.Vertex(1).z = Val(DataGridCoord.Item(2, 0).Value)
                            End If
                        End If

                    ' Linear dimensions keep their style code, scale, text size and offsets in
                    ' Vertex(0) and Vertex(3) rather than in Flag or Stri fields. The grid edits
                    ' the two points in Vertex(1) and Vertex(2).
                    Case 11 ' quota lineare
                        If ListLinee.Enabled Then
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI DI LINEA SEE RIPETI
                                TipoLin = -10
                            ElseIf ListLinee.Text = MsgLoader.GetMsg(10327) Then
                                TipoLin = -1 'cicla anche tra i tipi di linea
                            Else
                                TipoLin = TipolinByName(ListLinee.Text)
                                If TipoLin = -1 Then TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        If TipoLin <> -10 Then
                            Ent.TipoLin = TipoLin
                        End If
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then 'MODIFICA 05/03/2013
                                Spessore = -1 'cicla anche tra gli spessori
                            Else
                                Spessore = Val(list_spess.Text) * 10
                            End If
                        Else
                            Spessore = -10
                        End If
                        If Spessore <> -10 Then
                            Ent.Spessore = Spessore
                        End If
                        ' The texts for 30014 to 30017 map to codes 1 to 4, written to
                        ' Vertex(3).x; any other text leaves it unchanged.
                        If list_flag.Enabled Then
                            If list_flag.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D FLAG SEE RIPETI
                                Flag = -10
                            ElseIf list_flag.Text = MsgLoader.GetMsg(30014) Then 'MODIFICA 05/03/2013
                                Flag = 1 'cicla anche tra i flag
                            ElseIf list_flag.Text = MsgLoader.GetMsg(30015) Then
                                Flag = 2
                            ElseIf list_flag.Text = MsgLoader.GetMsg(30016) Then
                                Flag = 3
                            ElseIf list_flag.Text = MsgLoader.GetMsg(30017) Then
                                Flag = 4
                            Else
                                Flag = -10
                                '; ripeti
                            End If
                        Else
                            Flag = -10
                        End If
                        If Flag <> -10 Then
                            Ent.Vertex(3).x = Flag
                        End If

                        If txt_scala_campit.Enabled Then
                            ' The box text is lower-cased before comparison with the 10253 text.
                            ' The sign test reads without comma replacement and the stored value
                            ' with it, so '0,5' tests as 0 and is skipped, while '1,5' passes and
                            ' is stored as 1.5.
                            If txt_scala_campit.Text.ToLower <> MsgLoader.GetMsg(10253) Then
                                If Val(txt_scala_campit.Text) > 0 Then
                                    Ent.Vertex(3).y = Val(txt_scala_campit.Text.Replace(",", "."))
                                End If
                            End If
                        End If
                        If txt_dim_font.Enabled Then
                            If txt_dim_font.Text <> MsgLoader.GetMsg(10253) Then
                                If Val(txt_dim_font.Text.Replace(",", ".")) > 0 Then
                                    ' The text size is divided by 1000 before storing: 3 is stored
                                    ' as 0.003.
                                    Ent.Vertex(0).z = Val(txt_dim_font.Text.Replace(",", ".")) / 1000
                                End If
                            End If
                        End If
                        If txt_testo.Enabled Then
                            ' An empty box leaves the dimension text as it is.
                            If txt_testo.Text <> "" Then Ent.Stri = txt_testo.Text
                        End If
                        If lbl_font.Enabled Then
                            If lbl_font.Text <> MsgLoader.GetMsg(10253) Then Ent.StriNomi = lbl_font.Text
                        End If
                        If txt_off1.Enabled Then
                            ' Offsets are stored as typed, including 0 and negative values, in
                            ' Vertex(0).x and Vertex(0).y.
                            If txt_off1.Text <> MsgLoader.GetMsg(10253) Then Ent.Vertex(0).x = Val(txt_off1.Text.Replace(",", "."))
                        End If
                        If txt_off2.Enabled Then
                            If txt_off2.Text <> MsgLoader.GetMsg(10253) Then Ent.Vertex(0).y = Val(txt_off2.Text.Replace(",", "."))
                        End If
                        If DataGridCoord.Enabled = True Then
                            ' Two rows are required: row 0 to Vertex(1) and row 1 to Vertex(2).
                            If DataGridCoord.Rows.Count = 2 Then
                                Ent.Vertex(1).x = Val(DataGridCoord.Item(0, 0).Value)
                                Ent.Vertex(1).y = Val(DataGridCoord.Item(1, 0).Value)
                                Ent.Vertex(1).z = Val(DataGridCoord.Item(2, 0).Value)
                                Ent.Vertex(2).x = Val(DataGridCoord.Item(0, 1).Value)
                                Ent.Vertex(2).y = Val(DataGridCoord.Item(1, 1).Value)
                                Ent.Vertex(2).z = Val(DataGridCoord.Item(2, 1).Value)
                            End If
                        End If

                    ' Inserted dimensions keep settings in fixed slots of Vertex(0), Vertex(10)
                    ' and Vertex(11), and the grid edits points 1, 2, 7, 8 and 9.
                    ' CostruisciQuotatura rebuilds the entity after all edits, whether or not
                    ' anything changed.
                    Case 12  ' quota inserita
                        If ListLinee.Enabled Then
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'ENTITà DIVERSE FRA LORO
                                TipoLin = -10
                            Else
                                ' The line type here is the list position rather than a name
                                ' lookup. With nothing selected, SelectedIndex is -1, which
                                ' becomes -10.
                                TipoLin = ListLinee.SelectedIndex 'index
                                If TipoLin = -1 Then TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        If TipoLin <> -10 Then Ent.TipoLin = TipoLin
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then 'MODIFICA 05/03/2013
                                Spessore = -1 'cicla anche tra gli spessori
                            Else
                                ' Thickness still uses the ×10 scaling, so '0.25' is stored as
                                ' 2.5.
                                Spessore = Val(list_spess.Text) * 10
                            End If
                        Else
                            Spessore = -10
                        End If

                        If Spessore <> -10 Then Ent.Spessore = Spessore

                        If txt_scala_campit.Enabled Then
                            If txt_scala_campit.Text <> MsgLoader.GetMsg(10253) Then
                                ' Only positive values are stored, read with comma replacement,
                                ' into Vertex(0).z.
                                If Val(txt_scala_campit.Text.Replace(",", ".")) > 0 Then Ent.Vertex(0).z = Val(txt_scala_campit.Text.Replace(",", "."))
                            End If
                        End If
                        If txt_off1.Enabled Then
                            If txt_off1.Text <> MsgLoader.GetMsg(10253) Then Ent.Vertex(0).x = Val(txt_off1.Text.Replace(",", "."))
                        End If
                        If txt_off2.Enabled Then
                            If txt_off2.Text <> MsgLoader.GetMsg(10253) Then Ent.Vertex(0).y = Val(txt_off2.Text.Replace(",", "."))
                        End If
                        If list_trasp.Enabled Then
                            If list_trasp.Text <> MsgLoader.GetMsg(10253) Then
                                ' When the first list item is the 10253 text, positions are
                                ' shifted down by one so the stored code counts only the other
                                ' items. With items [10253 text, A, B], choosing B (index 2)
                                ' stores 1.
                                If list_trasp.Items.Item(0) = MsgLoader.GetMsg(10253) Then
                                    Ent.Vertex(11).z = list_trasp.SelectedIndex - 1
                                Else
                                    Ent.Vertex(11).z = list_trasp.SelectedIndex
                                End If
                            End If
                        End If
                        If txt_dim_testo_qt.Enabled Then
                            If txt_dim_testo_qt.Text <> MsgLoader.GetMsg(10253) Then
                                ' Text size is divided by 1000 as elsewhere: '2,5' is stored as
                                ' 0.0025.
                                If Val(txt_dim_testo_qt.Text.Replace(",", ".")) > 0 Then Ent.Vertex(10).x = Val(txt_dim_testo_qt.Text.Replace(",", ".")) / 1000 'dimenisone font espressa in mm
                            End If
                        End If
                        If txt_decimali_qt.Enabled Then
                            ' The decimal count is stored as Val reads it, with no range check.
                            If txt_decimali_qt.Text <> MsgLoader.GetMsg(10253) Then Ent.Vertex(10).y = Val(txt_decimali_qt.Text.Replace(",", "."))
                        End If
                        If txt_rotaz_qt.Enabled Then
                            ' Rotation is converted by UAngToRad before being stored in
                            ' Vertex(11).x.
                            If txt_rotaz_qt.Text <> MsgLoader.GetMsg(10253) Then Ent.Vertex(11).x = UAngToRad(Val(txt_rotaz_qt.Text.Replace(",", ".")))
                        End If
                        If list_pos_txt.Enabled Then
                            If list_pos_txt.Text <> MsgLoader.GetMsg(10253) Then
                                ' Same first-item shift as for list_trasp, stored in Vertex(11).y.
                                If list_pos_txt.Items.Item(0) = MsgLoader.GetMsg(10253) Then
                                    Ent.Vertex(11).y = list_pos_txt.SelectedIndex - 1
                                Else
                                    Ent.Vertex(11).y = list_pos_txt.SelectedIndex
                                End If
                            End If
                        End If
                        'inserimento di testi
                        n = estrai("·", Ent.Stri)
                        ' Ent.Stri is rebuilt from its '·'-separated parts only when estrai
                        ' reports at least two. The prefix and suffix boxes replace StrEstr(0) and
                        ' StrEstr(1) unless they show the 10253 text.
                        If txt_testo.Enabled Then
                            If n >= 2 Then
                                If txt_prefisso_qt.Enabled Then
                                    If txt_prefisso_qt.Text <> MsgLoader.GetMsg(10253) Then StrEstr(0) = txt_prefisso_qt.Text
                                End If
                                If txt_suffisso_qt.Enabled Then
                                    If txt_suffisso_qt.Text <> MsgLoader.GetMsg(10253) Then StrEstr(1) = txt_suffisso_qt.Text
                                End If
                                ' With extra text enabled, a non-blank entry becomes the third
                                ' part and a blank one drops any third part. With prefix 'A',
                                ' suffix 'B' and text 'C', Stri becomes 'A·B·C'; with blank text
                                ' it becomes 'A·B'.
                                If txt_testo.Text.Trim <> "" Then
                                    Ent.Stri = StrEstr(0) & "·" & StrEstr(1) & "·" & txt_testo.Text
                                Else
                                    Ent.Stri = StrEstr(0) & "·" & StrEstr(1)
                                End If


                            End If
                        Else ' non ho abilitato la possibilità di inserire testi aggiuntivi
                            ' With extra text disabled, prefix and suffix can still change, and an
                            ' existing third part in StrEstr(2) is kept only when n is exactly 3.
                            If n >= 2 Then
                                If txt_prefisso_qt.Enabled Then
                                    If txt_prefisso_qt.Text <> MsgLoader.GetMsg(10253) Then StrEstr(0) = txt_prefisso_qt.Text
                                End If
                                If txt_suffisso_qt.Enabled Then
                                    If txt_suffisso_qt.Text <> MsgLoader.GetMsg(10253) Then StrEstr(1) = txt_suffisso_qt.Text
                                End If
                                Ent.Stri = StrEstr(0) & "·" & StrEstr(1)
                                If n = 3 Then Ent.Stri = Ent.Stri & "·" & StrEstr(2)
                            End If
                            '12/03/2013
                        End If


                        If lbl_font.Enabled Then
                            If lbl_font.Text <> MsgLoader.GetMsg(10253) Then Ent.StriNomi = lbl_font.Text
                        End If

                        If DataGridCoord.Enabled = True Then
                            ' Five grid rows map in order to Vertex 1, 2, 7, 8 and 9; any other
                            ' row count leaves every point as it was before the rebuild.
                            If DataGridCoord.Rows.Count = 5 Then
                                Ent.Vertex(1).x = Val(DataGridCoord.Item(0, 0).Value)
                                Ent.Vertex(1).y = Val(DataGridCoord.Item(1, 0).Value)
                                Ent.Vertex(1).z = Val(DataGridCoord.Item(2, 0).Value)
                                Ent.Vertex(2).x = Val(DataGridCoord.Item(0, 1).Value)
                                Ent.Vertex(2).y = Val(DataGridCoord.Item(1, 1).Value)
                                Ent.Vertex(2).z = Val(DataGridCoord.Item(2, 1).Value)
                                Ent.Vertex(7).x = Val(DataGridCoord.Item(0, 2).Value)
                                Ent.Vertex(7).y = Val(DataGridCoord.Item(1, 2).Value)
                                Ent.Vertex(7).z = Val(DataGridCoord.Item(2, 2).Value)
                                Ent.Vertex(8).x = Val(DataGridCoord.Item(0, 3).Value)
                                Ent.Vertex(8).y = Val(DataGridCoord.Item(1, 3).Value)
                                Ent.Vertex(8).z = Val(DataGridCoord.Item(2, 3).Value)
                                Ent.Vertex(9).x = Val(DataGridCoord.Item(0, 4).Value)
                                Ent.Vertex(9).y = Val(DataGridCoord.Item(1, 4).Value)
                                Ent.Vertex(9).z = Val(DataGridCoord.Item(2, 4).Value)
                            End If
                        End If
                        'Per rigenerare la quotatura collegato alla modifica di 
                        'proprietà dell'entità 
                        ' 13/06/2011
                        CostruisciQuotatura(Ent)
                        'END MODIFICA

                    Case 13   ' quota angolare
                        ' Angular dimensions store their code and scale in Vertex(Num + 1), the
                        ' slot just past the Num points the grid edits. With Num = 3, the code
                        ' goes to Vertex(4).x, so that slot must exist in the array.
                        If ListLinee.Enabled Then
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI DI LINEA SEE RIPETI
                                TipoLin = -10
                            ElseIf ListLinee.Text = MsgLoader.GetMsg(10327) Then
                                TipoLin = -1 'cicla anche tra i tipi di linea
                            Else
                                TipoLin = TipolinByName(ListLinee.Text)
                                If TipoLin = -1 Then TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        If TipoLin <> -10 Then
                            Ent.TipoLin = TipoLin
                        End If
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then 'MODIFICA 05/03/2013
                                Spessore = -1 'cicla anche tra gli spessori
                            Else
                                Spessore = Val(list_spess.Text) * 10
                            End If
                        Else
                            Spessore = -10
                        End If
                        If Spessore <> -10 Then
                            Ent.Spessore = Spessore
                        End If
                        If list_flag.Enabled Then
                            If list_flag.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D FLAG SEE RIPETI
                                Flag = -10
                            ElseIf list_flag.Text = MsgLoader.GetMsg(30014) Then 'MODIFICA 05/03/2013
                                Flag = 1 'cicla anche tra i flag
                            ElseIf list_flag.Text = MsgLoader.GetMsg(30015) Then
                                Flag = 2
                            ElseIf list_flag.Text = MsgLoader.GetMsg(30016) Then
                                Flag = 3
                            ElseIf list_flag.Text = MsgLoader.GetMsg(30017) Then
                                Flag = 4
                            Else
                                Flag = -10
                                '; ripeti
                            End If
                        Else
                            Flag = -10
                        End If
                        If Flag <> -10 Then
                            ' The codes 1 to 4 come from the same four texts as for linear
                            ' dimensions.
                            Ent.Vertex(Ent.Num + 1).x = Flag
                        End If

                        If txt_scala_campit.Enabled Then
                            If txt_scala_campit.Text.ToLower <> MsgLoader.GetMsg(10253) Then
                                ' As for Tipo 11, the test reads without comma replacement: '0,5'
                                ' is skipped, and '2,5' is stored as 2.5.
                                If Val(txt_scala_campit.Text) > 0 Then
                                    Ent.Vertex(Ent.Num + 1).y = Val(txt_scala_campit.Text.Replace(",", "."))
                                End If
                            End If
                        End If
                        If txt_dim_font.Enabled Then
                            If txt_dim_font.Text <> MsgLoader.GetMsg(10253) Then
                                If Val(txt_dim_font.Text.Replace(",", ".")) > 0 Then
                                    Ent.Vertex(0).z = Val(txt_dim_font.Text.Replace(",", ".")) / 1000
                                End If
                            End If
                        End If
                        If txt_testo.Enabled Then
                            If txt_testo.Text <> "" Then
                                Ent.Stri = txt_testo.Text
                            End If
                        End If
                        If lbl_font.Enabled Then
                            If lbl_font.Text <> MsgLoader.GetMsg(10253) Then
                                Ent.StriNomi = lbl_font.Text
                            End If
                        End If
                        If txt_off1.Enabled Then
                            If txt_off1.Text <> MsgLoader.GetMsg(10253) Then Ent.Vertex(0).x = Val(txt_off1.Text.Replace(",", "."))
                        End If
                        If txt_off2.Enabled Then
                            If txt_off2.Text <> MsgLoader.GetMsg(10253) Then Ent.Vertex(0).y = Val(txt_off2.Text.Replace(",", "."))
                        End If
                        If DataGridCoord.Enabled = True Then
                            ' Rows map to vertices 1..Num only, so Vertex(Num + 1) keeps the code
                            ' and scale written above.
                            If DataGridCoord.Rows.Count = Ent.Num Then
                                For j = 1 To Ent.Num
                                    Ent.Vertex(j).x = Val(DataGridCoord.Item(0, j - 1).Value)
                                    Ent.Vertex(j).y = Val(DataGridCoord.Item(1, j - 1).Value)
                                    Ent.Vertex(j).z = Val(DataGridCoord.Item(2, j - 1).Value)
                                Next
                            End If
                        End If

                    ' Height dimensions take the list position as line type, a scale in
                    ' Vertex(0).y, a text size divided by 1000 in Vertex(0).x, and two grid rows.
                    ' CostruisciQuotaturaAltim then rebuilds the entity from it and its current
                    ' Stri.
                    Case 14   ' quota inser altimetr
                        If ListLinee.Enabled Then
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI DI LINEA SEE RIPETI
                                TipoLin = -10
                            Else
                                ' As for Tipo 12, the list position is stored, and an empty
                                ' selection (-1) becomes -10.
                                TipoLin = ListLinee.SelectedIndex 'index
                                If TipoLin = -1 Then TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        If TipoLin <> -10 Then
                            Ent.TipoLin = TipoLin
                        End If
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then 'MODIFICA 05/03/2013
                                Spessore = -1 'cicla anche tra gli spessori
                            Else
                                Spessore = Val(list_spess.Text) * 10
                            End If
                        Else
                            Spessore = -10
                        End If
                        If Spessore <> -10 Then
                            Ent.Spessore = Spessore
                        End If

                        If txt_scala_campit.Enabled Then
                            If txt_scala_campit.Text <> MsgLoader.GetMsg(10253) Then
                                If Val(txt_scala_campit.Text.Replace(",", ".")) > 0 Then Ent.Vertex(0).y = Val(txt_scala_campit.Text.Replace(",", "."))
                            End If
                        End If
                        If txt_dim_testo_qt.Enabled Then
                            If txt_dim_testo_qt.Text <> MsgLoader.GetMsg(10253) Then
                                ' In this case the text size is taken from txt_dim_testo_qt, not
                                ' txt_dim_font; '3' is stored as 0.003.
                                If Val(txt_dim_testo_qt.Text.Replace(",", ".")) > 0 Then Ent.Vertex(0).x = Val(txt_dim_testo_qt.Text.Replace(",", ".")) / 1000 'dimenisone font espressa in mm
                            End If
                        End If
                        If txt_testo.Enabled Then
                            ' Text is replaced only when it is not blank after trimming, so a box
                            ' holding only spaces keeps the old Stri.
                            If txt_testo.Text.Trim <> "" Then
                                Ent.Stri = txt_testo.Text
                            End If
                        End If

                        If lbl_font.Enabled Then
                            If lbl_font.Text <> MsgLoader.GetMsg(10253) Then
                                Ent.StriNomi = lbl_font.Text
                            End If
                        End If

                        If DataGridCoord.Enabled = True Then
                            ' Row 0 goes to Vertex(2) and row 1 to Vertex(7); Vertex(1) is not
                            ' edited in this case.
                            If DataGridCoord.Rows.Count = 2 Then
                                Ent.Vertex(2).x = Val(DataGridCoord.Item(0, 0).Value)
                                Ent.Vertex(2).y = Val(DataGridCoord.Item(1, 0).Value)
                                Ent.Vertex(2).z = Val(DataGridCoord.Item(2, 0).Value)
                                Ent.Vertex(7).x = Val(DataGridCoord.Item(0, 1).Value)
                                Ent.Vertex(7).y = Val(DataGridCoord.Item(1, 1).Value)
                                Ent.Vertex(7).z = Val(DataGridCoord.Item(2, 1).Value)
                            End If
                        End If

                        'Per rigenerare la quotaturaAltimetrica collegato alla modifica di 
                        'proprietà dell'entità 
                        CostruisciQuotaturaAltim(Ent, Ent.Stri)
                        'END MODIFICA

                    Case 15 ' cartiglio
                        ' Title blocks take line type and thickness by the line rules, a text size
                        ' divided by 1000 in Vertex(0).z, offsets in Vertex(0).x and Vertex(0).y,
                        ' text, font and, with exactly Num grid rows, every vertex.
                        If ListLinee.Enabled Then
                            If ListLinee.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI DI LINEA SEE RIPETI
                                TipoLin = -10
                            ElseIf ListLinee.Text = MsgLoader.GetMsg(10327) Then
                                TipoLin = -1 'cicla anche tra i tipi di linea
                            Else
                                TipoLin = TipolinByName(ListLinee.Text)
                                If TipoLin = -1 Then TipoLin = -10
                            End If
                        Else
                            TipoLin = -10
                        End If
                        If TipoLin <> -10 Then
                            Ent.TipoLin = TipoLin
                        End If
                        If list_spess.Enabled Then
                            If list_spess.Text = MsgLoader.GetMsg(10253) Then   'CICLA ANCHE TRA I TIPI D SPESSORI SEE RIPETI
                                Spessore = -10
                            ElseIf list_spess.Text = MsgLoader.GetMsg(10327) Then
                                Spessore = -1 'cicla anche tra gli spessori
                            Else
                                Spessore = Val(list_spess.Text) * 10
                            End If
                        Else
                            Spessore = -10
                        End If
                        If Spessore <> -10 Then
                            Ent.Spessore = Spessore
                        End If
                        If txt_dim_font.Enabled Then
                            If txt_dim_font.Text <> MsgLoader.GetMsg(10253) Then
                                If Val(txt_dim_font.Text.Replace(",", ".")) > 0 Then
                                    Ent.Vertex(0).z = Val(txt_dim_font.Text.Replace(",", ".")) / 1000
                                End If
                            End If
                        End If
                        If txt_testo.Enabled Then
                            ' As in the other text-bearing cases, an empty box leaves Stri
                            ' unchanged.
                            If txt_testo.Text <> "" Then Ent.Stri = txt_testo.Text
                        End If
                        If lbl_font.Enabled Then
                            If lbl_font.Text <> MsgLoader.GetMsg(10253) Then Ent.StriNomi = lbl_font.Text
                        End If
                        If txt_off1.Enabled Then
                            If txt_off1.Text <> MsgLoader.GetMsg(10253) Then Ent.Vertex(0).x = Val(txt_off1.Text.Replace(",", "."))
                        End If
                        If txt_off2.Enabled Then
                            If txt_off2.Text <> MsgLoader.GetMsg(10253) Then Ent.Vertex(0).y = Val(txt_off2.Text.Replace(",", "."))
                        End If
                        If DataGridCoord.Enabled = True Then
                            ' The row count must equal Num; rows then map in order to vertices
                            ' 1..Num.
                            If DataGridCoord.Rows.Count = Ent.Num Then
                                For k = 1 To Ent.Num
                                    Ent.Vertex(k).x = Val(DataGridCoord.Item(0, k - 1).Value)
                                    Ent.Vertex(k).y = Val(DataGridCoord.Item(1, k - 1).Value)
                                    Ent.Vertex(k).z = Val(DataGridCoord.Item(2, k - 1).Value)
                                Next
                            End If
                        End If


                End Select

                ' Each processed entity is deselected once its edits are applied, whatever its
                ' Tipo.
                Ent.Sel = False

            End If

        Next i

        ' Returns to absolute offset 4, the placeholder skipped before the loop, and writes the
        ' final Nsel. Nsel is an Integer, matching the four bytes reserved there.
        var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
        var_global.MemUndo.Write(Nsel)
        ' Once MemUndo is closed, no further undo data can be written in this method.
        var_global.MemUndo.Close()


        ' Releases the ThpCAD instance created at the start, which only Tipo 10 used.
        thp = Nothing

        ' The form closes and disposes itself, so callers must not touch its controls after this
        ' method returns.
        Me.Close()
        MyBase.Dispose()

    End Sub


End Class
