' Edits the properties of the selected topographic points through the frm_propPto dialog, as one
' step of a command state machine driven by the shared VarCmdS, StriCmd and VarCmdOpDef. When
' VarCmdS is 1 the call only passes the command on to point selection. When VarCmdS is 2 and the
' command matches message 601, AnalizzaSelezionePuntiTopo summarises the selection and the dialog
' is filled from it. After confirmation the dialog values are written back to every selected named
' point, with undo data recorded first. The dialog uses -10 or "[xxx]" for "values differ / leave
' unchanged" and -1 for "use the layer colour".
Imports CubeADriver
Imports AppShared.GlobalColorTable

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' The routine expects VarCmdS to be 1 (select points) or 2 (edit the selection with command
    ''' 601); other values fall through to the final reset.
    ''' </summary>
    Private Sub PropPtoTopo(Optional ByVal StriCmd As String = "")
        Dim TipoEx As Integer, PtoEx As Integer, DimFont As Single, DimSimb As Single
        Dim StyleSimb As Short, ColSimb As Short, ColTxt As Short
        Dim layer As Short, idLibretto As Short, RotSimb As Single
        Dim etichetta, nome_fontestile, nome_codice, testo_codice As String
        Dim QuotaT As Double
        Dim activeDoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = activeDoc.GetLayers()
        Dim PuntiTopo As CubeDoc.CubePuntiTopo = activeDoc.GetPuntiTopo()
        Dim EntDisP As CubeDoc.CubeEntDisPianta = activeDoc.GetEntDisPianta()
        Dim semplice As Boolean 'se true indica che il punto è semplice
        Dim NumRec As Integer, CoordOld As CubeDoc.Types.co3d, TempString As String
        Dim Modificato As Boolean = False
        Dim testo_flag_semplice As String = ""
        Dim idx As Short

        nome_fontestile = ""
        etichetta = ""
        nome_codice = ""
        testo_codice = ""

        'definizione codice per punto semplice e funzioni connesse

        If VarCmdS = 1 Then
            ' Returns right away, so the reset calls at the end are skipped while points are still
            ' being selected.
            SelezionePuntiTopo(StriCmd)
            Exit Sub
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If (ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D) AndAlso Not SelezioneAttiva(2) Then
                ' Without a selection in plan or 3D view, VarCmdS is stepped back by one so the
                ' command returns to the selection stage.
                MessageBox.Show(MsgLoader.GetMsg(1396), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS = VarCmdS - 1
                Exit Sub
            End If
            ' Fills the ByRef arguments with a summary of the selection. TipoEx 0 means nothing to
            ' edit, 1 means every selected point shares the same values, and anything else means
            ' the values differ. PtoEx is the index of a representative point. Fields that differ
            ' come back as -10 or "[xxx]".
            AnalizzaSelezionePuntiTopo(TipoEx, PtoEx, nome_fontestile, StyleSimb, nome_codice, testo_codice, ColSimb, ColTxt, layer, DimFont, etichetta, DimSimb, RotSimb, idLibretto)
            ' Jumping to ee skips ResettaComandi and ResetSelezione as well.
            If TipoEx = 0 Then GoTo ee
            Dim SimbPto As New PtiTopo
            SimbPto.LoadSimboli()
            Dim tmpstr As String
            Dim PuntoModificato As Boolean 'se true indica che per lo meno un punto è effettivamente cambiato dopo la conferma di modifica
            Dim FlagModifica As Boolean
            If TipoEx = 1 Then 'punto (singolo o multiplo uguale)
                Dim Pto As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(PtoEx)
                Dim lay As CubeDoc.Types.Layer = layers.LayerByIndex(Pto.layer)
                frm_propPto.txt_nome_punto.Text = Pto.Nome
                frm_propPto.lbl_font.Text = nome_fontestile

                ' Values above 100 are custom symbols with id StyleSimb-100, listed after the 16
                ' built-in entries. For example, 103 gives id 3, and if idxSimbByid(3) returns 2
                ' the list index is 17.
                If StyleSimb > 100 Then
                    frm_propPto.ListSimboli.SelectedIndex = (SimbPto.idxSimbByid(StyleSimb - 100) + 15)
                Else
                    frm_propPto.ListSimboli.SelectedIndex = StyleSimb
                End If

                frm_propPto.txt_informazione.Text = nome_codice

                frm_propPto.list_code.Text = testo_codice

                ' A colour of -1 means the point follows its layer, so the swatch shows the layer
                ' colour and message 567 instead of a number.
                If Pto.ColoreSimb = -1 Then
                    frm_propPto.lbl_colore_simb.BackColor = GlobalColorTable.ColorTable(lay.colore)
                    frm_propPto.lbl_colore_simb.Text = MsgLoader.GetMsg(567)
                Else
                    frm_propPto.lbl_colore_simb.BackColor = GlobalColorTable.ColorTable(Pto.ColoreSimb)
                    frm_propPto.lbl_colore_simb.Text = Pto.ColoreSimb.ToString.Trim
                End If

                If Pto.ColoreTxt = -1 Then
                    frm_propPto.lbl_colore.BackColor = GlobalColorTable.ColorTable(lay.colore)
                    frm_propPto.lbl_colore.Text = MsgLoader.GetMsg(567)
                Else
                    frm_propPto.lbl_colore.BackColor = GlobalColorTable.ColorTable(Pto.ColoreTxt)
                    If Pto.ColoreTxt = 7 Then
                        frm_propPto.lbl_colore.ForeColor = GlobalColorTable.ColorTable(255)
                    End If
                    frm_propPto.lbl_colore.Text = Pto.ColoreTxt.ToString.Trim
                End If

                frm_propPto.lbl_layer.Text = lay.Nome
                frm_propPto.txt_dim_font.Text = MyOutFormat(DimFont, dec_mis, 0)

                ' The stored label uses the tokens [nome], [descrizione], [codice] and [quota].
                ' These are shown as localised words and mapped back on save. The text shown here
                ' is kept in testo_flag_semplice for the later comparison.
                testo_flag_semplice = etichetta.Replace("[nome]", MsgLoader.GetMsg(10265))
                testo_flag_semplice = testo_flag_semplice.Replace("[descrizione]", MsgLoader.GetMsg(10267))
                testo_flag_semplice = testo_flag_semplice.Replace("[codice]", MsgLoader.GetMsg(10268))
                testo_flag_semplice = testo_flag_semplice.Replace("[quota]", MsgLoader.GetMsg(10266))
                frm_propPto.txt_etichetta.Text = testo_flag_semplice

                frm_propPto.txt_dim_simb.Text = MyOutFormat(DimSimb, dec_mis, 0)
                frm_propPto.txt_rotaz_simb.Text = MyOutFormat(RadToUAng(RotSimb), dec_ang, 0)

                Dim nome_file As String = IO.Path.GetFileName(Pto.Risorsa)
                frm_propPto.lbl_risorsa.Text = nome_file

                frm_propPto.txt_offsetx.Text = MyOutFormat(Pto.OffsetX, dec_coord, 0)
                frm_propPto.txt_offsety.Text = MyOutFormat(Pto.OffsetY, dec_coord, 0)

                frm_propPto.txt_sqmx.Text = MyOutFormat(Pto.sqmX, dec_scarti, 0)
                frm_propPto.txt_sqmy.Text = MyOutFormat(Pto.sqmY, dec_scarti, 0)
                frm_propPto.txt_sqmz.Text = MyOutFormat(Pto.sqmZ, dec_scarti, 0)

                frm_propPto.txt_coord_x.Text = MyOutFormat(Pto.Pos.x, dec_coord, 0)
                frm_propPto.txt_coord_y.Text = MyOutFormat(Pto.Pos.y, dec_coord, 0)
                frm_propPto.txt_coord_z.Text = MyOutFormat(Pto.Pos.z, dec_quota, 0)

                'selezione libretto
                If idLibretto > 0 Then
                    ' The measurement book title is looked up only for point types 1, 2 and 3. For
                    ' other types the label keeps whatever text it already had.
                    Select Case Pto.Tipo
                        Case 1, 2, 3
                            For idx = 1 To LibrettiMisure.GetUpperBound(0)
                                If LibrettiMisure(idx).idLibretto = idLibretto Then
                                    frm_propPto.lbl_libretto.Text = LibrettiMisure(idx).Titolo
                                    Exit For
                                End If
                            Next
                    End Select
                Else
                    frm_propPto.lbl_libretto.Text = MsgLoader.GetMsg(212)   'indifferente
                End If
            Else    'punto multiplo

                ' This representative point supplies only the explicit colours, which are read
                ' from it when all selected points share them.
                Dim PtoTopo As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(PtoEx)

                ' With several differing points, name and coordinates cannot be edited. Disabled
                ' boxes are later skipped by the rename and coordinate steps.
                frm_propPto.txt_nome_punto.Text = "- - -"
                frm_propPto.txt_nome_punto.Enabled = False

                frm_propPto.txt_coord_x.Text = "- - -"
                frm_propPto.txt_coord_x.Enabled = False

                frm_propPto.txt_coord_y.Text = "- - -"
                frm_propPto.txt_coord_y.Enabled = False

                frm_propPto.txt_coord_z.Text = "- - -"
                frm_propPto.txt_coord_z.Enabled = False

                If nome_fontestile = "[xxx]" Then
                    frm_propPto.lbl_font.Text = MsgLoader.GetMsg(650)
                Else
                    frm_propPto.lbl_font.Text = nome_fontestile
                End If


                ' -10 means the symbols differ, so an extra list entry with message 650 is added
                ' and selected. On save, that entry is recognised by its text and skipped.
                If StyleSimb = -10 Then
                    frm_propPto.ListSimboli.Items.Add(MsgLoader.GetMsg(650))
                    frm_propPto.ListSimboli.SelectedIndex = frm_propPto.ListSimboli.Items.Count - 1
                ElseIf StyleSimb > 100 Then
                    frm_propPto.ListSimboli.SelectedIndex = (SimbPto.idxSimbByid(StyleSimb - 100) + 15)
                Else
                    frm_propPto.ListSimboli.SelectedIndex = StyleSimb
                End If

                If nome_codice = "[xxx]" Then
                    frm_propPto.txt_informazione.Text = MsgLoader.GetMsg(650)
                Else
                    frm_propPto.txt_informazione.Text = nome_codice
                End If

                If testo_codice = "[xxx]" Then
                    frm_propPto.list_code.Text = MsgLoader.GetMsg(650)
                Else
                    frm_propPto.list_code.Text = testo_codice
                End If


                If ColSimb = -10 Then
                    frm_propPto.lbl_colore_simb.Text = MsgLoader.GetMsg(650)
                ElseIf ColSimb = -1 Then
                    ' A layer colour cannot be shown when the layers themselves differ (layer =
                    ' -10).
                    If layer = -10 Then
                        frm_propPto.lbl_colore_simb.Text = MsgLoader.GetMsg(650)
                    Else
                        Dim lay As CubeDoc.Types.Layer = layers.LayerByIndex(layer)
                        frm_propPto.lbl_colore_simb.BackColor = GlobalColorTable.ColorTable(lay.colore)
                        frm_propPto.lbl_colore_simb.Text = MsgLoader.GetMsg(567)
                    End If
                Else
                    frm_propPto.lbl_colore_simb.BackColor = GlobalColorTable.ColorTable(PtoTopo.ColoreSimb)
                    frm_propPto.lbl_colore_simb.Text = PtoTopo.ColoreSimb.ToString.Trim
                End If

                If ColTxt = -10 Then
                    frm_propPto.lbl_colore.Text = MsgLoader.GetMsg(650)
                ElseIf ColTxt = -1 Then
                    If layer = -10 Then
                        frm_propPto.lbl_colore.Text = MsgLoader.GetMsg(650)
                    Else
                        Dim lay As CubeDoc.Types.Layer = layers.LayerByIndex(layer)
                        frm_propPto.lbl_colore.BackColor = GlobalColorTable.ColorTable(lay.colore)
                        frm_propPto.lbl_colore.Text = MsgLoader.GetMsg(567)
                    End If
                Else
                    frm_propPto.lbl_colore.BackColor = GlobalColorTable.ColorTable(PtoTopo.ColoreTxt)
                    frm_propPto.lbl_colore.Text = PtoTopo.ColoreTxt.ToString.Trim
                End If

                If layer = -10 Then
                    frm_propPto.lbl_layer.Text = MsgLoader.GetMsg(650)
                Else
                    Dim lay As CubeDoc.Types.Layer = layers.LayerByIndex(layer)
                    frm_propPto.lbl_layer.Text = lay.Nome
                End If
                If DimFont = -10 Then
                    frm_propPto.txt_dim_font.Text = MsgLoader.GetMsg(650)
                Else
                    frm_propPto.txt_dim_font.Text = MyOutFormat(DimFont, dec_mis, 0)
                End If

                If etichetta = "[xxx]" Then
                    frm_propPto.txt_etichetta.Text = MsgLoader.GetMsg(650)
                Else
                    ' When all labels agree, this mode shows message 10265 rather than the shared
                    ' label text.
                    frm_propPto.txt_etichetta.Text = MsgLoader.GetMsg(10265)
                End If

                If DimSimb = -10 Then
                    frm_propPto.txt_dim_simb.Text = MsgLoader.GetMsg(650)
                Else
                    frm_propPto.txt_dim_simb.Text = MyOutFormat(DimSimb, dec_mis, 0)
                End If

                If RotSimb = -10 Then
                    frm_propPto.txt_rotaz_simb.Text = MsgLoader.GetMsg(650)
                Else
                    frm_propPto.txt_rotaz_simb.Text = MyOutFormat(RadToUAng(RotSimb), dec_ang, 0)
                End If

                frm_propPto.lbl_risorsa.Text = "- - -"
                frm_propPto.btn_sel_risorsa.Enabled = False
                frm_propPto.btnCancRisorsa.Enabled = False
                frm_propPto.btnEditRisorsa.Enabled = False

                'selezione libretto
                If idLibretto > 0 Then
                    For idx = 1 To LibrettiMisure.GetUpperBound(0)
                        If LibrettiMisure(idx).idLibretto = idLibretto Then
                            frm_propPto.lbl_libretto.Text = LibrettiMisure(idx).Titolo
                            Exit For
                        End If
                    Next
                ElseIf idLibretto = 0 Then
                    frm_propPto.lbl_libretto.Text = MsgLoader.GetMsg(212)   'indifferente
                Else
                    frm_propPto.lbl_libretto.Text = MsgLoader.GetMsg(650) 'lascia invariato
                End If

                frm_propPto.txt_offsetx.Text = MsgLoader.GetMsg(650)
                frm_propPto.txt_offsety.Text = MsgLoader.GetMsg(650)

                frm_propPto.txt_sqmx.Text = MsgLoader.GetMsg(650)
                frm_propPto.txt_sqmy.Text = MsgLoader.GetMsg(650)
                frm_propPto.txt_sqmz.Text = MsgLoader.GetMsg(650)

            End If
            frm_propPto.lbl_info.Text = MsgLoader.GetMsg(651) & " " & TipoEx.ToString.Trim
            frm_propPto.ShowDialog()

            ' Annulla is a shared flag. It is cleared here so the next run starts clean, the
            ' dialog is disposed, and the command returns to selection state 1 with command 601 as
            ' default.
            If Annulla Then
                Annulla = False
                frm_propPto.Close() 'PulisciSchermo
                frm_propPto.Dispose()
                LblIstruz.Text = MsgLoader.GetMsg(652)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                ResettaComandi()
                ResetSelezione()
                SimbPto = Nothing
                Exit Sub
            End If

            'MODIFICA PUNTO SINGOLO

            If frm_propPto.lbl_layer.Text = MsgLoader.GetMsg(10253) Then   '["invariato"]
                layer = -10
            Else
                ' A name that LayerByName does not find (-1) becomes -10, so the point layers are
                ' left as they were.
                layer = LayerByName(frm_propPto.lbl_layer.Text, False)
                If layer = -1 Then layer = -10
            End If

            'colore simb
            If frm_propPto.lbl_colore_simb.Text = MsgLoader.GetMsg(10253) Then   '["invariato"]
                ColSimb = -10
            ElseIf frm_propPto.lbl_colore_simb.Text = MsgLoader.GetMsg(567) Then '["layer"]
                ColSimb = -1
            Else
                Try
                    ' If the label text is not a number, the conversion fails and ColSimb keeps
                    ' the value from AnalizzaSelezionePuntiTopo.
                    ColSimb = Convert.ToInt16(frm_propPto.lbl_colore_simb.Text)
                Catch ex As Exception
                End Try
            End If

            'colore testo

            If frm_propPto.lbl_colore.Text = MsgLoader.GetMsg(10253) Then   '["invariato"]
                ColTxt = -10
            ElseIf frm_propPto.lbl_colore.Text = MsgLoader.GetMsg(567) Then '["layer"]
                ColTxt = -1
            Else
                Try
                    ColTxt = Convert.ToInt16(frm_propPto.lbl_colore.Text)
                Catch ex As Exception
                End Try
            End If

            ' Opens an undo block: type code 31, the current view, then 4 bytes reserved. The
            ' reserved bytes are later overwritten, through a seek to offset 4 from the start,
            ' with the record count NumRec.
            ReindirFileUndo()
            MemUndo.Write(Convert.ToInt16(31))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Seek(4, IO.SeekOrigin.Current)
            NumRec = 0
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            'CONTROLLO SE CI SONO PTI MULTIPLI CON NOMI IDENTICI
            PuntoModificato = False
            FlagModifica = False
            Dim punto_topo As CubeDoc.CubePuntoTopo


            ' Points are 1-based, and only selected points with a non-empty name are changed.
            For ii As Integer = 1 To PuntiTopo.GetCount()
                punto_topo = PuntiTopo.PointByIndex(ii)
                If punto_topo.Sel And punto_topo.Nome <> "" Then
                    ' A previous point that moved CAD entities closed the undo stream. A fresh
                    ' block with a reset count is therefore opened before this point's data is
                    ' recorded.
                    If Modificato Then
                        Modificato = False
                        ReindirFileUndo()
                        MemUndo.Write(Convert.ToInt16(31))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Seek(4, IO.SeekOrigin.Current)
                        NumRec = 0
                    End If
                    ' Recorded before any change so this point's current state can be restored.
                    MemorizzaDatiUndoPuntiTopo(NumRec, punto_topo, ii)

                    If frm_propPto.txt_nome_punto.Enabled AndAlso frm_propPto.txt_nome_punto.Text.Trim <> "" Then
                        TempString = frm_propPto.txt_nome_punto.Text.Trim
                        ' The rename happens only if no other point in the same book already has
                        ' the new name. Contours and images are renamed first because they are
                        ' matched on the old name still stored in punto_topo.Nome.
                        If Not PuntoEsistente(TempString, punto_topo.idLibretto, PtoEx) Then
                            RinominaPuntoSuContorni(punto_topo.idLibretto, punto_topo.Nome, TempString)
                            RinominaPuntoSuImmagini(punto_topo, punto_topo.Nome, TempString)
                            punto_topo.Nome = TempString
                        Else
                            MessageBox.Show(MsgLoader.GetMsg(654), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If

                    ' Message 650 or a blank box leaves the description as is, so this box cannot
                    ' clear it. The code field below follows the same rule.
                    If frm_propPto.txt_informazione.Text <> MsgLoader.GetMsg(650) And frm_propPto.txt_informazione.Text.Trim <> "" Then
                        punto_topo.Descrizione = frm_propPto.txt_informazione.Text
                    End If

                    If frm_propPto.list_code.Text <> MsgLoader.GetMsg(650) And frm_propPto.list_code.Text.Trim <> "" Then
                        punto_topo.Code = frm_propPto.list_code.Text

                    End If

                    ' A point counts as moved only when some axis differs from the box by more
                    ' than the Teta tolerance. Each enabled, non-empty axis then rebuilds Pos with
                    ' just that component replaced.
                    If Math.Abs(punto_topo.Pos.x - Val(frm_propPto.txt_coord_x.Text)) > Teta Or Math.Abs(punto_topo.Pos.y - Val(frm_propPto.txt_coord_y.Text)) > Teta Or Math.Abs(punto_topo.Pos.z - Val(frm_propPto.txt_coord_z.Text)) > Teta Then
                        CoordOld = punto_topo.Pos 'memorizzo il vecchio punto
                        If frm_propPto.txt_coord_x.Enabled Then
                            If frm_propPto.txt_coord_x.Text.Trim <> "" Then
                                punto_topo.Pos = New CubeDoc.Types.co3d(Val(frm_propPto.txt_coord_x.Text), punto_topo.Pos.y, punto_topo.Pos.z)
                            End If
                        End If
                        If frm_propPto.txt_coord_y.Enabled Then
                            If frm_propPto.txt_coord_y.Text.Trim <> "" Then
                                punto_topo.Pos = New CubeDoc.Types.co3d(punto_topo.Pos.x, Val(frm_propPto.txt_coord_y.Text), punto_topo.Pos.z)
                            End If
                        End If
                        If frm_propPto.txt_coord_z.Enabled Then
                            If frm_propPto.txt_coord_z.Text.Trim <> "" Then
                                punto_topo.Pos = New CubeDoc.Types.co3d(punto_topo.Pos.x, punto_topo.Pos.y, Val(frm_propPto.txt_coord_z.Text))
                            End If
                        End If
                        ' If CAD entities sit on the old coordinate, the undo count is written and
                        ' the stream closed before ModificaCADonPuntiTopo moves them. Modificato
                        ' then forces a new undo block for the next point.
                        If EntCadOnPuntoTopo(CoordOld) Then 'sposto l'entità del punto sul piano alla nuova coordinata
                            If Not PuntoModificato Then PuntoModificato = True 'flag per la presenza del punto nel cad.
                            FlagModifica = True
                            If FlagModifica Then
                                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                                MemUndo.Write(NumRec)
                                MemUndo.Close()
                                Modificato = True
                                ModificaCADonPuntiTopo(CoordOld, punto_topo.Pos)
                            End If
                        End If
                    End If
                    If frm_propPto.lbl_font.Text <> MsgLoader.GetMsg(650) Then
                        punto_topo.NomeFont = frm_propPto.lbl_font.Text
                    End If
                    If frm_propPto.ListSimboli.Text <> MsgLoader.GetMsg(650) Then
                        ' Indices 0 to 15 are built-in symbols stored directly. Later items start
                        ' with the custom symbol id followed by "]". For example, an item whose
                        ' text begins "7]" assigns id 7 to point ii.
                        If frm_propPto.ListSimboli.SelectedIndex < 16 Then
                            punto_topo.Simbolo = frm_propPto.ListSimboli.SelectedIndex
                        Else
                            tmpstr = frm_propPto.ListSimboli.SelectedItem.ToString
                            SimbPto.AttribuisciSimboloPunto(ii, Convert.ToInt16(tmpstr.Substring(0, tmpstr.IndexOf("]"))))
                        End If
                    End If

                    ' -10 leaves the value unchanged. -1 and explicit colour numbers are written
                    ' as they are.
                    If ColSimb <> -10 Then
                        punto_topo.ColoreSimb = ColSimb
                    End If
                    If ColTxt <> -10 Then
                        punto_topo.ColoreTxt = ColTxt
                    End If
                    If layer <> -10 Then
                        punto_topo.layer = layer
                    End If


                    'altezza font
                    If frm_propPto.txt_dim_font.Text <> MsgLoader.GetMsg(650) Then
                        DimFont = Val(frm_propPto.txt_dim_font.Text)
                        ' Zero, negative or non-numeric text (Val gives 0) is ignored, so the font
                        ' height stays positive. Symbol size below follows the same rule.
                        If DimFont > 0 Then
                            punto_topo.HFont = DimFont
                        End If
                    End If

                    'altezza simb
                    If frm_propPto.txt_dim_simb.Text <> MsgLoader.GetMsg(650) Then
                        DimSimb = Val(frm_propPto.txt_dim_simb.Text)
                        If DimSimb > 0 Then
                            punto_topo.DimSimb = DimSimb
                        End If
                    End If

                    ' Message 655 means "leave unchanged". The text is lowercased before the
                    ' localised words are mapped back to tokens.
                    If frm_propPto.txt_etichetta.Text.ToLower <> MsgLoader.GetMsg(655) Then
                        etichetta = LCase(frm_propPto.txt_etichetta.Text)
                        ' An empty box sets an empty label on the point.
                        If etichetta <> "" Then 'se etichetta = "" lascio invariato
                            ' semplice is declared outside the loop, so once set it stays set for
                            ' the later points in this pass.
                            If etichetta <> testo_flag_semplice Then semplice = True
                            etichetta = etichetta.Replace(MsgLoader.GetMsg(10265), "[nome]")
                            etichetta = etichetta.Replace(MsgLoader.GetMsg(10267), "[descrizione]")
                            etichetta = etichetta.Replace(MsgLoader.GetMsg(10268), "[codice]")
                            etichetta = etichetta.Replace(MsgLoader.GetMsg(10266), "[quota]")
                            punto_topo.Etichetta = etichetta
                            If semplice Then
                                Try
                                    'calcolo manualmente la posizione del testo in quanto
                                    'il calcolo automatico non converge
                                    Dim nrighe As Integer = Split(Trim(etichetta), vbNewLine).Length
                                    If nrighe = 0 Then nrighe = 1
                                    Select Case nrighe
                                        Case 1
                                            QuotaT = DimSimb / 3
                                        Case 2
                                            QuotaT = DimSimb - (DimSimb / 3)
                                        Case 3
                                            QuotaT = DimSimb - (DimSimb / 6)
                                        Case 4
                                            QuotaT = DimSimb + (DimSimb / 3)
                                    End Select
                                    ' The results go into the offset boxes, which are read just
                                    ' below, so they apply to this point and stay in the boxes for
                                    ' later points. Commas become dots because Val only reads a
                                    ' dot as the decimal separator.
                                    frm_propPto.txt_offsety.Text = QuotaT.ToString().Replace(",", ".")
                                    frm_propPto.txt_offsetx.Text = ((DimSimb / 2) * 1.1).ToString().Replace(",", ".")
                                Catch ex As Exception

                                End Try

                            End If

                        Else 'dichiarazione punto senza etichetta
                            punto_topo.Etichetta = etichetta
                        End If

                    End If
                    'rotazione simb
                    If frm_propPto.txt_rotaz_simb.Text.ToLower <> MsgLoader.GetMsg(655) Then
                        RotSimb = Val(frm_propPto.txt_rotaz_simb.Text)
                        ' The rotation is entered in user angle units. Only values from 0 up to,
                        ' but not including, 400 are converted and stored.
                        If RotSimb >= 0 And RotSimb < 400 Then
                            punto_topo.RotSimb = UAngToRad(RotSimb)
                        End If
                    End If
                    'offset x
                    If frm_propPto.txt_offsetx.Text.ToLower <> MsgLoader.GetMsg(655) Then
                        punto_topo.OffsetX = Val(frm_propPto.txt_offsetx.Text)
                    End If
                    'offset y
                    If frm_propPto.txt_offsety.Text.ToLower <> MsgLoader.GetMsg(655) Then
                        punto_topo.OffsetY = Val(frm_propPto.txt_offsety.Text)
                    End If

                    'sqmx
                    If frm_propPto.txt_sqmx.Text.ToLower <> MsgLoader.GetMsg(655) Then
                        punto_topo.sqmX = Val(frm_propPto.txt_sqmx.Text)
                    End If
                    'sqmy
                    If frm_propPto.txt_sqmy.Text.ToLower <> MsgLoader.GetMsg(655) Then
                        punto_topo.sqmY = Val(frm_propPto.txt_sqmy.Text)
                    End If
                    'sqmz
                    If frm_propPto.txt_sqmz.Text.ToLower <> MsgLoader.GetMsg(655) Then
                        punto_topo.sqmZ = Val(frm_propPto.txt_sqmz.Text)
                    End If

                    If frm_propPto.lbl_risorsa.Text <> "" And frm_propPto.lbl_risorsa.Text <> "- - -" Then
                        ' The label holds the file name, rebuilt under CartellaFoto, or the full path
                        ' picked with the browse button, which Path.Combine keeps as it is.
                        punto_topo.Risorsa = IO.Path.Combine(CartellaFoto, frm_propPto.lbl_risorsa.Text)
                    End If

                    ' Deselecting each processed point keeps it out of the next selection pass.
                    punto_topo.Sel = False
                End If
            Next
            Me.Cursor = System.Windows.Forms.Cursors.Default
            SimbPto = Nothing


            ' If the last CAD move already closed the stream and no later point reopened it, there
            ' is nothing left to finalise. Otherwise the count is written here.
            If Not Modificato Then
                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                MemUndo.Write(NumRec)
                MemUndo.Close()
            End If
            ' Contours are rebuilt after all renames and moves so they reflect the new names and
            ' positions.
            ElaboraTuttiContorni()  'libretto stazioni
            frm_propPto.Close() 'PulisciSchermo
            frm_propPto.Dispose()

            ' In plan view with an active entity selection, the plan entities are deselected so
            ' that only the edited points are affected.
            If SelezioneAttiva(1) AndAlso ThpFinCAD = CAD_PIANTA Then
                For ii As Integer = 1 To EntDisP.GetCount
                    EntDisP.EntDisPiantaByIndex(ii).Sel = False 'deseleziono le sel. prec.
                Next
            End If
            ' Redraws and returns the command to selection state 1 with command 601 as default,
            ' ready for the next edit.
            If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                RigeneraGrafica(False)
                AggiornaAutoGestioneProgetto()
                LblIstruz.Text = MsgLoader.GetMsg(652)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
            End If

        End If
        ' Every path that does not exit early ends here, including VarCmdS values other than 1 or
        ' 2.
        ResettaComandi()
        ResetSelezione()
ee:

    End Sub
End Class
