' Handles the clicks, key presses and text changes of the main ribbon form's toolbars, menus,
' status labels and command line. Most buttons send a command string, read from MsgLoader by
' number, to InviaComando. Keys passed to the keyboard handlers become characters appended to
' RigaComando, and Enter there sends the line, falling back to the default VarCmdOpDef when the
' line is blank. Each change to RigaComando can draw a live text preview and a prompt box near the
' cursor, built on a copy of BufferBitmapTemp and painted onto the active picture box. The scale
' list parses "1:N" into ScalaPianta and CharFact before regenerating the graphics, and the
' toolbar menu items re-dock and toggle bars and keep their check marks in step with visibility.
Imports ThEditor

Partial Class rito
    Inherits System.Windows.Forms.RibbonForm


    ''' <summary>
    ''' Copies the button's check state into slot 14 of the Osnap array, True only when fully
    ''' Checked, so an Indeterminate state counts as off; the array is written before
    ''' AttivaDisattivaSnapOggetto runs so that call sees the new value.
    ''' </summary>
    Private Sub BtnOsnap14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOsnap14.Click
        If BtnOsnap14.CheckState = CheckState.Checked Then
            Osnap(14) = True
        Else
            Osnap(14) = False
        End If
        'Mostra/nasconde pulsanti snap ad oggetto
        AttivaDisattivaSnapOggetto()
    End Sub
    ''' <summary>
    ''' The view, window and zoom buttons below each pass a command string read from MsgLoader by
    ''' number to InviaComando with True, the flag every toolbar button in this file uses; text
    ''' typed on the command line and the Delete key pass False instead.
    ''' </summary>
    Private Sub btnPianta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPianta.Click
        InviaComando(MsgLoader.GetMsg(1383), True) 'Vista
    End Sub
    Private Sub btnV3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnV3D.Click
        InviaComando(MsgLoader.GetMsg(1384), True) 'Vista
    End Sub
    Private Sub btnFinVert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinVert.Click
        InviaComando(MsgLoader.GetMsg(1418), True)
    End Sub
    Private Sub btnFinOriz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinOriz.Click
        InviaComando(MsgLoader.GetMsg(1419), True)
    End Sub
    ''' <summary>
    ''' Sends the same message 1383 as btnPianta, so the two buttons issue an identical command;
    ''' btnFullScreen3D likewise repeats message 1384 of btnV3D.
    ''' </summary>
    Private Sub btnFullScreenPianta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFullScreenPianta.Click
        InviaComando(MsgLoader.GetMsg(1383), True)     'PIANTA  
    End Sub
    Private Sub btnFullScreen3D_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFullScreen3D.Click
        InviaComando(MsgLoader.GetMsg(1384), True)     'VISTA3D  
    End Sub
    ''' <summary>
    ''' Acts only on the Enter key. The text must start with "1:"; anything else shows a warning and
    ''' resets the box to "1:200" without touching the current scale or redrawing.
    ''' </summary>
    Private Sub ListScale_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListScale.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
            Dim tmpStr As String = ListScale.Text.Trim
            If Not tmpStr.StartsWith("1:") Then
                MessageBox.Show(MsgLoader.GetMsg(1667), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ListScale.Text = "1:200"
                Exit Sub
            End If
            ' Drops the "1:" prefix. Val reads the leading number and stops at the first character
            ' it cannot parse, so "1:250" gives 250, "1:250x" also gives 250, and "1:abc" or "1:0"
            ' give 0 and are rejected with the second warning.
            tmpStr = tmpStr.Substring(2)
            If Val(tmpStr) <= 0 Then
                MessageBox.Show(MsgLoader.GetMsg(1668), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ListScale.Text = "1:200"
                Exit Sub
            End If
            ' Example: "1:500" with UniMisDist 1 sets ScalaPianta to 500 and CharFact to 500;
            ' CharFact also scales text height in TextDinToGrafica, so the regenerated drawing
            ' follows the new scale.
            ScalaPianta = Val(tmpStr) 'singoli
            CharFact = ScalaPianta * UniMisDist
            RigeneraGrafica(False) 'Rigenera la grafica
        End If
    End Sub

    ''' <summary>
    ''' Same checks and updates as the Enter branch of ListScale_KeyPress, run whenever an item is
    ''' picked from the list; a change to one copy has to be made in the other as well.
    ''' </summary>
    Private Sub ListScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListScale.SelectedIndexChanged
        Dim tmpStr As String = ListScale.Text.Trim
        If Not tmpStr.StartsWith("1:") Then
            MessageBox.Show(MsgLoader.GetMsg(1667), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ListScale.Text = "1:200"
            Exit Sub
        End If
        tmpStr = tmpStr.Substring(2)
        If Val(tmpStr) <= 0 Then
            MessageBox.Show(MsgLoader.GetMsg(1668), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ListScale.Text = "1:200"
            Exit Sub
        End If
        ScalaPianta = Val(tmpStr) 'singoli
        CharFact = ScalaPianta * UniMisDist
        RigeneraGrafica(False) 'Rigenera la grafica
    End Sub
    Private Sub ToolStripButtonZoomLim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomLim.Click
        InviaComando(MsgLoader.GetMsg(1088), True)     'ZOOM LIMITI 
    End Sub
    Private Sub ToolStripButtonZoomFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomFin.Click
        InviaComando(MsgLoader.GetMsg(1089), True)     'ZOOM FINESTRA 
    End Sub
    Private Sub ToolStripButtonZoomPto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomPto.Click
        InviaComando(MsgLoader.GetMsg(1090), True)     'ZOOM PUNTO 
    End Sub
    Private Sub ToolStripButtonFinZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFinZoom.Click
        InviaComando(MsgLoader.GetMsg(1091), True)     'ZOOM FINALE 
    End Sub
    Private Sub ToolStripButtonZoomPi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomPi.Click
        InviaComando(MsgLoader.GetMsg(1092), True)     'ZOOM +
    End Sub
    Private Sub ToolStripButtonZoomMe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomMe.Click
        InviaComando(MsgLoader.GetMsg(1094), True)     'ZOOM -
    End Sub
    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        InviaComando(MsgLoader.GetMsg(1095), True)     'PAN
    End Sub
    ''' <summary>
    ''' Toggles the project bar. A bar whose parent has AccessibleName "SfondoCAD" is first moved
    ''' back into the left panel of ToolStripContainer1, then its visibility flips; any other parent
    ''' is left as it is. GestioneProgettoToolStripMenuItem_Click does exactly the same.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        If tbProject.Parent.AccessibleName = "SfondoCAD" Then tbProject.Parent = ToolStripContainer1.LeftToolStripPanel

        If tbProject.Visible = True Then
            tbProject.Visible = False
        Else
            tbProject.Visible = True
        End If
    End Sub

    Private Sub btnLogComandi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogComandi.Click
        ' The log is opened only if the text file named by message 1400 exists in ThpTempDir;
        ' otherwise the click does nothing.
        If System.IO.File.Exists(ThpTempDir & "\" & MsgLoader.GetMsg(1400) & ".txt") Then
            Using lEditorHTML As New ShowEditor
                ' The editor covers the bottom third of the content panel: its top edge is at two
                ' thirds of the panel height, converted to screen coordinates, with full width and
                ' a third of the height. For a panel 1200 wide and 900 high this gives top 600 in
                ' client units, width 1200 and height 300.
                Dim LocP As New Point(0, CInt(ToolStripContainer1.ContentPanel.Height * 2.0# / 3.0#))
                LocP = ToolStripContainer1.ContentPanel.PointToScreen(LocP)
                Dim dimX As Integer = ToolStripContainer1.ContentPanel.Width
                Dim dimY As Integer = CInt(ToolStripContainer1.ContentPanel.Height / 3.0#)
                ' The ShowEditor object is disposed when the Using block ends, after
                ' VisualizzaEditor returns.
                lEditorHTML.VisualizzaEditor(ThpTempDir & "\" & MsgLoader.GetMsg(1400) & ".txt", CShort(TipoEditor.Txt), LocP, dimX, dimY)
            End Using
        End If
    End Sub

    Private Sub btnCalcolatrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalcolatrice.Click
        ' Starts the Windows calculator by file name alone, so the executable is found through the
        ' system search path.
        System.Diagnostics.Process.Start("calc.exe")
    End Sub

    ''' <summary>
    ''' These five buttons send their own caption as the command, so what they run is whatever text
    ''' is set on the button at click time, not a fixed message number.
    ''' </summary>
    Private Sub btnOpCAD1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpCAD1.Click
        InviaComando(btnOpCAD1.Text, True)
    End Sub
    Private Sub btnOpCAD2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpCAD2.Click
        InviaComando(btnOpCAD2.Text, True)
    End Sub
    Private Sub btnOpCAD3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpCAD3.Click
        InviaComando(btnOpCAD3.Text, True)
    End Sub
    Private Sub btnOpCAD4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpCAD4.Click
        InviaComando(btnOpCAD4.Text, True)
    End Sub
    Private Sub btnOpCAD5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpCAD5.Click
        InviaComando(btnOpCAD5.Text, True)
    End Sub
    ''' <summary>
    ''' Each menu item below toggles one toolbar the same way: a bar whose parent has AccessibleName
    ''' "SfondoCAD" is re-docked into a fixed panel of ToolStripContainer1, the top panel for the
    ''' layout, layer, drawing and edit bars and the right panel for the zoom, snap, main,
    ''' topographic point and measure bars, and then shown or hidden.
    ''' </summary>
    Private Sub VisteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VisteToolStripMenuItem.Click
        If tbLayout.Parent.AccessibleName = "SfondoCAD" Then tbLayout.Parent = ToolStripContainer1.TopToolStripPanel
        If tbLayout.Visible = True Then
            tbLayout.Visible = False
        Else
            tbLayout.Visible = True
        End If
    End Sub
    Private Sub LayerToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerToolStripMenuItem.Click
        If tbLayer.Parent.AccessibleName = "SfondoCAD" Then tbLayer.Parent = ToolStripContainer1.TopToolStripPanel
        If tbLayer.Visible = True Then
            tbLayer.Visible = False
        Else
            tbLayer.Visible = True
        End If
    End Sub

    Private Sub ZoomToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomToolStripMenuItem.Click
        If tbZoom.Parent.AccessibleName = "SfondoCAD" Then tbZoom.Parent = ToolStripContainer1.RightToolStripPanel
        If tbZoom.Visible = True Then
            tbZoom.Visible = False
        Else
            tbZoom.Visible = True
        End If
    End Sub

    Private Sub GestioneProgettoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GestioneProgettoToolStripMenuItem.Click
        If tbProject.Parent.AccessibleName = "SfondoCAD" Then tbProject.Parent = ToolStripContainer1.LeftToolStripPanel
        If tbProject.Visible = True Then
            tbProject.Visible = False
        Else
            tbProject.Visible = True
        End If
    End Sub

    Private Sub OsnapToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OsnapToolStripMenuItem.Click
        If tbOsnap.Parent.AccessibleName = "SfondoCAD" Then tbOsnap.Parent = ToolStripContainer1.RightToolStripPanel
        If tbOsnap.Visible = True Then
            tbOsnap.Visible = False
        Else
            tbOsnap.Visible = True
        End If
    End Sub
    Private Sub CadDisToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CadDisToolStripMenuItem.Click
        If tbDisegno.Parent.AccessibleName = "SfondoCAD" Then tbDisegno.Parent = ToolStripContainer1.TopToolStripPanel
        If tbDisegno.Visible = True Then
            tbDisegno.Visible = False
        Else
            tbDisegno.Visible = True
        End If
    End Sub

    Private Sub CadModifToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CadModifToolStripMenuItem.Click
        If tbModifCAD.Parent.AccessibleName = "SfondoCAD" Then tbModifCAD.Parent = ToolStripContainer1.TopToolStripPanel
        If tbModifCAD.Visible = True Then
            tbModifCAD.Visible = False
        Else
            tbModifCAD.Visible = True
        End If
    End Sub
    Private Sub PrincToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrincToolStripMenuItem.Click
        If TbPrinc.Parent.AccessibleName = "SfondoCAD" Then TbPrinc.Parent = ToolStripContainer1.RightToolStripPanel
        If TbPrinc.Visible = True Then
            TbPrinc.Visible = False
        Else
            TbPrinc.Visible = True
        End If
    End Sub

    Private Sub PuntiTopograficiToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PuntiTopograficiToolStripMenuItem.Click
        If TbPuntiTopo.Parent.AccessibleName = "SfondoCAD" Then TbPuntiTopo.Parent = ToolStripContainer1.RightToolStripPanel
        If TbPuntiTopo.Visible = True Then
            TbPuntiTopo.Visible = False
        Else
            TbPuntiTopo.Visible = True
        End If
    End Sub

    Private Sub TbMisToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbMisToolStripMenuItem.Click
        If tbMisure.Parent.AccessibleName = "SfondoCAD" Then tbMisure.Parent = ToolStripContainer1.RightToolStripPanel
        If tbMisure.Visible = True Then
            tbMisure.Visible = False
        Else
            tbMisure.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' The toggle handlers never set the menu items' Checked state, so it is refreshed from each
    ''' bar's Visible flag every time the drop-down opens; a bar added to the menu needs its own
    ''' line here too.
    ''' </summary>
    Private Sub ToolStripDropDownButtonBarre_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButtonBarre.DropDownOpening
        OsnapToolStripMenuItem.Checked = tbOsnap.Visible
        CadDisToolStripMenuItem.Checked = tbDisegno.Visible
        CadModifToolStripMenuItem.Checked = tbModifCAD.Visible
        TbMisToolStripMenuItem.Checked = tbMisure.Visible
        GestioneProgettoToolStripMenuItem.Checked = tbProject.Visible
        LayerToolStripMenuItem.Checked = tbLayer.Visible
        VisteToolStripMenuItem.Checked = tbLayout.Visible
        PrincToolStripMenuItem.Checked = TbPrinc.Visible
        ZoomToolStripMenuItem.Checked = tbZoom.Visible
        PuntiTopograficiToolStripMenuItem.Checked = TbPuntiTopo.Visible
    End Sub

    ''' <summary>
    ''' The drawing and editing buttons below map one to one onto message numbers; the number
    ''' decides which command runs, so buttons sharing a number run the same command.
    ''' </summary>
    Private Sub BtnDisLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnDisLine.Click
        InviaComando(MsgLoader.GetMsg(24), True)
    End Sub

    Private Sub BtnDisPoli_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnDisPoli.Click
        InviaComando(MsgLoader.GetMsg(25), True)
    End Sub

    Private Sub BtnDisCerchCR_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnDisCerchCR.Click
        InviaComando(MsgLoader.GetMsg(23), True)
    End Sub
    Private Sub btnPoligono_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPoligono.Click
        InviaComando(MsgLoader.GetMsg(1099), True)
    End Sub

    Private Sub btnRettangolo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRettangolo.Click
        InviaComando(MsgLoader.GetMsg(27), True)
    End Sub

    Private Sub btnArco3P_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnArco3P.Click
        InviaComando(MsgLoader.GetMsg(26), True)
    End Sub

    Private Sub btnEllisse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEllisse.Click
        InviaComando(MsgLoader.GetMsg(28), True)
    End Sub

    Private Sub btnPunto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPunto.Click
        InviaComando(MsgLoader.GetMsg(31), True)
    End Sub

    Private Sub btnCampitura_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCampitura.Click
        InviaComando(MsgLoader.GetMsg(30), True)
    End Sub
    Private Sub btnTesto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTesto.Click
        InviaComando(MsgLoader.GetMsg(1101), True)
    End Sub

    Private Sub BtnTestoDin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnTestoDin.Click
        InviaComando(MsgLoader.GetMsg(492), True)
    End Sub
    Private Sub btnFaccia3D_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFaccia3D.Click
        InviaComando(MsgLoader.GetMsg(29), True)
    End Sub

    Private Sub btnBarbetta_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBarbetta.Click
        InviaComando(MsgLoader.GetMsg(1100), True)
    End Sub

    ''' <summary>
    ''' Message 1104 is also what the Delete key sends from the keyboard handlers, but those pass
    ''' False instead of True.
    ''' </summary>
    Private Sub btnCancella_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancella.Click
        InviaComando(MsgLoader.GetMsg(1104), True)
    End Sub

    Private Sub btnSposta_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSposta.Click
        InviaComando(MsgLoader.GetMsg(1105), True)
    End Sub
    Private Sub btnCopia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCopia.Click
        InviaComando(MsgLoader.GetMsg(1106), True)
    End Sub

    Private Sub btnRuota_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRuota.Click
        InviaComando(MsgLoader.GetMsg(1107), True)
    End Sub

    Private Sub btnSpecchio_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSpecchio.Click
        InviaComando(MsgLoader.GetMsg(1108), True)
    End Sub

    Private Sub btnScala_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnScala.Click
        InviaComando(MsgLoader.GetMsg(1109), True)
    End Sub
    Private Sub btnAllinea_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAllinea.Click
        InviaComando(MsgLoader.GetMsg(1110), True)
    End Sub
    Private Sub btnCima_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCima.Click
        InviaComando(MsgLoader.GetMsg(1112), True)
    End Sub
    Private Sub btnRaccorda_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRaccorda.Click
        InviaComando(MsgLoader.GetMsg(1111), True)
    End Sub
    Private Sub btnOffset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOffset.Click
        InviaComando(MsgLoader.GetMsg(803), True)
    End Sub

    Private Sub btnTaglia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTaglia.Click
        InviaComando(MsgLoader.GetMsg(1113), True)
    End Sub

    Private Sub btnEstendi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEstendi.Click
        InviaComando(MsgLoader.GetMsg(1114), True)
    End Sub

    Private Sub btnSpezza_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSpezza.Click
        InviaComando(MsgLoader.GetMsg(1115), True)
    End Sub

    Private Sub btnEsplodi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEsplodi.Click
        InviaComando(MsgLoader.GetMsg(1116), True)
    End Sub
    Private Sub btnPrimoPiano_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrimoPiano.Click
        InviaComando(MsgLoader.GetMsg(1174), True)
    End Sub

    Private Sub btnSecondoPiano_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSecondoPiano.Click
        InviaComando(MsgLoader.GetMsg(1176), True)
    End Sub

    Private Sub btnRaggruppa_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRaggruppa.Click
        InviaComando(MsgLoader.GetMsg(1117), True)
    End Sub

    Private Sub btnSepara_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSepara.Click
        InviaComando(MsgLoader.GetMsg(1118), True)
    End Sub
    Private Sub ToolStripButtonMisCoord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMisCoord.Click
        InviaComando(MsgLoader.GetMsg(1121), True)
    End Sub

    Private Sub ToolStripButtonMisDist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMisDist.Click
        InviaComando(MsgLoader.GetMsg(1122), True)
    End Sub

    Private Sub ToolStripButtonMisAngle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMisAngle.Click
        InviaComando(MsgLoader.GetMsg(1123), True)
    End Sub

    Private Sub ToolStripButtonMisArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMisArea.Click
        InviaComando(MsgLoader.GetMsg(1124), True)
    End Sub

    Private Sub ToolStripButtonMisVol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMisVol.Click
        InviaComando(MsgLoader.GetMsg(1125), True)
    End Sub
    Private Sub ToolStripButtonListEnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonListEnt.Click
        InviaComando(MsgLoader.GetMsg(1126), True)
    End Sub
    Private Sub BtnCopiaClip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCopiaClip.Click
        InviaComando(MsgLoader.GetMsg(11), True)
    End Sub
    Private Sub BtnIncollaClip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnIncollaClip.Click
        InviaComando(MsgLoader.GetMsg(12), True)
    End Sub
    Private Sub BtnPropCAD_Click(sender As Object, e As EventArgs) Handles BtnPropCAD.Click
        InviaComando(MsgLoader.GetMsg(1119), True)
    End Sub
    Private Sub BtnCopiaProp_Click(sender As Object, e As EventArgs) Handles BtnCopiaProp.Click
        InviaComando(MsgLoader.GetMsg(1120), True)
    End Sub
    Private Sub BtnNuovoPtoTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNuovoPtoTopo.Click
        InviaComando(MsgLoader.GetMsg(1246), True)
    End Sub
    Private Sub BtnPropPtoTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPropPtoTopo.Click
        InviaComando(MsgLoader.GetMsg(1248), True)
    End Sub
    Private Sub BtnTabellaPuntiTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTabellaPuntiTopo.Click
        InviaComando(MsgLoader.GetMsg(1385), True)
    End Sub
    Private Sub BtnCodiciPunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InviaComando(MsgLoader.GetMsg(2015), True) 'Verifica Codici punto
    End Sub

    ''' <summary>
    ''' Unlike the other buttons, this one sends a literal command name, so its command does not
    ''' follow the text that MsgLoader returns.
    ''' </summary>
    Private Sub BtnArchPunti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnArchPunti.Click
        InviaComando("archpunti", True)
    End Sub
    ''' <summary>
    ''' Turns one key event into an action or into text on RigaComando. The modifier flags are
    ''' stored on every call, before any branch, so ShiftPress and CtrlPress follow the latest key
    ''' even for Escape, F8 and Delete.
    ''' </summary>
    Private Sub EventiTastiera3D(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        ShiftPress = e.Shift
        CtrlPress = e.Control
        ' Escape clears the running command first and then the selection; F8 switches orthogonal
        ' mode through OrtoOnOff.
        If e.KeyCode = Keys.Escape Then
            ResettaComandi()
            ResetSelezione()
        ElseIf e.KeyCode = Keys.F8 Then
            OrtoOnOff()
        ElseIf e.KeyCode = Keys.Delete Then
            ' Delete sends message 1104 straight away without appending anything to the command
            ' line.
            InviaComando(MsgLoader.GetMsg(1104), False)
        Else
            Dim txt As String
            ' Only the new key name goes through the replacements, so text already on the line is
            ' kept as typed.
            txt = e.KeyCode.ToString.ToLower
            ' Names of one character, the letters, skip the chain and are appended as they are;
            ' keys whose names the chain removes entirely, such as ShiftKey or Back, append
            ' nothing.
            If txt.Length > 1 Then
                ' Key names are appended in lower case and then rewritten into the character they
                ' stand for. The order of the replacements matters. Every "d" is removed early, so
                ' the later patterns are spelled without it. For example, Keys.Divide gives
                ' "divide", then "ivie", then "/". Keys.Decimal gives "ecimal", then ".".
                ' Keys.OemPeriod gives "oemperio", then ".". Keys.D7 gives "d7", then "7".
                ' "oemopenbrackets" must be removed before "en", or it would be left as
                ' "oemopbrackets". Keys.NumPad5 typed after "12" gives "numpad5", then "5", so "125".
                txt = txt.Replace("numpad", "").Replace("d", "").Replace("shiftkey", "").Replace("controlkey", "").Replace("return", "").Replace("subtract", "-").Replace("oemminus", "-").Replace("multiply", "*").Replace("ivie", "/").Replace("capital", "").Replace(", control", "").Replace("oem5", "").Replace("back", "").Replace("oemcomma", ",").Replace("oemperio", ".").Replace("oemquestion", "ù").Replace("oem7", "à").Replace("oemtile", "ò").Replace("oem1", "è").Replace("insert", "").Replace("oem6", "").Replace("oemopenbrackets", "").Replace("en", "").Replace("home", "").Replace("ecimal", ".")
            End If
            ' Text is appended, never replaced, so characters build up on the line until Enter is
            ' handled in RigaComando_KeyUp.
            RigaComando.Text &= txt
            ' The caret goes after the last character. Focus then moves to the command line, so
            ' the next keys are typed there directly.
            RigaComando.SelectionStart = RigaComando.Text.Length
            RigaComando.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same logic as EventiTastiera3D step for step, replacement chain included;
    ''' BarraStato_PreviewKeyDown routes its keys here. A change to the key mapping has to be copied
    ''' into all three keyboard handlers.
    ''' </summary>
    Private Sub EventiTastieraPianta(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        ShiftPress = e.Shift
        CtrlPress = e.Control
        If e.KeyCode = Keys.Escape Then
            ResettaComandi()
            ResetSelezione()
        ElseIf e.KeyCode = Keys.F8 Then
            OrtoOnOff()
        ElseIf e.KeyCode = Keys.Delete Then
            InviaComando(MsgLoader.GetMsg(1104), False)
        Else
            Dim txt As String
            txt = e.KeyCode.ToString.ToLower
            If txt.Length > 1 Then
                txt = txt.Replace("numpad", "").Replace("d", "").Replace("shiftkey", "").Replace("controlkey", "").Replace("return", "").Replace("subtract", "-").Replace("oemminus", "-").Replace("multiply", "*").Replace("ivie", "/").Replace("capital", "").Replace(", control", "").Replace("oem5", "").Replace("back", "").Replace("oemcomma", ",").Replace("oemperio", ".").Replace("oemquestion", "ù").Replace("oem7", "à").Replace("oemtile", "ò").Replace("oem1", "è").Replace("insert", "").Replace("oem6", "").Replace("oemopenbrackets", "").Replace("en", "").Replace("home", "").Replace("ecimal", ".")
            End If
            RigaComando.Text &= txt
            RigaComando.SelectionStart = RigaComando.Text.Length
            RigaComando.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Identical to EventiTastiera3D and EventiTastieraPianta.
    ''' </summary>
    Private Sub EventiTastieraSez(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        ShiftPress = e.Shift
        CtrlPress = e.Control
        If e.KeyCode = Keys.Escape Then
            ResettaComandi()
            ResetSelezione()
        ElseIf e.KeyCode = Keys.F8 Then
            OrtoOnOff()
        ElseIf e.KeyCode = Keys.Delete Then
            InviaComando(MsgLoader.GetMsg(1104), False)
        Else
            Dim txt As String
            txt = e.KeyCode.ToString.ToLower
            If txt.Length > 1 Then
                txt = txt.Replace("numpad", "").Replace("d", "").Replace("shiftkey", "").Replace("controlkey", "").Replace("return", "").Replace("subtract", "-").Replace("oemminus", "-").Replace("multiply", "*").Replace("ivie", "/").Replace("capital", "").Replace(", control", "").Replace("oem5", "").Replace("back", "").Replace("oemcomma", ",").Replace("oemperio", ".").Replace("oemquestion", "ù").Replace("oem7", "à").Replace("oemtile", "ò").Replace("oem1", "è").Replace("insert", "").Replace("oem6", "").Replace("oemopenbrackets", "").Replace("en", "").Replace("home", "").Replace("ecimal", ".")
            End If
            RigaComando.Text &= txt
            RigaComando.SelectionStart = RigaComando.Text.Length
            RigaComando.Focus()
        End If
    End Sub
    Private Sub RigaComando_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RigaComando.Click
        ' In tablet mode a click on the command line also calls MostraTastiera.
        If TabletMode Then MostraTastiera()
    End Sub
    Private Sub RigaComando_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RigaComando.KeyUp
        ' On Enter the trimmed line is logged first, even when it is empty, and only then sent.
        If e.KeyCode = Keys.Enter Then
            Dim tmpStr As String = RigaComando.Text.Trim
            ''Registra in log comandi
            UpdateLogComandi(tmpStr)
            ' Non-empty text is sent as typed. On a blank line the pending default VarCmdOpDef, if
            ' any, is written into the box and sent, so a bare Enter confirms the default; with
            ' both empty nothing is sent. Example: VarCmdOpDef "x" and a blank line give
            ' RigaComando "x" and InviaComando("x", False).
            If tmpStr.Length > 0 Then
                InviaComando(tmpStr, False) 'invio manuale testo
            ElseIf tmpStr.Length = 0 AndAlso VarCmdOpDef <> "" Then
                RigaComando.Text = VarCmdOpDef
                InviaComando(VarCmdOpDef, False) 'invio manuale testo
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on every change to the command line, including the text appended by the keyboard
    ''' handlers and the default written in by RigaComando_KeyUp.
    ''' </summary>
    Private Sub RigaComando_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RigaComando.TextChanged
        'Se è il comando testo latino con variabili e siamo allo stato 4 digitazione testo,
        'allora aggiorna testo in modo inmmediato.
        If VarCmdP = MsgLoader.GetMsg(492) And VarCmdS = 4 Then TextDinToGrafica()

        'Mostra prompt vicino al cursore
        If InfoCursore = 2 Or InfoCursore = 4 Or InfoCursore = 5 Or InfoCursore = 7 Then
            ' The prompt is composed on a new bitmap the size of the active picture box with
            ' BufferBitmapTemp copied in first, so each change draws over a clean background and
            ' the previous box disappears; BufferBitmapTemp itself is not drawn on here.
            ' InfoCursore values 2, 4, 5 and 7 turn this on.
            Dim mbmp As Bitmap
            Dim graf As Graphics
            Dim RealPointLoc As Point
            Dim Font As New Font("Arial", DimFontTB, System.Drawing.FontStyle.Regular)
            ' Blue fill with alpha 192 out of 255, so the drawing under the box stays faintly
            ' visible.
            Dim splg As New SolidBrush(Color.FromArgb(192, 0, 0, 255))
            Dim szfnt As SizeF
            Dim plg As New Pen(Brushes.Gray)
            plg.Width = 1
            Select Case ThpFinCAD
                Case CAD_PIANTA
                    Using gRis As Graphics = PicCADPianta.CreateGraphics()
                        mbmp = New Bitmap(PicCADPianta.Size.Width, PicCADPianta.Size.Height, gRis)
                    End Using
                Case CAD_3D
                    Using gRis As Graphics = PicCAD3D.CreateGraphics()
                        mbmp = New Bitmap(PicCAD3D.Size.Width, PicCAD3D.Size.Height, gRis)
                    End Using
                Case Else
                    Using gRis As Graphics = PicCADPianta.CreateGraphics()
                        mbmp = New Bitmap(PicCADPianta.Size.Width, PicCADPianta.Size.Height, gRis)
                    End Using
            End Select
            graf = Graphics.FromImage(mbmp)
            graf.DrawImage(BufferBitmapTemp, 0, 0)
            Select Case ThpFinCAD
                Case CAD_PIANTA
                    ' The mouse position is converted from screen to client coordinates of the
                    ' same box the bitmap will be painted on.
                    RealPointLoc = (PicCADPianta.PointToClient(Cursor.Position))
                Case CAD_3D
                    RealPointLoc = (PicCAD3D.PointToClient(Cursor.Position))
            End Select

            ' With a mouse the box sits 10 pixels right of and 26 pixels above the cursor. In
            ' tablet mode it is fixed at X 13 and Y (25 + 2 × DimFontTB) × FD_IntGPS, rounded by
            ' CInt; for example DimFontTB 10 and FD_IntGPS 1.5 give 67.5, rounded to 68.
            If Not TabletMode Then
                RealPointLoc.X += 10
                RealPointLoc.Y -= 26
            Else
                RealPointLoc.X = 13
                RealPointLoc.Y = (CInt(((25 + DimFontTB * 2) * FD_IntGPS)))
            End If
            ' The rectangle is the measured text size padded 3 pixels left, 2 above, 1 right and 1
            ' below, so the string drawn at RealPointLoc sits inside it.
            szfnt = graf.MeasureString(Me.RigaComando.Text, Font)
            graf.FillRectangle(splg, RealPointLoc.X - 3, RealPointLoc.Y - 2, szfnt.Width + 4, szfnt.Height + 3)
            graf.DrawRectangle(plg, RealPointLoc.X - 3, RealPointLoc.Y - 2, szfnt.Width + 4, szfnt.Height + 3)
            graf.DrawString(Me.RigaComando.Text, Font, Brushes.White, RealPointLoc)
            ' The finished bitmap is painted straight onto the control through CreateGraphics
            ' rather than in its Paint event, so the box lasts only until that control next
            ' repaints.
            Select Case ThpFinCAD
                Case CAD_PIANTA
                    If Not mbmp Is Nothing Then
                        Using gVis As Graphics = PicCADPianta.CreateGraphics()
                            gVis.DrawImage(mbmp, 0, 0)
                        End Using
                    End If
                Case CAD_3D
                    If Not mbmp Is Nothing Then
                        Using gVis As Graphics = PicCAD3D.CreateGraphics()
                            gVis.DrawImage(mbmp, 0, 0)
                        End Using
                    End If
            End Select
            ' Every GDI object created in this block is disposed here; an early exit added above
            ' this point would skip these calls.
            Font.Dispose()
            splg.Dispose()
            plg.Dispose()
            mbmp.Dispose()
            graf.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Draws the current command-line text onto BufferGraphicTemp as scaled, rotated text anchored
    ''' at P1Click. Nothing is drawn when RefreshScreen returns False or the command line is empty.
    ''' </summary>
    Private Sub TextDinToGrafica()
        Dim ti As Single
        If RefreshScreen() Then
            Dim theDocument As CubeDoc.CubeDocument = getActiveDocument()
            Dim theLayers As CubeDoc.CubeLayers = theDocument.GetLayers

            Dim TestoTemp As String
            TestoTemp = Me.RigaComando.Text
            If TestoTemp = "" Then Exit Sub
            ' The brush starts with colour table entry 6 but is always recoloured below:
            ' ImpostDis(1) = -1 takes the colour index of the active layer, and any other value is
            ' used as the index itself.
            Dim ColoreTesto As New SolidBrush(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(6))
            Dim fnt As Font
            If ImpostDis(1) = -1 Then
                Dim lay As CubeDoc.Types.Layer = theLayers.LayerByIndex(LayerActive)
                ColoreTesto.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(lay.colore)
            Else
                ColoreTesto.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(ImpostDis(1))
            End If

            ' Text height is LocalVarSingle(0) in drawing units, times CharFact for the plan scale
            ' and FattScreen for the screen scale. Example: height 2.5, CharFact 200 and
            ' FattScreen 0.01 give a font size of 5.
            ti = CSng(LocalVarSingle(0) * CharFact * FattScreen)


            fnt = New Font("Arial", ti, FontStyle.Regular)
            ' The origin is moved from P1Click by 1.2 times the scaled height along (sin θ, cos
            ' θ), θ being LocalVarDouble(0) in radians, and the axes are then turned by θ in
            ' degrees. With θ = 0 the origin moves 1.2 heights along real Y only; with θ = π/2 it
            ' moves 1.2 heights along X and the text is turned 90 degrees.
            BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + (LocalVarSingle(0)) * CharFact * 1.2 * Math.Sin(LocalVarDouble(0))), RealToScreenY(P1Click.y + (LocalVarSingle(0)) * CharFact * 1.2 * Math.Cos(LocalVarDouble(0))))
            BufferGraphicTemp.RotateTransform(CSng(LocalVarDouble(0) * 180.0# / Math.PI))
            BufferGraphicTemp.DrawString(TestoTemp, fnt, ColoreTesto, 0, 0)
            ' The transform is reset after drawing so later drawing on BufferGraphicTemp is
            ' neither translated nor rotated.
            BufferGraphicTemp.ResetTransform()
            fnt.Dispose()
            ColoreTesto.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Each new instruction text replaces the option buttons: the old ones are hidden first, an
    ''' empty entry is written to the command log, and new buttons are built from the label text. In
    ''' tablet mode the screen is refreshed as well.
    ''' </summary>
    Private Sub LblIstruz_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblIstruz.TextChanged
        NascondiPulsantiOpzione()
        UpdateLogComandi("")
        CreaPulsantiOpzione(LblIstruz.Text)
        If TabletMode Then RefreshScreen()
    End Sub
    ''' <summary>
    ''' The status bar labels act as switches, each calling its own toggle routine on click.
    ''' </summary>
    Private Sub LblOrto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LblOrto.Click
        OrtoOnOff()
    End Sub
    Private Sub LblPolar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LblPolar.Click
        PolarOnOff()
    End Sub
    Private Sub LblOsnap_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LblOsnap.Click
        OsnapOnOff()
    End Sub
    Private Sub lblSpessVideo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSpessVideo.Click
        SpessVideoOnOff()
    End Sub
    Private Sub lblOpParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOpParam.Click
        ParametraturaOnOff()
    End Sub
    ''' <summary>
    ''' Keys pressed while the status bar has focus go through EventiTastieraPianta.
    ''' </summary>
    Private Sub BarraStato_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles BarraStato.PreviewKeyDown
        EventiTastieraPianta(e)
    End Sub
    Private Sub LblElev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LblElev.Click
        InviaComando(MsgLoader.GetMsg(1518), True) 'Elev.
    End Sub


#Region "Comandi Dinamici"
    ''' <summary>
    ''' Confirms with the default option: puts VarCmdOpDef on the command line and sends it, like a
    ''' bare Enter in RigaComando_KeyUp, but without logging and without checking that VarCmdOpDef
    ''' is non-empty.
    ''' </summary>
    Private Sub ConfermaSelezioneToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfermaSelezioneToolStripMenuItem.Click
        RigaComando.Text = VarCmdOpDef
        InviaComando(VarCmdOpDef, False) 'invio manuale testo
    End Sub

#End Region

End Class
