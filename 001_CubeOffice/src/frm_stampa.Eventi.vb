' Event handlers for a print form. The form chooses the printer and page, sets the scale and
' origin, picks the print limits, edits the colours in the style grid and saves or loads named
' print sheets. Most handlers change shared form state and then call helper routines to recompute
' the scale, centre the drawing or redraw the page preview. The shared state is MyPrinterSetting
' and the MaxX/MinX/MaxY/MinY limits. ApplicaMessaggi fills every caption with text from
' MsgLoader.
Imports CubeADriver
Imports System.Drawing.Printing.Printerresolution
Imports System.Drawing.Printing
Imports AppShared

Partial Public Class frm_stampa
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Binds a temporary PrintDocument to MyPrinterSetting so that PageSetupDialog edits those
    ''' settings. Only OK replaces MyPrinterSetting. The document is disposed once the dialog
    ''' closes, and the labels and preview are refreshed either way.
    ''' </summary>
    Private Sub BtnPagina_Click(sender As System.Object, e As System.EventArgs) Handles BtnPagina.Click
        Dim myDoc As New PrintDocument()
        myDoc.PrinterSettings = MyPrinterSetting
        PageSetupDialog.Document = myDoc

        If PageSetupDialog.ShowDialog = DialogResult.OK Then
            MyPrinterSetting = PageSetupDialog.PrinterSettings()
        End If
        myDoc.Dispose()
        ' PaperSize reports Width and Height for portrait in hundredths of an inch, scaled here by
        ' inchTOmm. Landscape swaps the two figures so the label lists them in the printed
        ' orientation; for example, a size of 827 x 1169 shows as 1169 x 827 scaled.
        If MyPrinterSetting.DefaultPageSettings.Landscape = False Then
            LblPaperName.Text = MyPrinterSetting.DefaultPageSettings.PaperSize.PaperName & " " & MsgLoader.GetMsg(14056)
            LblPaperOrient.Text = MyOutFormat(MyPrinterSetting.DefaultPageSettings.PaperSize.Width * inchTOmm, "0", 0) & " x " & MyOutFormat(MyPrinterSetting.DefaultPageSettings.PaperSize.Height * inchTOmm, "0", 0)
        Else
            LblPaperName.Text = MyPrinterSetting.DefaultPageSettings.PaperSize.PaperName & " " & MsgLoader.GetMsg(14057)
            LblPaperOrient.Text = MyOutFormat(MyPrinterSetting.DefaultPageSettings.PaperSize.Height * inchTOmm, "0", 0) & " x " & MyOutFormat(MyPrinterSetting.DefaultPageSettings.PaperSize.Width * inchTOmm, "0", 0)
        End If


        ' Redraws the preview so it matches the page settings now in effect.
        DisegnaPagina()
    End Sub

    ''' <summary>
    ''' ShowNetwork lets the dialog list network printers. The paper label is rewritten even on
    ''' Cancel, but only with the paper name and not the orientation text that BtnPagina_Click adds.
    ''' </summary>
    Private Sub BtnSetupPrinter_Click(sender As System.Object, e As System.EventArgs) Handles BtnSetupPrinter.Click


        dlgPrint.ShowNetwork = True
        If dlgPrint.ShowDialog() = Windows.Forms.DialogResult.OK Then
            MyPrinterSetting = dlgPrint.PrinterSettings
        Else
            'note: Even if the user clicks Cancel here, MyPrinterSetting will
            'be the same as it already was.
        End If
        LblPaperName.Text = MyPrinterSetting.DefaultPageSettings.PaperSize.PaperName


    End Sub

    Private Sub ListPrinter_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListPrinter.SelectedIndexChanged
        ' Renames the printer on the existing settings object instead of replacing it, so the
        ' other settings stay as they are.
        MyPrinterSetting.PrinterName = ListPrinter.Text

    End Sub

    Private Sub ListScale_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListScale.SelectedIndexChanged
        ' ImpostaScala runs only while the scale list is visible, so changes made while it is
        ' hidden do not recompute the scale.
        If ListScale.Visible = True Then
            ImpostaScala()
        End If

    End Sub

    Private Sub txt_orX_TextChanged(sender As System.Object, e As System.EventArgs) Handles txt_orX.TextChanged
        If txt_orX.Visible = True Then
            ' Turns commas into dots so that either decimal separator can be typed. Setting Text
            ' here fires TextChanged again, but that second pass finds no comma and leaves the
            ' text as it is.
            txt_orX.Text = txt_orX.Text.Replace(",", ".")
            ImpostaScala()
        End If

    End Sub

    Private Sub txt_orY_TextChanged(sender As System.Object, e As System.EventArgs) Handles txt_orY.TextChanged
        If txt_orY.Visible = True Then
            txt_orY.Text = txt_orY.Text.Replace(",", ".")
            ImpostaScala()
        End If

    End Sub

    Private Sub ListScale_TextChanged(sender As System.Object, e As System.EventArgs) Handles ListScale.TextChanged
        If ListScale.Visible = True Then
            ImpostaScala()
        End If

    End Sub

    Private Sub btn_center_Click(sender As System.Object, e As System.EventArgs) Handles btn_center.Click
        ' In window mode the typed limits must first pass ImpostaLimitiStampa; if it returns
        ' False, the drawing is not centred.
        If op_finestra.Checked = True Then
            If ImpostaLimitiStampa() = False Then Exit Sub
        End If
        
        CentraSuFoglio()

    End Sub

    ''' <summary>
    ''' Switches to the stored limits: disables the window inputs, copies the *_St values into the
    ''' working limits and redraws.
    ''' </summary>
    Private Sub op_limiti_Click(sender As System.Object, e As System.EventArgs) Handles op_limiti.Click
        txt_maxX.Enabled = False
        txt_minX.Enabled = False
        txt_maxY.Enabled = False
        txt_minY.Enabled = False
        btn_sel_area.Enabled = False
        OpLimitFin.Enabled = False
        MaxX = MaxX_St
        MinX = MinX_St
        MaxY = MaxY_St
        MinY = MinY_St
        DisegnaPagina()
    End Sub

    Private Sub btn_sel_area_Click(sender As System.Object, e As System.EventArgs) Handles btn_sel_area.Click
        ' For these four SfondoGrafica values, colour slot 7 of the global table is set to white
        ' before control passes to rito.ExternalCommand(1, 0). The form then hides itself while
        ' the area is picked.
        If SfondoGrafica = 0 Or SfondoGrafica = 256 Or SfondoGrafica = 257 Or SfondoGrafica = 258 Then
            GlobalColorTable.GlobalColorTable.ColorTable(7) = Color.White
        End If
        rito.ExternalCommand(1, 0)
        Me.Hide()

    End Sub

    Private Sub op_finestra_Click(sender As System.Object, e As System.EventArgs) Handles op_finestra.Click
        ' Enables the window inputs first, so the user can fix the limits even when
        ' ImpostaLimitiStampa rejects them and the preview is not redrawn.
        txt_maxX.Enabled = True
        txt_minX.Enabled = True
        txt_maxY.Enabled = True
        txt_minY.Enabled = True
        btn_sel_area.Enabled = True
        OpLimitFin.Enabled = True

        If ImpostaLimitiStampa() = True Then
            DisegnaPagina()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub GridStili_CellMouseUp(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GridStili.CellMouseUp
        Dim stilitem As Short
        Dim frmcolori As New frm_colori
        Dim ncad As New ThpCAD
        Dim a As Integer
        a = e.ColumnIndex
        ' Only column 1 opens the colour picker. A result of -10 leaves the row unchanged; any
        ' other index sets the back colour of the row's "stampa" cell from the global colour table
        ' and stores the index as text.
        Select Case a
            Case 1
                stilitem = frmcolori.IndexColorSel(1)
                If stilitem <> -10 Then
                    GridStili.Item("stampa", e.RowIndex).Style.BackColor = GlobalColorTable.GlobalColorTable.ColorTable(stilitem)
                    GridStili.Item("stampa", e.RowIndex).Value = stilitem.ToString.Trim
                Else
                    Exit Sub
                End If
        End Select
    End Sub

    Private Sub btn_layer_Click(sender As System.Object, e As System.EventArgs) Handles btn_layer.Click
        ' Hands the layer step to rito with command code 3.
        rito.ExternalCommand(3, 0)

    End Sub

    Private Sub btn_save_Click(sender As System.Object, e As System.EventArgs) Handles btn_save.Click
        ' RecuperaStili runs before SalvaStili, so the save works on whatever state that call
        ' prepares.
        RecuperaStili()
        SalvaStili()
    End Sub

    Private Sub btn_open_Click(sender As System.Object, e As System.EventArgs) Handles btn_open.Click
        ' ImpostaTabellaStili runs after ApriStili so the grid shows the styles just loaded.
        ApriStili()
        ImpostaTabellaStili()

    End Sub

    Private Sub TabPage1_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles TabPage1.Paint

        ' Draws fixed decoration at hard-coded pixel positions: the printer image and a 2-pixel
        ' frame.
        Dim pn As New Pen(Brushes.Black)
        pn.Width = 2
        e.Graphics.DrawImage(My.Resources.printer, 550, 310)
        e.Graphics.DrawRectangle(pn, 514, 106, 148, 138)
        pn.Dispose()
    End Sub

    Private Sub ListTavole_Click(sender As System.Object, e As System.EventArgs) Handles ListTavole.Click
        TxtNomeTav.Text = ListTavole.SelectedItems(0).Text
    End Sub

    Private Sub BtnSalva_Click(sender As System.Object, e As System.EventArgs) Handles BtnSalva.Click
        SalvaTavolaStampa()
    End Sub

    Private Sub BtnCancTav_Click(sender As System.Object, e As System.EventArgs) Handles BtnCancTav.Click
        ' With nothing selected there is no sheet name to delete, so the handler stops.
        If ListTavole.SelectedItems.Count = 0 Then Exit Sub
        Dim nometav As String
        nometav = ListTavole.SelectedItems(0).Text
        CancellaTavolaStampa(nometav)
    End Sub

    Private Sub BtnLoadTavola_Click(sender As System.Object, e As System.EventArgs) Handles BtnLoadTavola.Click
        ' Same guard as deletion: loading needs a selected sheet name.
        If ListTavole.SelectedItems.Count = 0 Then Exit Sub
        Dim nometav As String
        nometav = ListTavole.SelectedItems(0).Text
        ImpostaTavolaDiStampa(nometav)

    End Sub

    Private Sub frm_stampa_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The gradient band starts 6 pixels above the close button and reaches the bottom edge.
        ' For example, with BtnClose.Top = 400 and a client height of 450, it spans y 394 with
        ' height 56. The 90-degree angle runs the gradient from white at the top to grey at the
        ' bottom.
        Dim rect As New Rectangle(0, BtnClose.Top - 6, Me.ClientRectangle.Width, Me.ClientRectangle.Height - BtnClose.Top + 6)
        Using LGB As New Drawing2D.LinearGradientBrush(rect, Color.FromArgb(255, 255, 255, 255), Color.FromArgb(255, 180, 180, 180), 90, False)
            e.Graphics.FillRectangle(LGB, rect)
        End Using

        Using pe As New Pen(Color.DarkGray, 1)
            ' A dark grey line along the top edge of the client area.
            e.Graphics.DrawLine(pe, 0, 0, Me.ClientRectangle.Width, 0)
        End Using


    End Sub


    ''' <summary>
    ''' Sets control and form captions from message numbers 14000 to 14036, in the order assigned
    ''' here.
    ''' </summary>
    Sub ApplicaMessaggi()
        BtnStampa.Text = MsgLoader.GetMsg(14000)
        BtnClose.Text = MsgLoader.GetMsg(14001)
        TabPage1.Text = MsgLoader.GetMsg(14002)
        OpLimitFin.Text = MsgLoader.GetMsg(14003)
        btn_sel_area.Text = MsgLoader.GetMsg(14004)
        Label12.Text = MsgLoader.GetMsg(14005)
        lbl_maxX.Text = MsgLoader.GetMsg(14006)
        lbl_maxY.Text = MsgLoader.GetMsg(14007)
        lbl_minx.Text = MsgLoader.GetMsg(14008)
        op_finestra.Text = MsgLoader.GetMsg(14009)
        op_limiti.Text = MsgLoader.GetMsg(14010)
        Label10.Text = MsgLoader.GetMsg(14011)
        btn_center.Text = MsgLoader.GetMsg(14012)
        Label9.Text = MsgLoader.GetMsg(14013)
        Label7.Text = MsgLoader.GetMsg(14014)
        Label6.Text = MsgLoader.GetMsg(14015)
        Label5.Text = MsgLoader.GetMsg(14016)
        Label4.Text = MsgLoader.GetMsg(14017)
        Label3.Text = MsgLoader.GetMsg(14018)
        Label2.Text = MsgLoader.GetMsg(14019)
        Label1.Text = MsgLoader.GetMsg(14020)
        BtnSetupPrinter.Text = MsgLoader.GetMsg(14021)
        BtnPagina.Text = MsgLoader.GetMsg(14022)
        TabPage2.Text = MsgLoader.GetMsg(14023)
        btn_save.Text = MsgLoader.GetMsg(14024)
        btn_open.Text = MsgLoader.GetMsg(14025)
        Label11.Text = MsgLoader.GetMsg(14026)
        btn_layer.Text = MsgLoader.GetMsg(14027)
        op_stili.Text = MsgLoader.GetMsg(14028)
        op_layer.Text = MsgLoader.GetMsg(14029)
        TabPage3.Text = MsgLoader.GetMsg(14030)
        BtnLoadTavola.Text = MsgLoader.GetMsg(14031)
        BtnCancTav.Text = MsgLoader.GetMsg(14032)
        BtnSalva.Text = MsgLoader.GetMsg(14033)
        Label14.Text = MsgLoader.GetMsg(14034)
        Label13.Text = MsgLoader.GetMsg(14035)
        Text = MsgLoader.GetMsg(14036)

    End Sub


End Class
