''' <summary>
''' Lists every measurement book from LibrettiMisure index 1 upward in a checkable grid, then splits
''' the ticked books into GPS and topography index lists for the caller. Load fills one row per
''' book, ticking those whose Param1 is 0 and appending ten unticked blank rows. Avanti rebuilds
''' NumGPS, NumTopo, indGPS and indTopo from the ticks and only hides the form, so the caller reads
''' these public fields afterwards. Annulla is cleared on load and set on cancel, letting the caller
''' tell the two exits apart.
''' </summary>
Public Class frm_selezionaTuttiLibretti

    Public NumGPS As Int16
    Public NumTopo As Int16
    Public indGPS() As Int32
    Public indTopo() As Int32
    Public InputCosa As String

    Private Sub frm_selezionaTuttiLibretti_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ApplicaMessaggi()
        Dim a As Integer = 0
        Cursor = Cursors.WaitCursor
        Annulla = False
        ' Row a-1 always pairs with book du because a and du advance together; btnAvanti_Click
        ' relies on this same pairing.
        For du = 1 To LibrettiMisure.GetUpperBound(0)
            DataGridViewLibretti.Rows.Add()
            a = a + 1
            If LibrettiMisure(du).Param1 = 0 Then
                DataGridViewLibretti.Rows(a - 1).Cells(0).Value = 1
            Else
                DataGridViewLibretti.Rows(a - 1).Cells(0).Value = 0
            End If
            DataGridViewLibretti.Rows(a - 1).Cells(1).Value = LibrettiMisure(du).Titolo
            ' Types 0 and 2 both show as GPS, type 1 as topography; any other type leaves the cell
            ' empty.
            Select Case LibrettiMisure(du).TipoTrasfGPS
                Case 0, 2
                    DataGridViewLibretti.Rows(a - 1).Cells(2).Value = "GPS" 'prima c'era anche = 2 perchè era ancora previso, ora con o senza angolo viene passato tipo 0
                Case 1
                    DataGridViewLibretti.Rows(a - 1).Cells(2).Value = MsgLoader.GetMsg(1633) ' "Topografia"
            End Select
        Next

        For can = a + 1 To a + 10
            DataGridViewLibretti.Rows.Add()
            DataGridViewLibretti.Rows(can - 1).Cells(0).Value = 0
        Next
        Cursor = Cursors.Default
        DataGridViewLibretti.FirstDisplayedScrollingRowIndex = 0
        Annulla = False
    End Sub
    Private Sub frm_selezionaTuttiLibretti_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim br As New SolidBrush(System.Drawing.Color.White)
        ' Paints a white band 40 pixels high starting at y=20, gives the instruction label the
        ' same colour, and draws the icon inside the band.
        e.Graphics.FillRectangle(br, 0, 20, ClientRectangle.Width, 40)
        lbl_istruz.BackColor = br.Color
        Using img = My.Resources.opz_calcolo
            e.Graphics.DrawImage(img, 10, 25, 30, 30)
        End Using
        br.Dispose()
    End Sub
    Private Sub btnAnnulla_Click(sender As System.Object, e As System.EventArgs) Handles btnAnnulla.Click
        Annulla = True
        Close()
        Dispose()
    End Sub
    Private Sub btnAvanti_Click(sender As System.Object, e As System.EventArgs) Handles btnAvanti.Click
        Dim j As Integer = 0
        NumGPS = 0
        NumTopo = 0
        ' Clearing the arrays makes each click start from empty; with no ticks the arrays stay
        ' Nothing and both counts stay 0.
        indGPS = Nothing
        indTopo = Nothing
        For du = 1 To LibrettiMisure.GetUpperBound(0)
            j = j + 1
            ' Only book rows are read, so the padding rows never count. For example, ticking book
            ' 2 (type 0) and book 4 (type 1) gives indGPS = {2} and indTopo = {4}.
            If CBool(DataGridViewLibretti.Rows(j - 1).Cells(0).Value) Then
                Select Case LibrettiMisure(du).TipoTrasfGPS
                    Case 0, 2
                        NumGPS += 1
                        ReDim Preserve indGPS(NumGPS - 1)
                        indGPS(NumGPS - 1) = du
                    Case 1
                        NumTopo += 1
                        ReDim Preserve indTopo(NumTopo - 1)
                        indTopo(NumTopo - 1) = du
                End Select
            End If
        Next

        ' For pregeo input, more than one topography book shows a warning, and Exit Sub leaves the
        ' form open for a new selection.
        If NumTopo > 1 And InputCosa = "pregeo" Then
            MessageBox.Show(MsgLoader.GetMsg(40217), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Hide()
    End Sub
    Private Sub ApplicaMessaggi()
        ColonnaStazione.HeaderText = MsgLoader.GetMsg(938)
        ColonnaHstazione.HeaderText = MsgLoader.GetMsg(1635)
        lbl_istruz.Text = MsgLoader.GetMsg(1869)
        btnAnnulla.Text = MsgLoader.GetMsg(1324)
        btnAvanti.Text = MsgLoader.GetMsg(1545)
        Text = MsgLoader.GetMsg(40214)
    End Sub
    Private Sub DataGridViewLibretti_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewLibretti.CellContentClick
    End Sub
End Class
