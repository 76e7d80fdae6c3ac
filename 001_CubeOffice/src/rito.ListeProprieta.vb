' Maintains the drawing-property lists of the main ribbon form: layers, colours, line types and
' thicknesses. Colour, line type and thickness choices are written into var_global.ImpostDis slots
' 1 to 3, where -1 means the list's first entry, which follows the active layer. Selecting a layer
' changes var_global.LayerActive and then refills the other three lists, because each list's first
' entry is built from that layer. The file also restores and saves the window and toolstrip layout
' through My.Settings. It runs the step-driven command that adds a topographic point, using
' VarCmdS, LocalVarString and P1Click as state shared between calls, with helpers for point
' lookup, name normalisation and default point values.
Imports CubeDoc
Imports AppShared.GlobalColorTable


Partial Public Class rito
    Inherits RibbonForm

#Region "ListBox e Popolamento Propierta oggetto"

    ''' <summary>
    ''' Fills ListLayer with the names of all layers that have a non-empty name and selects the
    ''' active one; ListLayer_DrawItem rebuilds the same skip-empty mapping, so both must filter
    ''' layers the same way.
    ''' </summary>
    Private Sub PopolaListaLayer()

        Dim Layers As CubeLayers
        Dim NumLayer As Short
        Dim IndexAttivo As Short = -1
        Dim i As Short
        Dim Layer As Types.Layer
        Dim LayerAttivo As Types.Layer

        Layers = var_global.getActiveDocument.GetLayers
        ListLayer.Items.Clear()

        ' An out-of-range active layer falls back to layer 1; only values above the count are
        ' caught here.
        If var_global.LayerActive > Layers.GetCount Then
            var_global.LayerActive = 1
        End If
        ' The active layer is matched by object identity below, not by name, so two layers with
        ' equal names cannot both look active; if the active layer has an empty name, IndexAttivo
        ' stays -1 and nothing is selected.
        LayerAttivo = Layers.LayerByIndexNoThrow(var_global.LayerActive)

        For i = 1 To Layers.GetCount
            Layer = Layers.LayerByIndex(i)
            If Layer.Nome <> "" Then
                ListLayer.Items.Add(Layer.Nome)
                If Object.ReferenceEquals(Layer, LayerAttivo) Then
                    ' The list position differs from the layer index when empty names are skipped:
                    ' layers 1 "A", 2 "", 3 "B" with layer 3 active give list position 1.
                    IndexAttivo = ListLayer.Items.Count - 1
                End If
            End If

        Next

        ListLayer.SelectedIndex = IndexAttivo

    End Sub

    ''' <summary>
    ''' Entry 0 is the follow-layer entry and entries 1 to 256 are colours 0 to 255, so list index =
    ''' colour + 1 (colour 7 sits at index 8) and ImpostDis(1) = -1 selects entry 0.
    ''' </summary>
    Private Sub PopolaListaColori()

        Dim i As Short

        ListColor.Items.Clear()

        ListColor.Items.Add(MsgLoader.GetMsg(567))

        For i = 0 To 255

            ListColor.Items.Add(i.ToString.Trim)

        Next

        If var_global.ImpostDis(1) = -1 Then
            ListColor.SelectedIndex = 0
        Else
            ListColor.SelectedIndex = var_global.ImpostDis(1) + 1
        End If

    End Sub

    ''' <summary>
    ''' First finds the table index of the active layer's line type, to label the default entry; if
    ''' no type matches, IndexLineaAttiva keeps its initial 0 and the first table entry's name is
    ''' used.
    ''' </summary>
    Private Sub PopolaListaLinee()

        Dim i, IndexLineaAttiva As Short
        Dim TipoLinea As Types.TipoLinea
        Dim LineaLayerAttivo As Types.Layer
        Dim CubeDoc As CubeDocument
        Dim Layers As CubeLayers
        Dim TabLinee As CubeLineTable

        CubeDoc = var_global.getActiveDocument
        Layers = CubeDoc.GetLayers
        TabLinee = CubeDoc.GetLineTable

        LineaLayerAttivo = Layers.LayerByIndex(var_global.LayerActive)
        For i = 0 To TabLinee.GetCount - 1

            TipoLinea = TabLinee.LineTypeByIndex(i)
            If TipoLinea.Tipo = LineaLayerAttivo.tipo_linea Then
                IndexLineaAttiva = i
                Exit For
            End If

        Next

        ListLine.Items.Clear()

        TipoLinea = TabLinee.LineTypeByIndex(IndexLineaAttiva)
        ' The default entry shows at most the first 10 characters of the layer's line type name.
        If TipoLinea.Nome.Length >= 10 Then
            ListLine.Items.Add(MsgLoader.GetMsg(567) & " " & TipoLinea.Nome.Substring(0, 10))
        Else
            ListLine.Items.Add(MsgLoader.GetMsg(567) & " " & TipoLinea.Nome)
        End If

        ' Entries 1 to N mirror the line table, so list index = table index + 1, the offset
        ' ListLine_SelectedIndexChanged undoes.
        For i = 0 To TabLinee.GetCount - 1

            TipoLinea = TabLinee.LineTypeByIndex(i)
            ListLine.Items.Add(TipoLinea.Nome)

        Next

        ' ImpostDis(2) holds a line type code (Tipo), not a list position, so the matching table
        ' entry is searched for.
        If var_global.ImpostDis(2) = -1 Then
            ListLine.SelectedIndex = 0
        Else
            For i = 0 To TabLinee.GetCount - 1

                TipoLinea = TabLinee.LineTypeByIndex(i)
                If TipoLinea.Tipo = var_global.ImpostDis(2) Then
                    ListLine.SelectedIndex = i + 1
                    Exit For
                End If

            Next

            ' After Clear the selection is -1, so it is still -1 here only when the stored code is
            ' no longer in the table; the setting is then reset to follow the layer.
            If ListLine.SelectedIndex = -1 Then
                var_global.ImpostDis(2) = -1

                ListLine.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Entry 0 shows the active layer's thickness divided by 10 in "0.00" form (spessore 25 gives
    ''' 2.50); entries 1 to 50 are 0.1 to 5.0 in steps of 0.1.
    ''' </summary>
    Private Sub PopolaListaSpessori()

        Dim i As Short
        Dim CubeDoc As CubeDocument
        Dim Layers As CubeLayers
        Dim Layer As Types.Layer

        CubeDoc = var_global.getActiveDocument
        Layers = CubeDoc.GetLayers
        Layer = Layers.LayerByIndex(var_global.LayerActive)

        ListSpess.Items.Clear()

        ListSpess.Items.Add(MsgLoader.GetMsg(567) & ": " & var_global.MyOutFormat(Layer.spessore / 10, "0.00", 0))

        For i = 1 To 50

            ListSpess.Items.Add(var_global.MyOutFormat(i / 10, "0.00", 0))

        Next

        ' ImpostDis(3) stores list index - 1, so a stored 4 selects entry 5, the 0.50 thickness.
        If var_global.ImpostDis(3) = -1 Then
            ListSpess.SelectedIndex = 0
        Else
            ListSpess.SelectedIndex = var_global.ImpostDis(3) + 1
        End If

    End Sub

    ''' <summary>
    ''' Makes the layer named "PR_" plus the active project section's name the active layer;
    ''' sections with Tipo 0 are skipped, the scan starts at element 1, and LayerActive is left
    ''' unchanged when no section has the active id.
    ''' </summary>
    Private Sub LayerDaProgettoAttivo()

        Dim i As Short
        Dim NomeLayer As String = ""
        Dim Layers As CubeLayers

        Layers = var_global.getActiveDocument.GetLayers
        For i = 1 To var_global.ProgettiSez.GetUpperBound(0)

            If var_global.ProgettiSez(i).Tipo = 0 Then Continue For

            If var_global.ProgettiSez(i).id = var_global.idProgSezAttivo Then
                NomeLayer = "PR_" & var_global.ProgettiSez(i).Nome
                Exit For
            End If

        Next

        If NomeLayer <> "" Then var_global.LayerActive = Layers.LayerIndexByName(NomeLayer)

    End Sub

    ''' <summary>
    ''' Looks the layer up by its displayed name; -1 means not found and nothing changes. The three
    ''' refills must follow the LayerActive assignment because each reads it.
    ''' </summary>
    Private Sub ListLayer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim IdLayerAttivo As Short

        IdLayerAttivo = var_globalGPS.LayerByName(ListLayer.Text, False)
        If IdLayerAttivo <> -1 Then

            var_global.LayerActive = IdLayerAttivo

            PopolaListaColori()
            PopolaListaLinee()
            PopolaListaSpessori()
        End If

    End Sub

    ''' <summary>
    ''' Owner-draws a layer row: visibility, lock and print icons at x offsets 0, 18 and 36, a 16x16
    ''' colour swatch at 54 and the name at 72.
    ''' </summary>
    Private Sub ListLayer_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)

        Dim name As String
        Dim LParent As CubeLayers = var_global.getActiveDocument.GetLayers
        Dim Indici(LParent.GetCount) As Short
        Dim i, id, UsePos As Short
        Dim RectColor As Rectangle
        Dim IsSelected As Boolean = (e.State And DrawItemState.Selected) <> 0
        Dim IsComboDraw As Boolean = (e.State And DrawItemState.ComboBoxEdit) <> 0

        ' Rebuilds the 1-based list-position-to-layer-index map with the same empty-name filter as
        ' PopolaListaLayer, so row e.Index maps to Indici(e.Index + 1).
        UsePos = 0
        For id = 1 To LParent.GetCount
            If LParent.LayerByIndex(id).Nome <> "" Then
                UsePos += 1
                Indici(UsePos) = id
            End If
        Next

        If e.Index <> -1 Then

            With LParent.LayerByIndex(Indici(e.Index + 1))

                RectColor = e.Bounds
                ' The inset rectangle holds the selection highlight drawn after the row content.
                RectColor.Inflate(-1, -1)

                e.Graphics.FillRectangle(SystemBrushes.Window, _
                                         New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, _
                                                         e.Bounds.Height))

                If .visibile = True Then
                    e.Graphics.DrawImage(My.Resources.layer_on, e.Bounds.Left, e.Bounds.Top)
                Else
                    e.Graphics.DrawImage(My.Resources.layer_off, e.Bounds.Left, e.Bounds.Top)
                End If

                If .bloccato = False Then
                    e.Graphics.DrawImage(My.Resources.unlock, e.Bounds.Left + 18, e.Bounds.Top)
                Else
                    e.Graphics.DrawImage(My.Resources.lock, e.Bounds.Left + 18, e.Bounds.Top)
                End If

                If .no_print = False Then
                    e.Graphics.DrawImage(My.Resources.si_print, e.Bounds.Left + 36, e.Bounds.Top)
                Else
                    e.Graphics.DrawImage(My.Resources.no_print, e.Bounds.Left + 36, e.Bounds.Top)
                End If


                ' The swatch is filled with the layer's colour from GlobalColorTable, and its
                ' border is drawn at 15x15 so the 1-pixel outline stays inside the 16x16 bitmap.
                Dim bmp As New Bitmap(16, 16)
                Dim g As Graphics

                Dim br As Brush
                Dim myPen As New Pen(Brushes.Black)

                br = New SolidBrush(GlobalColorTable.ColorTable(.colore))
                myPen.Width = 1

                g = Graphics.FromImage(bmp)

                g.FillRectangle(br, 0, 0, 16, 16)
                g.DrawRectangle(myPen, 0, 0, 15, 15)

                e.Graphics.DrawImage(bmp, e.Bounds.Left + 54, e.Bounds.Top)

                e.Graphics.DrawString(ListLayer.Items(e.Index).ToString(), _
                                      ListLayer.Font, Brushes.Black, New RectangleF(e.Bounds.X + 72, _
                                      e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))

                e.DrawFocusRectangle()

                ' A translucent blue overlay (alpha 32) marks the selected row only in the
                ' drop-down part, not in the combo's edit area.
                If (IsSelected <> False) And (IsComboDraw = False) Then
                    Using BrushSel As New SolidBrush(Color.FromArgb(32, 0, 125, 255))
                        e.Graphics.FillRectangle(BrushSel, RectColor)
                    End Using
                    e.Graphics.DrawRectangle(Pens.Blue, RectColor)
                End If

                ' The temporary bitmap, graphics, brush and pen are created per row and released
                ' here.
                bmp.Dispose()
                g.Dispose()
                br.Dispose()
                myPen.Dispose()

            End With
        End If

    End Sub

    ''' <summary>
    ''' While the form is hidden, selection changes, including those made by PopolaListaColori, are
    ''' not written back; index 0 stores -1, index n stores colour n - 1.
    ''' </summary>
    Private Sub ListColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Visible Then Exit Sub
        var_global.ImpostDis(1) = ListColor.SelectedIndex - 1
    End Sub

    ''' <summary>
    ''' Index 0 paints the active layer's colour and index n paints colour n - 1, the same offset
    ''' used when the list is filled; the text starts at x + 15, next to the swatch.
    ''' </summary>
    Private Sub ListColor_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)

        Dim LParent As CubeLayers
        Dim RectColor As Rectangle
        Dim idColore As Short
        Dim IsSelected As Boolean = (e.State And DrawItemState.Selected) <> 0
        Dim IsComboDraw As Boolean = (e.State And DrawItemState.ComboBoxEdit) <> 0

        LParent = var_global.getActiveDocument.GetLayers

        If e.Index <> -1 Then

            RectColor = e.Bounds
            RectColor.Inflate(-1, -1)

            e.Graphics.FillRectangle(SystemBrushes.Window, _
                                     New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, _
                                                     e.Bounds.Height))

            idColore = e.Index

            Dim bmp As New Bitmap(16, 16)
            Dim g As Graphics

            Dim br As Brush
            Dim myPen As New Pen(Brushes.Black)

            If idColore = 0 Then
                With LParent.LayerByIndex(var_global.LayerActive)
                    br = New SolidBrush(GlobalColorTable.ColorTable(.colore))
                End With
            Else
                idColore = e.Index - 1
                br = New SolidBrush(GlobalColorTable.ColorTable(idColore))
            End If
            myPen.Width = 1

            g = Graphics.FromImage(bmp)

            g.FillRectangle(br, 0, 0, 16, 16)
            g.DrawRectangle(myPen, 0, 0, 15, 15)

            e.Graphics.DrawImage(bmp, e.Bounds.Left, e.Bounds.Top)

            e.Graphics.DrawString(ListColor.Items(e.Index).ToString(), _
                                  ListColor.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, _
                                  e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))


            e.DrawFocusRectangle()

            If (IsSelected <> False) And (IsComboDraw = False) Then
                Using BrushSel As New SolidBrush(Color.FromArgb(32, 0, 125, 255))
                    e.Graphics.FillRectangle(BrushSel, RectColor)
                End Using
                e.Graphics.DrawRectangle(Pens.Blue, RectColor)
            End If

            bmp.Dispose()
            g.Dispose()
            br.Dispose()
            myPen.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Index 0 stores -1; otherwise the Tipo code of table entry index - 1 is stored, which
    ''' PopolaListaLinee later searches for.
    ''' </summary>
    Private Sub ListLine_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim TabLinee As CubeLineTable
        Dim TipoLinea As Types.TipoLinea

        If Not Visible Then Exit Sub

        TabLinee = var_global.getActiveDocument.GetLineTable
        If ListLine.SelectedIndex - 1 = -1 Then
            var_global.ImpostDis(2) = -1
        Else
            TipoLinea = TabLinee.LineTypeByIndex(ListLine.SelectedIndex - 1)
            var_global.ImpostDis(2) = TipoLinea.Tipo
        End If
    End Sub

    ''' <summary>
    ''' Same index - 1 mapping as PopolaListaSpessori: index 0 stores -1, index 5 stores 4.
    ''' </summary>
    Private Sub ListSpess_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Visible Then Exit Sub

        var_global.ImpostDis(3) = ListSpess.SelectedIndex - 1
    End Sub
    Private Sub GetLayout(SetDef As Boolean)

        SuspendLayout()

        'SetDef=True (il default della mappa e' quello originale dell'autore)
        'SetDef=False (lo user setting ha la precedenza)

        If Not SetDef Then
            ' Window state comes from settings only when user settings take precedence; ribbon
            ' height is always read from them.
            WindowState = My.Settings.RitoState
        End If
        Ribbon1.Height = My.Settings.RibbonHeight
        BarraStato.Dock = DockStyle.Bottom
        BarraStato.Visible = True

        ' In tablet mode the command bar goes to the top panel; otherwise a bar sitting on a panel
        ' named "sinistra" or "destra" is moved to the bottom panel. Exceptions in this first pass
        ' are discarded.
        If var_global.TabletMode Then TbBarraComando.Parent = ToolStripContainer1.TopToolStripPanel
        Try
            If TbBarraComando.Parent.AccessibleName = "sinistra" Or _
               TbBarraComando.Parent.AccessibleName = "destra" Then
                If Not var_global.TabletMode Then
                    TbBarraComando.Parent = ToolStripContainer1.BottomToolStripPanel
                End If
            End If
            TbBarraComando.Visible = True
        Catch ex As Exception
        End Try
        SistemaLayoutFin()

        ' Saved toolstrip positions are loaded after the default layout, so they override it; the
        ' key must match the one used by SaveLayout.
        If Not SetDef Then ToolStripManager.LoadSettings(Me, "thc2")
        'SetDef=True le flag non cambiano la scelta default dell'autore
        'SetDef=False lo user setting le imposta sul visible dell'ultima esecuzione

        If tbOsnap.Parent.AccessibleName = "SfondoCAD" Then
            tbOsnap.Parent = ToolStripContainer1.RightToolStripPanel
            tbOsnap.Visible = True
        End If
        If tbProject.Parent.AccessibleName = "SfondoCAD" Then
            tbProject.Parent = ToolStripContainer1.LeftToolStripPanel
            tbProject.Visible = True
        End If
        If tbLayer.Parent.AccessibleName = "SfondoCAD" Then
            tbLayer.Parent = ToolStripContainer1.TopToolStripPanel
            tbLayer.Left = 0
            tbLayer.Visible = True
        End If
        If tbLayout.Parent.AccessibleName = "SfondoCAD" Then
            'Mono sceglie la riga del pannello con la larghezza attuale (non aggiornata finche' la barra e' nascosta)
            tbLayout.Size = tbLayout.PreferredSize
            tbLayout.Parent = ToolStripContainer1.TopToolStripPanel
            tbLayout.Visible = True
        End If
        If tbZoom.Parent.AccessibleName = "SfondoCAD" Then
            tbZoom.Parent = ToolStripContainer1.RightToolStripPanel
            tbZoom.Visible = True
        End If

        'i controlli ToolStrip non girano il font dei propri controlli figli
        Dim vFont As Font
        ' One font with size DimFontTB is shared by all the command-bar and list controls below.
        vFont = New System.Drawing.Font("Arial", DimFontTB, FontStyle.Regular)
        TbBarraComando.Font = vFont
        LblIstruz.Font = vFont
        RigaComando.Font = vFont
        btnOpCAD1.Font = vFont
        btnOpCAD2.Font = vFont
        btnOpCAD3.Font = vFont
        btnOpCAD4.Font = vFont
        btnOpCAD5.Font = vFont
        LblListDescr.Font = vFont
        ListDescrizioni.Font = vFont
        LblListCode.Font = vFont
        ListCodici.Font = vFont
        BtnAnnulla.Font = vFont
        BarraStato.Font = vFont
        tbLayout.Font = vFont
        ListScale.Font = vFont
        TreeProject.Font = vFont
        BarraStato.Dock = DockStyle.Bottom
        ProgBar.Visible = False

        ' The option buttons and the description and code lists start hidden; NuovoPuntoTopo shows
        ' the lists in its name and description steps.
        btnOpCAD1.Visible = False
        btnOpCAD2.Visible = False
        btnOpCAD3.Visible = False
        btnOpCAD4.Visible = False
        btnOpCAD5.Visible = False

        LblListDescr.Visible = False
        ListDescrizioni.Visible = False
        LblListCode.Visible = False
        ListCodici.Visible = False
        BtnAnnulla.Visible = False

        ' The layout pass and command-bar placement are repeated after the saved settings have
        ' been loaded, so the tablet and side-panel rules apply to the loaded position too.
        SistemaLayoutFin()
        BarraStato.Visible = True
        If var_global.TabletMode Then TbBarraComando.Parent = ToolStripContainer1.TopToolStripPanel

        If TbBarraComando.Parent.AccessibleName = "sinistra" Or _
           TbBarraComando.Parent.AccessibleName = "destra" Then
            If Not var_global.TabletMode Then
                TbBarraComando.Parent = ToolStripContainer1.BottomToolStripPanel
            End If
        End If
        TbBarraComando.Visible = True
        ResumeLayout()

    End Sub


    ''' <summary>
    ''' Counterpart of GetLayout: window state, toolstrip positions under the same key and ribbon
    ''' height are written, and Save persists them.
    ''' </summary>
    Private Sub SaveLayout()

        My.Settings.RitoState = WindowState

        ToolStripManager.SaveSettings(Me, "thc2")

        My.Settings.RibbonHeight = Ribbon1.Height
        My.Settings.Save()

    End Sub

