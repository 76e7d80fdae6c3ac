''' <summary>
''' Form for placing multi-line text in the drawing: the user types the text or loads it from a
''' file, then picks font, height, angle, style and alignment. Any change to these options calls
''' TextToGrafica, which draws a rotated preview on BufferGraphicTemp and copies that buffer onto
''' rito.PicCADPianta. Confirming calls AggiungiTesti, which writes an undo record and then adds one
''' Text entity per line to the active document. Both paths read the line count from estrai, the
''' line strings from StrEstr, the insertion point PubPoint, and the scale factors CharFact and
''' FattScreen. Both also build their font through ImpostaFont.
''' </summary>
Public Class frm_txt

    'Visualizza in grafica il testo inserito nelle opzioni indicate
    Private Sub TextToGrafica()
        ' An empty size or angle leaves the preview unchanged without a warning. Because Val
        ' parses only a leading number, text such as "abc" gives 0 and reaches the warning below
        ' instead.
        If txt_dim.Text.Trim = "" Or txt_angle.Text.Trim = "" Then Exit Sub
        Dim MyLayers As CubeDoc.CubeLayers = getActiveDocument.GetLayers
        Dim tDim, tDim1 As Single
        Dim txtA As Double
        Dim txtAString As String
        Dim txt_LineNumber As Integer
        Dim tWidth As Double
        Dim tWidth2 As Double
        Dim txt_FontExt As New SizeF
        txtAString = txt_ins.Text

        ' The count returned by estrai drives both loops, and the lines are then read from
        ' StrEstr(0) to StrEstr(count - 1).
        txt_LineNumber = estrai(vbNewLine, txtAString)

        tDim = Val(txt_dim.Text)
        If tDim <= 0 Then
            MessageBox.Show(GetMsg(1548), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' The angle is in gradians and must lie in (0, 400]. 0 is rejected, so a text along the
        ' zero direction must be entered as 400, which converts to 2π, a full turn.
        txtA = Val(txt_angle.Text)
        If txtA <= 0 Or txtA > 400 Then
            MessageBox.Show(GetMsg(1549), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' The entered height is divided by 1000 before use, so 2.5 becomes 0.0025 in drawing
        ' units.
        tDim = tDim / 1000

        Dim MyCad As New ThpCAD

        If txt_LineNumber > 0 Then
            ' The preview is drawn over the refreshed screen buffer, so if the refresh reports
            ' False nothing is drawn.
            If Not rito.RefreshScreen Then Exit Sub
            'Impostazione colore
            Dim coloreTesto As New SolidBrush(GlobalColorTable.ColorTable(6))
            ' When ImpostDis(1) is -1 the colour comes from the active layer's colour index;
            ' otherwise ImpostDis(1) is used directly as an index into GlobalColorTable.
            If ImpostDis(1) = -1 Then
                Dim Layerf As CubeDoc.Types.Layer
                Layerf = MyLayers.LayerByIndex(LayerActive)
                coloreTesto.Color = GlobalColorTable.ColorTable(Layerf.colore)
            Else
                coloreTesto.Color = GlobalColorTable.ColorTable(ImpostDis(1))
            End If
            ' The screen font size is height × CharFact × FattScreen. Measured widths are later
            ' divided by FattScreen to bring them back to drawing units.
            tDim1 = tDim * CharFact * FattScreen
            Dim FontGen As New Font("Arial", tDim1, FontStyle.Regular)
            ' ImpostaFont always replaces FontGen because its branches cover all eight style
            ' combinations, so the placeholder Arial font is kept here only so it can be disposed.
            Dim FontIniz As Font = FontGen
            ImpostaFont(FontGen, tDim1)
            If Not FontIniz Is FontGen Then FontIniz.Dispose()

            ' Converts gradians to radians: 100 gives π/2, and RotateTransform then receives 90
            ' degrees.
            txtA = txtA * Math.PI / 200
            MyCad.AzimutToDirez(txtA)
            ' The width of the first line, in drawing units, is the reference for aligning every
            ' later line.
            txt_FontExt = BufferGraphicTemp.MeasureString(StrEstr(0), FontGen)
            tWidth = txt_FontExt.Width / FattScreen
            ' The first line sits 1.2 scaled heights from PubPoint along the azimuth. X uses Sin
            ' and Y uses Cos, so the angle is measured from the Y axis. The sequence is translate,
            ' rotate, draw at origin and then reset, so each line starts from an identity
            ' transform.
            BufferGraphicTemp.TranslateTransform(MyCad.RealToScreenX(PubPoint.x + tDim * CharFact * 1.2 * Math.Sin(txtA)), MyCad.RealToScreenY(PubPoint.y + tDim * CharFact * 1.2 * Math.Cos(txtA)))
            BufferGraphicTemp.RotateTransform(txtA * 180 / Math.PI)
            BufferGraphicTemp.DrawString(StrEstr(0), FontGen, coloreTesto, 0, 0)
            BufferGraphicTemp.ResetTransform()

            'Ciclo per stampare i successivi
            For i As Integer = 2 To txt_LineNumber
                txt_FontExt = BufferGraphicTemp.MeasureString(StrEstr(i - 1), FontGen)
                tWidth2 = txt_FontExt.Width / FattScreen
                ' Left alignment applies only the line step. Center adds half of (first width −
                ' this width) along angle + π/2, and right adds the full difference. For widths 10
                ' and 6 the shift is 2 for center and 4 for right. If no alignment button is
                ' checked, no translation is applied and the line is drawn rotated at the buffer
                ' origin.
                If btn_selvabex_sx.Checked Then
                    BufferGraphicTemp.TranslateTransform(MyCad.RealToScreenX(PubPoint.x - tDim * CharFact * 1.3 * (i - 2) * Math.Sin(txtA)), MyCad.RealToScreenY(PubPoint.y - tDim * CharFact * 1.3 * (i - 2) * Math.Cos(txtA)))
                ElseIf btn_selvabex_center.Checked Then
                    BufferGraphicTemp.TranslateTransform(MyCad.RealToScreenX(PubPoint.x - tDim * CharFact * 1.3 * (i - 2) * Math.Sin(txtA) + (tWidth - tWidth2) / 2 * Math.Sin(txtA + Math.PI / 2)), _
                                                              MyCad.RealToScreenY(PubPoint.y - tDim * CharFact * 1.3 * (i - 2) * Math.Cos(txtA) + (tWidth - tWidth2) / 2 * Math.Cos(txtA + Math.PI / 2)))
                ElseIf btn_selvabex_dx.Checked Then
                    BufferGraphicTemp.TranslateTransform(MyCad.RealToScreenX(PubPoint.x - tDim * CharFact * 1.3 * (i - 2) * Math.Sin(txtA) + (tWidth - tWidth2) * Math.Sin(txtA + Math.PI / 2)), _
                                                             MyCad.RealToScreenY(PubPoint.y - tDim * CharFact * 1.3 * (i - 2) * Math.Cos(txtA) + (tWidth - tWidth2) * Math.Cos(txtA + Math.PI / 2)))
                End If
                BufferGraphicTemp.RotateTransform(txtA * 180 / Math.PI)
                BufferGraphicTemp.DrawString(StrEstr(i - 1), FontGen, coloreTesto, 0, 0)
                BufferGraphicTemp.ResetTransform()
            Next
            ' The finished preview is copied in one DrawImage onto the plan control through a
            ' short-lived Graphics. This step is skipped when no buffer bitmap exists.
            If Not BufferBitmapTemp Is Nothing Then
                Using gPianta As Graphics = rito.PicCADPianta.CreateGraphics
                    gPianta.DrawImage(BufferBitmapTemp, 0, 0)
                End Using
            End If
            FontGen.Dispose()
            coloreTesto.Dispose()
        End If
        MyCad = Nothing
    End Sub

    'Dato il font inserito restituisce il tipo di fonr 
    Private Sub ImpostaFont(ByRef FontGen As Font, ByVal FontDim As Single)
        Dim txtFont As String = ListFont.Text
        If btn_bold.Checked = False And btn_italic.Checked = False And btn_underline.Checked = False Then
            FontGen = New Font(txtFont, FontDim, FontStyle.Regular)
        ElseIf btn_bold.Checked = True And btn_italic.Checked = True And btn_underline.Checked = True Then
            FontGen = New Font(txtFont, FontDim, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline)
        ElseIf btn_bold.Checked = False And btn_italic.Checked = True And btn_underline.Checked = True Then
            FontGen = New Font(txtFont, FontDim, FontStyle.Italic Or FontStyle.Underline)
        ElseIf btn_bold.Checked = True And btn_italic.Checked = True And btn_underline.Checked = False Then
            FontGen = New Font(txtFont, FontDim, FontStyle.Bold Or FontStyle.Italic)
        ElseIf btn_bold.Checked = True And btn_italic.Checked = False And btn_underline.Checked = True Then
            FontGen = New Font(txtFont, FontDim, FontStyle.Bold Or FontStyle.Underline)
        ElseIf btn_bold.Checked = False And btn_italic.Checked = True And btn_underline.Checked = False Then
            FontGen = New Font(txtFont, FontDim, FontStyle.Italic)
        ElseIf btn_bold.Checked = True And btn_italic.Checked = False And btn_underline.Checked = False Then
            FontGen = New Font(txtFont, FontDim, FontStyle.Bold)
        ElseIf btn_bold.Checked = False And btn_italic.Checked = False And btn_underline.Checked = True Then
            FontGen = New Font(txtFont, FontDim, FontStyle.Underline)
        End If
    End Sub

    'Aggiunge i  testi nelle opzioni indicate
    Private Sub AggiungiTesti()
        ' Uses the same validation as the preview. Any rejected input leaves without writing an
        ' undo record or adding entities.
        If txt_dim.Text.Trim = "" Or txt_angle.Text.Trim = "" Then Exit Sub
        Dim MyDis As CubeDoc.CubeEntDisPianta = getActiveDocument.GetEntDisPianta
        Dim tDim, tDim1 As Single
        Dim tWidth, tWidth2 As Double
        Dim txtA As Double
        Dim txtAString As String
        Dim txt_LineNumber As Integer
        Dim txt_FontExt As New SizeF
        Dim FontName As String = ListFont.Text
        Dim IndCurRec As Integer

        txtAString = txt_ins.Text

        txt_LineNumber = estrai(vbNewLine, txtAString)

        tDim = Val(txt_dim.Text)
        If tDim <= 0 Then
            MessageBox.Show(GetMsg(1548), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        txtA = Val(txt_angle.Text)
        If txtA <= 0 Or txtA > 400 Then
            MessageBox.Show(GetMsg(1549), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        tDim = tDim / 1000

        Dim MyCad As New ThpCAD

        If txt_LineNumber > 0 Then
            ' Here the font is used only to measure line widths, with the same screen scaling as
            ' the preview, so stored sizes match what was shown.
            tDim1 = tDim * CharFact * FattScreen
            Dim FontGen As New Font("Arial", tDim1, FontStyle.Regular)
            ImpostaFont(FontGen, tDim1)

            txtA = txtA * Math.PI / 200
            MyCad.AzimutToDirez(txtA)
            txt_FontExt = BufferGraphicTemp.MeasureString(StrEstr(0), FontGen)
            tWidth = txt_FontExt.Width / FattScreen
            'Scrivo su memoria
            IndCurRec = MyDis.GetCount
            ReindirFileUndo()
            MemUndo.Write(CType(1, Int16))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Write(IndCurRec)
            MemUndo.Close()
            IndCurRec += 1
            'Prima memorizzazione del testo
            Dim mydisegno As CubeDoc.Types.Disegno = MyDis.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Text)
            mydisegno.Num = 2
            mydisegno.Layer = LayerActive
            mydisegno.Colore = ImpostDis(1)
            mydisegno.StriNomi = FontName
            mydisegno.Stri = StrEstr(0)
            ' Style toggles are stored as 0/1: TipoLin holds underline, Flag holds italic, and
            ' Spessore holds bold.
            If btn_underline.Checked = False Then
                mydisegno.TipoLin = 0
            Else : mydisegno.TipoLin = 1
            End If

            If btn_italic.Checked = False Then
                mydisegno.Flag = 0
            Else : mydisegno.Flag = 1
            End If

            If btn_bold.Checked = False Then
                mydisegno.Spessore = 0
            Else : mydisegno.Spessore = 1
            End If
            ' ReDim Vertex(2) gives indices 0 to 2. Index 1 is the insertion point. Index 2 holds
            ' the height, the angle in radians, and the background flag in z. Index 0 holds the
            ' measured width and height in drawing units.
            ReDim mydisegno.Vertex(2)
            mydisegno.Vertex(1).x = PubPoint.x
            mydisegno.Vertex(1).y = PubPoint.y
            mydisegno.Vertex(1).z = PubPoint.z
            mydisegno.Vertex(2).x = tDim
            mydisegno.Vertex(2).y = txtA
            If btn_sfondo.Checked = True Then
                mydisegno.Vertex(2).z = 1
            Else : mydisegno.Vertex(2).z = 0
            End If
            txt_FontExt = BufferGraphicTemp.MeasureString(StrEstr(0), FontGen)
            mydisegno.Vertex(0).x = txt_FontExt.Width / FattScreen
            mydisegno.Vertex(0).y = txt_FontExt.Height / FattScreen

            'Ciclo per stampare i successivi
            For i As Integer = 2 To txt_LineNumber
                ' Every further line becomes its own Text entity with the same style fields.
                IndCurRec += 1
                mydisegno = MyDis.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Text)
                mydisegno.Num = 2
                mydisegno.Layer = LayerActive
                mydisegno.Colore = ImpostDis(1)
                mydisegno.StriNomi = FontName
                mydisegno.Stri = StrEstr(i - 1)
                If btn_underline.Checked = False Then
                    mydisegno.TipoLin = 0
                Else : mydisegno.TipoLin = 1
                End If

                If btn_italic.Checked = False Then
                    mydisegno.Flag = 0
                Else : mydisegno.Flag = 1
                End If

                If btn_bold.Checked = False Then
                    mydisegno.Spessore = 0
                Else : mydisegno.Spessore = 1
                End If

                txt_FontExt = BufferGraphicTemp.MeasureString(StrEstr(i - 1), FontGen)
                tWidth2 = txt_FontExt.Width / FattScreen
                ReDim mydisegno.Vertex(2)
                mydisegno.Vertex(2).x = tDim
                mydisegno.Vertex(2).y = txtA
                ' Here the background flag is written only when checked; otherwise z keeps
                ' whatever value the ReDim left.
                If btn_sfondo.Checked = True Then mydisegno.Vertex(2).z = 1
                mydisegno.Vertex(0).x = txt_FontExt.Width / FattScreen
                mydisegno.Vertex(0).y = txt_FontExt.Height / FattScreen
                If btn_selvabex_sx.Checked Then
                    mydisegno.Vertex(1).x = PubPoint.x - tDim * CharFact * 1.3 * (i - 1) * Math.Sin(txtA)
                    mydisegno.Vertex(1).y = PubPoint.y - tDim * CharFact * 1.3 * (i - 1) * Math.Cos(txtA)
                    mydisegno.Vertex(1).z = PubPoint.z
                ElseIf btn_selvabex_center.Checked Then
                    mydisegno.Vertex(1).x = PubPoint.x - tDim * CharFact * 1.3 * (i - 1) * Math.Sin(txtA) + (tWidth - tWidth2) / 2 * Math.Sin(txtA + Math.PI / 2)
                    mydisegno.Vertex(1).y = PubPoint.y - tDim * CharFact * 1.3 * (i - 1) * Math.Cos(txtA) + (tWidth - tWidth2) / 2 * Math.Cos(txtA + Math.PI / 2)
                    mydisegno.Vertex(1).z = PubPoint.z
                ElseIf btn_selvabex_dx.Checked Then
                    mydisegno.Vertex(1).x = PubPoint.x - tDim * CharFact * 1.3 * (i - 1) * Math.Sin(txtA) + (tWidth - tWidth2) * Math.Sin(txtA + Math.PI / 2)
                    mydisegno.Vertex(1).y = PubPoint.y - tDim * CharFact * 1.3 * (i - 1) * Math.Cos(txtA) + (tWidth - tWidth2) * Math.Cos(txtA + Math.PI / 2)
                    mydisegno.Vertex(1).z = PubPoint.z
                End If

            Next
            FontGen.Dispose()
        End If
        MyCad = Nothing
    End Sub
    'Carica un file di testo e visualizza il testo all'interno di caso di testo
    Private Sub CaricaFileTesto()
        ' Lets the user pick a .txt file. Its lines are appended to whatever text is already in
        ' the box, and the preview is redrawn once at the end.
        Dim MyOpenDialog As New OpenFileDialog
        MyOpenDialog.FileName = "*.txt"
        MyOpenDialog.Filter = GetMsg(1393) & " (*.txt)|*.txt"

        If MyOpenDialog.ShowDialog <> DialogResult.OK Then
            Exit Sub
        End If

        Dim MyFile As String = MyOpenDialog.FileName
        If Not IO.File.Exists(MyFile) Then
            Exit Sub
        End If
        ' txt_ins is hidden while loading because txt_ins_TextChanged redraws only when the box is
        ' visible. This avoids one redraw per appended line, and every exit path shows the box
        ' again.
        txt_ins.Visible = False
        Dim txtImported As String
        Dim MyStream As IO.StreamReader
        Try
            ' Encoding.Default reads the file in the system's ANSI code page. Only opening the
            ' file is inside the Try, so a failure while reading is not caught here.
            MyStream = New IO.StreamReader(MyFile, System.Text.Encoding.Default)
        Catch ex As Exception
            MessageBox.Show(GetMsg(1550), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txt_ins.Visible = True
            Exit Sub
        End Try
        ' Each line gets vbNewLine appended, so the imported text always ends with a line break.
        Do While Not MyStream.EndOfStream
            txtImported = MyStream.ReadLine
            txt_ins.Text = txt_ins.Text & txtImported & vbNewLine
        Loop
        MyStream.Close()
        MyStream.Dispose()
        txt_ins.Visible = True
        TextToGrafica()
    End Sub

    Private Sub txt_ins_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_ins.TextChanged
        ' The Visible check lets CaricaFileTesto suppress redraws during bulk loading.
        If txt_ins.Visible Then TextToGrafica()
    End Sub

    Private Sub frm_txt_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposing on close means the form instance cannot be shown again, so callers must create
        ' a new one.
        Me.Dispose()
    End Sub

    Private Sub frm_txt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplicaMessaggi()
        Dim ini_borderY, ini_borderX As Int16
        ' The border sizes are the difference between window and client size. The form is then
        ' shrunk so its client area ends just past btn_conf.
        ini_borderX = Me.Width - Me.ClientRectangle.Width
        ini_borderY = Me.Height - Me.ClientRectangle.Height
        Me.Width = btn_conf.Left + btn_conf.Width + ini_borderX + 1
        Me.Height = btn_conf.Top + btn_conf.Height + ini_borderY + 2

        'Enumerazione fonts tra quelli istallati utente
        Dim Fonts As New System.Drawing.Text.InstalledFontCollection
        ' Lists every installed font family, then preselects Arial as the default.
        For Each ff As System.Drawing.FontFamily In Fonts.Families
            ListFont.Items.Add(ff.Name)
        Next
        'Selezione default Arial
        ListFont.Text = "Arial"


    End Sub

    Private Sub txt_dim_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_dim.TextChanged
        ' The Visible guard skips previews while the form is still loading, such as when Load sets
        ' ListFont.Text.
        If Me.Visible Then TextToGrafica()
    End Sub

    Private Sub txt_angle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_angle.TextChanged
        If Me.Visible Then TextToGrafica()
    End Sub


    ''' <summary>
    ''' Each style toggle redraws the preview immediately so the user sees the new font.
    ''' </summary>
    Private Sub btn_bold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_bold.Click
        TextToGrafica()
    End Sub

    Private Sub btn_italic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_italic.Click
        TextToGrafica()
    End Sub

    Private Sub btn_underline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_underline.Click
        TextToGrafica()
    End Sub

    Private Sub ListFont_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListFont.TextChanged
        If Me.Visible Then TextToGrafica()
    End Sub

    Private Sub btn_annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub btn_selvabex_sx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_selvabex_sx.Click


        ' The three alignment buttons are kept mutually exclusive by hand, and the input box's
        ' alignment is changed to match.
        btn_selvabex_dx.Checked = False
        btn_selvabex_center.Checked = False
        txt_ins.TextAlign = HorizontalAlignment.Left
        TextToGrafica()
    End Sub

    Private Sub btn_selvabex_center_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_selvabex_center.Click

        btn_selvabex_dx.Checked = False
        btn_selvabex_sx.Checked = False
        txt_ins.TextAlign = HorizontalAlignment.Center
        TextToGrafica()
    End Sub

    Private Sub btn_selvabex_dx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_selvabex_dx.Click
        btn_selvabex_sx.Checked = False
        btn_selvabex_center.Checked = False
        txt_ins.TextAlign = HorizontalAlignment.Right
        TextToGrafica()
    End Sub


    ''' <summary>
    ''' Entities are added before the form closes; on invalid input AggiungiTesti only warns, and
    ''' the form still closes.
    ''' </summary>
    Private Sub btn_conf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_conf.Click
        AggiungiTesti()
        Me.Close()
        Me.Dispose()
    End Sub


    Private Sub mnu_diametro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_diametro.Click
        ' Appends the menu item's trimmed caption to the text. This raises TextChanged, which
        ' redraws the preview, and focus returns to the input box.
        txt_ins.Text = txt_ins.Text & mnu_diametro.Text.Trim
        txt_ins.Focus()

    End Sub

    Private Sub mnu_graffa1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_graffa1.Click
        txt_ins.Text = txt_ins.Text & mnu_graffa1.Text.Trim
        txt_ins.Focus()

    End Sub

    Private Sub mnu_graffa2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_graffa2.Click
        txt_ins.Text = txt_ins.Text & mnu_graffa2.Text.Trim
        txt_ins.Focus()

    End Sub

    Private Sub mnu_tilde_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_tilde.Click
        txt_ins.Text = txt_ins.Text & mnu_tilde.Text.Trim
        txt_ins.Focus()

    End Sub

    Private Sub mnu_frecc1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_frecc1.Click
        txt_ins.Text = txt_ins.Text & mnu_frecc1.Text.Trim
        txt_ins.Focus()

    End Sub

    Private Sub mnu_frecc2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_frecc2.Click
        txt_ins.Text = txt_ins.Text & mnu_frecc2.Text.Trim
        txt_ins.Focus()

    End Sub

    Private Sub mnu_tratt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_tratt.Click
        txt_ins.Text = txt_ins.Text & mnu_tratt.Text.Trim
        txt_ins.Focus()

    End Sub

    Private Sub mnu_piu_meno_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_piu_meno.Click
        txt_ins.Text = txt_ins.Text & mnu_piu_meno.Text.Trim
        txt_ins.Focus()

    End Sub

    Private Sub mnu_1su4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_1su4.Click
        txt_ins.Text = txt_ins.Text & mnu_1su4.Text.Trim
        txt_ins.Focus()
    End Sub

    Private Sub mnu_1su2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_1su2.Click
        txt_ins.Text = txt_ins.Text & mnu_1su2.Text.Trim
        txt_ins.Focus()
    End Sub

    Private Sub mnu_3su4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_3su4.Click
        txt_ins.Text = txt_ins.Text & mnu_3su4.Text.Trim
        txt_ins.Focus()
    End Sub

    Private Sub mnu_esp2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_esp2.Click
        txt_ins.Text = txt_ins.Text & mnu_esp2.Text.Trim
        txt_ins.Focus()
    End Sub

    Private Sub mnu_esp3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_esp3.Click
        txt_ins.Text = txt_ins.Text & mnu_esp3.Text.Trim
        txt_ins.Focus()
    End Sub

    Private Sub mnu_pto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_pto.Click
        txt_ins.Text = txt_ins.Text & mnu_pto.Text.Trim
        txt_ins.Focus()
    End Sub

    Private Sub btn_open_txt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_open_txt.Click
        CaricaFileTesto()
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    ''' <summary>
    ''' Fills captions and tooltips from GetMsg by message number.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        ListFont.ToolTipText = GetMsg(1529)
        ToolStripLabel1.Text = GetMsg(1530)
        txt_dim.ToolTipText = GetMsg(1531)
        ToolStripLabel2.Text = GetMsg(1532)
        txt_angle.ToolTipText = GetMsg(1533) & vbCrLf & GetMsg(1534)
        ToolStripLabel3.Text = GetMsg(1535)
        btn_bold.ToolTipText = GetMsg(1536)
        btn_italic.ToolTipText = GetMsg(1537)
        btn_underline.ToolTipText = GetMsg(1538)
        btn_selvabex_sx.ToolTipText = GetMsg(1539)
        btn_selvabex_dx.ToolTipText = GetMsg(1540)
        btn_selvabex_center.ToolTipText = GetMsg(1541)
        btn_sfondo.ToolTipText = GetMsg(1542)
        btn_ins_simb.ToolTipText = GetMsg(1543)
        btn_open_txt.ToolTipText = GetMsg(1544)
        btn_annulla.Text = GetMsg(1324)
        btn_conf.Text = GetMsg(1545)
        Label1.Text = GetMsg(1546)
        Text = GetMsg(1547)
    End Sub

End Class
