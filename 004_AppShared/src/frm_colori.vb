''' <summary>
''' A modal color picker over the indexed GlobalColorTable. MakeColorTable paints indices 10 to 249
''' as a swatch grid into PicColor's image and tints the fixed buttons for 1–9 and 250–261. Every
''' click handler writes the chosen index into LblColSel.Text and then its color into
''' LblColSel.BackColor, in that order. LblColSel is the shared state: its BackColorChanged handler
''' reads the text to pick a readable text color and show the RGB readout, and IndexColorSel turns
''' the same text into the returned index once the dialog is hidden. Callers go through
''' IndexColorSel, which hides option groups by Tipo, blocks in ShowDialog and then disposes the
''' form. PicColor_MouseClick maps pixels back to indices using the same geometry that
''' MakeColorTable draws, so the two must change together.
''' </summary>
Public Class frm_colori

    Public sfondografica As Short

    ''' <summary>
    ''' Holds the pieces of the last string split by estrai and is overwritten on each call.
    ''' </summary>
    Public StrEstr() As String
    ''' <summary>
    ''' Stays False while InitializeComponent and ApplicaMessaggi run, so LblColSel_BackColorChanged
    ''' ignores color changes made before the label holds an index or one of the two known messages.
    ''' </summary>
    Public checkEvents As Boolean = False

    ''' <summary>
    ''' ApplicaMessaggi must follow InitializeComponent, which creates the controls it captions;
    ''' checkEvents is switched on only after both have run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ApplicaMessaggi()
        checkEvents = True
    End Sub

    ''' <summary>
    ''' Each of the ten rows starts from one index and steps up by 10 across 24 columns, so every
    ''' index from 10 to 249 appears exactly once; the top row, for example, shows 19, 29, ..., 249.
    ''' Swatches are 20x15 pixels at a 22-pixel horizontal pitch from x=2, so the last column sits
    ''' at x=2+23*22=508.
    ''' </summary>
    Public Sub MakeColorTable()

        Dim PointCurrent As Point

        ' One brush is recolored for each swatch rather than created for each one, and it is
        ' disposed after drawing.
        Dim Rett As New SolidBrush(Color.Black)

        Dim Qta, ColorIndex As Integer

        Dim PicGrp As Graphics = PicColor.CreateGraphics
        ' The bitmap takes PicColor's size and its screen resolution from PicGrp, which is no
        ' longer needed once the bitmap exists.
        Dim Img As Bitmap = New Bitmap(PicColor.Size.Width, PicColor.Size.Height, PicGrp)
        PicGrp.Dispose()

        Dim Grp As Graphics = Graphics.FromImage(Img)

        ' Clearing to PicColor's back color makes the gaps between swatches match the control.
        Grp.Clear(PicColor.BackColor)

        Qta = 2

        ' Top half: the rows at y=2, 19, 36, 53 and 70, which are 17 pixels apart, start from the
        ' odd indices 19, 17, 15, 13 and 11.
        For ColorIndex = 19 To 249 Step 10

            PointCurrent.Y = 2

            PointCurrent.X = Qta

            ' Qta carries the next column's left edge and is reset to 2 before every row.
            Qta = Qta + 22

            Rett.Color = GlobalColorTable.Instance.ColorTable(ColorIndex)

            Grp.FillRectangle(Rett, PointCurrent.X, PointCurrent.Y, 20, 15)

        Next ColorIndex

        Qta = 2

        For ColorIndex = 17 To 247 Step 10

            PointCurrent.Y = 19

            PointCurrent.X = Qta

            Qta = Qta + 22

            Rett.Color = GlobalColorTable.Instance.ColorTable(ColorIndex)

            Grp.FillRectangle(Rett, PointCurrent.X, PointCurrent.Y, 20, 15)

        Next ColorIndex

        Qta = 2

        For ColorIndex = 15 To 245 Step 10

            PointCurrent.Y = 36

            PointCurrent.X = Qta

            Qta = Qta + 22

            Rett.Color = GlobalColorTable.Instance.ColorTable(ColorIndex)

            Grp.FillRectangle(Rett, PointCurrent.X, PointCurrent.Y, 20, 15)

        Next ColorIndex

        Qta = 2

        For ColorIndex = 13 To 243 Step 10

            PointCurrent.Y = 53

            PointCurrent.X = Qta

            Qta = Qta + 22

            Rett.Color = GlobalColorTable.Instance.ColorTable(ColorIndex)

            Grp.FillRectangle(Rett, PointCurrent.X, PointCurrent.Y, 20, 15)

        Next ColorIndex

        Qta = 2

        For ColorIndex = 11 To 241 Step 10

            PointCurrent.Y = 70

            PointCurrent.X = Qta

            Qta = Qta + 22

            Rett.Color = GlobalColorTable.Instance.ColorTable(ColorIndex)

            Grp.FillRectangle(Rett, PointCurrent.X, PointCurrent.Y, 20, 15)

        Next ColorIndex

        Qta = 2

        ' The bottom half begins 21 pixels lower, leaving a wider gap; its rows at y=91 to 159
        ' start from the even indices 10, 12, 14, 16 and 18.
        For ColorIndex = 10 To 240 Step 10

            PointCurrent.Y = 91

            PointCurrent.X = Qta

            Qta = Qta + 22

            Rett.Color = GlobalColorTable.Instance.ColorTable(ColorIndex)

            Grp.FillRectangle(Rett, PointCurrent.X, PointCurrent.Y, 20, 15)

        Next ColorIndex

        Qta = 2

        For ColorIndex = 12 To 242 Step 10

            PointCurrent.Y = 108

            PointCurrent.X = Qta

            Qta = Qta + 22

            Rett.Color = GlobalColorTable.Instance.ColorTable(ColorIndex)

            Grp.FillRectangle(Rett, PointCurrent.X, PointCurrent.Y, 20, 15)

        Next ColorIndex

        Qta = 2

        For ColorIndex = 14 To 244 Step 10

            PointCurrent.Y = 125

            PointCurrent.X = Qta

            Qta = Qta + 22

            Rett.Color = GlobalColorTable.Instance.ColorTable(ColorIndex)

            Grp.FillRectangle(Rett, PointCurrent.X, PointCurrent.Y, 20, 15)

        Next ColorIndex

        Qta = 2

        For ColorIndex = 16 To 246 Step 10

            PointCurrent.Y = 142

            PointCurrent.X = Qta

            Qta = Qta + 22

            Rett.Color = GlobalColorTable.Instance.ColorTable(ColorIndex)

            Grp.FillRectangle(Rett, PointCurrent.X, PointCurrent.Y, 20, 15)

        Next ColorIndex

        Qta = 2

        For ColorIndex = 18 To 248 Step 10

            PointCurrent.Y = 159

            PointCurrent.X = Qta

            Qta = Qta + 22

            Rett.Color = GlobalColorTable.Instance.ColorTable(ColorIndex)

            Grp.FillRectangle(Rett, PointCurrent.X, PointCurrent.Y, 20, 15)

        Next ColorIndex

        ' PicColor receives a clone because Img is disposed just below; setting Image also
        ' repaints PicColor.
        PicColor.Image = CType(Img.Clone, Image)

        Rett.Dispose()

        Img.Dispose()

        Grp.Dispose()

        ' The fixed buttons cover the indices the grid leaves out, 1 to 9 and 250 to 261; btn_0 is
        ' not tinted here.
        btn_1.BackColor = GlobalColorTable.Instance.ColorTable(1)
        btn_2.BackColor = GlobalColorTable.Instance.ColorTable(2)
        btn_3.BackColor = GlobalColorTable.Instance.ColorTable(3)
        btn_4.BackColor = GlobalColorTable.Instance.ColorTable(4)
        btn_5.BackColor = GlobalColorTable.Instance.ColorTable(5)
        btn_6.BackColor = GlobalColorTable.Instance.ColorTable(6)
        btn_7.BackColor = GlobalColorTable.Instance.ColorTable(7)
        btn_8.BackColor = GlobalColorTable.Instance.ColorTable(8)
        btn_9.BackColor = GlobalColorTable.Instance.ColorTable(9)
        btn_250.BackColor = GlobalColorTable.Instance.ColorTable(250)
        btn_251.BackColor = GlobalColorTable.Instance.ColorTable(251)
        btn_252.BackColor = GlobalColorTable.Instance.ColorTable(252)
        btn_253.BackColor = GlobalColorTable.Instance.ColorTable(253)
        btn_254.BackColor = GlobalColorTable.Instance.ColorTable(254)
        btn_255.BackColor = GlobalColorTable.Instance.ColorTable(255)
        btn_256.BackColor = GlobalColorTable.Instance.ColorTable(256)
        btn_257.BackColor = GlobalColorTable.Instance.ColorTable(257)
        btn_258.BackColor = GlobalColorTable.Instance.ColorTable(258)
        btn_259.BackColor = GlobalColorTable.Instance.ColorTable(259)
        btn_260.BackColor = GlobalColorTable.Instance.ColorTable(260)
        btn_261.BackColor = GlobalColorTable.Instance.ColorTable(261)


    End Sub


    ''' <summary>
    ''' Splits StriTot on the whole string cr, not on its single characters, stores the pieces in
    ''' StrEstr and returns their count. Empty pieces are kept, so estrai(";", "a;;b") gives 3 and
    ''' an empty StriTot gives 1.
    ''' </summary>
    Function estrai(ByVal cr As String, ByVal StriTot As String) As Integer

        Dim limite As Integer

        Dim Delimit(0) As String

        Delimit(0) = cr

        StrEstr = StriTot.Split(Delimit, StringSplitOptions.None)
        ' GetUpperBound is zero-based, hence the +1; if it raises, the Catch returns 0 instead.
        Try
            limite = StrEstr.GetUpperBound(0) + 1
        Catch ex As Exception
            limite = 0
        End Try

        Return (limite)

    End Function
    ''' <summary>
    ''' Inverts the MakeColorTable layout: the Y band picks the row's starting index, then the X
    ''' band adds 10 per column. A click at (30, 40), for example, falls in band 36..51, giving 15,
    ''' and in column 24..44, giving 15+10=25. Each band reaches one pixel past its swatch, so the
    ''' pixel just after a swatch still selects it, while the points between bands select nothing.
    ''' </summary>
    Public Sub PicColor_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicColor.MouseClick

        Dim RIFERIMENTO As Short

        If e.Y >= 2 And e.Y <= 17 Then

            RIFERIMENTO = 19

        End If

        If e.Y >= 19 And e.Y <= 34 Then

            RIFERIMENTO = 17

        End If

        If e.Y >= 36 And e.Y <= 51 Then

            RIFERIMENTO = 15

        End If

        If e.Y >= 53 And e.Y <= 68 Then

            RIFERIMENTO = 13

        End If

        If e.Y >= 70 And e.Y <= 85 Then

            RIFERIMENTO = 11

        End If

        ' The jump from 70..85 to 91..106 mirrors the wider gap drawn between the two halves of
        ' the grid.
        If e.Y >= 91 And e.Y <= 106 Then

            RIFERIMENTO = 10

        End If

        If e.Y >= 108 And e.Y <= 123 Then

            RIFERIMENTO = 12

        End If

        If e.Y >= 125 And e.Y <= 140 Then

            RIFERIMENTO = 14

        End If

        If e.Y >= 142 And e.Y <= 157 Then

            RIFERIMENTO = 16

        End If

        If e.Y >= 159 And e.Y <= 174 Then

            RIFERIMENTO = 18

        End If

        ' RIFERIMENTO starts at 0, so a click outside every row band, such as y=88, leaves the
        ' selection untouched.
        If RIFERIMENTO = 0 Then Exit Sub

        ' At most one X band matches; a click right of x=528 or in the one-pixel gap between bands
        ' changes nothing.
        If e.X >= 2 And e.X <= 22 Then

            ' Text is written before BackColor so that LblColSel_BackColorChanged, raised by the
            ' color assignment, reads the new index rather than the previous one.
            LblColSel.Text = RIFERIMENTO.ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO)

        End If

        If e.X >= 24 And e.X <= 44 Then

            LblColSel.Text = (RIFERIMENTO + 10).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 10)

        End If

        If e.X >= 46 And e.X <= 66 Then

            LblColSel.Text = (RIFERIMENTO + 20).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 20)

        End If

        If e.X >= 68 And e.X <= 88 Then

            LblColSel.Text = (RIFERIMENTO + 30).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 30)

        End If

        If e.X >= 90 And e.X <= 110 Then

            LblColSel.Text = (RIFERIMENTO + 40).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 40)

        End If

        If e.X >= 112 And e.X <= 132 Then

            LblColSel.Text = (RIFERIMENTO + 50).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 50)

        End If

        If e.X >= 134 And e.X <= 154 Then

            LblColSel.Text = (RIFERIMENTO + 60).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 60)

        End If

        If e.X >= 156 And e.X <= 176 Then

            LblColSel.Text = (RIFERIMENTO + 70).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 70)

        End If

        If e.X >= 178 And e.X <= 198 Then

            LblColSel.Text = (RIFERIMENTO + 80).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 80)

        End If

        If e.X >= 200 And e.X <= 220 Then

            LblColSel.Text = (RIFERIMENTO + 90).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 90)

        End If

        If e.X >= 222 And e.X <= 242 Then

            LblColSel.Text = (RIFERIMENTO + 100).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 100)

        End If

        If e.X >= 244 And e.X <= 264 Then

            LblColSel.Text = (RIFERIMENTO + 110).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 110)

        End If

        If e.X >= 266 And e.X <= 286 Then

            LblColSel.Text = (RIFERIMENTO + 120).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 120)

        End If

        If e.X >= 288 And e.X <= 308 Then

            LblColSel.Text = (RIFERIMENTO + 130).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 130)

        End If

        If e.X >= 310 And e.X <= 330 Then

            LblColSel.Text = (RIFERIMENTO + 140).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 140)

        End If

        If e.X >= 332 And e.X <= 352 Then

            LblColSel.Text = (RIFERIMENTO + 150).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 150)

        End If

        If e.X >= 354 And e.X <= 374 Then

            LblColSel.Text = (RIFERIMENTO + 160).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 160)

        End If

        If e.X >= 376 And e.X <= 396 Then

            LblColSel.Text = (RIFERIMENTO + 170).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 170)

        End If

        If e.X >= 398 And e.X <= 418 Then

            LblColSel.Text = (RIFERIMENTO + 180).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 180)

        End If

        If e.X >= 420 And e.X <= 440 Then

            LblColSel.Text = (RIFERIMENTO + 190).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 190)

        End If

        If e.X >= 442 And e.X <= 462 Then

            LblColSel.Text = (RIFERIMENTO + 200).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 200)

        End If

        If e.X >= 464 And e.X <= 484 Then

            LblColSel.Text = (RIFERIMENTO + 210).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 210)

        End If

        If e.X >= 486 And e.X <= 506 Then

            LblColSel.Text = (RIFERIMENTO + 220).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 220)

        End If

        If e.X >= 508 And e.X <= 528 Then

            LblColSel.Text = (RIFERIMENTO + 230).ToString.Trim

            LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(RIFERIMENTO + 230)

        End If


    End Sub

    Private Sub PicColor_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicColor.Paint

        ' MakeColorTable assegna PicColor.Image, che ridisegna PicColor: la tavolozza si fa una
        ' volta sola, altrimenti i ridisegni non finiscono e sotto Mono gli altri controlli non
        ' vengono piu' aggiornati.
        If PicColor.Image Is Nothing Then MakeColorTable()

    End Sub

    ''' <summary>
    ''' Each fixed button selects the index in its own name using the same text-then-color order;
    ''' btn_prg_r, btn_prg_n and btn_prg_v further down repeat indices 1, 7 and 3.
    ''' </summary>
    Public Sub btn_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_1.Click
        LblColSel.Text = "1"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(1)

    End Sub

    Public Sub btn_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_2.Click
        LblColSel.Text = "2"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(2)
    End Sub

    Public Sub btn_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_3.Click
        LblColSel.Text = "3"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(3)
    End Sub

    Private Sub btn_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_4.Click
        LblColSel.Text = "4"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(4)
    End Sub

    Public Sub btn_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_5.Click
        LblColSel.Text = "5"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(5)
    End Sub

    Public Sub btn_6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_6.Click
        LblColSel.Text = "6"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(6)
    End Sub

    Private Sub btn_7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_7.Click
        LblColSel.Text = "7"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(7)
    End Sub

    Public Sub btn_8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_8.Click
        LblColSel.Text = "8"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(8)
    End Sub

    Public Sub btn_9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_9.Click
        LblColSel.Text = "9"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(9)
    End Sub

    ''' <summary>
    ''' Cancel restores message 1325, which IndexColorSel turns into -10; only the text changes, so
    ''' the label's color and the RGB readout stay as they were. Hide rather than Close lets
    ''' ShowDialog return while the controls can still be read.
    ''' </summary>
    Private Sub BtnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAnnulla.Click
        LblColSel.Text = MsgLoader.GetMsg(1325) 'Nessuno
        Me.Hide()
    End Sub

    ''' <summary>
    ''' OK only hides the dialog, because the selection already lives in LblColSel.Text, which
    ''' IndexColorSel reads after ShowDialog returns.
    ''' </summary>
    Public Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Keeps the label readable and the RGB readout current whenever a selection changes the
    ''' label's color. The layer message gets a placeholder readout; any text other than message
    ''' 1325 is parsed as an Int16 index.
    ''' </summary>
    Public Sub LblColSel_BackColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblColSel.BackColorChanged
        If checkEvents = True Then
            If LblColSel.Text = MsgLoader.GetMsg(10327) Then
                lbl_rgb.Text = "R=### ; G=### ; B=###"
                Exit Sub
            End If
            If LblColSel.Text <> MsgLoader.GetMsg(1325) Then
                ' Convert.ToInt16 throws on non-numeric text, so any new code that sets this
                ' BackColor must first put an index or one of the two messages into Text.
                Dim val_colore As Short = Convert.ToInt16(LblColSel.Text)
                checkBackgroundColor(val_colore, LblColSel)
                lbl_rgb.Text = "R=" & GlobalColorTable.Instance.ColorTable(val_colore).R.ToString.Trim & " ;  G=" & GlobalColorTable.Instance.ColorTable(val_colore).G.ToString.Trim & " ;  B=" & _
                GlobalColorTable.Instance.ColorTable(val_colore).B.ToString.Trim
            End If
        End If
    End Sub


    ''' <summary>
    ''' Indices 0, 7, 256, 257 and 258 get table entry 255 as their text color, and every other
    ''' index gets entry 0. Both parameters are ByRef, but neither is reassigned here.
    ''' </summary>
    Public Sub checkBackgroundColor(ByRef color As Short, ByRef label As Label)
        If color = 0 Or color = 256 Or color = 257 Or color = 258 Or color = 7 Then
            label.ForeColor = GlobalColorTable.Instance.ColorTable(255)
        Else
            label.ForeColor = GlobalColorTable.Instance.ColorTable(0)
        End If
    End Sub

    Public Sub btn_250_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_250.Click
        LblColSel.Text = "250"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(250)
    End Sub

    Public Sub btn_251_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_251.Click
        LblColSel.Text = "251"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(251)
    End Sub

    Public Sub btn_252_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_252.Click
        LblColSel.Text = "252"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(252)
    End Sub

    Private Sub btn_253_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_253.Click
        LblColSel.Text = "253"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(253)
    End Sub

    Public Sub btn_254_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_254.Click
        LblColSel.Text = "254"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(254)
    End Sub

    Public Sub btn_255_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_255.Click
        LblColSel.Text = "255"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(255)
    End Sub

    Public Sub btn_256_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_256.Click
        LblColSel.Text = "256"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(256)
    End Sub

    Public Sub btn_257_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_257.Click
        LblColSel.Text = "257"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(257)
    End Sub

    Public Sub btn_258_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_258.Click
        LblColSel.Text = "258"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(258)
    End Sub

    Public Sub btn_259_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_259.Click
        LblColSel.Text = "259"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(259)
    End Sub

    Private Sub btn_260_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_260.Click
        LblColSel.Text = "260"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(260)
    End Sub

    Public Sub btn_261_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_261.Click
        LblColSel.Text = "261"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(261)
    End Sub


    ''' <summary>
    ''' Selecting by layer stores message 10327 instead of a number; IndexColorSel maps it to -1,
    ''' and the BackColorChanged handler shows the placeholder readout for it.
    ''' </summary>
    Public Sub btn_da_layer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_da_layer.Click
        LblColSel.Text = MsgLoader.GetMsg(10327)
        'sbianco il backcolor per vedere il testo da layer
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(7)
    End Sub

    Public Sub btn_prg_r_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_prg_r.Click
        LblColSel.Text = "1"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(1)
    End Sub

    Public Sub btn_prg_n_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_prg_n.Click
        LblColSel.Text = "7"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(7)
    End Sub

    Public Sub btn_prg_v_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_prg_v.Click
        LblColSel.Text = "3"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(3)
    End Sub

    ''' <summary>
    ''' MakeColorTable does not tint this button; it only selects index 0.
    ''' </summary>
    Public Sub btn_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_0.Click
        LblColSel.Text = "0"
        LblColSel.BackColor = GlobalColorTable.Instance.ColorTable(0)
    End Sub

    ''' <summary>
    ''' Sizes the window so the client area ends 9 pixels past BtnOk's right and bottom edges, with
    ''' the border sizes taken as outer minus client size. For example, a 500-wide form with a
    ''' 484-wide client area and BtnOk at Left 400, Width 75 becomes 400+75+16+9=500 wide.
    ''' </summary>
    Public Sub frm_colori_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Dim LeftBorderWidth As Integer
        Dim TopBorderHeight As Integer

        LeftBorderWidth = Me.Width - Me.ClientRectangle.Width
        TopBorderHeight = Me.Height - Me.ClientRectangle.Height

        Me.Width = BtnOk.Left + BtnOk.Width + LeftBorderWidth + 9
        Me.Height = BtnOk.Top + BtnOk.Height + TopBorderHeight + 9

    End Sub

    ''' <summary>
    ''' Draws a one-pixel dark gray line along the top of the client area, then shades the button
    ''' strip from 6 pixels above BtnAnnulla to the bottom with a white-to-gray gradient; the
    ''' 90-degree angle runs it from top to bottom.
    ''' </summary>
    Public Sub frm_colori_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint

        Dim ClientRect As Rectangle

        Using penGrey As Pen = New Pen(Color.DarkGray, 1)
            e.Graphics.DrawLine(penGrey, 0, 0, Me.ClientRectangle.Width, 0)
        End Using

        ' The height makes the rectangle end exactly at the client bottom: (BtnAnnulla.Top - 6) +
        ' (Height - BtnAnnulla.Top + 6) = Height.
        ClientRect = New Rectangle(0, BtnAnnulla.Top - 6, Me.ClientRectangle.Width, Me.ClientRectangle.Height - BtnAnnulla.Top + 6)

        Using brush As New Drawing2D.LinearGradientBrush(ClientRect, _
                Color.FromArgb(255, 255, 255, 255), _
                Color.FromArgb(255, 180, 180, 180), _
                90, False)
            e.Graphics.FillRectangle(brush, ClientRect)
        End Using

    End Sub

    ''' <summary>
    ''' Fills the captions from MsgLoader by message number. LblColSel starts with message 1325, so
    ''' a dialog closed with no selection returns -10; BtnAnnulla_Click, LblColSel_BackColorChanged
    ''' and IndexColorSel compare against that same number, and the layer option works the same way
    ''' with 10327.
    ''' </summary>
    Private Sub ApplicaMessaggi()

        Label1.Text = MsgLoader.GetMsg(1320)
        Label2.Text = MsgLoader.GetMsg(1321)
        Label3.Text = MsgLoader.GetMsg(1322)

        BtnOk.Text = MsgLoader.GetMsg(1323)
        BtnAnnulla.Text = MsgLoader.GetMsg(1324)
        LblColSel.Text = MsgLoader.GetMsg(1325)

        Label4.Text = MsgLoader.GetMsg(1326)

        lbl_logici.Text = MsgLoader.GetMsg(1328)
        LblPregeo.Text = MsgLoader.GetMsg(1330)

        Me.Text = MsgLoader.GetMsg(1335)

        btn_prg_n.Text = MsgLoader.GetMsg(1331)
        btn_prg_r.Text = MsgLoader.GetMsg(1332)
        btn_prg_v.Text = MsgLoader.GetMsg(1333)

        lbl_sfondo.Text = MsgLoader.GetMsg(1334)

        btn_da_layer.Text = MsgLoader.GetMsg(10327)

    End Sub

    ''' <summary>
    ''' Shows the picker modally and returns the chosen index: -10 for none, -1 for the layer option
    ''' or unparsable text, and otherwise the table index. Tipo 0 hides buttons 256 to 261 and their
    ''' label; Tipo 1 also hides the layer option; Tipo 2 hides the layer option and the shortcut
    ''' buttons but keeps 256 to 261; any other value hides nothing.
    ''' </summary>
    Public Function IndexColorSel(Optional ByVal Tipo As Short = 0) As Short

        If Tipo = 0 Then
            btn_256.Visible = False
            btn_257.Visible = False
            btn_258.Visible = False
            btn_259.Visible = False
            btn_260.Visible = False
            btn_261.Visible = False
            lbl_sfondo.Visible = False

        ElseIf Tipo = 1 Then
            lbl_logici.Visible = False
            btn_da_layer.Visible = False
            btn_256.Visible = False
            btn_257.Visible = False
            btn_258.Visible = False
            btn_259.Visible = False
            btn_260.Visible = False
            btn_261.Visible = False
            lbl_sfondo.Visible = False

        ElseIf Tipo = 2 Then
            lbl_logici.Visible = False
            btn_da_layer.Visible = False
            btn_prg_n.Visible = False
            btn_prg_r.Visible = False
            btn_prg_v.Visible = False
            LblPregeo.Visible = False
        End If

        ' Blocks until BtnOk or BtnAnnulla hides the form or the user closes it. A closed modal
        ' form is only hidden, so LblColSel still holds the last selection, and that is what gets
        ' returned.
        ShowDialog()

        Dim INDICE As Short

        If LblColSel.Text = MsgLoader.GetMsg(1325) Then

            INDICE = -10

        ElseIf LblColSel.Text = MsgLoader.GetMsg(10327) Then

            INDICE = -1


        Else

            Try

                ' The click handlers write numeric text here; the Catch maps anything else to -1,
                ' the same result as the layer option.
                INDICE = Convert.ToInt16(LblColSel.Text)

            Catch ex As Exception

                INDICE = -1

            End Try


        End If

        ' Close and Dispose release the form once the result has been read, so each instance
        ' serves a single call and must not be shown again.
        Me.Close()
        MyBase.Dispose()

        Return INDICE

    End Function

End Class
