' A settings dialog where the user picks how a measurement annotation is drawn: its extension
' lines, its end symbols, and the font, size, position and decimal format of its text. A live
' preview of that annotation is drawn on PicAnte. Every control's change handler, plus the Paint
' and MouseEnter handlers, calls AggiornaAnteprima, which redraws the whole preview from the
' current control values. The preview uses fixed pixel coordinates: a base line at y 100 from x 40
' to x 210, with 20 pixels for each unit typed in the numeric boxes. btn_sel validates the values
' and only hides the form, so the caller can still read them. btn_annulla sets Annulla and closes
' the form, and closing disposes it.
Imports System.Drawing.Drawing2D

Public Class frm_StileQt

    Private Sub frm_StileQt_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs only on a real close, such as btn_annulla. Hiding through btn_sel does not raise
        ' FormClosed, so the form and its values survive for the caller.
        Me.Dispose()
    End Sub

    Private Sub frm_StileQt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The difference between outer and client size is the border and title bar thickness. For
        ' example, Width 300 with client width 284 gives 16.
        Dim Wborder As Int16 = (Me.Width - Me.ClientRectangle.Width)
        Dim Hborder As Int16 = (Me.Height - Me.ClientRectangle.Height)
        ' Shrinks the form so the client area ends 12 pixels past btn_annulla's right and bottom
        ' edges. For example, Left 200 and Width 80 with a 16-pixel border give Width 200+80+16+12
        ' = 308.
        Me.Width = (btn_annulla.Left + btn_annulla.Width) + Wborder + 12
        Me.Height = (btn_annulla.Top + btn_annulla.Height) + Hborder + 12
        Call AggiornaAnteprima()
    End Sub
    ''' <summary>
    ''' Draws through CreateGraphics, so nothing is kept: every Paint of the form or of PicAnte must
    ''' call this again. The Do While True loop runs once and serves as a block that the font-size
    ''' guard can leave early.
    ''' </summary>
    Private Sub AggiornaAnteprima()
        Dim Font1 As Font
        Dim Penna1 As Pen
        Dim Brush1 As HatchBrush
        Dim Brush2 As SolidBrush
        Dim Point1() As Point
        Dim Text1 As String
        Dim DimStr As SizeF
        Dim Grafica As Graphics

        Do While True

            ' Val reads only the leading number and uses '.' as the decimal mark, which is why the
            ' text handlers turn commas into dots. Empty or non-numeric text gives 0, and then
            ' nothing is redrawn.
            If (Val(txt_DimFont.Text) <= 0) Or (Val(txt_DimFont.Text) > 1000) Then
                Exit Do
            End If

            Penna1 = New Pen(Color.White)
            Brush1 = New HatchBrush(HatchStyle.BackwardDiagonal, Color.White, Color.Black)
            Brush2 = New SolidBrush(Color.LimeGreen)
            ' The font size scales with both the typed size and CharFact. A typed 2.5 gives 2.5 ×
            ' CharFact / 1000 × 20 points.
            Font1 = New Font(ListFont.Text, CSng(Val(txt_DimFont.Text) * CharFact / 1000 * 20), _
             FontStyle.Regular)
            With PicAnte
                Grafica = .CreateGraphics
                Grafica.Clear(Color.Black)
                'Rettangolo testo
                Grafica.FillRectangle(Brush1, 40, 200, 170, 50)
                Grafica.DrawRectangle(Penna1, 40, 200, 170, 50)
                'Linea 000               
                Penna1.Color = Color.GreenYellow
                Grafica.DrawLine(Penna1, 40, 100, 210, 100) 'Linea 000
                ' Option 2220 draws both side lines, 2221 only the left pair, 2222 only the right
                ' pair, and 2232 none. Each side gets a line rising txt_offset2 units above y 100
                ' and a line from y 100 down to txt_offset1 units above the box. With offset1 = 1,
                ' that second line ends at y 180, 20 pixels above the box top.
                If ListSopprimi.Text = MsgLoader.GetMsg(2220) Or ListSopprimi.Text = MsgLoader.GetMsg(2221) Then
                    'Linea 001
                    Grafica.DrawLine(Penna1, 40, 100, 40, 100 - CSng(Val(txt_offset2.Text) * 20)) 'Linea 001
                    'Linea 002
                    Grafica.DrawLine(Penna1, 40, 100, 40, 200 - CSng(Val(txt_offset1.Text) * 20)) 'Linea 002
                End If
                If ListSopprimi.Text = MsgLoader.GetMsg(2220) Or ListSopprimi.Text = MsgLoader.GetMsg(2222) Then
                    'Linea 003
                    Grafica.DrawLine(Penna1, 210, 100, 210, 100 - CSng(Val(txt_offset2.Text) * 20)) 'Linea 003
                    'Linea 004
                    Grafica.DrawLine(Penna1, 210, 100, 210, 200 - CSng(Val(txt_offset1.Text) * 20)) 'Linea 004
                End If

                'Simbolo
                Penna1.Color = Color.LimeGreen
                ' The "none" entry (message 212) matches no case, so no end symbol is drawn.
                Select Case ListSimboli.Text
                    Case MsgLoader.GetMsg(2223) 'Freccia con campitura
                        ' Builds a triangle with its tip on the line end and two back corners
                        ' DimSimb×20 pixels away, at 0.2617 rad (about 15 degrees) either side of
                        ' the line. With DimSimb 1, the back corners are at x 40+19.3 and y
                        ' 100±5.2.
                        ReDim Point1(0 To 2)
                        Point1(0).X = 40 : Point1(0).Y = 100
                        Point1(1).X = 40 + CSng(Val(txt_DimSimb.Text) * 20 * Math.Cos(0.26166701316833496)) : Point1(1).Y = 100 + CSng(Val(txt_DimSimb.Text) * 20 * Math.Sin(0.26166701316833496))
                        Point1(2).X = 40 + CSng(Val(txt_DimSimb.Text) * 20 * Math.Cos(0.26166701316833496)) : Point1(2).Y = 100 - CSng(Val(txt_DimSimb.Text) * 20 * Math.Sin(0.26166701316833496))
                        Grafica.FillPolygon(Brush2, Point1)
                        ' The right end mirrors the left by subtracting along x, so both tips
                        ' point outward.
                        Point1(0).X = 210 : Point1(0).Y = 100
                        Point1(1).X = 210 - CSng(Val(txt_DimSimb.Text) * 20 * Math.Cos(0.26166701316833496)) : Point1(1).Y = 100 + CSng(Val(txt_DimSimb.Text) * 20 * Math.Sin(0.26166701316833496))
                        Point1(2).X = 210 - CSng(Val(txt_DimSimb.Text) * 20 * Math.Cos(0.26166701316833496)) : Point1(2).Y = 100 - CSng(Val(txt_DimSimb.Text) * 20 * Math.Sin(0.26166701316833496))
                        Grafica.FillPolygon(Brush2, Point1)
                    Case MsgLoader.GetMsg(2224)  'Cerchio con campitura
                        ' A disc centred on each line end, with diameter DimSimb×20. Half that
                        ' value is subtracted from the centre because FillEllipse takes the
                        ' top-left corner.
                        Grafica.FillEllipse(Brush2, 40 - CSng((Val(txt_DimSimb.Text) * 20) / 2), 100 - CSng((Val(txt_DimSimb.Text) * 20) / 2), _
                         CSng(Val(txt_DimSimb.Text) * 20), CSng(Val(txt_DimSimb.Text) * 20))
                        Grafica.FillEllipse(Brush2, 210 - CSng((Val(txt_DimSimb.Text) * 20) / 2), 100 - CSng((Val(txt_DimSimb.Text) * 20) / 2), _
                          CSng(Val(txt_DimSimb.Text) * 20), CSng(Val(txt_DimSimb.Text) * 20))
                    Case MsgLoader.GetMsg(2225)  'Freccia semplice
                        ReDim Point1(0 To 2)
                        Point1(0).X = 40 : Point1(0).Y = 100
                        Point1(1).X = 40 + CSng(Val(txt_DimSimb.Text) * 20 * Math.Cos(0.26166701316833496)) : Point1(1).Y = 100 + CSng(Val(txt_DimSimb.Text) * 20 * Math.Sin(0.26166701316833496))
                        Point1(2).X = 40 + CSng(Val(txt_DimSimb.Text) * 20 * Math.Cos(0.26166701316833496)) : Point1(2).Y = 100 - CSng(Val(txt_DimSimb.Text) * 20 * Math.Sin(0.26166701316833496))
                        Grafica.DrawPolygon(Penna1, Point1)
                        Point1(0).X = 210 : Point1(0).Y = 100
                        Point1(1).X = 210 - CSng(Val(txt_DimSimb.Text) * 20 * Math.Cos(0.26166701316833496)) : Point1(1).Y = 100 + CSng(Val(txt_DimSimb.Text) * 20 * Math.Sin(0.26166701316833496))
                        Point1(2).X = 210 - CSng(Val(txt_DimSimb.Text) * 20 * Math.Cos(0.26166701316833496)) : Point1(2).Y = 100 - CSng(Val(txt_DimSimb.Text) * 20 * Math.Sin(0.26166701316833496))
                        Grafica.DrawPolygon(Penna1, Point1)
                    Case MsgLoader.GetMsg(2226)  'Cerchio semplice
                        Grafica.DrawEllipse(Penna1, 40 - CSng((Val(txt_DimSimb.Text) * 20) / 2), 100 - CSng((Val(txt_DimSimb.Text) * 20) / 2), _
                         CSng(Val(txt_DimSimb.Text) * 20), CSng(Val(txt_DimSimb.Text) * 20))
                        Grafica.DrawEllipse(Penna1, 210 - CSng((Val(txt_DimSimb.Text) * 20) / 2), 100 - CSng((Val(txt_DimSimb.Text) * 20) / 2), _
                          CSng(Val(txt_DimSimb.Text) * 20), CSng(Val(txt_DimSimb.Text) * 20))

                    ' Uses the same 15-degree geometry as the arrow cases but strokes only the two
                    ' sides from the tip, leaving the back open.
                    Case MsgLoader.GetMsg(2227)  'Barrette 45° verticale
                        ReDim Point1(0 To 2)
                        Point1(0).X = 40 : Point1(0).Y = 100
                        Point1(1).X = 40 + CSng(Val(txt_DimSimb.Text) * 20 * Math.Cos(0.26166701316833496)) : Point1(1).Y = 100 + CSng(Val(txt_DimSimb.Text) * 20 * Math.Sin(0.26166701316833496))
                        Point1(2).X = 40 + CSng(Val(txt_DimSimb.Text) * 20 * Math.Cos(0.26166701316833496)) : Point1(2).Y = 100 - CSng(Val(txt_DimSimb.Text) * 20 * Math.Sin(0.26166701316833496))
                        Grafica.DrawLine(Penna1, Point1(0), Point1(1))
                        Grafica.DrawLine(Penna1, Point1(0), Point1(2))
                        Point1(0).X = 210 : Point1(0).Y = 100
                        Point1(1).X = 210 - CSng(Val(txt_DimSimb.Text) * 20 * Math.Cos(0.26166701316833496)) : Point1(1).Y = 100 + CSng(Val(txt_DimSimb.Text) * 20 * Math.Sin(0.26166701316833496))
                        Point1(2).X = 210 - CSng(Val(txt_DimSimb.Text) * 20 * Math.Cos(0.26166701316833496)) : Point1(2).Y = 100 - CSng(Val(txt_DimSimb.Text) * 20 * Math.Sin(0.26166701316833496))
                        Grafica.DrawLine(Penna1, Point1(0), Point1(1))
                        Grafica.DrawLine(Penna1, Point1(0), Point1(2))
                    Case MsgLoader.GetMsg(2228)  'Barrette 45° orizzontale
                        ' A single stroke at 45 degrees centred on each line end, extending
                        ' DimSimb×10 pixels each way. With DimSimb 1, the offsets are 7.07 on both
                        ' axes, giving a stroke from (32.9, 107.1) to (47.1, 92.9).
                        ReDim Point1(0 To 1)
                        'Linea 1 sinistra
                        Point1(0).X = 40 - CSng(Val(txt_DimSimb.Text) * 20 / 2 * Math.Sin(Math.PI / 4)) : Point1(0).Y = 100 + CSng(Val(txt_DimSimb.Text) * 20 / 2 * Math.Cos(Math.PI / 4))
                        Point1(1).X = 40 + CSng(Val(txt_DimSimb.Text) * 20 / 2 * Math.Sin(Math.PI / 4)) : Point1(1).Y = 100 - CSng(Val(txt_DimSimb.Text) * 20 / 2 * Math.Cos(Math.PI / 4))
                        Grafica.DrawLine(Penna1, Point1(0), Point1(1))
                        'Linea 2 destra
                        Point1(0).X = 210 - CSng(Val(txt_DimSimb.Text) * 20 / 2 * Math.Sin(Math.PI / 4)) : Point1(0).Y = 100 + CSng(Val(txt_DimSimb.Text) * 20 / 2 * Math.Cos(Math.PI / 4))
                        Point1(1).X = 210 + CSng(Val(txt_DimSimb.Text) * 20 / 2 * Math.Sin(Math.PI / 4)) : Point1(1).Y = 100 - CSng(Val(txt_DimSimb.Text) * 20 / 2 * Math.Cos(Math.PI / 4))
                        Grafica.DrawLine(Penna1, Point1(0), Point1(1))
                End Select

                ' A fixed sample value shows the effect of the chosen decimal pattern between the
                ' prefix and suffix.
                Text1 = txt_Prefix.Text & MyOutFormat(1.23456789, ListPrecDec.Text, 0) & txt_Suffix.Text
                ' The measured size centres the text horizontally on x 125, the midpoint of 40 and
                ' 210.
                DimStr = Grafica.MeasureString(Text1, Font1)
                Select Case ListPosiz.Text
                    ' The text sits above the line, with its bottom edge on y 100.
                    Case MsgLoader.GetMsg(2229)  'Allineato
                        Grafica.DrawString(Text1, Font1, Brush2, 125 - (DimStr.Width / 2), 100 - (DimStr.Height))
                    Case MsgLoader.GetMsg(2230)  'Centrato
                        ' A black box the size of the text first blanks the part of the line under
                        ' it, then the text is drawn centred on y 100.
                        Grafica.FillRectangle(Brushes.Black, 125 - (DimStr.Width / 2), 100 - (DimStr.Height / 2), DimStr.Width, DimStr.Height)
                        Grafica.DrawString(Text1, Font1, Brush2, 125 - (DimStr.Width / 2), 100 - (DimStr.Height / 2))
                    Case MsgLoader.GetMsg(2231)  'Centrato sotto
                        ' The text's top edge is on y 100, so it hangs below the line.
                        Grafica.DrawString(Text1, Font1, Brush2, 125 - (DimStr.Width / 2), 100)
                End Select

            End With
            ' This runs on every keystroke and repaint, so each pen, brush, font and Graphics is
            ' released here instead of being left for the collector.
            Penna1.Dispose()
            Brush1.Dispose()
            Brush2.Dispose()
            Font1.Dispose()
            Grafica.Dispose()
            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Redraws when the pointer comes back over the form, restoring a preview that another window
    ''' may have wiped.
    ''' </summary>
    Private Sub frm_StileQt_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Call AggiornaAnteprima()
    End Sub

    Private Sub frm_StileQt_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Call AggiornaAnteprima()
    End Sub
    Private Sub txt_offset1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_offset1.TextChanged
        ' Assigning Text moves the caret, so its position is saved and put back after the comma is
        ' swapped for a dot. A nested TextChanged from the assignment finds no comma left.
        Dim Pos As Integer = txt_offset1.SelectionStart
        txt_offset1.Text = txt_offset1.Text.Replace(",", ".")
        txt_offset1.SelectionStart = Pos
        Call AggiornaAnteprima()
    End Sub
    Private Sub txt_offset2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_offset2.TextChanged
        Dim Pos As Integer = txt_offset2.SelectionStart
        txt_offset2.Text = txt_offset2.Text.Replace(",", ".")
        txt_offset2.SelectionStart = Pos
        Call AggiornaAnteprima()
    End Sub
    Private Sub btn_annulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_annulla.Click
        ' Annulla tells the caller the dialog was cancelled. Close then raises FormClosed, which
        ' disposes the form.
        Annulla = True
        Close()
    End Sub

    ''' <summary>
    ''' Fills every combo box after InitializeComponent. Setting each Text picks the default entry,
    ''' and the change handlers may already redraw the preview during construction.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

        ListSopprimi.Items.Clear()
        ' The entries are added in the order both sides, right only, left only, none, matching the
        ' checks in AggiornaAnteprima.
        ListSopprimi.Items.Add(MsgLoader.GetMsg(2220))
        ListSopprimi.Items.Add(MsgLoader.GetMsg(2222))
        ListSopprimi.Items.Add(MsgLoader.GetMsg(2221))
        ListSopprimi.Items.Add(MsgLoader.GetMsg(2232))
        ListSopprimi.Text = MsgLoader.GetMsg(2220)

        ListSimboli.Items.Clear()
        ListSimboli.Items.Add(MsgLoader.GetMsg(212)) 'Nessuno
        ListSimboli.Items.Add(MsgLoader.GetMsg(2223)) 'Freccia con campitura
        ListSimboli.Items.Add(MsgLoader.GetMsg(2224)) 'Cerchio con campitura
        ListSimboli.Items.Add(MsgLoader.GetMsg(2225)) 'Freccia semplice
        ListSimboli.Items.Add(MsgLoader.GetMsg(2226)) 'Cerchio semplice
        ListSimboli.Items.Add(MsgLoader.GetMsg(2227)) 'Barrette 45° verticale
        ListSimboli.Items.Add(MsgLoader.GetMsg(2228)) 'Barrette 45° orizzontale
        ListSimboli.Text = MsgLoader.GetMsg(212) 'Nessuno

        ' The font list comes from the families installed on the machine, and Arial is preselected
        ' by name.
        Dim MyFonts As System.Drawing.Text.InstalledFontCollection = New System.Drawing.Text.InstalledFontCollection
        For Each Font1 As FontFamily In MyFonts.Families
            ListFont.Items.Add(Font1.Name)
        Next
        ListFont.Text = "Arial"

        ListPosiz.Items.Clear()
        ListPosiz.Items.Add(MsgLoader.GetMsg(2229)) 'Allineato
        ListPosiz.Items.Add(MsgLoader.GetMsg(2230)) 'Centrato
        ListPosiz.Items.Add(MsgLoader.GetMsg(2231)) 'Centrato sotto
        ListPosiz.Text = MsgLoader.GetMsg(2229) 'Allineato

        ' These are the format patterns handed to MyOutFormat, from zero to eight decimal places,
        ' with two selected by default.
        ListPrecDec.Items.Clear()
        ListPrecDec.Items.Add("0")
        ListPrecDec.Items.Add("0.0")
        ListPrecDec.Items.Add("0.00")
        ListPrecDec.Items.Add("0.000")
        ListPrecDec.Items.Add("0.0000")
        ListPrecDec.Items.Add("0.00000")
        ListPrecDec.Items.Add("0.000000")
        ListPrecDec.Items.Add("0.0000000")
        ListPrecDec.Items.Add("0.00000000")
        ListPrecDec.Text = "0.00"

    End Sub

    Private Sub ListSopprimi_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListSopprimi.SelectedIndexChanged
        Call AggiornaAnteprima()
    End Sub

    Private Sub txt_DimSimb_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DimSimb.TextChanged
        Dim Pos As Integer = txt_DimSimb.SelectionStart
        txt_DimSimb.Text = txt_DimSimb.Text.Replace(",", ".")
        txt_DimSimb.SelectionStart = Pos
        Call AggiornaAnteprima()
    End Sub

    Private Sub ListSimboli_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListSimboli.SelectedIndexChanged
        Call AggiornaAnteprima()
    End Sub

    Private Sub ListFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFont.SelectedIndexChanged
        Call AggiornaAnteprima()
    End Sub

    Private Sub ListPosiz_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListPosiz.SelectedIndexChanged
        Call AggiornaAnteprima()
    End Sub

    Private Sub ListPrecDec_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListPrecDec.SelectedIndexChanged
        Call AggiornaAnteprima()
    End Sub

    Private Sub txt_DimFont_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DimFont.TextChanged
        Dim Pos As Integer = txt_DimFont.SelectionStart
        txt_DimFont.Text = txt_DimFont.Text.Replace(",", ".")
        txt_DimFont.SelectionStart = Pos
        Call AggiornaAnteprima()
    End Sub

    Private Sub txt_Prefix_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Prefix.TextChanged
        Call AggiornaAnteprima()
    End Sub

    Private Sub txt_Suffix_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Suffix.TextChanged
        Call AggiornaAnteprima()
    End Sub

    Private Sub btn_sel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_sel.Click
        ' On success the form is hidden, not closed, and Annulla is left untouched, so the caller
        ' reads the chosen values from the still-live controls.
        If ControlloValori() Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first failed check after showing its warning. The font size must lie in
    ''' (0, 1000], the same range that gates the preview. The symbol size only needs to be above 0,
    ''' and the offsets are not checked.
    ''' </summary>
    Private Function ControlloValori() As Boolean

        ControlloValori = True
        If (Val(txt_DimFont.Text) <= 0) Or (Val(txt_DimFont.Text) > 1000) Then
            MessageBox.Show(MsgLoader.GetMsg(2233), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ControlloValori = False
            Exit Function
        End If
        If (Val(txt_DimSimb.Text) <= 0) Then
            MessageBox.Show(MsgLoader.GetMsg(2234), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ControlloValori = False
            Exit Function
        End If
    End Function

    Private Sub PicAnte_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicAnte.Paint
        ' Redraws whenever the picture box repaints itself, because the earlier drawing was not
        ' kept.
        Call AggiornaAnteprima()
    End Sub
    ''' <summary>
    ''' Sets every tab, label, option, button and the form title from message texts looked up by
    ''' number through MsgLoader.GetMsg. Label13 reuses the text given to Label5, and OpSimbAlti0
    ''' reuses the "none" entry.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        TabLinee.Text = MsgLoader.GetMsg(2235)
        Label5.Text = MsgLoader.GetMsg(2236)
        Label4.Text = MsgLoader.GetMsg(2237)
        Label1.Text = MsgLoader.GetMsg(2238)
        Label3.Text = MsgLoader.GetMsg(2239)
        Label2.Text = MsgLoader.GetMsg(2240)
        TabTesto.Text = MsgLoader.GetMsg(2241)
        Label11.Text = MsgLoader.GetMsg(2242)
        Label10.Text = MsgLoader.GetMsg(2243)
        Label9.Text = MsgLoader.GetMsg(2244)
        Label8.Text = MsgLoader.GetMsg(2245)
        Label7.Text = MsgLoader.GetMsg(2246)
        Label6.Text = MsgLoader.GetMsg(2247)
        TabQtAltim.Text = MsgLoader.GetMsg(368)
        Label13.Text = MsgLoader.GetMsg(2236)
        OpSimbAlti4.Text = MsgLoader.GetMsg(2248)
        OpSimbAlti3.Text = MsgLoader.GetMsg(2249)
        OpSimbAlti2.Text = MsgLoader.GetMsg(2250)
        OpSimbAlti1.Text = MsgLoader.GetMsg(2251)
        Label12.Text = MsgLoader.GetMsg(511)
        OpSimbAlti0.Text = MsgLoader.GetMsg(212)
        btn_annulla.Text = MsgLoader.GetMsg(1324)
        btn_sel.Text = MsgLoader.GetMsg(2252)
        Me.Text = MsgLoader.GetMsg(2253)
    End Sub


End Class