#End Region

    ''' <summary>
    ''' Step machine driven by VarCmdS. Step 1 parses coordinates and adds a point at once with the
    ''' values held in LocalVarStringNewPoint. Steps 2, 3 and 4 collect a name, a description and a
    ''' code, and step 4 then adds the point at P1Click. Every path that adds a point returns to
    ''' step 1.
    ''' </summary>
    Private Sub NuovoPuntoTopo(ByVal StriCmd As String)

        Dim CubeDoc As CubeDocument
        Dim Layers As CubeLayers
        Dim PuntiTopo As CubePuntiTopo
        Dim IdPunto As Integer

        CubeDoc = var_global.getActiveDocument
        Layers = CubeDoc.GetLayers
        PuntiTopo = CubeDoc.GetPuntiTopo

        Select Case VarCmdS

            Case 1  'inserimento punto con coordinate X,Y e Z

                Dim CoordX As Types.co3d
                Dim CoordZ As Short
                Dim Valore As Double = 0
                Dim NumAttPf As String = ""

                ' The point goes into P1Click, which step 4 also uses; the cross is drawn only
                ' when CoordZ is 0.
                If EstraiCoordinate(StriCmd, CoordX, CoordZ, Valore, NumAttPf) Then

                    P1Click = CoordX

                    If CoordZ = 0 Then
                        DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                    End If

                    ' A hidden active layer only triggers a warning; the point is still added.
                    If Not Layers.LayerByIndex(var_global.LayerActive).visibile Then _
                          MessageBox.Show(MsgLoader.GetMsg(1896), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    ' An undo record (code 30, ThpFinCAD and the point count before the addition)
                    ' is written and closed before the point is appended.
                    IdPunto = PuntiTopo.GetCount
                    var_global.ReindirFileUndo()
                    var_global.MemUndo.Write(Convert.ToInt16(30))
                    var_global.MemUndo.Write(var_global.ThpFinCAD)
                    var_global.MemUndo.Write(IdPunto)
                    var_global.MemUndo.Close()

                    Dim vPtoTopo As CubeDoc.CubePuntoTopo

                    ' IdPunto becomes count + 1, the index this method treats as the new point's,
                    ' and passes on to AttribuisciSimboloPunto and UpgradeBufferPuntoTopo.
                    IdPunto = IdPunto + 1
                    vPtoTopo = PuntiTopo.AddNewPoint
                    ' Defaults are applied first; most of them are then overwritten from
                    ' LocalVarStringNewPoint, while Risorsa, the sqm fields and Etichetta keep
                    ' their defaults.
                    ValoriDefaultPuntiTopo(vPtoTopo)

                    Dim NomePunto As String

                    vPtoTopo.Nome = var_globalGPS.LocalVarStringNewPoint(0)
                    vPtoTopo.Tipo = 0
                    vPtoTopo.Pos = P1Click
                    vPtoTopo.Descrizione = var_globalGPS.LocalVarStringNewPoint(3)
                    var_global.InfoRipetitiva = vPtoTopo.Descrizione
                    vPtoTopo.Code = var_globalGPS.LocalVarStringNewPoint(4)
                    vPtoTopo.Layer = var_globalGPS.LayerByName(var_globalGPS.LocalVarStringNewPoint(7), False)
                    vPtoTopo.idLibretto = 0
                    vPtoTopo.idStaz = 0
                    vPtoTopo.idPoint = 0

                    ' Symbol codes below 16 are stored directly. Otherwise slot 17 is read up to
                    ' its first "]" as an Int16 ("21]x" gives 21) and assigned through PtiTopo.
                    ' Any failure, such as no "]" or a non-numeric part, is ignored, and Simbolo
                    ' keeps its default here.
                    If Val(var_globalGPS.LocalVarStringNewPoint(2)) < 16 Then
                        vPtoTopo.Simbolo = Val(var_globalGPS.LocalVarStringNewPoint(2))
                    Else
                        Try
                            Dim attr As String = var_globalGPS.LocalVarStringNewPoint(17)
                            Dim Punti As New PtiTopo()
                            Punti.LoadSimboli()
                            Punti.AttribuisciSimboloPunto(IdPunto, Convert.ToInt16(attr.Substring(0, attr.IndexOf("]"))))
                            Punti.LoadSimboli()
                        Catch vEx As Exception
                        End Try
                    End If

                    ' Val reads the leading number of each slot, so text that is not numeric gives
                    ' 0.
                    vPtoTopo.NomeFont = var_globalGPS.LocalVarStringNewPoint(1)
                    vPtoTopo.ColoreSimb = Val(var_globalGPS.LocalVarStringNewPoint(5))
                    vPtoTopo.ColoreTxt = Val(var_globalGPS.LocalVarStringNewPoint(6))
                    vPtoTopo.DimSimb = Val(var_globalGPS.LocalVarStringNewPoint(9))
                    vPtoTopo.HFont = Val(var_globalGPS.LocalVarStringNewPoint(8))
                    vPtoTopo.RotSimb = Val(var_globalGPS.LocalVarStringNewPoint(10))
                    vPtoTopo.OffsetX = Val(var_globalGPS.LocalVarStringNewPoint(11))
                    vPtoTopo.OffsetY = Val(var_globalGPS.LocalVarStringNewPoint(12))
                    UpgradeBufferPuntoTopo(IdPunto)
                    AggiornaAutoGestioneProgetto()
                    My.Settings.LastPtoMis = vPtoTopo.Nome

                    ' Stays in step 1 for the next point, and the stored name is advanced by
                    ' IncrementaNomePq with step 1 so the next point gets the following name.
                    VarCmdS = 1
                    LblIstruz.Text = MsgLoader.GetMsg(1247)
                    NomePunto = var_globalGPS.LocalVarStringNewPoint(0)
                    var_globalGPS.IncrementaNomePq(NomePunto, 1)
                    var_globalGPS.LocalVarStringNewPoint(0) = NomePunto
                End If

            Case 2  'inserimento nome punto

                ' NomePuntoValido rewrites StriCmd by reference before the duplicate check, which
                ' compares it against points with idLibretto 0.
                If StriCmd.Trim <> "" AndAlso NomePuntoValido(StriCmd) Then

                    If Not PuntoEsistente(StriCmd, 0, 0) Then

                        LocalVarString(0) = StriCmd.ToUpper
                        VarCmdS = 3

                        ' A non-empty current description is shown in braces and becomes
                        ' VarCmdOpDef, the default for the next input.
                        If ListDescrizioni.Text.Trim = "" Then
                            LblIstruz.Text = MsgLoader.GetMsg(1897)
                            VarCmdOpDef = ""
                        Else
                            LblIstruz.Text = MsgLoader.GetMsg(1897) & " {" & ListDescrizioni.Text.Trim & "}"
                            VarCmdOpDef = ListDescrizioni.Text.Trim
                        End If

                        LblListDescr.Visible = True
                        ListDescrizioni.Visible = True
                        LblListCode.Visible = True
                        ListCodici.Visible = True
                        AspettaStringa = True

                    Else
                        MessageBox.Show(MsgLoader.GetMsg(1898), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                End If

            Case 3  'inserimento descizione punto
                ' An empty description becomes message 2443; anything over 100 characters is cut
                ' to 100.
                If StriCmd.Trim = "" Then StriCmd = MsgLoader.GetMsg(2443)
                If StriCmd.Length > 100 Then StriCmd = StriCmd.Substring(0, 100)
                LocalVarString(1) = StriCmd
                VarCmdS = 4

                If ListCodici.Text.Trim = "" Then
                    LblIstruz.Text = MsgLoader.GetMsg(1899)
                    VarCmdOpDef = ""
                Else
                    LblIstruz.Text = MsgLoader.GetMsg(1899) & " {" & ListCodici.Text.Trim & "}"
                    VarCmdOpDef = ListCodici.Text.Trim
                End If

                LblListDescr.Visible = True
                ListDescrizioni.Visible = True
                LblListCode.Visible = True
                ListCodici.Visible = True
                AspettaStringa = True

            Case 4  'inserimento codice punto

                ' An empty code becomes "NN" and is cut to 100 characters, then the same
                ' undo-then-append sequence as step 1 runs.
                If StriCmd.Trim = "" Then StriCmd = "NN"
                If StriCmd.Length > 100 Then StriCmd = StriCmd.Substring(0, 100)
                IdPunto = PuntiTopo.GetCount
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(Convert.ToInt16(30))
                var_global.MemUndo.Write(var_global.ThpFinCAD)
                var_global.MemUndo.Write(IdPunto)
                var_global.MemUndo.Close()

                Dim vPtoTopo As CubeDoc.CubePuntoTopo

                IdPunto = IdPunto + 1
                vPtoTopo = PuntiTopo.AddNewPoint
                ValoriDefaultPuntiTopo(vPtoTopo)
                vPtoTopo.Nome = LocalVarString(0)
                vPtoTopo.Tipo = 0
                vPtoTopo.Pos = P1Click
                vPtoTopo.Descrizione = LocalVarString(1)
                vPtoTopo.Code = StriCmd
                vPtoTopo.Layer = var_globalGPS.LayerByName(var_globalGPS.LocalVarStringNewPoint(7), False)
                vPtoTopo.idLibretto = 0
                vPtoTopo.idStaz = 0
                vPtoTopo.idPoint = 0
                ' Unlike step 1, the symbol here is always Val of slot 2, with no branch for codes
                ' of 16 or more.
                vPtoTopo.Simbolo = Val(var_globalGPS.LocalVarStringNewPoint(2))
                vPtoTopo.NomeFont = var_globalGPS.LocalVarStringNewPoint(1)
                vPtoTopo.ColoreSimb = Val(var_globalGPS.LocalVarStringNewPoint(5))
                vPtoTopo.ColoreTxt = Val(var_globalGPS.LocalVarStringNewPoint(6))
                vPtoTopo.DimSimb = Val(var_globalGPS.LocalVarStringNewPoint(9))
                vPtoTopo.HFont = Val(var_globalGPS.LocalVarStringNewPoint(8))
                vPtoTopo.RotSimb = Val(var_globalGPS.LocalVarStringNewPoint(10))
                vPtoTopo.OffsetX = Val(var_globalGPS.LocalVarStringNewPoint(11))
                vPtoTopo.OffsetY = Val(var_globalGPS.LocalVarStringNewPoint(12))
                UpgradeBufferPuntoTopo(IdPunto)
                AggiornaAutoGestioneProgetto()
                My.Settings.LastPtoMis = vPtoTopo.Nome
                VarCmdS = 1
                LblIstruz.Text = MsgLoader.GetMsg(1247)
        End Select

    End Sub

    ''' <summary>
    ''' Returns the 1-based index of the first point whose name matches, ignoring case and the
    ''' duplicate number (A%2(2) counts as A%2), and whose idLibretto is equal. Returns -1 when there
    ''' is no match or the name is empty.
    ''' </summary>
    Private Function idPuntoConNome(ByVal NomePunto As String, ByVal idLibretto As Short) As Integer

        Dim CubeDoc As CubeDocument
        Dim Layers As CubeLayers
        Dim PuntiTopo As CubePuntiTopo
        Dim vPto As CubeDoc.CubePuntoTopo

        If NomePunto = "" Then
            idPuntoConNome = -1
            Exit Function
        End If

        CubeDoc = var_global.getActiveDocument
        Layers = CubeDoc.GetLayers
        PuntiTopo = CubeDoc.GetPuntiTopo

        ' Linear scan in index order; the first match wins.
        For i As Integer = 1 To PuntiTopo.GetCount

            vPto = PuntiTopo.PointByIndex(i)
            ' Points with no name or an empty name are never matched.
            If Not IsNothing(vPto.Nome) And vPto.Nome <> "" Then
                If String.Compare(New PointStdName(vPto.Nome).ResetDuplicateNumber().ToString(), New PointStdName(NomePunto).ResetDuplicateNumber().ToString(), True) = 0 And vPto.idLibretto = idLibretto Then
                    idPuntoConNome = i
                    Exit Function
                End If
            End If

        Next

        idPuntoConNome = -1

    End Function

    ''' <summary>
    ''' Compares the whole name case-insensitively, without the duplicate-number reset done by
    ''' idPuntoConNome, among points with the same idLibretto. A non-zero IdPto leaves out that
    ''' 1-based index, so with IdPto = 3 and only point 3 matching the result is False.
    ''' </summary>
    Private Function PuntoEsistente(ByVal NomePunto As String, ByVal idLibretto As Short, Optional ByVal IdPto As Integer = 0) As Boolean

        Dim CubeDoc As CubeDocument
        Dim Layers As CubeLayers
        Dim PuntiTopo As CubePuntiTopo
        Dim vPto As CubeDoc.CubePuntoTopo

        CubeDoc = var_global.getActiveDocument
        Layers = CubeDoc.GetLayers
        PuntiTopo = CubeDoc.GetPuntiTopo

        For i As Integer = 1 To PuntiTopo.GetCount

            vPto = PuntiTopo.PointByIndex(i)
            If Not IsNothing(vPto.Nome) Then
                If String.Compare(vPto.Nome, NomePunto, True) = 0 And vPto.idLibretto = idLibretto Then
                    'se idPto e' diverso da default allora stiamo cercando fra tutti escluso idPto
                    If IdPto <> 0 Then
                        If i = IdPto Then
                            Continue For
                        Else
                            Return True
                        End If
                    Else
                        Return True
                    End If
                End If
            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' Changes the caller's string in place: Trim only tests for emptiness, so " a b.c" becomes
    ''' "_A_B_C". The 30-character limit is checked after spaces are replaced and before dots and
    ''' pipes are, and each replacement keeps the length.
    ''' </summary>
    Private Function NomePuntoValido(ByRef NomePunto As String) As Boolean

        If NomePunto.Trim = "" Then
            NomePuntoValido = False
            Exit Function
        End If

        NomePunto = NomePunto.ToUpper.Replace(" ", "_")

        If NomePunto.Length > 30 Then
            MessageBox.Show(MsgLoader.GetMsg(1900), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            NomePuntoValido = False
            Exit Function
        End If

        NomePunto = NomePunto.Replace(".", "_").Replace("|", "_")

        NomePuntoValido = True

    End Function

    ''' <summary>
    ''' ColoreTxt takes ImpostDis(1), which may be -1 (follow layer). The offsets derive from the
    ''' defaults: OffsetX = 2 / 2 * 1.1 = 1.1 and OffsetY = 4 / 6, about 0.667.
    ''' </summary>
    Private Sub ValoriDefaultPuntiTopo(ByRef Punto As CubeDoc.CubePuntoTopo)

        Punto.ColoreSimb = 1
        Punto.ColoreTxt = var_global.ImpostDis(1)
        Punto.DimSimb = 2
        Punto.RotSimb = 0
        Punto.HFont = 4
        Punto.NomeFont = "Arial"
        Punto.OffsetX = (Punto.DimSimb / 2) * 1.1
        Punto.OffsetY = Punto.HFont / 6
        Punto.Risorsa = ""
        Punto.Simbolo = 1
        Punto.sqmX = 0
        Punto.sqmY = 0
        Punto.sqmZ = 0
        Punto.Etichetta = "[nome]"
        Punto.idLibretto = 0

    End Sub
End Class
