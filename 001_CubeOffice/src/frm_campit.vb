' Runs a fill-selection dialog with two tabs: hatch patterns read from the campit.cat catalog in
' ThpResDir, and solid or gradient fills with a transparency level and a secondary colour. Each
' control change redraws a 200×200 preview. Patterns are drawn by DisegnaAnteprima through
' fillPolygon, and fills by AnteprimaGradiente through GDI+ brushes. TabSel follows the tab
' control's Selecting event and decides which tab's values the two selection buttons publish.
' Those buttons write the choice into the shared PubInteger and PubPoint globals, with
' PubInteger(2) set to 0 for point selection or 1 for polygon selection, then close the form; the
' close button sets var_global.Annulla instead.
Imports System.IO
Imports System.Text
Imports CubeDoc
Imports System.Convert
Imports CubeDoc.Doc
Imports AppShared.GlobalColorTable



Public Class frm_campit

    ''' <summary>
    ''' Active tab as 1 (patterns) or 2 (fills), derived from the tab index plus one; stays 0 until
    ''' the catalog loads or a tab is selected, and while 0 neither selection button does anything.
    ''' </summary>
    Private TabSel As Int16

    Private Sub frm_campit_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Fills ListPattern from the catalog, read with the system default encoding. Only lines
    ''' starting with # whose comma split yields exactly two fields become items, shaped as number,
    ''' closing parenthesis, name: a line "#12,Brick" shows as "12) Brick", and the handlers later
    ''' split on ")" to get 12 back. Returns False, after a message, only when the file cannot be
    ''' opened; an empty catalog still returns True.
    ''' </summary>
    Private Function CaricaTratteggi() As Boolean

        Dim objR As StreamReader
        Dim Riga As String

        Try
            objR = New StreamReader(ThpResDir & "\campit.cat", Encoding.Default)
        Catch exc As Exception
            MessageBox.Show(GetMsg(2117), GetMsg(458), MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation)
            Return False
        End Try

        ListPattern.Items.Clear()

        While objR.EndOfStream = False

            Riga = objR.ReadLine()
            If Riga.StartsWith("#") = True Then
                If estrai(",", Riga) = 2 Then
                    ListPattern.Items.Add(StrEstr(0).Replace("#", "") & ") " & StrEstr(1))
                End If
            End If

        End While

        objR.Close()

        Return True

    End Function

    ''' <summary>
    ''' Draws pattern NumeroTratt clipped to a 200×200 square into an off-screen bitmap and swaps it
    ''' into PicAnte. A scale outside 0 &lt; scale &lt;= 32500 returns without redrawing, leaving
    ''' the previous image. The vertex arrays are 1-based with index 0 unused, and the segment
    ''' endpoints are read back from SecX/SecY with their count in NumPunti.
    ''' </summary>
    Private Sub DisegnaAnteprima(ByVal NumeroTratt As Int16)

        Dim VertX(4), VertY(4), SecX(0), SecY(0) As Double
        Dim i As Integer
        Dim NumPunti As Integer

        If Val(txt_scala.Text.Trim) <= 0 Then
            Exit Sub
        End If
        If Val(txt_scala.Text.Trim) > 32500 Then
            Exit Sub
        End If

        Dim FPoly As New fillPolygon
        Dim mypen As New Pen(Color.White)
        Dim picGraph As Graphics = PicAnte.CreateGraphics()
        Dim myBM As New Bitmap(PicAnte.Size.Width, PicAnte.Size.Height, picGraph)
        picGraph.Dispose()
        Dim myGraph As Graphics = Graphics.FromImage(myBM)

        myGraph.Clear(PicAnte.BackColor)

        VertX(1) = 0.01
        VertY(1) = 0
        VertX(2) = 200
        VertY(2) = 0
        VertX(3) = 200
        VertY(3) = 199.99
        VertX(4) = 0.01
        VertY(4) = 200

        ' The rotation list index 0–3 is passed as is, not as degrees, and the typed scale is
        ' multiplied by var_global.FattScreen.
        FPoly.angle_pattern = ListRotaz.SelectedIndex
        FPoly.scale_pattern = Val(txt_scala.Text.Trim) * var_global.FattScreen

        If FPoly.fill_polygon(NumeroTratt, VertX, VertY, 4, SecX, SecY, NumPunti) Then

            ' At 200000 endpoints or more nothing is drawn and only a warning is shown, so a scale
            ' producing that many lines leaves a blank preview.
            If NumPunti < 200000 Then
                ' NumPunti counts segment endpoints, so they are taken in pairs (i, i+1) from
                ' index 1.
                For i = 1 To NumPunti Step 2
                    ' Y is flipped as 200 - y because bitmap rows grow downward; a point at y = 0
                    ' lands on row 200, the bottom edge.
                    myGraph.DrawLine(mypen, Convert.ToSingle(SecX(i)), Convert.ToSingle(200 - SecY(i)), Convert.ToSingle(SecX(i + 1)), Convert.ToSingle(200 - SecY(i + 1)))
                Next
            Else
                MessageBox.Show(GetMsg(2118), GetMsg(458), MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)
            End If
      
        End If

        ' The clone goes into the picture box before the old image is disposed, so the control
        ' never holds a disposed image and myBM can be released right after.
        Dim oldImage As Image = Me.PicAnte.Image
        Me.PicAnte.Image = myBM.Clone
        If oldImage IsNot Nothing Then oldImage.Dispose()
        myBM.Dispose()
        myGraph.Dispose()
        mypen.Dispose()

    End Sub

    ''' <summary>
    ''' Redraws the fill preview from the fill tab's controls: main colour and alpha, then either a
    ''' solid fill, a linear gradient or a centre-out gradient toward the colour index held in
    ''' BtnColorGrad's text.
    ''' </summary>
    Private Sub AnteprimaGradiente()

        Dim livello As CubeLayers = getActiveDocument.GetLayers
        Dim mypen As New Pen(Color.White)
        Dim Myfill As New SolidBrush(Color.White)
        Dim Alfa As Int16
        Dim myPoint As Point()
        Dim angrot As Single
        Dim T_colore As Types.Layer


        Dim picGraph As Graphics = PicAnteGrad.CreateGraphics()
        Dim myBM As New Bitmap(PicAnteGrad.Size.Width, PicAnteGrad.Size.Height, picGraph)
        picGraph.Dispose()
        Dim myGraph As Graphics = Graphics.FromImage(myBM)

        myGraph.Clear(PicAnteGrad.BackColor)

        ' These white diagonals are drawn before the fill, so with alpha below 255 they stay
        ' visible through it and show the transparency level.
        myGraph.DrawLine(mypen, 0, 0, 200, 200)
        myGraph.DrawLine(mypen, 200, 0, 0, 200)

        ' ListTrasp holds 1–255, so Alfa is a valid alpha value once the list is filled.
        Alfa = Convert.ToInt16(ListTrasp.Text)

        ' ImpostDis(1) = -1 means the colour of the active layer is used; any other value is taken
        ' directly as a colour-table index.
        If ImpostDis(1) = -1 Then
            T_colore = livello.LayerByIndex(LayerActive)
            Myfill.Color = Color.FromArgb(Alfa, GlobalColorTable.ColorTable(T_colore.colore).R, GlobalColorTable.ColorTable(T_colore.colore).G, GlobalColorTable.ColorTable(T_colore.colore).B)
        Else
            Myfill.Color = Color.FromArgb(Alfa, GlobalColorTable.ColorTable(ImpostDis(1)).R, GlobalColorTable.ColorTable(ImpostDis(1)).G, GlobalColorTable.ColorTable(ImpostDis(1)).B)
        End If

        If op_campit_piena.Checked = True Then

            ReDim myPoint(3)

            myPoint(0).X = 0
            myPoint(0).Y = 0
            myPoint(1).X = 200
            myPoint(1).Y = 0
            myPoint(2).X = 200
            myPoint(2).Y = 200
            myPoint(3).X = 0
            myPoint(3).Y = 200

            myGraph.FillPolygon(Myfill, myPoint)

        Else

            If OpGradLin.Checked = True Then ' gradiente lineare

                ReDim myPoint(3)

                myPoint(0).X = 0
                myPoint(0).Y = 0
                myPoint(1).X = 200
                myPoint(1).Y = 0
                myPoint(2).X = 200
                myPoint(2).Y = 200
                myPoint(3).X = 0
                myPoint(3).Y = 200

                Dim rectangle As New Rectangle
                rectangle.X = 0
                rectangle.Y = 0
                rectangle.Width = 200
                rectangle.Height = 200

                Dim cl As Color
                cl = GlobalColorTable.ColorTable(Convert.ToInt16(BtnColorGrad.Text))

                ' Unparsable or out-of-range rotation falls back to 0 here, while the selection
                ' buttons reject the same input. The 0–400 value is scaled by 180/200 to degrees:
                ' 100 gives 90, 400 gives 360.
                If Not Single.TryParse(TxtRotazGrad.Text, angrot) Then
                    angrot = 0
                End If
                If angrot < 0 Or angrot > 400 Then
                    angrot = 0
                End If


                Dim myLinearGradientBrush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(rectangle, Myfill.Color, cl, angrot * 180 / 200, False)

                myGraph.FillPolygon(myLinearGradientBrush, myPoint)

                myLinearGradientBrush.Dispose()

            Else    ' gradiente dal centro

                ReDim myPoint(3)

                myPoint(0).X = 0
                myPoint(0).Y = 0
                myPoint(1).X = 200
                myPoint(1).Y = 0
                myPoint(2).X = 200
                myPoint(2).Y = 200
                myPoint(3).X = 0
                myPoint(3).Y = 200

                ' The centre of the square gets the main colour and its edge the secondary colour.
                Dim myRadialGradientBrush As Drawing2D.PathGradientBrush = New Drawing2D.PathGradientBrush(myPoint)
                Dim AD_col_gra As Color() = {GlobalColorTable.ColorTable(Convert.ToInt16(BtnColorGrad.Text))}
                myRadialGradientBrush.CenterColor = Myfill.Color
                myRadialGradientBrush.SurroundColors = AD_col_gra

                myGraph.FillPolygon(myRadialGradientBrush, myPoint)

                myRadialGradientBrush.Dispose()

            End If

        End If

        Dim oldImage As Image = Me.PicAnteGrad.Image
        Me.PicAnteGrad.Image = myBM.Clone
        If oldImage IsNot Nothing Then oldImage.Dispose()
        myBM.Dispose()
        myGraph.Dispose()
        mypen.Dispose()
        Myfill.Dispose()

    End Sub

    Private Sub frm_campit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim num As Int16

        ApplicaMessaggi()

        ' Border and title sizes come from the difference between outer and client sizes, so the
        ' form ends 6 pixels past btn_close's right edge and btn_sel_pti's bottom.
        Dim W_ControlBox As Int16 = Me.Width - Me.ClientRectangle.Width
        Dim H_ControlBox As Int16 = Me.Height - Me.ClientRectangle.Height

        Me.Width = (Me.btn_close.Left + Me.btn_close.Width + W_ControlBox) + 6
        Me.Height = (Me.btn_sel_pti.Top + Me.btn_sel_pti.Height + H_ControlBox) + 6

        ListRotaz.Items.Add("0°")
        ListRotaz.Items.Add("90°")
        ListRotaz.Items.Add("180°")
        ListRotaz.Items.Add("270°")

        ListRotaz.SelectedIndex = 0

        For num = 1 To 255
            ListTrasp.Items.Add(num.ToString.Trim)
        Next

        ' Index 254 is the item "255", fully opaque. Setting it fires
        ' ListTrasp_SelectedIndexChanged with all 255 items present, which draws the first fill
        ' preview.
        ListTrasp.SelectedIndex = 254

        ' The first pattern preview is drawn only when the catalog opened and has at least one
        ' entry.
        If CaricaTratteggi() = True Then
            TabSel = 1
            If ListPattern.Items.Count = 0 Then Exit Sub
            ListPattern.SelectedIndex = 0
            estrai(")", ListPattern.SelectedItem)
            Dim NumeroTratt As Int16 = Val(StrEstr(0))
            DisegnaAnteprima(NumeroTratt)
        End If

    End Sub

    Private Sub btn_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_close.Click
        var_global.Annulla = True
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub ListPattern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListPattern.Click
        Dim NumeroTratt As Int16
        estrai(")", ListPattern.SelectedItem)
        NumeroTratt = Val(StrEstr(0))
        DisegnaAnteprima(NumeroTratt)
    End Sub

    ''' <summary>
    ''' ListPattern is not reloaded here, so its entries stay as read at startup after the editor
    ''' closes.
    ''' </summary>
    Private Sub btn_editor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_editor.Click

        Dim frm_edit_cam As New ThEditor.frmEdCampit

        frm_edit_cam.ThpResDir = var_global.ThpResDir
        frm_edit_cam.ThpTempDir = var_global.ThpTempDir
        frm_edit_cam.ShowDialog()
        frm_edit_cam.Dispose()

    End Sub

    ''' <summary>
    ''' Skipped while the box is hidden. The same scale bounds as DisegnaAnteprima are checked
    ''' before the selected item is split, so empty or out-of-range text returns early.
    ''' </summary>
    Private Sub txt_scala_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_scala.TextChanged
        If txt_scala.Visible = False Then Exit Sub

        Dim NumeroTratt As Int16

        If txt_scala.Text.Trim = "" Then Exit Sub

        If Val(txt_scala.Text.Trim) <= 0 Then Exit Sub
        If Val(txt_scala.Text.Trim) > 32500 Then Exit Sub

        estrai(")", ListPattern.SelectedItem)
        NumeroTratt = Val(StrEstr(0))

        DisegnaAnteprima(NumeroTratt)
    End Sub

    ''' <summary>
    ''' During Load, ListRotaz.SelectedIndex is set before the catalog fills ListPattern; the
    ''' empty-list guard keeps this handler from splitting a missing item then.
    ''' </summary>
    Private Sub ListRotaz_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListRotaz.SelectedIndexChanged
        If ListPattern.Items.Count = 0 Then Exit Sub
        Dim NumeroTratt As Int16
        estrai(")", ListPattern.SelectedItem)
        NumeroTratt = Val(StrEstr(0))
        DisegnaAnteprima(NumeroTratt)
    End Sub

    ''' <summary>
    ''' Publishes the current tab's choice for point selection (PubInteger(2) = 0). On the pattern
    ''' tab, PubInteger(0) and (1) are written before the scale check, so a rejected scale leaves
    ''' them changed while the form stays open.
    ''' </summary>
    Private Sub btn_sel_pti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_pti.Click

        If TabSel = 1 Then
            estrai(")", ListPattern.SelectedItem)
            PubInteger(0) = Val(StrEstr(0)) ' numero del tratteggio
            PubInteger(1) = ListRotaz.SelectedIndex ' rotazione
            If Val(txt_scala.Text.Trim) <= 0 Or Val(txt_scala.Text.Trim) > 32500 Then
                MessageBox.Show(GetMsg(2119), GetMsg(458), MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            PubPoint.x = Val(txt_scala.Text.Trim)  ' scala del tratteggio

            PubInteger(2) = 0   ' selezione solo punti
 
            Me.Close()
            Me.Dispose()
        End If

        ' PubInteger(0) codes the fill: 0 solid, -2 linear, -1 radial. The rotation is validated
        ' even for a solid fill; unparsable text becomes -1 so it fails the 0–400 check. Accepted
        ' values are stored in degrees, so 200 becomes 180.
        If TabSel = 2 Then

            If op_campit_piena.Checked = True Then
                PubInteger(0) = 0
            Else
                If OpGradLin.Checked = True Then
                    PubInteger(0) = -2 ' gradiente lineare
                Else
                    PubInteger(0) = -1 ' gradiente radiale dal centro
                End If
            End If
            Dim rotGrad As Single
            If Not Single.TryParse(TxtRotazGrad.Text, rotGrad) Then rotGrad = -1
            PubPoint.x = rotGrad ' angolo rotazione gradiente
            If PubPoint.x < 0 Or PubPoint.x > 400 Then
                MessageBox.Show(GetMsg(2120), GetMsg(458), MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            PubPoint.x = PubPoint.x * 180 / 200
            PubPoint.y = Convert.ToInt16(ListTrasp.Text) ' valore di trasparenza (alfa)
            PubPoint.z = Convert.ToInt16(BtnColorGrad.Text) ' codice del colore secondario del gradiente
            PubInteger(2) = 0   ' selezione solo punti
            Me.Close()
            Me.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Selecting fires before the page changes and TabPageIndex names the target page, so TabSel
    ''' already refers to the new tab: page 0 gives 1, page 1 gives 2.
    ''' </summary>
    Private Sub TabCampit_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabCampit.Selecting
        TabSel = e.TabPageIndex + 1

    End Sub

    ''' <summary>
    ''' The gradient controls are only disabled; their values are still read, and the rotation still
    ''' validated, when a selection button is pressed.
    ''' </summary>
    Private Sub op_campit_piena_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles op_campit_piena.Click
        Me.BtnColorGrad.Enabled = False
        Me.TxtRotazGrad.Enabled = False
        Me.OpGradLin.Enabled = False
        Me.OpGradCenter.Enabled = False
        Call AnteprimaGradiente()
    End Sub

    Private Sub op_campit_grad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles op_campit_grad.Click
        Me.BtnColorGrad.Enabled = True
        Me.TxtRotazGrad.Enabled = True
        Me.OpGradLin.Enabled = True
        Me.OpGradCenter.Enabled = True
        Call AnteprimaGradiente()
    End Sub

    Private Sub TxtRotazGrad_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtRotazGrad.TextChanged
        ' The count guard keeps the preview from running before Load has filled ListTrasp, when
        ' its text would not convert to an alpha value.
        If ListTrasp.Items.Count >= 255 Then
            AnteprimaGradiente()
        End If
    End Sub

    Private Sub ListTrasp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListTrasp.SelectedIndexChanged
        If ListTrasp.Items.Count >= 255 Then
            AnteprimaGradiente()
        End If
    End Sub

    Private Sub OpGradLin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpGradLin.Click
        AnteprimaGradiente()
    End Sub

    Private Sub OpGradCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpGradCenter.Click
        AnteprimaGradiente()
    End Sub

    ''' <summary>
    ''' A return of -10 from IndexColorSel leaves the button and preview unchanged. Otherwise the
    ''' colour index is stored as the button text, which the preview and selection code read back.
    ''' </summary>
    Private Sub BtnColorGrad_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnColorGrad.Click
        Dim nc As Int16
        Dim smenu As New AppShared.frm_colori
        nc = smenu.IndexColorSel(0)
        If nc <> -10 Then
            Me.BtnColorGrad.BackColor = GlobalColorTable.ColorTable(nc)
            Me.BtnColorGrad.Text = nc.ToString.Trim
            Call AnteprimaGradiente()
        End If
    End Sub

    ''' <summary>
    ''' Same publishing as btn_sel_pti, except PubInteger(2) is set to 1 for polygon selection on
    ''' both tabs.
    ''' </summary>
    Private Sub btn_sel_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_ent.Click

        If TabSel = 1 Then
            estrai(")", ListPattern.SelectedItem)
            PubInteger(0) = Val(StrEstr(0)) ' numero del tratteggio
            PubInteger(1) = ListRotaz.SelectedIndex ' rotazione
            If Val(txt_scala.Text.Trim) <= 0 Or Val(txt_scala.Text.Trim) > 32500 Then
                MessageBox.Show(GetMsg(2119), GetMsg(458), MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            PubPoint.x = Val(txt_scala.Text.Trim)  ' scala del tratteggio

            PubInteger(2) = 1   ' selezione poligono

            Me.Close()
            Me.Dispose()
        End If

        If TabSel = 2 Then

            If op_campit_piena.Checked = True Then
                PubInteger(0) = 0
            Else
                If OpGradLin.Checked = True Then
                    PubInteger(0) = -2 ' gradiente lineare
                Else
                    PubInteger(0) = -1 ' gradiente radiale dal centro
                End If
            End If
            Dim rotGrad As Single
            If Not Single.TryParse(TxtRotazGrad.Text, rotGrad) Then rotGrad = -1
            PubPoint.x = rotGrad ' angolo rotazione gradiente
            If PubPoint.x < 0 Or PubPoint.x > 400 Then
                MessageBox.Show(GetMsg(2120), GetMsg(458), MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            PubPoint.x = PubPoint.x * 180 / 200
            PubPoint.y = Convert.ToInt16(ListTrasp.Text) ' valore di trasparenza (alfa)
            PubPoint.z = Convert.ToInt16(BtnColorGrad.Text) ' codice del colore secondario del gradiente
            PubInteger(2) = 1   ' selezione poligono
            Me.Close()
            Me.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Sets the captions from the localized message table by numeric id.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        TabPattern.Text = GetMsg(1427)
        Label9.Text = GetMsg(1428)
        Label8.Text = GetMsg(1429)
        btn_editor.Text = GetMsg(550)
        Label2.Text = GetMsg(1354)
    End Sub


End Class
