' Fills the properties form from the current drawing selection. PopolaForm asks AnalizzaSelezione
' to summarise the selected entities of the active document, then writes that summary into labels,
' lists, text boxes and the coordinate grid. When one entity is selected, the form shows its own
' stored values, read from its Vertex slots, its layer and the line table. When several are
' selected, the form shows the aggregated outputs instead, and -10 marks a property that is
' displayed as message 10253 rather than as a value. Fields that do not apply to a type are set to
' "- - -" and disabled, and lists are only appended to, so the controls are expected to be empty
' when the method runs.
Imports CubeDoc.Types
Imports CubeDoc

Partial Public Class frm_prop
    Inherits System.Windows.Forms.Form

    '********************************* METODI ***************************************
    Private Sub PopolaForm()

        ' The document, layer table, line-type table and entity collection are fetched once at the
        ' start. Every lookup below goes through these four objects, so the layer and line-type
        ' indices stored on an entity only have meaning against this same active document.
        Dim myDocument As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim myLayers As CubeDoc.CubeLayers = myDocument.GetLayers()
        Dim myLineTable As CubeDoc.CubeLineTable = myDocument.GetLineTable()
        Dim myEntCol As CubeDoc.CubeEntDisPianta = myDocument.GetEntDisPianta()
        Dim frm_col As New AppShared.frm_colori()

        'Analizziamo la selezione 
        Dim Num As Integer = 0
        ' Num, Tipo and the following locals start at neutral values. The method reads all of them
        ' after the AnalizzaSelezione call, so it relies on that call to fill them with the
        ' selection summary.
        Dim Tipo As Short = 0
        Dim NomeLay As String = ""
        Dim NomeFont As String = ""
        ' MulCat is used below only as an index into the entity collection. It picks the entity
        ' whose stored values are displayed: the only entity for a single selection, and the
        ' representative entity myEntSel for a group.
        Dim MulCat As Integer
        Dim Chiuso As Boolean
        ' These five values are read only in the group branch. There, each is compared with -10
        ' before being shown: ScalaFunz for type 6, AltTesto and ScalaCAm for types 12 and 14, and
        ' OffX and OffY for type 12.
        Dim AltTesto, ScalaCAm, OffX, OffY, ScalaFunz As Single
        ' Orient is read only by the type 11 and type 13 cases. Those cases use it, not
        ' myEnt.Flag, to choose one of their four alignment entries, for one entity as well as for
        ' a group.
        Dim Orient As Short

        ' Layer, Colore, TipoLin, Spessore and Flag are not declared in this method, so the
        ' summary they receive outlives this call. Every later step reads these outputs, so this
        ' call has to come first. Num then picks the path: 0 leaves at once, 1 shows one entity,
        ' and any larger count takes the group path.
        AnalizzaSelezione(myEntCol, Num, Tipo, Layer, Colore, TipoLin, Spessore, Flag, NomeLay, NomeFont, MulCat, Chiuso, AltTesto, ScalaCAm, OffX, OffY, ScalaFunz, Orient)

        ' An empty selection returns before any control is touched, so the form keeps whatever
        ' state it had. Nothing is cleared, blanked or disabled on this path.
        If Num = 0 Then Exit Sub

        '_________________LINEAMENTI___________________________
        If Num = 1 Then

            ' With one entity selected, MulCat is its index. Every single-entity case reads its
            ' values directly from this Disegno rather than from the aggregated outputs; the only
            ' exception is Orient, used by types 11 and 13.
            Dim myEnt As CubeDoc.Types.Disegno = myEntCol.EntDisPiantaByIndex(MulCat)

            ' The Select branches on the Tipo returned by AnalizzaSelezione, while the tests
            ' inside the first case read myEnt.Tipo, so the branches assume the two agree. A Tipo
            ' that matches no Case leaves every control unchanged and still reaches the Exit Sub
            ' below, so no group summary is added.
            Select Case Tipo

                ' Types 1, 3, 4, 5, 6, 8 and 9 share one layout. Types 1, 5, 6, 8 and 9 list every
                ' vertex in the grid. Types 3 and 4 are shown as a single point row plus size
                ' values read from Vertex(2), and only type 4 adds two further values from that
                ' slot.
                Case 1, 3, 4, 5, 6, 8, 9

                    ' --------------------------LAYER-----------------------------
                    Dim myLayer As CubeDoc.Types.Layer = myLayers.LayerByIndex(myEnt.Layer)
                    ' The entity's Layer value is used directly as an index into the layer table.
                    ' The name shown here and the fallback colour used just below both come from
                    ' this one layer object.
                    lbl_layer.Text = myLayer.Nome

                    ' --------------------------COLORE-----------------------------
                    If myEnt.Colore = -1 Then
                        ' A Colore of -1 makes the swatch take the layer's colour from
                        ' GlobalColorTable.ColorTable, and the text shows message 10327 instead of
                        ' a number. Any other Colore is itself an index into the same table, so
                        ' the entity and layer colours share one index space.
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayer.colore)
                        ' For colour indices 0, 7, 256, 257 and 258, the label's ForeColor is
                        ' switched to table entry 255. For any other index ForeColor keeps
                        ' whatever value it already had. Only the two colour tests of this first
                        ' single-entity case change ForeColor; no other branch of the method sets
                        ' or resets it.
                        If myLayer.colore = 7 Or myLayer.colore = 0 Or myLayer.colore = 256 Or myLayer.colore = 257 Or myLayer.colore = 258 Then
                            lbl_colore.ForeColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(255)
                        End If
                        lbl_colore.Text = MsgLoader.GetMsg(10327)
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEnt.Colore)
                        If myEnt.Colore = 7 Or myEnt.Colore = 0 Or myEnt.Colore = 256 Or myEnt.Colore = 257 Or myEnt.Colore = 258 Then
                            lbl_colore.ForeColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(255)
                        End If
                        ' An explicit colour shows its own index as text over its table colour.
                        ' For example, Colore 3 puts the text "3" on the swatch painted with table
                        ' entry 3.
                        lbl_colore.Text = myEnt.Colore.ToString.Trim
                    End If

                    ' --------------------------TIPO LINEA----------------------------
                    ListLinee.Items.Add(MsgLoader.GetMsg(10327))
                    ' The line list gets message 10327 as item 0, followed by one name per
                    ' line-table entry, so list position k + 1 holds line type k. The current
                    ' value is then chosen by setting Text to a name, not by index, so the offset
                    ' of one does not enter the choice.
                    For I As Short = 0 To myLineTable.GetCount - 1
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(I)
                        ListLinee.Items.Add(TmpTipo.Nome)
                    Next
                    ' TipoLin -1 selects the message 10327 entry. Any value below GetCount selects
                    ' that table entry's name, and a value at or past GetCount falls back to entry
                    ' 0. For example, TipoLin 7 with a five-entry table shows the name of line
                    ' type 0. Values other than -1 that are below GetCount, including other
                    ' negatives, go straight to LineTypeByIndex.
                    If myEnt.TipoLin = -1 Then
                        ListLinee.Text = MsgLoader.GetMsg(10327)
                    Else
                        If myEnt.TipoLin < myLineTable.GetCount Then
                            Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(myEnt.TipoLin)
                            ListLinee.Text = TmpTipo.Nome
                        Else
                            Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(0)
                            ListLinee.Text = TmpTipo.Nome
                        End If
                    End If

                    ' --------------------------SPESSORE LINEA-------------------------
                    list_spess.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 1 To 50
                        list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                    Next
                    ' Spessore -1 selects the message item at index 0. Any other value is shifted
                    ' by one to step past that item: Spessore 4 selects index 5, the entry built
                    ' from 5 / 10 = 0.5. The list has 51 items, so a Spessore above 49 gives an
                    ' index past the end, and setting SelectedIndex then throws
                    ' ArgumentOutOfRangeException.
                    If myEnt.Spessore = -1 Then
                        list_spess.SelectedIndex = 0
                    Else
                        list_spess.SelectedIndex = myEnt.Spessore + 1
                    End If

                    ' --------------------------FLAG strada o edificio----------------------
                    If myEnt.Tipo = 8 Or myEnt.Tipo = 6 Then ' POLIGONO o FUNZIONE
                        ' Only types 6 and 8 use the flag list, which gets two entries. Flag 1
                        ' picks message 10328, and every other value, including 0 and negatives,
                        ' picks message 10329. Type 6 also relabels the caption with message
                        ' 10330.
                        list_flag.Items.Add(MsgLoader.GetMsg(10328))
                        list_flag.Items.Add(MsgLoader.GetMsg(10329))

                        If myEnt.Flag = 1 Then
                            list_flag.Text = MsgLoader.GetMsg(10328)
                        Else
                            list_flag.Text = MsgLoader.GetMsg(10329)
                        End If

                        If myEnt.Tipo = 6 Then
                            lbl_flag.Text = MsgLoader.GetMsg(10330)
                        End If

                    Else
                        ' The other types in this group have no flag. The list stays empty and
                        ' disabled, and its caption shows "- - -", the placeholder used throughout
                        ' the method for a field that does not apply.
                        list_flag.Enabled = False
                        lbl_flag.Text = "- - -"
                    End If

                    ' --------------------------SCALA CAMPITURA------------------------
                    If myEnt.Tipo = 6 Then  'FUNZIONE
                        ' Only type 6 shows a scale, read from the x of Vertex(0) and formatted
                        ' with "0.00". Vertex(0) is the slot before the first coordinate and is
                        ' never listed in the grid, because the grid rows start at Vertex(1).
                        lbl_scala_campit.Text = MsgLoader.GetMsg(10331)
                        txt_scala_campit.Text = var_global.MyOutFormat(myEnt.Vertex(0).x, "0.00", 0)
                    Else
                        lbl_scala_campit.Text = "- - -"
                        txt_scala_campit.Enabled = False
                    End If

                    ' The transparency, gradient, text, font, size, height, rotation, offset,
                    ' position, decimal and prefix/suffix fields are all blanked and disabled
                    ' here. For types 3 and 4 the point branch below enables txt_dim_font and, for
                    ' type 4, two more fields again. This blanking therefore has to run before
                    ' that branch, or it would undo it.
                    lbl_trasp_campit.Text = "- - -"
                    list_trasp.Enabled = False
                    lbl_sfum_grad.Text = "- - -"
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False
                    lbl_testo.Text = "- - -"
                    txt_testo.Enabled = False
                    lbl_tit_font.Text = "- - -"
                    lbl_font.Enabled = False
                    btn_sel_font.Enabled = False
                    lbl_dim_font.Text = "- - -"
                    txt_dim_font.Enabled = False
                    lbl_h_testo_qt.Text = "- - -"
                    txt_dim_testo_qt.Enabled = False
                    lbl_rotaz_qt.Text = "- - -"
                    txt_rotaz_qt.Enabled = False
                    lbl_off2.Text = "- - -"
                    txt_off2.Enabled = False
                    lbl_off1.Text = "- - -"
                    txt_off1.Enabled = False
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"

                    'Inizializzazione della DATAGRID
                    DataGridCoord.RowHeadersWidth = 80
                    ' The grid allows editing of one cell at a time and does not let the user add
                    ' or delete rows. Its row count therefore stays equal to the rows this method
                    ' adds, and those indices line up with the Vertex slots written into them.
                    DataGridCoord.ColumnHeadersVisible = True
                    DataGridCoord.MultiSelect = False
                    DataGridCoord.SelectionMode = DataGridViewSelectionMode.CellSelect
                    DataGridCoord.AllowUserToAddRows = False
                    DataGridCoord.AllowUserToDeleteRows = False
                    DataGridCoord.EditMode = DataGridViewEditMode.EditOnEnter
                    'Predispongo il numero di colonne
                    If var_global.SistCat = False Then
                        ' Each column is added with a name from messages 10332, 10333 and 10334.
                        ' Its header text comes from messages 10335 to 10337 when
                        ' var_global.SistCat is False, or 10338 to 10340 when it is True. Cells
                        ' are later addressed through DataGridCoord.Item by these same name
                        ' strings, not by column position, so only the visible headers depend on
                        ' SistCat.
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10335))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10336))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10337))
                    Else
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10338))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10339))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10340))
                    End If
                    ' Widths are set through the same column names, each column being 115 pixels
                    ' wide. The row headers were given 80 pixels above, so the grid needs about
                    ' 425 pixels of width.
                    DataGridCoord.Columns(MsgLoader.GetMsg(10332)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10333)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10334)).Width = 115

                    ' For the line-like types, the grid gets one row per vertex. Rows 0 to Num - 1
                    ' hold Vertex(1) to Vertex(Num) and are headed V1 to VNum, so for Num = 3 the
                    ' headers read V1, V2 and V3. Num = 0 adds no rows.
                    If myEnt.Tipo = 1 Or myEnt.Tipo = 5 Or myEnt.Tipo = 6 Or myEnt.Tipo = 8 Or myEnt.Tipo = 9 Then
                        'GESTIONE DELLA LINEA
                        With myEnt
                            For I As Integer = 1 To .Num  'in .Vertex(0) ho tilt scala campit in radianti
                                ' Rows.Add appends a row, and the code then addresses it as row I
                                ' - 1. That works only if the grid had no rows before the loop,
                                ' which is one more reason the method expects freshly created
                                ' controls.
                                DataGridCoord.Rows.Add()
                                DataGridCoord.Rows(I - 1).HeaderCell.Value = "V" & I.ToString.Trim
                                ' Single.ToString follows the current culture, so under a comma
                                ' decimal separator a value prints as "12,5". Replacing the comma
                                ' turns it into "12.5", so every coordinate cell is written with a
                                ' dot whatever the regional settings are.
                                DataGridCoord.Item(MsgLoader.GetMsg(10332), I - 1).Value = .Vertex(I).x.ToString.Replace(",", ".").Trim
                                DataGridCoord.Item(MsgLoader.GetMsg(10333), I - 1).Value = .Vertex(I).y.ToString.Replace(",", ".").Trim
                                DataGridCoord.Item(MsgLoader.GetMsg(10334), I - 1).Value = .Vertex(I).z.ToString.Replace(",", ".").Trim
                            Next
                        End With
                    Else 'GESTIONE DEL PUNTO
                        'NUMERO VERTICI = 3
                        'Vertex(1)  -> coordinate punto
                        'Vertex(2) -> altezza,
                        'Vertex(2) -> .y: orientamento in radianti per i disegni ed in gradi per le quotature testuali.
                        'Oltre a questo valore per i disegni ho la size tutta in Vertex(2)

                        DataGridCoord.Rows.Add()
                        ' Types 3 and 4 get a single row, headed with message 10341 and filled
                        ' from the x, y and z of Vertex(1). Any vertices beyond Vertex(2) are not
                        ' displayed for these types.
                        DataGridCoord.Rows(0).HeaderCell.Value = MsgLoader.GetMsg(10341)

                        DataGridCoord.Item(MsgLoader.GetMsg(10332), 0).Value = myEnt.Vertex(1).x.ToString.Replace(",", ".").Trim
                        DataGridCoord.Item(MsgLoader.GetMsg(10333), 0).Value = myEnt.Vertex(1).y.ToString.Replace(",", ".").Trim
                        DataGridCoord.Item(MsgLoader.GetMsg(10334), 0).Value = myEnt.Vertex(1).z.ToString.Replace(",", ".").Trim

                        'DIMENSIONE FONT 
                        txt_dim_font.Enabled = True
                        ' txt_dim_font was disabled in the blanking block above. Here it is
                        ' enabled again and filled from Vertex(2).x, so points keep this one field
                        ' editable while the other text fields stay blanked.
                        lbl_dim_font.Text = MsgLoader.GetMsg(10342)
                        txt_dim_font.Text = myEnt.Vertex(2).x.ToString.Replace(",", ".").Trim

                        ' Type 4 also shows the y and z of Vertex(2). Each is passed through
                        ' RadToUAng and written with a dot decimal separator, under captions from
                        ' messages 10343 and 10344. Type 3 leaves both of these fields disabled.
                        If myEnt.Tipo = 4 Then
                            'GESTIONE DELLA QUOTATURA TESTUALE
                            'ALTEZZA, ROTAZIONE
                            txt_dim_testo_qt.Enabled = True
                            lbl_h_testo_qt.Text = MsgLoader.GetMsg(10343)
                            txt_dim_testo_qt.Text = RadToUAng(myEnt.Vertex(2).y).ToString.Replace(",", ".").Trim
                            txt_rotaz_qt.Enabled = True
                            txt_rotaz_qt.Text = RadToUAng(myEnt.Vertex(2).z).ToString.Replace(",", ".").Trim
                            lbl_rotaz_qt.Text = MsgLoader.GetMsg(10344)
                        End If
                        '--------------------------------------------------------------------------------------

                    End If

                    ' The info label gets one message per type, and the value is assigned, not
                    ' appended. For example, type 9 shows message 30000. This path ends at the
                    ' Exit Sub below, so the selection count added at the end of the method never
                    ' follows it.
                    If myEnt.Tipo = 1 Then
                        lbl_info.Text = MsgLoader.GetMsg(10345)
                    ElseIf myEnt.Tipo = 3 Then
                        lbl_info.Text = MsgLoader.GetMsg(10346)
                    ElseIf myEnt.Tipo = 4 Then
                        lbl_info.Text = MsgLoader.GetMsg(10347)
                    ElseIf myEnt.Tipo = 5 Then
                        lbl_info.Text = MsgLoader.GetMsg(10348)
                    ElseIf myEnt.Tipo = 6 Then
                        lbl_info.Text = MsgLoader.GetMsg(10349)
                    ElseIf myEnt.Tipo = 8 Then
                        lbl_info.Text = MsgLoader.GetMsg(10350)
                    ElseIf myEnt.Tipo = 9 Then
                        lbl_info.Text = MsgLoader.GetMsg(30000)
                    End If

                ' Type 7 has no line-type list. Its layout depends on myEnt.TipoLin. A positive
                ' value shows a flag list of 0, 90, 180 and 270 plus thickness. Zero or negative
                ' values show transparency instead, and -1 and -2 also show a second colour.
                Case 7
                    'TESTO

                    '--------------------------LAYER-----------------------------
                    Dim myLayer As CubeDoc.Types.Layer = myLayers.LayerByIndex(myEnt.Layer)
                    ' From type 7 onward, each case repeats the layer and colour logic but without
                    ' the ForeColor adjustment of the first case. A ForeColor changed by an
                    ' earlier run therefore persists here.
                    lbl_layer.Text = myLayer.Nome

                    '--------------------------COLORE-----------------------------
                    If myEnt.Colore = -1 Then
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayer.colore)
                        lbl_colore.Text = MsgLoader.GetMsg(10327)
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEnt.Colore)
                        lbl_colore.Text = myEnt.Colore.ToString.Trim
                    End If

                    'TIPO LINEA
                    lbl_tl_title.Text = "- - -"
                    ' The line list is disabled and left empty for text entities. TipoLin is used
                    ' here only to choose which of the two layouts below is filled.
                    ListLinee.Enabled = False

                    ' With a positive TipoLin the flag list holds "0", "90", "180" and "270", and
                    ' Flag is used as their index: Flag 2 selects "180". Flag must be between 0
                    ' and 3, because any other value is outside the four items and SelectedIndex
                    ' throws.
                    If myEnt.TipoLin > 0 Then
                        lbl_flag.Text = MsgLoader.GetMsg(30001)
                        list_flag.Items.Add("0")
                        list_flag.Items.Add("90")
                        list_flag.Items.Add("180")
                        list_flag.Items.Add("270")
                        list_flag.SelectedIndex = myEnt.Flag

                        ' SPESSORE
                        list_spess.Items.Add(MsgLoader.GetMsg(10327))
                        ' Thickness follows the same rule as the first case: -1 selects the
                        ' message item at index 0, and any other Spessore selects index Spessore +
                        ' 1, so 0 shows the entry built from 0.1.
                        For I As Integer = 1 To 50
                            list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                        Next
                        If myEnt.Spessore = -1 Then
                            list_spess.SelectedIndex = 0
                        Else
                            list_spess.SelectedIndex = myEnt.Spessore + 1
                        End If

                        ' The x of Vertex(0) is written into the scale box here. Unlike the first
                        ' case, this branch changes neither the caption nor the enabled state of
                        ' that box, so both keep their earlier values.
                        txt_scala_campit.Text = myEnt.Vertex(0).x.ToString.Replace(",", ".").Trim
                        lbl_trasp_campit.Text = "- - -"
                        list_trasp.Enabled = False
                        lbl_sfum_grad.Text = "- - -"
                        lbl_colore_grad.Enabled = False
                        btn_sel_colore_grad.Enabled = False
                    Else
                        ' Zero and negative TipoLin values disable the flag and thickness lists.
                        ' Only -2 shows the scale, with caption 30002 and the value from
                        ' Vertex(0).x. For -1, 0 and other values the scale box is disabled.
                        lbl_flag.Text = "- - -"
                        list_flag.Enabled = False
                        lbl_spess_title.Text = "- - -"
                        list_spess.Enabled = False
                        If myEnt.TipoLin = -2 Then
                            lbl_scala_campit.Text = MsgLoader.GetMsg(30002)
                            txt_scala_campit.Text = myEnt.Vertex(0).x.ToString.Replace(",", ".").Trim
                        Else
                            lbl_scala_campit.Text = "- - -"
                            txt_scala_campit.Enabled = False
                        End If
                        ' The transparency list holds the strings "1" to "255" at indices 0 to
                        ' 254. The stored Vertex(0).y is matched by its text, not by index: a
                        ' value of 128 becomes "128" and matches the item at index 127.
                        For I As Integer = 1 To 255
                            list_trasp.Items.Add(I.ToString.Trim)
                        Next
                        list_trasp.Text = myEnt.Vertex(0).y.ToString.Trim
                        ' For TipoLin -1 and -2, Vertex(0).z is converted by CInt into a colour
                        ' index for the second swatch. CInt rounds halves to the even integer, so
                        ' 2.5 gives 2 and 3.5 gives 4. TipoLin 0 shows transparency but blanks the
                        ' gradient colour.
                        If myEnt.TipoLin = -1 Or myEnt.TipoLin = -2 Then
                            lbl_colore_grad.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(CInt(myEnt.Vertex(0).z))
                            lbl_colore_grad.Text = myEnt.Vertex(0).z.ToString.Trim
                        Else
                            lbl_sfum_grad.Text = "- - -"
                            lbl_colore_grad.Enabled = False
                            btn_sel_colore_grad.Enabled = False
                        End If
                    End If

                    ' The text, font, size, height, rotation, offset, position, decimal and
                    ' prefix/suffix fields do not apply to type 7 and are blanked in the same way
                    ' as in the first case.
                    lbl_testo.Text = "- - -"
                    txt_testo.Enabled = False
                    lbl_tit_font.Text = "- - -"
                    lbl_font.Enabled = False
                    btn_sel_font.Enabled = False
                    lbl_dim_font.Text = "- - -"
                    txt_dim_font.Enabled = False
                    lbl_h_testo_qt.Text = "- - -"
                    txt_dim_testo_qt.Enabled = False
                    lbl_rotaz_qt.Text = "- - -"
                    txt_rotaz_qt.Enabled = False
                    lbl_off2.Text = "- - -"
                    txt_off2.Enabled = False
                    lbl_off1.Text = "- - -"
                    txt_off1.Enabled = False
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"

                    'Inizializzazione della DATAGRID
                    DataGridCoord.RowHeadersWidth = 80
                    ' The grid setup is identical to the first case. Every type 7 entity lists
                    ' Vertex(1) to Vertex(Num), whichever TipoLin layout was chosen above.
                    DataGridCoord.ColumnHeadersVisible = True
                    DataGridCoord.MultiSelect = False
                    DataGridCoord.SelectionMode = DataGridViewSelectionMode.CellSelect
                    DataGridCoord.AllowUserToAddRows = False
                    DataGridCoord.AllowUserToDeleteRows = False
                    DataGridCoord.EditMode = DataGridViewEditMode.EditOnEnter
                    'Predispongo il numero di colonne
                    If var_global.SistCat = False Then
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10335))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10336))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10337))
                    Else
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10338))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10339))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10340))
                    End If
                    DataGridCoord.Columns(MsgLoader.GetMsg(10332)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10333)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10334)).Width = 115

                    'GESTIONE DELLA LINEA
                    With myEnt
                        For I As Integer = 1 To .Num 'in .Vertex(0) ho tilt scala campit in radianti
                            DataGridCoord.Rows.Add()
                            DataGridCoord.Rows(I - 1).HeaderCell.Value = "V" & I.ToString.Trim
                            DataGridCoord.Item(MsgLoader.GetMsg(10332), I - 1).Value = .Vertex(I).x.ToString.Replace(",", ".").Trim
                            DataGridCoord.Item(MsgLoader.GetMsg(10333), I - 1).Value = .Vertex(I).y.ToString.Replace(",", ".").Trim
                            DataGridCoord.Item(MsgLoader.GetMsg(10334), I - 1).Value = .Vertex(I).z.ToString.Replace(",", ".").Trim
                        Next
                    End With

                    'LABEL INFO
                    lbl_info.Text = MsgLoader.GetMsg(30003)

                ' Type 10 replaces the line table, thickness list and flag list with the same pair
                ' of entries, messages 10328 and 10329. In each of the three lists, only the value
                ' 1 picks message 10328, and every other value picks message 10329.
                Case 10
                    ' QUOTATURE

                    '--------------------------LAYER-----------------------------
                    Dim myLayer As CubeDoc.Types.Layer = myLayers.LayerByIndex(myEnt.Layer)
                    lbl_layer.Text = myLayer.Nome

                    '--------------------------COLORE-----------------------------
                    If myEnt.Colore = -1 Then
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayer.colore)
                        lbl_colore.Text = MsgLoader.GetMsg(10327)
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEnt.Colore)
                        lbl_colore.Text = myEnt.Colore.ToString.Trim
                    End If

                    'TIPO LINEA: riempio list linee con 0 e 1
                    lbl_tl_title.Text = MsgLoader.GetMsg(30004)
                    ' ListLinee gets the two entries, and TipoLin 1 selects the first while any
                    ' other value selects the second. Its caption is replaced with message 30004,
                    ' so the field no longer refers to the line table.
                    ListLinee.Items.Add(MsgLoader.GetMsg(10328))
                    ListLinee.Items.Add(MsgLoader.GetMsg(10329))
                    If myEnt.TipoLin = 1 Then
                        ListLinee.Text = MsgLoader.GetMsg(10328)
                    Else
                        ListLinee.Text = MsgLoader.GetMsg(10329)
                    End If

                    'SPESSORE: riempio list spessore con 0 e 1
                    lbl_spess_title.Text = MsgLoader.GetMsg(30005)
                    ' Thickness is reduced to the same two entries under caption 30005. Spessore 1
                    ' selects the first entry, and any other value, including -1, selects the
                    ' second.
                    list_spess.Items.Add(MsgLoader.GetMsg(10328))
                    list_spess.Items.Add(MsgLoader.GetMsg(10329))
                    If myEnt.Spessore = 1 Then
                        list_spess.Text = MsgLoader.GetMsg(10328)
                    Else
                        list_spess.Text = MsgLoader.GetMsg(10329)
                    End If

                    'Flag:  ingresso striscione-diretto
                    lbl_flag.Text = MsgLoader.GetMsg(30006)
                    ' The flag uses the same two-entry rule under caption 30006. Flag 1 selects
                    ' message 10328, and everything else selects message 10329.
                    list_flag.Items.Add(MsgLoader.GetMsg(10328))
                    list_flag.Items.Add(MsgLoader.GetMsg(10329))
                    If myEnt.Flag = 1 Then
                        list_flag.Text = MsgLoader.GetMsg(10328)
                    Else
                        list_flag.Text = MsgLoader.GetMsg(10329)
                    End If

                    ' TRASPARENZA CAMPITURE : riempio 
                    lbl_trasp_campit.Text = MsgLoader.GetMsg(30007)
                    ' The two transparency entries are chosen by index from Vertex(2).z through
                    ' CInt. The stored value must round to 0 or 1; a value rounding to 2 or more,
                    ' or to a negative number, falls outside the list and SelectedIndex throws.
                    list_trasp.Items.Add(MsgLoader.GetMsg(30008))
                    list_trasp.Items.Add(MsgLoader.GetMsg(30009))
                    list_trasp.SelectedIndex = CInt(myEnt.Vertex(2).z)

                    ' SFUMATURA 
                    lbl_sfum_grad.Text = "- - -"
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False

                    ' SCALA DELLE CAMPITURE e ORIENTAMENTO
                    lbl_scala_campit.Text = MsgLoader.GetMsg(30010)
                    ' The angle in Vertex(2).y is shown turned by a quarter turn, π/2, and wrapped
                    ' by one subtraction of 2π when the sum exceeds 2π. For example, y = 5.0 gives
                    ' 5.0 + 1.5708 = 6.5708, minus 6.2832 gives 0.2876 rad, which RadToUAng then
                    ' converts. The result is formatted with "0.000". Only one wrap is applied,
                    ' and a sum of exactly 2π is left unwrapped.
                    If myEnt.Vertex(2).y + Math.PI / 2 > 2 * Math.PI Then
                        txt_scala_campit.Text = var_global.MyOutFormat(RadToUAng(myEnt.Vertex(2).y + Math.PI / 2 - 2 * Math.PI), "0.000", 0)
                    Else
                        txt_scala_campit.Text = var_global.MyOutFormat(RadToUAng(myEnt.Vertex(2).y + Math.PI / 2), "0.000", 0)
                    End If

                    'TESTO 
                    txt_testo.Text = myEnt.Stri

                    'TIPO & DIMENSIONE testo
                    lbl_font.Font = New Font(myEnt.StriNomi, 10)
                    ' The font label is drawn in the entity's own family, StriNomi, at size 10,
                    ' and its text is the family name. The user sees both the name and the look of
                    ' the stored font.
                    lbl_font.Text = myEnt.StriNomi
                    ' Vertex(2).x is multiplied by 1000 before formatting with "0.0", so 0.0025 is
                    ' shown as 2.5. Anything that reads this box back into Vertex(2).x has to
                    ' reverse the same factor.
                    txt_dim_font.Text = var_global.MyOutFormat(myEnt.Vertex(2).x * 1000, "0.0", 0)

                    ' altezza 
                    lbl_h_testo_qt.Text = "- - -"
                    ' The height, rotation, both offsets, text position, decimals and
                    ' prefix/suffix do not apply to type 10 and are blanked.
                    txt_dim_testo_qt.Enabled = False
                    ' rotazione testo 
                    lbl_rotaz_qt.Text = "- - -"
                    txt_rotaz_qt.Enabled = False

                    ' offset testo 1 
                    lbl_off2.Text = "- - -"
                    txt_off2.Enabled = False
                    ' offset testo 2
                    lbl_off1.Text = "- - -"
                    txt_off1.Enabled = False

                    'Posizione testo 
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False

                    ' decimali 
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False

                    ' Prefisso/Suffisso 
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"

                    'Inizializzazione della DATAGRID
                    DataGridCoord.RowHeadersWidth = 80
                    DataGridCoord.ColumnHeadersVisible = True
                    DataGridCoord.MultiSelect = False
                    DataGridCoord.SelectionMode = DataGridViewSelectionMode.CellSelect
                    DataGridCoord.AllowUserToAddRows = False
                    DataGridCoord.AllowUserToDeleteRows = False
                    DataGridCoord.EditMode = DataGridViewEditMode.EditOnEnter
                    'Predispongo il numero di colonne
                    If var_global.SistCat = False Then
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10335))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10336))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10337))
                    Else
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10338))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10339))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10340))
                    End If
                    DataGridCoord.Columns(MsgLoader.GetMsg(10332)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10333)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10334)).Width = 115

                    'Valore alphanum dato dalle coordinate del punto
                    ' Vertex(1)---> coordinate del punto di rif.(x punto inizio  e y punto fine e consideriamo solo componente ".x" e ".y" )
                    '     Vertex(2)---> .x variazione rispetto al punto di rif in direzione normale
                    '     Vertex(2)---> .y size del punto in mm dicontro .y=angolo con cui ruoto simbolo in rad
                    DataGridCoord.Rows.Add()
                    ' Type 10 gets one grid row from Vertex(1), headed with message 30011.
                    ' Vertex(2) is not listed, because its values are already shown in the size,
                    ' angle and transparency fields above.
                    DataGridCoord.Rows(0).HeaderCell.Value = MsgLoader.GetMsg(30011)
                    DataGridCoord.Item(MsgLoader.GetMsg(10332), 0).Value = myEnt.Vertex(1).x.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10333), 0).Value = myEnt.Vertex(1).y.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10334), 0).Value = myEnt.Vertex(1).z.ToString.Replace(",", ".").Trim

                    'LABEL INFO
                    lbl_info.Text = MsgLoader.GetMsg(30012)

                ' Type 11 uses the real line table and the standard thickness list. Its flag list
                ' shows four alignment entries (messages 30014 to 30017) chosen by Orient, not by
                ' myEnt.Flag.
                Case 11

                    ' -------------------------------------------------
                    ' ----------  ASSE   ------------------------------
                    ' -------------------------------------------------

                    '--------------------------LAYER-----------------------------
                    Dim myLayer As CubeDoc.Types.Layer = myLayers.LayerByIndex(myEnt.Layer)
                    lbl_layer.Text = myLayer.Nome

                    '--------------------------COLORE-----------------------------
                    If myEnt.Colore = -1 Then
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayer.colore)
                        lbl_colore.Text = MsgLoader.GetMsg(10327)
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEnt.Colore)
                        lbl_colore.Text = myEnt.Colore.ToString.Trim
                    End If

                    ' --------------------------TIPO LINEA----------------------------
                    ListLinee.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 0 To myLineTable.GetCount - 1
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(I)
                        ListLinee.Items.Add(TmpTipo.Nome)
                    Next

                    ' Here any TipoLin other than -1 is passed straight to LineTypeByIndex. There
                    ' is no fallback to entry 0 for values at or past GetCount, unlike the first
                    ' case.
                    If myEnt.TipoLin = -1 Then
                        ListLinee.Text = MsgLoader.GetMsg(10327)
                    Else
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(myEnt.TipoLin)
                        ListLinee.Text = TmpTipo.Nome
                    End If

                    ' --------------------------SPESSORE LINEA-------------------------
                    list_spess.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 1 To 50
                        list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                    Next
                    If myEnt.Spessore = -1 Then
                        list_spess.SelectedIndex = 0
                    Else
                        list_spess.SelectedIndex = myEnt.Spessore + 1
                    End If

                    'Flag: allineamento dell'asse
                    lbl_flag.Text = MsgLoader.GetMsg(30013)
                    list_flag.Items.Add(MsgLoader.GetMsg(30014))
                    list_flag.Items.Add(MsgLoader.GetMsg(30015))
                    list_flag.Items.Add(MsgLoader.GetMsg(30016))
                    list_flag.Items.Add(MsgLoader.GetMsg(30017))
                    ' Orient values 1 to 4 select the matching entry. Any other value leaves the
                    ' list with no text chosen, even though its four items were added.
                    If Orient = 1 Then
                        list_flag.Text = MsgLoader.GetMsg(30014)
                    ElseIf Orient = 2 Then
                        list_flag.Text = MsgLoader.GetMsg(30015)
                    ElseIf Orient = 3 Then
                        list_flag.Text = MsgLoader.GetMsg(30016)
                    ElseIf Orient = 4 Then
                        list_flag.Text = MsgLoader.GetMsg(30017)
                    End If

                    'SCALA CAMPITURA(Altezza)
                    lbl_scala_campit.Text = MsgLoader.GetMsg(30018)
                    ' The scale box shows Vertex(3).y formatted with var_global.dec_mis, while the
                    ' offsets below use var_global.dec_coord, so the two globals control decimals
                    ' separately. When Num is at least 3, Vertex(3).y also appears in the grid as
                    ' the y of V3.
                    txt_scala_campit.Text = var_global.MyOutFormat(myEnt.Vertex(3).y, var_global.dec_mis, 0)

                    lbl_trasp_campit.Text = "- - -"
                    list_trasp.Enabled = False
                    lbl_sfum_grad.Text = "- - -"
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False

                    'TESTO
                    lbl_testo.Text = MsgLoader.GetMsg(30019)
                    txt_testo.Text = myEnt.Stri

                    'TIPO & DIMENSIONE testo
                    lbl_font.Font = New Font(myEnt.StriNomi, 10)
                    lbl_font.Text = myEnt.StriNomi
                    ' Font size comes from Vertex(0).z multiplied by 1000, and the two offsets
                    ' from Vertex(0).x and Vertex(0).y. Vertex(0) therefore holds three text
                    ' parameters for axes and is kept out of the coordinate rows.
                    txt_dim_font.Text = var_global.MyOutFormat(myEnt.Vertex(0).z * 1000, "0.0", 0)

                    ' altezza 
                    lbl_h_testo_qt.Text = "- - -"
                    txt_dim_testo_qt.Enabled = False

                    ' rotazione testo 
                    lbl_rotaz_qt.Text = "- - -"
                    txt_rotaz_qt.Enabled = False

                    ' offset testo 1 
                    lbl_off1.Text = MsgLoader.GetMsg(30020)
                    ' Offset 1 is labelled with message 30020 and offset 2 with message 30021.
                    ' Both are formatted with var_global.dec_coord, matching the way types 13 and
                    ' 15 format their offsets.
                    txt_off1.Text = var_global.MyOutFormat(myEnt.Vertex(0).x, var_global.dec_coord, 0)

                    ' offset testo 2
                    lbl_off2.Text = MsgLoader.GetMsg(30021)
                    txt_off2.Text = var_global.MyOutFormat(myEnt.Vertex(0).y, var_global.dec_coord, 0)

                    'Posizione testo 
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False

                    ' decimali 
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False

                    ' Prefisso/Suffisso 
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"

                    'Inizializzazione della DATAGRID
                    DataGridCoord.RowHeadersWidth = 80
                    DataGridCoord.ColumnHeadersVisible = True
                    DataGridCoord.MultiSelect = False
                    DataGridCoord.SelectionMode = DataGridViewSelectionMode.CellSelect
                    DataGridCoord.AllowUserToAddRows = False
                    DataGridCoord.AllowUserToDeleteRows = False
                    DataGridCoord.EditMode = DataGridViewEditMode.EditOnEnter
                    'Predispongo il numero di colonne
                    If var_global.SistCat = False Then
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10335))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10336))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10337))
                    Else
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10338))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10339))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10340))
                    End If
                    DataGridCoord.Columns(MsgLoader.GetMsg(10332)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10333)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10334)).Width = 115

                    'GESTIONE DELLA LINEA
                    With myEnt
                        ' Axis rows are V1 to VNum from Vertex(1) to Vertex(Num), the same layout
                        ' used for lines and text.
                        For I As Integer = 1 To .Num
                            DataGridCoord.Rows.Add()
                            DataGridCoord.Rows(I - 1).HeaderCell.Value = "V" & I.ToString.Trim
                            DataGridCoord.Item(MsgLoader.GetMsg(10332), I - 1).Value = .Vertex(I).x.ToString.Replace(",", ".").Trim
                            DataGridCoord.Item(MsgLoader.GetMsg(10333), I - 1).Value = .Vertex(I).y.ToString.Replace(",", ".").Trim
                            DataGridCoord.Item(MsgLoader.GetMsg(10334), I - 1).Value = .Vertex(I).z.ToString.Replace(",", ".").Trim
                        Next
                    End With

                    'LABEL INFO
                    lbl_info.Text = MsgLoader.GetMsg(30022)

                ' Type 12 keeps its data in fixed Vertex slots, and the code reads each slot by
                ' its own index. Slot 0 holds the offsets (x, y) and scale (z). Slots 1, 2, 7, 8
                ' and 9 are the points listed in the grid. Slot 10 holds text height (x) and
                ' decimals (y). Slot 11 holds rotation (x), text position (y) and transparency
                ' (z). The entity therefore needs at least twelve Vertex entries, whatever its
                ' Num.
                Case 12

                    ' --------------------------------------------------
                    ' ----------  QUOTATURE TESTUALI   -----------------
                    ' --------------------------------------------------

                    '--------------------------LAYER-----------------------------
                    Dim myLayer As CubeDoc.Types.Layer = myLayers.LayerByIndex(myEnt.Layer)
                    lbl_layer.Text = myLayer.Nome

                    '--------------------------COLORE-----------------------------
                    If myEnt.Colore = -1 Then
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayer.colore)
                        lbl_colore.Text = MsgLoader.GetMsg(10327)
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEnt.Colore)
                        lbl_colore.Text = myEnt.Colore.ToString.Trim
                    End If

                    'TIPO LINEA
                    lbl_tl_title.Text = MsgLoader.GetMsg(30023)
                    ' The line list here is a fixed list of seven messages, 10288 followed by
                    ' 30024 to 30029, selected by index. TipoLin must therefore be between 0 and
                    ' 6, since any other value makes SelectedIndex throw.
                    ListLinee.Items.Add(MsgLoader.GetMsg(10288))
                    ListLinee.Items.Add(MsgLoader.GetMsg(30024))
                    ListLinee.Items.Add(MsgLoader.GetMsg(30025))
                    ListLinee.Items.Add(MsgLoader.GetMsg(30026))
                    ListLinee.Items.Add(MsgLoader.GetMsg(30027))
                    ListLinee.Items.Add(MsgLoader.GetMsg(30028))
                    ListLinee.Items.Add(MsgLoader.GetMsg(30029))
                    ListLinee.SelectedIndex = myEnt.TipoLin

                    'SPESSORE
                    list_spess.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 1 To 50
                        list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                    Next
                    If myEnt.Spessore = -1 Then
                        list_spess.SelectedIndex = 0
                    Else
                        list_spess.SelectedIndex = myEnt.Spessore + 1
                    End If

                    'Flag
                    If myEnt.Flag = 1 Then
                        ' The flag is shown only through Text, and no items are added to the list.
                        ' Flag 1 picks message 30030, 2 picks 30031, and every other value picks
                        ' 30032. The list is then disabled, so the flag is read-only for this
                        ' type.
                        list_flag.Text = MsgLoader.GetMsg(30030)
                    ElseIf myEnt.Flag = 2 Then
                        list_flag.Text = MsgLoader.GetMsg(30031)
                    Else
                        list_flag.Text = MsgLoader.GetMsg(30032)
                    End If
                    list_flag.Enabled = False
                    lbl_flag.Text = MsgLoader.GetMsg(30033)

                    ' TRASPARENZA CAMPITURE : riempio 
                    lbl_trasp_campit.Text = MsgLoader.GetMsg(30034)
                    list_trasp.Items.Add(MsgLoader.GetMsg(30035))
                    list_trasp.Items.Add(MsgLoader.GetMsg(30036))
                    list_trasp.Items.Add(MsgLoader.GetMsg(30037))
                    list_trasp.Items.Add(MsgLoader.GetMsg(30038))
                    ' The four transparency entries are chosen by CInt of Vertex(11).z, which must
                    ' round to a value from 0 to 3.
                    list_trasp.SelectedIndex = CInt(myEnt.Vertex(11).z)

                    ' SCALA DELLE CAMPITURE
                    lbl_scala_campit.Text = MsgLoader.GetMsg(30039)
                    ' The scale comes from Vertex(0).z formatted with "0.00". The two offsets that
                    ' follow use var_global.dec_mis, whereas types 11, 13 and 15 format their
                    ' offsets with var_global.dec_coord.
                    txt_scala_campit.Text = var_global.MyOutFormat(myEnt.Vertex(0).z, "0.00", 0)

                    'OFFSET X-Y------------------------------------------------------------
                    'Offset orizzontale: ok
                    'Offset verticale: ok
                    txt_off1.Text = var_global.MyOutFormat(myEnt.Vertex(0).x, var_global.dec_mis, 0)
                    txt_off2.Text = var_global.MyOutFormat(myEnt.Vertex(0).y, var_global.dec_mis, 0)

                    'Colore gradient: ok
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False

                    'Colore2 gradient: ok
                    lbl_sfum_grad.Text = "- - -"

                    ' altezza testo ,ok
                    txt_dim_testo_qt.Text = var_global.MyOutFormat(myEnt.Vertex(10).x * 1000, "0.00", 0)
                    ' decimali ,ok
                    txt_decimali_qt.Text = var_global.MyOutFormat(myEnt.Vertex(10).y, "0", 0)
                    ' rotazione testo ,ok
                    txt_rotaz_qt.Text = var_global.MyOutFormat(RadToUAng(myEnt.Vertex(11).x), dec_ang, 0)

                    ' Posizione testo 
                    list_pos_txt.Items.Add(MsgLoader.GetMsg(30040))
                    ' The text height, decimals and rotation set just above come from Vertex(10).x
                    ' times 1000, Vertex(10).y, and RadToUAng of Vertex(11).x; their captions and
                    ' enabled state are not changed here. The position list gets three entries
                    ' chosen by CInt of Vertex(11).y, which must round to 0, 1 or 2.
                    list_pos_txt.Items.Add(MsgLoader.GetMsg(30041))
                    list_pos_txt.Items.Add(MsgLoader.GetMsg(30042))
                    list_pos_txt.SelectedIndex = CInt(myEnt.Vertex(11).y)

                    'TESTO 
                    lbl_testo.Text = MsgLoader.GetMsg(30043)
                    ' estrai splits Stri on the "·" separator and returns the number of pieces.
                    ' The pieces are then read from StrEstr, so this code relies on estrai filling
                    ' StrEstr first. With exactly three pieces, the third becomes the free text;
                    ' any other count leaves the text box empty.
                    Dim NumStr As Short = var_global.estrai("·", myEnt.Stri)
                    If NumStr = 3 Then
                        txt_testo.Text = StrEstr(2)
                    Else
                        txt_testo.Text = ""
                    End If
                    ' Prefisso/Suffisso 
                    ' NumStr=2 formatto--> numerico,alphanum
                    ' NumStr=3 formatto--> numerico.valore preso da myent.vertex.x ,alphanum.valore dato dalle coord,pre,suf e testo libero
                    If NumStr = 2 Then
                        ' With two pieces, they become the prefix and the suffix. With three
                        ' pieces, only the free text is taken, and the prefix and suffix boxes
                        ' keep whatever they already held.
                        txt_prefisso_qt.Text = StrEstr(0)
                        txt_suffisso_qt.Text = StrEstr(1)
                    End If

                    'TIPO & DIMENSIONE testo
                    lbl_font.Font = New Font(myEnt.StriNomi, 10)
                    lbl_font.Text = myEnt.StriNomi
                    lbl_dim_font.Text = MsgLoader.GetMsg(30044)
                    ' The font-size box is reused to show the result of StringaQuotatura for this
                    ' entity, under caption 30044. It is disabled, so that string is display-only.
                    txt_dim_font.Text = StringaQuotatura(myEnt)
                    txt_dim_font.Enabled = False

                    'Inizializzazione della DATAGRID
                    DataGridCoord.RowHeadersWidth = 80
                    DataGridCoord.ColumnHeadersVisible = True
                    DataGridCoord.MultiSelect = False
                    DataGridCoord.SelectionMode = DataGridViewSelectionMode.CellSelect
                    DataGridCoord.AllowUserToAddRows = False
                    DataGridCoord.AllowUserToDeleteRows = False
                    DataGridCoord.EditMode = DataGridViewEditMode.EditOnEnter
                    'Predispongo il numero di colonne
                    If var_global.SistCat = False Then
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10335))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10336))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10337))
                    Else
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10338))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10339))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10340))
                    End If
                    DataGridCoord.Columns(MsgLoader.GetMsg(10332)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10333)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10334)).Width = 115

                    'Sono 5 righe +Oriig 1+orig2+e contatore....ok
                    'All'interno della cella riporto le coordinaate del punto di inizio e del punto posizione testo

                    DataGridCoord.Rows.Add()
                    ' Five fixed rows are written in this order: Vertex(1) and Vertex(2) as "V1
                    ' qt." and "V2 qt.", Vertex(7) and Vertex(8) as "Orig. 1" and "Orig. 2", and
                    ' Vertex(9) as "Pos. txt". Each row index from 0 to 4 must match the Rows.Add
                    ' call just before it.
                    DataGridCoord.Rows(0).HeaderCell.Value = "V1 qt."
                    DataGridCoord.Item(MsgLoader.GetMsg(10332), 0).Value = myEnt.Vertex(1).x.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10333), 0).Value = myEnt.Vertex(1).y.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10334), 0).Value = myEnt.Vertex(1).z.ToString.Replace(",", ".").Trim

                    DataGridCoord.Rows.Add()
                    DataGridCoord.Rows(1).HeaderCell.Value = "V2 qt."
                    DataGridCoord.Item(MsgLoader.GetMsg(10332), 1).Value = myEnt.Vertex(2).x.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10333), 1).Value = myEnt.Vertex(2).y.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10334), 1).Value = myEnt.Vertex(2).z.ToString.Replace(",", ".").Trim

                    DataGridCoord.Rows.Add()
                    DataGridCoord.Rows(2).HeaderCell.Value = "Orig. 1"
                    DataGridCoord.Item(MsgLoader.GetMsg(10332), 2).Value = myEnt.Vertex(7).x.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10333), 2).Value = myEnt.Vertex(7).y.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10334), 2).Value = myEnt.Vertex(7).z.ToString.Replace(",", ".").Trim

                    DataGridCoord.Rows.Add()
                    DataGridCoord.Rows(3).HeaderCell.Value = "Orig. 2"
                    DataGridCoord.Item(MsgLoader.GetMsg(10332), 3).Value = myEnt.Vertex(8).x.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10333), 3).Value = myEnt.Vertex(8).y.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10334), 3).Value = myEnt.Vertex(8).z.ToString.Replace(",", ".").Trim

                    DataGridCoord.Rows.Add()
                    DataGridCoord.Rows(4).HeaderCell.Value = "Pos. txt"
                    DataGridCoord.Item(MsgLoader.GetMsg(10332), 4).Value = myEnt.Vertex(9).x.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10333), 4).Value = myEnt.Vertex(9).y.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10334), 4).Value = myEnt.Vertex(9).z.ToString.Replace(",", ".").Trim

                    'LABEL INFO
                    lbl_info.Text = MsgLoader.GetMsg(30045)

                ' Type 13 mirrors type 11: line table, standard thickness, the four-entry flag
                ' driven by Orient, and font size and offsets from Vertex(0) formatted with
                ' dec_coord. It differs in taking its scale from the slot just after the last
                ' vertex.
                Case 13

                    ' --------------------------------------------------
                    ' ----------  FUNZIONI DI CAMPITURA ----------------
                    ' --------------------------------------------------

                    '--------------------------LAYER-----------------------------
                    Dim myLayer As CubeDoc.Types.Layer = myLayers.LayerByIndex(myEnt.Layer)
                    lbl_layer.Text = myLayer.Nome

                    '--------------------------COLORE-----------------------------
                    If myEnt.Colore = -1 Then
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayer.colore)
                        lbl_colore.Text = MsgLoader.GetMsg(10327)
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEnt.Colore)
                        lbl_colore.Text = myEnt.Colore.ToString.Trim
                    End If

                    ' --------------------------TIPO LINEA----------------------------
                    ListLinee.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 0 To myLineTable.GetCount - 1
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(I)
                        ListLinee.Items.Add(TmpTipo.Nome)
                    Next

                    If myEnt.TipoLin = -1 Then
                        ListLinee.Text = MsgLoader.GetMsg(10327)
                    Else
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(myEnt.TipoLin)
                        ' As for type 11, any TipoLin other than -1 goes straight to
                        ' LineTypeByIndex, with no GetCount check.
                        ListLinee.Text = TmpTipo.Nome
                    End If

                    ' --------------------------SPESSORE LINEA-------------------------
                    list_spess.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 1 To 50
                        list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                    Next
                    If myEnt.Spessore = -1 Then
                        list_spess.SelectedIndex = 0
                    Else
                        list_spess.SelectedIndex = myEnt.Spessore + 1
                    End If

                    'Flag: allineamento dell'asse
                    lbl_flag.Text = MsgLoader.GetMsg(30013)
                    list_flag.Items.Add(MsgLoader.GetMsg(30014))
                    list_flag.Items.Add(MsgLoader.GetMsg(30015))
                    list_flag.Items.Add(MsgLoader.GetMsg(30016))
                    list_flag.Items.Add(MsgLoader.GetMsg(30017))
                    If Orient = 1 Then
                        list_flag.Text = MsgLoader.GetMsg(30014)
                    ElseIf Orient = 2 Then
                        list_flag.Text = MsgLoader.GetMsg(30015)
                    ElseIf Orient = 3 Then
                        list_flag.Text = MsgLoader.GetMsg(30016)
                    ElseIf Orient = 4 Then
                        list_flag.Text = MsgLoader.GetMsg(30017)
                    End If


                    'SCALA CAMPITURA :altezza della punta della freccia
                    lbl_scala_campit.Text = MsgLoader.GetMsg(30018)
                    ' Vertex(Num + 1).y is the first slot after the listed coordinates. With Num =
                    ' 4 the rows show Vertex(1) to Vertex(4) and the scale comes from Vertex(5).y,
                    ' a value that never appears in the grid.
                    txt_scala_campit.Text = var_global.MyOutFormat(myEnt.Vertex(myEnt.Num + 1).y, var_global.dec_mis, 0)

                    lbl_trasp_campit.Text = "- - -"
                    list_trasp.Enabled = False
                    lbl_sfum_grad.Text = "- - -"
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False

                    'TESTO
                    lbl_testo.Text = MsgLoader.GetMsg(30019)
                    txt_testo.Text = myEnt.Stri

                    'TIPO & DIMENSIONE testo
                    lbl_font.Font = New Font(myEnt.StriNomi, 10)
                    lbl_font.Text = myEnt.StriNomi
                    ' Font size is Vertex(0).z times 1000 with "0.0", and the offsets are
                    ' Vertex(0).x and Vertex(0).y with dec_coord, exactly as for type 11.
                    txt_dim_font.Text = var_global.MyOutFormat(myEnt.Vertex(0).z * 1000, "0.0", 0)

                    ' altezza 
                    lbl_h_testo_qt.Text = "- - -"
                    txt_dim_testo_qt.Enabled = False

                    ' rotazione testo 
                    lbl_rotaz_qt.Text = "- - -"
                    txt_rotaz_qt.Enabled = False

                    ' offset testo 1 
                    lbl_off1.Text = MsgLoader.GetMsg(30020)
                    txt_off1.Text = var_global.MyOutFormat(myEnt.Vertex(0).x, var_global.dec_coord, 0)

                    ' offset testo 2
                    lbl_off2.Text = MsgLoader.GetMsg(30021)
                    txt_off2.Text = var_global.MyOutFormat(myEnt.Vertex(0).y, var_global.dec_coord, 0)

                    'Posizione testo 
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False

                    ' decimali 
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False

                    ' Prefisso/Suffisso 
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"

                    'Inizializzazione della DATAGRID
                    DataGridCoord.RowHeadersWidth = 80
                    DataGridCoord.ColumnHeadersVisible = True
                    DataGridCoord.MultiSelect = False
                    DataGridCoord.SelectionMode = DataGridViewSelectionMode.CellSelect
                    DataGridCoord.AllowUserToAddRows = False
                    DataGridCoord.AllowUserToDeleteRows = False
                    DataGridCoord.EditMode = DataGridViewEditMode.EditOnEnter
                    'Predispongo il numero di colonne
                    If var_global.SistCat = False Then
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10335))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10336))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10337))
                    Else
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10338))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10339))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10340))
                    End If
                    DataGridCoord.Columns(MsgLoader.GetMsg(10332)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10333)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10334)).Width = 115

                    With myEnt
                        ' Function rows are V1 to VNum from Vertex(1) to Vertex(Num); the extra
                        ' slot after them is shown only in the scale box.
                        For I As Integer = 1 To .Num
                            DataGridCoord.Rows.Add()
                            DataGridCoord.Rows(I - 1).HeaderCell.Value = "V" & I.ToString.Trim
                            DataGridCoord.Item(MsgLoader.GetMsg(10332), I - 1).Value = .Vertex(I).x.ToString.Replace(",", ".").Trim
                            DataGridCoord.Item(MsgLoader.GetMsg(10333), I - 1).Value = .Vertex(I).y.ToString.Replace(",", ".").Trim
                            DataGridCoord.Item(MsgLoader.GetMsg(10334), I - 1).Value = .Vertex(I).z.ToString.Replace(",", ".").Trim
                        Next
                    End With

                    'LABEL INFO
                    lbl_info.Text = MsgLoader.GetMsg(30046)

                ' Type 14 uses a fixed line list indexed by TipoLin and takes its scale from
                ' Vertex(0).y and its text height from Vertex(0).x. The grid gets only two rows,
                ' built from fixed slots rather than from Num.
                Case 14

                    ' ------------------------------------------
                    ' ----------  FIGURE TECNICHE   -----------
                    ' ------------------------------------------

                    '--------------------------LAYER-----------------------------
                    Dim myLayer As CubeDoc.Types.Layer = myLayers.LayerByIndex(myEnt.Layer)
                    lbl_layer.Text = myLayer.Nome

                    '--------------------------COLORE-----------------------------
                    If myEnt.Colore = -1 Then
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayer.colore)
                        lbl_colore.Text = MsgLoader.GetMsg(10327)
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEnt.Colore)
                        lbl_colore.Text = myEnt.Colore.ToString.Trim
                    End If

                    'TIPO LINEA
                    lbl_tl_title.Text = MsgLoader.GetMsg(30047)
                    ListLinee.Items.Add(MsgLoader.GetMsg(10288))
                    ListLinee.Items.Add(MsgLoader.GetMsg(30048))
                    ListLinee.Items.Add(MsgLoader.GetMsg(30049))
                    ListLinee.Items.Add(MsgLoader.GetMsg(30050))
                    ListLinee.Items.Add(MsgLoader.GetMsg(30051))
                    ' The five entries are message 10288 followed by 30048 to 30051, selected by
                    ' index, so TipoLin must be between 0 and 4.
                    ListLinee.SelectedIndex = myEnt.TipoLin

                    'SPESSORE
                    list_spess.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 1 To 50
                        list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                    Next
                    If myEnt.Spessore = -1 Then
                        list_spess.SelectedIndex = 0
                    Else
                        list_spess.SelectedIndex = myEnt.Spessore + 1
                    End If

                    'Flag
                    list_flag.Enabled = False
                    lbl_flag.Text = "- - -"

                    lbl_trasp_campit.Text = "- - -"
                    list_trasp.Enabled = False
                    'SCALA CAMPITURA
                    lbl_scala_campit.Text = MsgLoader.GetMsg(30039)
                    ' Vertex(0).y is formatted with "0.00", and the text height below is
                    ' Vertex(0).x times 1000 with "0.00". Offsets, decimals, rotation, position,
                    ' font size and prefix/suffix are all blanked for this type.
                    txt_scala_campit.Text = var_global.MyOutFormat(myEnt.Vertex(0).y, "0.00", 0)
                    'OFFSET X-Y
                    txt_off1.Enabled = False
                    txt_off2.Enabled = False
                    lbl_off1.Text = "- - -"
                    lbl_off2.Text = "- - -"
                    'Colore gradient
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False
                    'Colore2 gradient
                    lbl_sfum_grad.Text = "- - -"
                    ' altezza testo
                    txt_dim_testo_qt.Text = var_global.MyOutFormat(myEnt.Vertex(0).x * 1000, "0.00", 0)
                    ' decimali
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False
                    ' rotazione testo
                    txt_rotaz_qt.Enabled = False
                    lbl_rotaz_qt.Text = "- - -"
                    'Posizione testo 
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False
                    'TESTO 
                    lbl_testo.Text = MsgLoader.GetMsg(30044)
                    ' The free text is Stri taken as a whole, under caption 30044. It is not split
                    ' on "·" as it is for type 12.
                    txt_testo.Text = myEnt.Stri
                    'TIPO & DIMENSIONE testo
                    lbl_font.Font = New Font(myEnt.StriNomi, 10)
                    lbl_font.Text = myEnt.StriNomi
                    lbl_dim_font.Text = "- - -"
                    txt_dim_font.Enabled = False
                    'Prefisso-Suffisso
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False

                    'Inizializzazione della DATAGRID
                    DataGridCoord.RowHeadersWidth = 80
                    DataGridCoord.ColumnHeadersVisible = True
                    DataGridCoord.MultiSelect = False
                    DataGridCoord.SelectionMode = DataGridViewSelectionMode.CellSelect
                    DataGridCoord.AllowUserToAddRows = False
                    DataGridCoord.AllowUserToDeleteRows = False
                    DataGridCoord.EditMode = DataGridViewEditMode.EditOnEnter
                    'Predispongo il numero di colonne
                    If var_global.SistCat = False Then
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10335))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10336))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10337))
                    Else
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10338))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10339))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10340))
                    End If
                    DataGridCoord.Columns(MsgLoader.GetMsg(10332)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10333)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10334)).Width = 115

                    'Valore alphanum dato dalle coordinate del punto
                    'Ho punto di inserimento e punto posizione testo
                    DataGridCoord.Rows.Add()
                    ' Only two rows are written: the insertion point "P. ins." from Vertex(2) and
                    ' the text position "Pos. txt" from Vertex(7). Vertex(1) and the slots in
                    ' between are not shown for this type.
                    DataGridCoord.Rows(0).HeaderCell.Value = "P. ins."
                    DataGridCoord.Item(MsgLoader.GetMsg(10332), 0).Value = myEnt.Vertex(2).x.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10333), 0).Value = myEnt.Vertex(2).y.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10334), 0).Value = myEnt.Vertex(2).z.ToString.Replace(",", ".").Trim

                    DataGridCoord.Rows.Add()
                    DataGridCoord.Rows(1).HeaderCell.Value = "Pos. txt"
                    DataGridCoord.Item(MsgLoader.GetMsg(10332), 1).Value = myEnt.Vertex(7).x.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10333), 1).Value = myEnt.Vertex(7).y.ToString.Replace(",", ".").Trim
                    DataGridCoord.Item(MsgLoader.GetMsg(10334), 1).Value = myEnt.Vertex(7).z.ToString.Replace(",", ".").Trim

                    'LABEL INFO
                    lbl_info.Text = MsgLoader.GetMsg(30052)


                ' Type 15 has the standard line and thickness lists and no flag or scale. Its
                ' text, font, size and offsets come from Stri, StriNomi and Vertex(0), as for
                ' types 11 and 13, and its grid lists every vertex.
                Case 15

                    ' --------------------------------------------------
                    ' ----------  ANNOTAZIONI TESTUALI   ---------------
                    ' --------------------------------------------------

                    '--------------------------LAYER-----------------------------
                    Dim myLayer As CubeDoc.Types.Layer = myLayers.LayerByIndex(myEnt.Layer)
                    lbl_layer.Text = myLayer.Nome

                    '--------------------------COLORE-----------------------------
                    If myEnt.Colore = -1 Then
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayer.colore)
                        lbl_colore.Text = MsgLoader.GetMsg(10327)
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEnt.Colore)
                        lbl_colore.Text = myEnt.Colore.ToString.Trim
                    End If

                    ' --------------------------TIPO LINEA----------------------------
                    ListLinee.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 0 To myLineTable.GetCount - 1
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(I)
                        ListLinee.Items.Add(TmpTipo.Nome)
                    Next

                    If myEnt.TipoLin = -1 Then
                        ListLinee.Text = MsgLoader.GetMsg(10327)
                    Else
                        ' Any TipoLin other than -1 is again passed straight to LineTypeByIndex.
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(myEnt.TipoLin)
                        ListLinee.Text = TmpTipo.Nome
                    End If

                    ' --------------------------SPESSORE LINEA-------------------------
                    list_spess.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 1 To 50
                        list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                    Next
                    If myEnt.Spessore = -1 Then
                        list_spess.SelectedIndex = 0
                    Else
                        list_spess.SelectedIndex = myEnt.Spessore + 1
                    End If

                    'Flag
                    lbl_flag.Text = "- - -"
                    list_flag.Enabled = False

                    'SCALA CAMPITURA
                    lbl_scala_campit.Text = "- - -"
                    txt_scala_campit.Enabled = False

                    lbl_trasp_campit.Text = "- - -"
                    list_trasp.Enabled = False
                    lbl_sfum_grad.Text = "- - -"
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False

                    'TESTO
                    lbl_testo.Text = MsgLoader.GetMsg(30053)
                    ' The free text comes from Stri under caption 30053, and the font label is
                    ' drawn in the stored StriNomi family at size 10.
                    txt_testo.Text = myEnt.Stri

                    'TIPO & DIMENSIONE testo
                    lbl_font.Font = New Font(myEnt.StriNomi, 10)
                    lbl_font.Text = myEnt.StriNomi
                    txt_dim_font.Text = var_global.MyOutFormat(myEnt.Vertex(0).z * 1000, "0.0", 0)

                    ' altezza 
                    lbl_h_testo_qt.Text = "- - -"
                    txt_dim_testo_qt.Enabled = False
                    ' rotazione testo 
                    lbl_rotaz_qt.Text = "- - -"
                    txt_rotaz_qt.Enabled = False

                    ' offset testo 1 
                    lbl_off1.Text = MsgLoader.GetMsg(30020)
                    txt_off1.Text = var_global.MyOutFormat(myEnt.Vertex(0).x, var_global.dec_coord, 0)

                    ' offset testo 2
                    lbl_off2.Text = MsgLoader.GetMsg(30021)
                    txt_off2.Text = var_global.MyOutFormat(myEnt.Vertex(0).y, var_global.dec_coord, 0)

                    'Posizione testo 
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False

                    ' decimali 
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False

                    ' Prefisso/Suffisso 
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"

                    'Inizializzazione della DATAGRID
                    DataGridCoord.RowHeadersWidth = 80
                    DataGridCoord.ColumnHeadersVisible = True
                    DataGridCoord.MultiSelect = False
                    DataGridCoord.SelectionMode = DataGridViewSelectionMode.CellSelect
                    DataGridCoord.AllowUserToAddRows = False
                    DataGridCoord.AllowUserToDeleteRows = False
                    DataGridCoord.EditMode = DataGridViewEditMode.EditOnEnter
                    'Predispongo il numero di colonne
                    If var_global.SistCat = False Then
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10335))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10336))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10337))
                    Else
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10332), MsgLoader.GetMsg(10338))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10333), MsgLoader.GetMsg(10339))
                        DataGridCoord.Columns.Add(MsgLoader.GetMsg(10334), MsgLoader.GetMsg(10340))
                    End If
                    DataGridCoord.Columns(MsgLoader.GetMsg(10332)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10333)).Width = 115
                    DataGridCoord.Columns(MsgLoader.GetMsg(10334)).Width = 115

                    With myEnt
                        ' The rows are V1 to VNum from Vertex(1) to Vertex(Num), and Vertex(0)
                        ' stays out of the grid because it holds the size and offsets.
                        For I As Integer = 1 To .Num
                            DataGridCoord.Rows.Add()
                            DataGridCoord.Rows(I - 1).HeaderCell.Value = "V" & I.ToString.Trim
                            DataGridCoord.Item(MsgLoader.GetMsg(10332), I - 1).Value = .Vertex(I).x.ToString.Replace(",", ".").Trim
                            DataGridCoord.Item(MsgLoader.GetMsg(10333), I - 1).Value = .Vertex(I).y.ToString.Replace(",", ".").Trim
                            DataGridCoord.Item(MsgLoader.GetMsg(10334), I - 1).Value = .Vertex(I).z.ToString.Replace(",", ".").Trim
                        Next
                    End With

                    'LABEL INFO
                    lbl_info.Text = MsgLoader.GetMsg(30054)
            End Select

            ' The single-entity path ends here, so the selection count appended to lbl_info at the
            ' end of the method appears only for multiple selections.
            Exit Sub
        End If

        '______________________RAGGRUPPAMENTI___________________

        'Definisco il layer per tutti i casi di raggruppamento
        Dim myLayerSel As CubeDoc.Types.Layer = Nothing
        ' myLayerSel is looked up only for a positive Layer. With Layer -10 it stays Nothing, and
        ' every read of myLayerSel below sits behind a Layer = -10 test that shows message 10253
        ' instead.
        If Layer > 0 Then
            myLayerSel = myLayers.LayerByIndex(Layer)
        End If
        'LAVORO SULLA PRIMA ENTITA POI ANCHE LE PROPRIETA MODIFICATE ovviamente si riferiscono alla prima ent
        Dim myEntSel As CubeDoc.Types.Disegno = myEntCol.EntDisPiantaByIndex(MulCat)

        ' ------------------------------------------------------------
        ' -------------  PROPRIETA AMBIENTE   ------------------------
        ' ------------------------------------------------------------
        If Tipo = -10 Then

            '-----------------LAYER------------------------
            If Layer = -10 Then
                ' Tipo -10 is the mixed-type case. Only layer, colour and, when Chiuso is True,
                ' line type and thickness are shown. Every other field is blanked and the grid is
                ' disabled.
                lbl_layer.Text = MsgLoader.GetMsg(10253)
            Else
                lbl_layer.Text = myLayerSel.Nome
            End If

            '-----------------COLORE------------------------    
            If Colore = -10 Then
                lbl_colore.Text = MsgLoader.GetMsg(10253)
            ElseIf Colore = -1 Then
                If Layer = -10 Then
                    ' With Colore -1 the swatch needs the shared layer's colour. If the layer
                    ' itself differs across the group, no single colour exists, so message 10253
                    ' is shown and the BackColor is left unchanged.
                    lbl_colore.Text = MsgLoader.GetMsg(10253)
                Else
                    lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayerSel.colore)
                    lbl_colore.Text = MsgLoader.GetMsg(10327)
                End If
            Else
                ' When the group shares an explicit colour, the swatch and number are taken from
                ' the representative entity myEntSel rather than from Colore. This holds for the
                ' mixed case and for types 1 to 9, 11, 13 and 15, while types 7, 10, 12 and 14 use
                ' Colore directly.
                lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEntSel.Colore)
                lbl_colore.Text = myEntSel.Colore.ToString.Trim
            End If

            '------------------ TIPO LINEA-------------------
            If Chiuso = True Then
                ' The group line list is built like the single-entity one. A TipoLin of -10
                ' appends message 10253 as an extra last item and selects it, so that item exists
                ' only when the values differ.
                ListLinee.Items.Add(MsgLoader.GetMsg(10327))

                For I As Short = 0 To myLineTable.GetCount - 1
                    Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(I)
                    ListLinee.Items.Add(TmpTipo.Nome)
                Next

                If TipoLin = -10 Then
                    ListLinee.Items.Add(MsgLoader.GetMsg(10253))
                    ListLinee.Text = MsgLoader.GetMsg(10253)
                ElseIf TipoLin = -1 Then
                    ListLinee.Text = MsgLoader.GetMsg(10327)
                Else
                    ' A shared TipoLin other than -10 and -1 goes straight to LineTypeByIndex,
                    ' without the GetCount fallback of the single-entity path.
                    Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(TipoLin)
                    ListLinee.Text = TmpTipo.Nome
                End If

                '-----------------SPESSORE LINEA------------------------ 
                list_spess.Items.Add(MsgLoader.GetMsg(10327))
                For I As Short = 1 To 50
                    list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                Next
                ' In the group path the shared Spessore is used as the index itself, not Spessore
                ' + 1 as for one entity. Spessore 4 therefore selects index 4, the entry built
                ' from 0.4. A value of -10 adds message 10253 as item 51 and selects it by text.
                If Spessore = -10 Then
                    list_spess.Items.Add(MsgLoader.GetMsg(10253))
                    list_spess.Text = MsgLoader.GetMsg(10253)
                ElseIf Spessore = -1 Then
                    list_spess.Text = MsgLoader.GetMsg(10327)
                Else
                    list_spess.SelectedIndex = Spessore
                End If
            Else
                ' When Chiuso is False, both lists stay empty and disabled, and their captions
                ' show "- - -".
                lbl_tl_title.Text = "- - -"
                ListLinee.Enabled = False

                lbl_spess_title.Text = "- - -"
                list_spess.Enabled = False
            End If

            '-----------------FLAG STRADA EDIFICIO------------------------ 
            lbl_flag.Text = "- - -"
            ' The flag, scale, transparency, gradient, text, font, size, height, rotation, offset,
            ' position, decimal and prefix/suffix fields are all blanked for mixed types. This
            ' case never sets lbl_info.
            list_flag.Enabled = False

            lbl_scala_campit.Text = "- - -"
            txt_scala_campit.Enabled = False

            lbl_trasp_campit.Text = "- - -"
            list_trasp.Enabled = False
            lbl_sfum_grad.Text = "- - -"
            lbl_colore_grad.Enabled = False
            btn_sel_colore_grad.Enabled = False

            lbl_testo.Text = "- - -"
            txt_testo.Enabled = False

            lbl_tit_font.Text = "- - -"
            lbl_font.Enabled = False
            btn_sel_font.Enabled = False


            lbl_dim_font.Text = "- - -"
            txt_dim_font.Enabled = False

            lbl_h_testo_qt.Text = "- - -"
            txt_dim_testo_qt.Enabled = False
            lbl_rotaz_qt.Text = "- - -"
            txt_rotaz_qt.Enabled = False

            lbl_off2.Text = "- - -"
            txt_off2.Enabled = False
            lbl_off1.Text = "- - -"
            txt_off1.Enabled = False

            lbl_pos_txt_qt.Text = "- - -"
            list_pos_txt.Enabled = False

            lbl_decimali_qt.Text = "- - -"
            txt_decimali_qt.Enabled = False
            txt_prefisso_qt.Enabled = False
            txt_suffisso_qt.Enabled = False
            lbl_prefisso_qt.Text = "- - -"
            lbl_suffisso_qt.Text = "- - -"

            '-----------------Coordinate------------------------  
            lbl_coordinate.Text = "- - -"
            ' Coordinates are never shown for a group: the grid gets no columns or rows and is
            ' disabled. The same happens after every typed group case further down.
            DataGridCoord.Enabled = False

        Else
            Select Case Tipo

                ' This case covers the same types as the first single-entity case, but its values
                ' come from the aggregated outputs, each checked for -10 (differing) and -1 (from
                ' layer) before use.
                Case 1, 3, 4, 5, 6, 8, 9
                    '-----------------PARTO DA LINEAMENTI

                    '------------------LAYER-----------------------------
                    If Layer = -10 Then
                        lbl_layer.Text = MsgLoader.GetMsg(10253)
                    Else
                        ' The shared layer's name comes from myLayerSel, the object looked up for
                        ' a positive Layer before the mixed-type test.
                        lbl_layer.Text = myLayerSel.Nome
                    End If

                    '-----------------COLORE------------------------
                    If Colore = -10 Then
                        lbl_colore.Text = MsgLoader.GetMsg(10253)
                    ElseIf Colore = -1 Then
                        If Layer = -10 Then
                            lbl_colore.Text = MsgLoader.GetMsg(10253)
                        Else
                            lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayerSel.colore)
                            lbl_colore.Text = MsgLoader.GetMsg(10327)
                        End If
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEntSel.Colore)
                        lbl_colore.Text = myEntSel.Colore.ToString.Trim
                    End If

                    'TIPO LINEA
                    ListLinee.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 0 To myLineTable.GetCount - 1
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(I)
                        ListLinee.Items.Add(TmpTipo.Nome)
                    Next

                    ' A TipoLin of -10 appends message 10253 after the table names and selects it.
                    ' -1 selects item 0, and any other value selects its table name.
                    If TipoLin = -10 Then
                        ListLinee.Items.Add(MsgLoader.GetMsg(10253))
                        ListLinee.Text = MsgLoader.GetMsg(10253)
                    ElseIf TipoLin = -1 Then
                        ListLinee.Text = MsgLoader.GetMsg(10327)
                    Else
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(TipoLin)
                        ListLinee.Text = TmpTipo.Nome
                    End If

                    'SPESSORE LINEE
                    list_spess.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 1 To 50
                        list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                    Next
                    ' As in every group case, the shared Spessore is the index itself. -10 adds
                    ' message 10253 as a final item, and -1 selects the message 10327 item by
                    ' text.
                    If Spessore = -10 Then
                        list_spess.Items.Add(MsgLoader.GetMsg(10253))
                        list_spess.Text = MsgLoader.GetMsg(10253)
                    ElseIf Spessore = -1 Then
                        list_spess.Text = MsgLoader.GetMsg(10327)
                    Else
                        list_spess.SelectedIndex = Spessore
                    End If

                    'FLAG strada o edificio
                    If Tipo = 8 Or Tipo = 6 Then ' POLIGONO o FUNZIONE
                        list_flag.Items.Add(MsgLoader.GetMsg(10328))
                        list_flag.Items.Add(MsgLoader.GetMsg(10329))
                        ' Flag 1 and 0 pick the two entries. A Flag of -10 adds message 10253 as a
                        ' third item and selects it, and any other value leaves nothing chosen.
                        If Flag = 1 Then
                            list_flag.Text = MsgLoader.GetMsg(10328)
                        ElseIf Flag = 0 Then
                            list_flag.Text = MsgLoader.GetMsg(10329)
                        ElseIf Flag = -10 Then
                            list_flag.Items.Add(MsgLoader.GetMsg(10253))
                            list_flag.Text = MsgLoader.GetMsg(10253)
                        End If
                        If Tipo = 6 Then
                            lbl_flag.Text = MsgLoader.GetMsg(10330)
                        End If
                    Else
                        list_flag.Enabled = False
                        lbl_flag.Text = "- - -"
                    End If

                    'SCALA CAMPITURA
                    If Tipo = 6 Then  'FUNZIONE
                        lbl_scala_campit.Text = MsgLoader.GetMsg(10331)
                        ' For type 6 groups, a ScalaFunz of -10 shows message 10253 in the scale
                        ' box. Otherwise the shared value is formatted with "0.00", as in the
                        ' single-entity case.
                        If ScalaFunz = -10 Then
                            txt_scala_campit.Text = MsgLoader.GetMsg(10253)
                        Else
                            txt_scala_campit.Text = var_global.MyOutFormat(ScalaFunz, "0.00", 0)
                        End If
                    Else
                        lbl_scala_campit.Text = "- - -"
                        txt_scala_campit.Enabled = False
                    End If

                    ' The fields that do not apply to these types are blanked exactly as for a
                    ' single entity. None of them is re-enabled on the group path, because point
                    ' sizes are not aggregated.
                    lbl_trasp_campit.Text = "- - -"
                    list_trasp.Enabled = False
                    lbl_sfum_grad.Text = "- - -"
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False
                    lbl_testo.Text = "- - -"
                    txt_testo.Enabled = False
                    lbl_tit_font.Text = "- - -"
                    lbl_font.Enabled = False
                    btn_sel_font.Enabled = False
                    lbl_dim_font.Text = "- - -"
                    txt_dim_font.Enabled = False
                    lbl_h_testo_qt.Text = "- - -"
                    txt_dim_testo_qt.Enabled = False
                    lbl_rotaz_qt.Text = "- - -"
                    txt_rotaz_qt.Enabled = False
                    lbl_off2.Text = "- - -"
                    txt_off2.Enabled = False
                    lbl_off1.Text = "- - -"
                    txt_off1.Enabled = False
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"

                    '-----------------INFO------------------------
                    If Tipo = 1 Then
                        ' The info text is chosen by type exactly as for one entity. On this path
                        ' it is later followed by the selection count appended at the end of the
                        ' method.
                        lbl_info.Text = MsgLoader.GetMsg(10345)
                    ElseIf Tipo = 3 Then
                        lbl_info.Text = MsgLoader.GetMsg(10346)
                    ElseIf Tipo = 4 Then
                        lbl_info.Text = MsgLoader.GetMsg(10347)
                    ElseIf Tipo = 5 Then
                        lbl_info.Text = MsgLoader.GetMsg(10348)
                    ElseIf Tipo = 6 Then
                        lbl_info.Text = MsgLoader.GetMsg(10349)
                    ElseIf Tipo = 8 Then
                        lbl_info.Text = MsgLoader.GetMsg(10350)
                    ElseIf Tipo = 9 Then
                        lbl_info.Text = MsgLoader.GetMsg(30000)
                    End If

                ' Text groups split on the shared TipoLin as the single case does. A value of -10
                ' adds a first branch that blanks flag, thickness, scale, transparency and
                ' gradient, because the group mixes both layouts.
                Case 7
                    ' ------------------------------------------------------------
                    ' -------------  TESTI   -------------------------------------
                    ' ------------------------------------------------------------

                    '-----------------LAYER------------------------
                    If Layer = -10 Then
                        lbl_layer.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_layer.Text = myLayerSel.Nome
                    End If

                    '-----------------COLORE------------------------    
                    If Colore = -10 Then
                        lbl_colore.Text = MsgLoader.GetMsg(10253)
                    ElseIf Colore = -1 Then
                        If Layer = -10 Then
                            lbl_colore.Text = MsgLoader.GetMsg(10253)
                        Else
                            lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayerSel.colore)
                            lbl_colore.Text = MsgLoader.GetMsg(10327)
                        End If
                    Else
                        ' Here the explicit shared Colore is used directly as the table index, not
                        ' the colour of the representative entity.
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(Colore)
                        lbl_colore.Text = Colore.ToString.Trim
                    End If

                    '-----------------TIPO LINEA------------------------
                    lbl_tl_title.Text = "- - -"
                    ListLinee.Enabled = False

                    If TipoLin = -10 Then
                        '-----------------spessore------------------------
                        lbl_flag.Text = "- - -"
                        list_flag.Enabled = False

                        lbl_spess_title.Text = "- - -"
                        list_spess.Enabled = False

                        lbl_scala_campit.Text = "- - -"
                        txt_scala_campit.Enabled = False

                        '----------------trasparenza e sfumature------------- 
                        lbl_trasp_campit.Text = "- - -"
                        list_trasp.Enabled = False
                        lbl_sfum_grad.Text = "- - -"
                        lbl_colore_grad.Enabled = False
                        btn_sel_colore_grad.Enabled = False

                        '-----------------polilinee------------------------
                    ElseIf TipoLin > 0 Then
                        'FLAG
                        If Flag = -10 Then
                            ' For a positive TipoLin, a mixed Flag disables the flag list. A
                            ' shared Flag is used as the index into "0", "90", "180" and "270", so
                            ' it must be between 0 and 3.
                            lbl_flag.Text = "- - -"
                            list_flag.Enabled = False
                        Else
                            lbl_flag.Text = MsgLoader.GetMsg(30001)
                            list_flag.Items.Add("0")
                            list_flag.Items.Add("90")
                            list_flag.Items.Add("180")
                            list_flag.Items.Add("270")
                            list_flag.SelectedIndex = Flag
                        End If

                        ' A mixed Spessore disables the thickness list instead of adding message
                        ' 10253. A value of -1 selects item 0, and any other value is used
                        ' directly as the index.
                        If Spessore = -10 Then
                            lbl_spess_title.Text = "- - -"
                            list_spess.Enabled = False
                        Else
                            'SPESSORE LINEE
                            list_spess.Items.Add(MsgLoader.GetMsg(10327))
                            For I As Integer = 1 To 50
                                list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                            Next

                            If Spessore = -1 Then
                                list_spess.SelectedIndex = 0
                            Else
                                list_spess.SelectedIndex = Spessore
                            End If
                        End If

                        'SCALACAMP TEXT QUOTA E' CAMP_SCALA_TEXT DA NRIEMPIRE NELL'ULTIMA 
                        lbl_scala_campit.Text = "- - -"
                        txt_scala_campit.Enabled = False

                        lbl_trasp_campit.Text = "- - -"
                        list_trasp.Enabled = False
                        lbl_sfum_grad.Text = "- - -"
                        lbl_colore_grad.Enabled = False
                        btn_sel_colore_grad.Enabled = False
                    Else
                        '-----------------passante------------------------
                        lbl_flag.Text = "- - -"
                        list_flag.Enabled = False

                        lbl_spess_title.Text = "- - -"
                        list_spess.Enabled = False

                        lbl_scala_campit.Text = "- - -"
                        txt_scala_campit.Enabled = False

                        ' For a zero or negative shared TipoLin, only transparency is offered.
                        ' Message 10253 sits at item 0, before "1" to "255", and is selected, so
                        ' no stored transparency is shown for a group.
                        list_trasp.Items.Add(MsgLoader.GetMsg(10253))
                        For I As Integer = 1 To 255
                            list_trasp.Items.Add(I.ToString.Trim)
                        Next
                        list_trasp.Text = MsgLoader.GetMsg(10253)

                        lbl_sfum_grad.Text = "- - -"
                        lbl_colore_grad.Enabled = False
                        btn_sel_colore_grad.Enabled = False
                    End If

                    '-----------------TESTO------------------------
                    lbl_testo.Text = "- - -"
                    ' The text, font, size, height, rotation, offset, position, decimal and
                    ' prefix/suffix fields are blanked for every text group, whichever layout was
                    ' chosen above.
                    txt_testo.Enabled = False

                    lbl_tit_font.Text = "- - -"
                    lbl_font.Enabled = False
                    btn_sel_font.Enabled = False

                    lbl_dim_font.Text = "- - -"
                    txt_dim_font.Enabled = False

                    lbl_h_testo_qt.Text = "- - -"
                    txt_dim_testo_qt.Enabled = False
                    lbl_rotaz_qt.Text = "- - -"
                    txt_rotaz_qt.Enabled = False

                    lbl_off2.Text = "- - -"
                    txt_off2.Enabled = False
                    lbl_off1.Text = "- - -"
                    txt_off1.Enabled = False

                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False

                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"

                    '-----------------INFO------------------------
                    lbl_info.Text = MsgLoader.GetMsg(30003)

                ' Type 10 groups rebuild the two-entry lists for line type, thickness and flag. In
                ' each, -10 adds message 10253 as a third entry and selects it; otherwise 1 picks
                ' message 10328 and any other value picks 10329.
                Case 10
                    '-----------------PARTO DA linee 

                    '------------------LAYER-----------------------------    
                    If Layer = -10 Then
                        lbl_layer.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_layer.Text = myLayerSel.Nome
                    End If

                    '-----------------COLORE------------------------      
                    If Colore = -10 Then
                        lbl_colore.Text = MsgLoader.GetMsg(10253)
                    ElseIf Colore = -1 Then
                        If Layer = -10 Then
                            lbl_colore.Text = MsgLoader.GetMsg(10253)
                        Else
                            lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayerSel.colore)
                            lbl_colore.Text = MsgLoader.GetMsg(10327)
                        End If
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(Colore)
                        lbl_colore.Text = Colore.ToString.Trim
                    End If

                    '--------------TIPOLINEA------------------------------------
                    If TipoLin = -10 Then
                        lbl_tl_title.Text = MsgLoader.GetMsg(30004)
                        ListLinee.Items.Add(MsgLoader.GetMsg(10328))
                        ListLinee.Items.Add(MsgLoader.GetMsg(10329))
                        ListLinee.Items.Add(MsgLoader.GetMsg(10253))
                        ListLinee.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_tl_title.Text = MsgLoader.GetMsg(30004)
                        ListLinee.Items.Add(MsgLoader.GetMsg(10328))
                        ListLinee.Items.Add(MsgLoader.GetMsg(10329))
                        If TipoLin = 1 Then
                            ListLinee.Text = MsgLoader.GetMsg(10328)
                        Else
                            ListLinee.Text = MsgLoader.GetMsg(10329)
                        End If
                    End If

                    '--------------SPESSORE------------------------------------
                    If Spessore = -10 Then
                        lbl_spess_title.Text = MsgLoader.GetMsg(30005)
                        list_spess.Items.Add(MsgLoader.GetMsg(10328))
                        list_spess.Items.Add(MsgLoader.GetMsg(10329))
                        list_spess.Items.Add(MsgLoader.GetMsg(10253))
                        list_spess.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_spess_title.Text = MsgLoader.GetMsg(30005)
                        list_spess.Items.Add(MsgLoader.GetMsg(10328))
                        list_spess.Items.Add(MsgLoader.GetMsg(10329))
                        If Spessore = 1 Then
                            list_spess.Text = MsgLoader.GetMsg(10328)
                        Else
                            list_spess.Text = MsgLoader.GetMsg(10329)
                        End If
                    End If

                    ' ------------------------FLAG------------------------------
                    If Flag = -10 Then
                        lbl_flag.Text = MsgLoader.GetMsg(30006)
                        list_flag.Items.Add(MsgLoader.GetMsg(10328))
                        list_flag.Items.Add(MsgLoader.GetMsg(10329))
                        list_flag.Items.Add(MsgLoader.GetMsg(10253))
                        list_flag.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_flag.Text = MsgLoader.GetMsg(30006)
                        list_flag.Items.Add(MsgLoader.GetMsg(10328))
                        list_flag.Items.Add(MsgLoader.GetMsg(10329))
                        If Flag = 1 Then
                            list_flag.Text = MsgLoader.GetMsg(10328)
                        Else
                            list_flag.Text = MsgLoader.GetMsg(10329)
                        End If
                    End If

                    ' --------------------------TRASPARENZA------------------------------
                    lbl_trasp_campit.Text = MsgLoader.GetMsg(30007)
                    ' Transparency always starts on message 10253 at index 0, followed by the two
                    ' single-entity entries, whatever the selected entities hold.
                    list_trasp.Items.Add(MsgLoader.GetMsg(10253))
                    list_trasp.Items.Add(MsgLoader.GetMsg(30008))
                    list_trasp.Items.Add(MsgLoader.GetMsg(30009))
                    list_trasp.SelectedIndex = 0

                    ' --------------------------SFUMATURA------------------------------
                    lbl_sfum_grad.Text = "- - -"
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False

                    ' ---------------------------SCALA CAMPITURE---------------------------
                    lbl_scala_campit.Text = MsgLoader.GetMsg(30010)
                    ' Scale, text and font size show message 10253 whatever the entities hold. The
                    ' text box is also disabled. Only the font comes from the aggregated NomeFont.
                    txt_scala_campit.Text = MsgLoader.GetMsg(10253)

                    'TESTO - (non posso settare un nome estraneo a quelli dei font di windows...in caso di piu enti selez.)
                    txt_testo.Text = MsgLoader.GetMsg(10253)
                    txt_testo.Enabled = False

                    'TIPO & DIMENSIONE testo
                    If NomeFont = "[nnn]" Then
                        ' A NomeFont of "[nnn]" is the value for which the label falls back to
                        ' Arial and shows message 10253. Any other value is used as the family
                        ' name for the label's font and also shown as its text.
                        lbl_font.Font = New Font("Arial", 10)
                        lbl_font.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_font.Font = New Font(NomeFont, 10)
                        lbl_font.Text = NomeFont
                    End If
                    txt_dim_font.Text = MsgLoader.GetMsg(10253)

                    ' altezza 
                    lbl_h_testo_qt.Text = "- - -"
                    txt_dim_testo_qt.Enabled = False

                    ' rotazione testo 
                    lbl_rotaz_qt.Text = "- - -"
                    txt_rotaz_qt.Enabled = False

                    ' offset testo 1 
                    lbl_off2.Text = "- - -"
                    txt_off2.Enabled = False
                    ' offset testo 2
                    lbl_off1.Text = "- - -"
                    txt_off1.Enabled = False

                    'Posizione testo 
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False

                    ' decimali 
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False

                    ' Prefisso/Suffisso 
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"

                    ' The info text for type 10 is message 30012, the same as for one entity; the
                    ' count is appended after it at the end of the method.
                    lbl_info.Text = MsgLoader.GetMsg(30012)

                ' Axis groups use the line table and standard thickness as the first case does.
                ' The four alignment entries gain message 10253 as item 0, and that item is chosen
                ' whenever Orient is outside 1 to 4.
                Case 11
                    '-----------------PARTO DA asse

                    '------------------LAYER-----------------------------  
                    If Layer = -10 Then
                        lbl_layer.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_layer.Text = myLayerSel.Nome
                    End If

                    '-----------------COLORE------------------------     
                    If Colore = -10 Then
                        lbl_colore.Text = MsgLoader.GetMsg(10253)
                    ElseIf Colore = -1 Then
                        If Layer = -10 Then
                            lbl_colore.Text = MsgLoader.GetMsg(10253)
                        Else
                            lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayerSel.colore)
                            lbl_colore.Text = MsgLoader.GetMsg(10327)
                        End If
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEntSel.Colore)
                        lbl_colore.Text = myEntSel.Colore.ToString.Trim
                    End If

                    'TIPO LINEA
                    ListLinee.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 0 To myLineTable.GetCount - 1
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(I)
                        ListLinee.Items.Add(TmpTipo.Nome)
                    Next

                    If TipoLin = -10 Then
                        ListLinee.Items.Add(MsgLoader.GetMsg(10253))
                        ListLinee.Text = MsgLoader.GetMsg(10253)
                    ElseIf TipoLin = -1 Then
                        ListLinee.Text = MsgLoader.GetMsg(10327)
                    Else
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(TipoLin)
                        ListLinee.Text = TmpTipo.Nome
                    End If

                    'SPESSORE LINEE
                    list_spess.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Integer = 1 To 50
                        list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                    Next

                    If Spessore = -10 Then
                        list_spess.Items.Add(MsgLoader.GetMsg(10253))
                        list_spess.Text = MsgLoader.GetMsg(10253)
                    ElseIf Spessore = -1 Then
                        list_spess.Text = MsgLoader.GetMsg(10327)
                    Else
                        list_spess.SelectedIndex = Spessore
                    End If

                    'FLAG
                    lbl_flag.Text = MsgLoader.GetMsg(30013)
                    list_flag.Items.Add(MsgLoader.GetMsg(10253))
                    list_flag.Items.Add(MsgLoader.GetMsg(30014))
                    list_flag.Items.Add(MsgLoader.GetMsg(30015))
                    list_flag.Items.Add(MsgLoader.GetMsg(30016))
                    list_flag.Items.Add(MsgLoader.GetMsg(30017))
                    If Orient = 1 Then
                        list_flag.Text = MsgLoader.GetMsg(30014)
                    ElseIf Orient = 2 Then
                        list_flag.Text = MsgLoader.GetMsg(30015)
                    ElseIf Orient = 3 Then
                        list_flag.Text = MsgLoader.GetMsg(30016)
                    ElseIf Orient = 4 Then
                        list_flag.Text = MsgLoader.GetMsg(30017)
                    Else
                        list_flag.Text = MsgLoader.GetMsg(10253)
                    End If

                    'SCALACAMP TEXT QUOTA E' CAMP_SCALA_TEXT DA NRIEMPIRE NELL'ULTIMA 
                    lbl_scala_campit.Text = MsgLoader.GetMsg(30018)
                    ' Scale, text, font size and both offsets show message 10253 for axis groups.
                    ' Their captions are still set, so the fields look applicable even though no
                    ' shared value is shown.
                    txt_scala_campit.Text = MsgLoader.GetMsg(10253)

                    'TRASPARENZA CAMPITURA
                    lbl_trasp_campit.Text = "- - -"
                    list_trasp.Enabled = False
                    'SFUMATURA GRADAZIONE
                    lbl_sfum_grad.Text = "- - -"
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False


                    'TESTO
                    lbl_testo.Text = MsgLoader.GetMsg(30019)
                    txt_testo.Text = MsgLoader.GetMsg(10253)
                    txt_testo.Enabled = False

                    'TIPO & DIMENSIONE testo
                    If NomeFont = "[nnn]" Then
                        lbl_font.Font = New Font("Arial", 10)
                        lbl_font.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_font.Font = New Font(NomeFont, 10)
                        lbl_font.Text = NomeFont
                    End If
                    txt_dim_font.Text = MsgLoader.GetMsg(10253)

                    ' altezza 
                    lbl_h_testo_qt.Text = "- - -"
                    txt_dim_testo_qt.Enabled = False

                    ' rotazione testo 
                    lbl_rotaz_qt.Text = "- - -"
                    txt_rotaz_qt.Enabled = False

                    ' offset testo 1 
                    lbl_off1.Text = MsgLoader.GetMsg(30020)
                    txt_off1.Text = MsgLoader.GetMsg(10253)

                    ' offset testo 2
                    lbl_off2.Text = MsgLoader.GetMsg(30021)
                    txt_off2.Text = MsgLoader.GetMsg(10253)

                    'Posizione testo 
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False
                    ' decimali 
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False
                    ' Prefisso/Suffisso 
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"

                    lbl_info.Text = MsgLoader.GetMsg(30022)

                ' Type 12 groups show the aggregated scale, offsets and text height, each checked
                ' for -10. Decimals, rotation, free text, prefix and suffix always show message
                ' 10253, and the grid gets no rows.
                Case 12
                    ' --------------------------------------------------
                    ' ----------  QUOTATURE TESTUALI   -----------------
                    ' --------------------------------------------------

                    '--------------------------LAYER-----------------------------
                    If Layer = -10 Then
                        lbl_layer.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_layer.Text = myLayerSel.Nome
                    End If

                    '-----------------COLORE------------------------    
                    If Colore = -10 Then
                        lbl_colore.Text = MsgLoader.GetMsg(10253)
                    ElseIf Colore = -1 Then
                        If Layer = -10 Then
                            lbl_colore.Text = MsgLoader.GetMsg(10253)
                        Else
                            lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayerSel.colore)
                            lbl_colore.Text = MsgLoader.GetMsg(10327)
                        End If
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(Colore)
                        lbl_colore.Text = Colore.ToString.Trim
                    End If

                    'TIPO LINEA: riempio 
                    lbl_tl_title.Text = MsgLoader.GetMsg(30023)
                    ' A mixed TipoLin puts message 10253 first and selects it. Otherwise the seven
                    ' fixed entries are indexed by TipoLin directly, so only 0 to 6 are valid.
                    If TipoLin = -10 Then
                        ListLinee.Items.Add(MsgLoader.GetMsg(10253))
                        ListLinee.Items.Add(MsgLoader.GetMsg(10288))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30024))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30025))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30026))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30027))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30028))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30029))
                        ListLinee.SelectedIndex = 0
                    Else
                        ListLinee.Items.Add(MsgLoader.GetMsg(10288))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30024))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30025))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30026))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30027))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30028))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30029))
                        ListLinee.SelectedIndex = TipoLin
                    End If


                    'SPESSORE
                    list_spess.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 1 To 50
                        list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                    Next
                    If Spessore = -10 Then
                        list_spess.Items.Add(MsgLoader.GetMsg(10253))
                        list_spess.Text = MsgLoader.GetMsg(10253)
                    ElseIf Spessore = -1 Then
                        list_spess.Text = MsgLoader.GetMsg(10327)
                    Else
                        list_spess.SelectedIndex = Spessore
                    End If

                    'Flag
                    lbl_flag.Text = MsgLoader.GetMsg(30033)
                    ' The flag is again shown only through Text on an empty, disabled list. Values
                    ' other than -10, 1, 2 and 3 leave the text unset, and 3 is matched explicitly
                    ' here rather than being the default as in the single-entity case.
                    If Flag = -10 Then
                        list_flag.Text = MsgLoader.GetMsg(10253)
                    ElseIf Flag = 1 Then
                        list_flag.Text = MsgLoader.GetMsg(30030)
                    ElseIf Flag = 2 Then
                        list_flag.Text = MsgLoader.GetMsg(30031)
                    ElseIf Flag = 3 Then
                        list_flag.Text = MsgLoader.GetMsg(30032)
                    End If

                    list_flag.Enabled = False

                    ' TRASPARENZA CAMPITURE : riempio 
                    lbl_trasp_campit.Text = MsgLoader.GetMsg(30034)
                    list_trasp.Items.Add(MsgLoader.GetMsg(10253))
                    list_trasp.Items.Add(MsgLoader.GetMsg(30035))
                    list_trasp.Items.Add(MsgLoader.GetMsg(30036))
                    list_trasp.Items.Add(MsgLoader.GetMsg(30037))
                    list_trasp.Items.Add(MsgLoader.GetMsg(30038))
                    ' The transparency list puts message 10253 before the four entries and selects
                    ' it, so no shared transparency is shown.
                    list_trasp.SelectedIndex = 0

                    ' SCALA DELLE CAMPITURE
                    lbl_scala_campit.Text = MsgLoader.GetMsg(30039)
                    If ScalaCAm = -10 Then
                        txt_scala_campit.Text = MsgLoader.GetMsg(10253)
                    Else
                        ' The shared scale and offsets are written with ToString and a
                        ' comma-to-dot replacement rather than with MyOutFormat. Their decimals
                        ' therefore follow Single.ToString: 0.5 gives "0,5" or "0.5" depending on
                        ' the culture, and ends up as "0.5".
                        txt_scala_campit.Text = (ScalaCAm.ToString).Replace(",", ".").Trim
                    End If


                    'OFFSET X-Y------------------------------------------------------------
                    'Offset orizzontale: ok
                    'Offset verticale: ok
                    If OffX = -10 Then
                        txt_off1.Text = MsgLoader.GetMsg(10253)
                    Else
                        txt_off1.Text = (OffX.ToString).Replace(",", ".").Trim
                    End If

                    If OffY = -10 Then
                        txt_off2.Text = MsgLoader.GetMsg(10253)
                    Else
                        txt_off2.Text = (OffY.ToString).Replace(",", ".").Trim
                    End If

                    'Colore gradient: ok
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False

                    'Colore2 gradient: ok
                    lbl_sfum_grad.Text = "- - -"

                    ' altezza testo ,ok
                    If AltTesto = -10 Then
                        txt_dim_testo_qt.Text = MsgLoader.GetMsg(10253)
                    Else
                        ' A shared AltTesto is multiplied by 1000, like the single-entity height,
                        ' and formatted with "0.00", so 0.0035 becomes 3.5.
                        txt_dim_testo_qt.Text = var_global.MyOutFormat(AltTesto * 1000, "0.00", 0)
                    End If

                    ' decimali
                    txt_decimali_qt.Text = MsgLoader.GetMsg(10253)

                    ' rotazione testo
                    txt_rotaz_qt.Text = MsgLoader.GetMsg(10253)


                    ' Posizione testo 
                    list_pos_txt.Items.Add(MsgLoader.GetMsg(10253))
                    list_pos_txt.Items.Add(MsgLoader.GetMsg(30040))
                    list_pos_txt.Items.Add(MsgLoader.GetMsg(30041))
                    list_pos_txt.Items.Add(MsgLoader.GetMsg(30042))
                    ' The position list puts message 10253 before its three entries and selects
                    ' it, so no shared text position is shown.
                    list_pos_txt.SelectedIndex = 0


                    'TESTO 
                    lbl_testo.Text = MsgLoader.GetMsg(30043)
                    txt_testo.Text = MsgLoader.GetMsg(10253)
                    txt_testo.Enabled = False

                    ' Prefisso/Suffisso 
                    txt_prefisso_qt.Text = MsgLoader.GetMsg(10253)
                    ' Prefix and suffix both show message 10253, and their boxes stay enabled. The
                    ' free text box above is disabled.
                    txt_suffisso_qt.Text = MsgLoader.GetMsg(10253)

                    'TIPO & DIMENSIONE testo
                    If NomeFont = "[nnn]" Then
                        lbl_font.Font = New Font("Arial", 10)
                        lbl_font.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_font.Font = New Font(NomeFont, 10)
                        lbl_font.Text = NomeFont
                    End If
                    lbl_dim_font.Text = "- - -"
                    txt_dim_font.Enabled = False

                    '-------------PER LE QUOTATURE NON GESTISCO LE CORDINAATE POICHE T COME FARLI SEGNATE?
                    lbl_info.Text = MsgLoader.GetMsg(30045)

                ' Type 13 groups match axis groups: line table, standard thickness, the five-entry
                ' flag list driven by Orient, and message 10253 for scale, text, font size and
                ' both offsets.
                Case 13
                    'CASO FUNZIONE PARTO DA FUNZIONE
                    ' --------------------------------------------------
                    ' ----------  FUNZIONI DI CAMPITURA ----------------
                    ' --------------------------------------------------

                    '--------------------------LAYER-----------------------------
                    If Layer = -10 Then
                        lbl_layer.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_layer.Text = myLayerSel.Nome
                    End If

                    '-----------------COLORE------------------------    
                    If Colore = -10 Then
                        lbl_colore.Text = MsgLoader.GetMsg(10253)
                    ElseIf Colore = -1 Then
                        If Layer = -10 Then
                            lbl_colore.Text = MsgLoader.GetMsg(10253)
                        Else
                            lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayerSel.colore)
                            lbl_colore.Text = MsgLoader.GetMsg(10327)
                        End If
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEntSel.Colore)
                        lbl_colore.Text = myEntSel.Colore.ToString.Trim
                    End If

                    'TIPO LINEA
                    ListLinee.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 0 To myLineTable.GetCount - 1
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(I)
                        ListLinee.Items.Add(TmpTipo.Nome)
                    Next

                    If TipoLin = -10 Then
                        ListLinee.Items.Add(MsgLoader.GetMsg(10253))
                        ListLinee.Text = MsgLoader.GetMsg(10253)
                    ElseIf TipoLin = -1 Then
                        ListLinee.Text = MsgLoader.GetMsg(10327)
                    Else
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(TipoLin)
                        ListLinee.Text = TmpTipo.Nome
                    End If

                    'SPESSORE LINEE
                    list_spess.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Integer = 1 To 50
                        list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                    Next

                    If Spessore = -10 Then
                        list_spess.Items.Add(MsgLoader.GetMsg(10253))
                        list_spess.Text = MsgLoader.GetMsg(10253)
                    ElseIf Spessore = -1 Then
                        list_spess.Text = MsgLoader.GetMsg(10327)
                    Else
                        list_spess.SelectedIndex = Spessore
                    End If

                    'FLAG
                    lbl_flag.Text = MsgLoader.GetMsg(30013)
                    list_flag.Items.Add(MsgLoader.GetMsg(10253))
                    list_flag.Items.Add(MsgLoader.GetMsg(30014))
                    list_flag.Items.Add(MsgLoader.GetMsg(30015))
                    list_flag.Items.Add(MsgLoader.GetMsg(30016))
                    list_flag.Items.Add(MsgLoader.GetMsg(30017))
                    ' Orient outside 1 to 4 shows message 10253. Its item was added first, so
                    ' setting Text selects index 0.
                    If Orient = 1 Then
                        list_flag.Text = MsgLoader.GetMsg(30014)
                    ElseIf Orient = 2 Then
                        list_flag.Text = MsgLoader.GetMsg(30015)
                    ElseIf Orient = 3 Then
                        list_flag.Text = MsgLoader.GetMsg(30016)
                    ElseIf Orient = 4 Then
                        list_flag.Text = MsgLoader.GetMsg(30017)
                    Else
                        list_flag.Text = MsgLoader.GetMsg(10253)
                    End If

                    'SCALA CAMPITURA
                    lbl_scala_campit.Text = MsgLoader.GetMsg(30018)
                    txt_scala_campit.Text = MsgLoader.GetMsg(10253)

                    lbl_trasp_campit.Text = "- - -"
                    list_trasp.Enabled = False
                    lbl_sfum_grad.Text = "- - -"
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False


                    'TESTO
                    lbl_testo.Text = MsgLoader.GetMsg(30019)
                    txt_testo.Text = MsgLoader.GetMsg(10253)
                    txt_testo.Enabled = False

                    'TIPO & DIMENSIONE testo
                    If NomeFont = "[nnn]" Then
                        lbl_font.Font = New Font("Arial", 10)
                        lbl_font.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_font.Font = New Font(NomeFont, 10)
                        lbl_font.Text = NomeFont
                    End If
                    txt_dim_font.Text = MsgLoader.GetMsg(10253)

                    ' altezza 
                    lbl_h_testo_qt.Text = "- - -"
                    txt_dim_testo_qt.Enabled = False

                    ' rotazione testo 
                    lbl_rotaz_qt.Text = "- - -"
                    txt_rotaz_qt.Enabled = False

                    ' offset testo 1 
                    lbl_off1.Text = MsgLoader.GetMsg(30020)
                    txt_off1.Text = MsgLoader.GetMsg(10253)

                    ' offset testo 2
                    lbl_off2.Text = MsgLoader.GetMsg(30021)
                    txt_off2.Text = MsgLoader.GetMsg(10253)

                    'Posizione testo 
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False

                    ' decimali 
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False

                    ' Prefisso/Suffisso 
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"

                    lbl_info.Text = MsgLoader.GetMsg(30046)

                ' Type 14 groups get the five fixed line entries, with message 10253 first when
                ' TipoLin is -10. Scale and text height come from ScalaCAm and AltTesto, and the
                ' text shows message 10253.
                Case 14
                    ' ------------------------------------------
                    ' ----------  FIGURE TECNICHE   -----------
                    ' ------------------------------------------

                    '--------------------------LAYER-----------------------------
                    If Layer = -10 Then
                        lbl_layer.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_layer.Text = myLayerSel.Nome
                    End If

                    '-----------------COLORE------------------------    
                    If Colore = -10 Then
                        lbl_colore.Text = MsgLoader.GetMsg(10253)
                    ElseIf Colore = -1 Then
                        If Layer = -10 Then
                            lbl_colore.Text = MsgLoader.GetMsg(10253)
                        Else
                            lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayerSel.colore)
                            lbl_colore.Text = MsgLoader.GetMsg(10327)
                        End If
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(Colore)
                        lbl_colore.Text = Colore.ToString.Trim
                    End If

                    'TIPO LINEA
                    lbl_tl_title.Text = MsgLoader.GetMsg(30047)
                    If TipoLin = -10 Then
                        ListLinee.Items.Add(MsgLoader.GetMsg(10253))
                        ListLinee.Items.Add(MsgLoader.GetMsg(10288))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30048))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30049))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30050))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30051))
                        ListLinee.SelectedIndex = 0
                    Else
                        ListLinee.Items.Add(MsgLoader.GetMsg(10288))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30048))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30049))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30050))
                        ListLinee.Items.Add(MsgLoader.GetMsg(30051))
                        ' With a shared TipoLin the five entries are indexed directly, so only 0
                        ' to 4 are valid here.
                        ListLinee.SelectedIndex = TipoLin
                    End If

                    'SPESSORE
                    list_spess.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 1 To 50
                        list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                    Next
                    If Spessore = -10 Then
                        list_spess.Items.Add(MsgLoader.GetMsg(10253))
                        list_spess.Text = MsgLoader.GetMsg(10253)
                    ElseIf Spessore = -1 Then
                        list_spess.Text = MsgLoader.GetMsg(10327)
                    Else
                        list_spess.SelectedIndex = Spessore
                    End If

                    'Flag
                    list_flag.Enabled = False
                    lbl_flag.Text = "- - -"

                    lbl_trasp_campit.Text = "- - -"
                    list_trasp.Enabled = False
                    'SCALA CAMPITURA
                    lbl_scala_campit.Text = MsgLoader.GetMsg(30039)
                    ' ScalaCAm -10 shows message 10253; otherwise the value is written with
                    ' ToString and a dot decimal separator, as for type 12 groups.
                    If ScalaCAm = -10 Then
                        txt_scala_campit.Text = MsgLoader.GetMsg(10253)
                    Else
                        txt_scala_campit.Text = (ScalaCAm.ToString).Replace(",", ".").Trim
                    End If
                    'OFFSET X-Y
                    txt_off1.Enabled = False
                    txt_off2.Enabled = False
                    lbl_off1.Text = "- - -"
                    lbl_off2.Text = "- - -"
                    'Colore gradient
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False
                    'Colore2 gradient
                    lbl_sfum_grad.Text = "- - -"
                    ' altezza testo
                    If AltTesto = -10 Then
                        txt_dim_testo_qt.Text = MsgLoader.GetMsg(10253)
                    Else
                        txt_dim_testo_qt.Text = var_global.MyOutFormat(AltTesto * 1000, "0.00", 0)
                    End If
                    ' decimali
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False
                    ' rotazione testo
                    txt_rotaz_qt.Enabled = False
                    lbl_rotaz_qt.Text = "- - -"
                    'Posizione testo 
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False
                    'TESTO 
                    lbl_testo.Text = MsgLoader.GetMsg(30044)
                    txt_testo.Text = MsgLoader.GetMsg(10253)
                    txt_testo.Enabled = False
                    'TIPO & DIMENSIONE testo
                    If NomeFont = "[nnn]" Then
                        lbl_font.Font = New Font("Arial", 10)
                        lbl_font.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_font.Font = New Font(NomeFont, 10)
                        lbl_font.Text = NomeFont
                    End If
                    lbl_dim_font.Text = "- - -"
                    txt_dim_font.Enabled = False
                    'Prefisso-Suffisso
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False

                    lbl_info.Text = MsgLoader.GetMsg(30052)

                ' Type 15 groups get standard line and thickness lists, no flag or scale, and
                ' message 10253 for text, font size and both offsets.
                Case 15
                    ' --------------------------------------------------
                    ' ----------  ANNOTAZIONI TESTUALI   ---------------
                    ' --------------------------------------------------

                    '--------------------------LAYER-----------------------------
                    If Layer = -10 Then
                        lbl_layer.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_layer.Text = myLayerSel.Nome
                    End If

                    '-----------------COLORE------------------------    
                    If Colore = -10 Then
                        lbl_colore.Text = MsgLoader.GetMsg(10253)
                    ElseIf Colore = -1 Then
                        If Layer = -10 Then
                            lbl_colore.Text = MsgLoader.GetMsg(10253)
                        Else
                            lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myLayerSel.colore)
                            lbl_colore.Text = MsgLoader.GetMsg(10327)
                        End If
                    Else
                        lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(myEntSel.Colore)
                        lbl_colore.Text = myEntSel.Colore.ToString.Trim
                    End If

                    'TIPO LINEA
                    ListLinee.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 0 To myLineTable.GetCount - 1
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(I)
                        ListLinee.Items.Add(TmpTipo.Nome)
                    Next

                    ' A TipoLin of -10 adds message 10253 as the last item and selects it; -1
                    ' selects item 0, and other values select the table name.
                    If TipoLin = -10 Then
                        ListLinee.Items.Add(MsgLoader.GetMsg(10253))
                        ListLinee.Text = MsgLoader.GetMsg(10253)
                    ElseIf TipoLin = -1 Then
                        ListLinee.Text = MsgLoader.GetMsg(10327)
                    Else
                        Dim TmpTipo As CubeDoc.Types.TipoLinea = myLineTable.LineTypeByIndex(TipoLin)
                        ListLinee.Text = TmpTipo.Nome
                    End If

                    'SPESSORE LINEE
                    list_spess.Items.Add(MsgLoader.GetMsg(10327))
                    For I As Short = 1 To 50
                        list_spess.Items.Add(var_global.MyOutFormat(I / 10, "0.00", 0))
                    Next
                    If Spessore = -10 Then
                        list_spess.Items.Add(MsgLoader.GetMsg(10253))
                        list_spess.Text = MsgLoader.GetMsg(10253)
                    ElseIf Spessore = -1 Then
                        list_spess.Text = MsgLoader.GetMsg(10327)
                    Else
                        list_spess.SelectedIndex = Spessore
                    End If

                    'Flag
                    lbl_flag.Text = "- - -"
                    list_flag.Enabled = False

                    'SCALA CAMPITURA
                    lbl_scala_campit.Text = "- - -"
                    txt_scala_campit.Enabled = False

                    lbl_trasp_campit.Text = "- - -"
                    list_trasp.Enabled = False
                    lbl_sfum_grad.Text = "- - -"
                    lbl_colore_grad.Enabled = False
                    btn_sel_colore_grad.Enabled = False

                    'TESTO
                    lbl_testo.Text = MsgLoader.GetMsg(30053)
                    txt_testo.Text = MsgLoader.GetMsg(10253)
                    txt_testo.Enabled = False

                    'TIPO & DIMENSIONE testo
                    If NomeFont = "[nnn]" Then
                        lbl_font.Font = New Font("Arial", 10)
                        lbl_font.Text = MsgLoader.GetMsg(10253)
                    Else
                        lbl_font.Font = New Font(NomeFont, 10)
                        lbl_font.Text = NomeFont
                    End If
                    txt_dim_font.Text = MsgLoader.GetMsg(10253)

                    ' altezza 
                    lbl_h_testo_qt.Text = "- - -"
                    txt_dim_testo_qt.Enabled = False

                    ' rotazione testo 
                    lbl_rotaz_qt.Text = "- - -"
                    txt_rotaz_qt.Enabled = False

                    ' offset testo 1 
                    lbl_off1.Text = MsgLoader.GetMsg(30020)
                    txt_off1.Text = MsgLoader.GetMsg(10253)

                    ' offset testo 2
                    lbl_off2.Text = MsgLoader.GetMsg(30021)
                    txt_off2.Text = MsgLoader.GetMsg(10253)

                    'Posizione testo 
                    lbl_pos_txt_qt.Text = "- - -"
                    list_pos_txt.Enabled = False

                    ' decimali 
                    lbl_decimali_qt.Text = "- - -"
                    txt_decimali_qt.Enabled = False

                    ' Prefisso/Suffisso 
                    txt_prefisso_qt.Enabled = False
                    txt_suffisso_qt.Enabled = False
                    lbl_prefisso_qt.Text = "- - -"
                    lbl_suffisso_qt.Text = "- - -"

                    lbl_info.Text = MsgLoader.GetMsg(30054)
            End Select

            'In ogni caso W disable 
            'Coordinate
            lbl_coordinate.Text = "- - -"
            ' This runs after every typed group case, including a Tipo that matches no Case, so
            ' the grid is always disabled for multiple selections.
            DataGridCoord.Enabled = False
        End If

        ' This runs only for multiple selections, because single ones exit earlier. It appends a
        ' line break, message 30055, the count and message 30056 to the info text set by the case;
        ' Num 3 adds "<30055> 3 <30056>" on a new line. No case sets lbl_info for Tipo -10, so the
        ' count is then appended to whatever the label already held.
        lbl_info.Text = lbl_info.Text + vbCrLf & MsgLoader.GetMsg(30055) & " " & Num.ToString.Trim & " " & MsgLoader.GetMsg(30056)

    End Sub


End Class
