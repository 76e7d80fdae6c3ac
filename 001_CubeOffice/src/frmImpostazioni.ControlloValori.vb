' Validates and applies the settings dialog's input. The colour button opens a palette picker and
' shows the chosen index on a label. Cancel sets a global cancel flag and closes the form. Confirm
' runs ControlloValori first, and only when it returns True does it save the lookup data, store
' the auto-update option and hide the form; hiding leaves the instance and its control values in
' place.
Imports AppShared
Imports CubeADriver
Imports CubeADriver.Common
Imports CubeOffice.var_global

Partial Public Class frmImpostazioni
    Inherits System.Windows.Forms.Form

    Private Sub btn_sel_colore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_sel_colore.Click
        Dim frm_colori As New AppShared.frm_colori()
        Try
            ' The picker returns -10 when no colour was chosen, so the label is changed only for a
            ' real index.
            Dim enterColor As Short = frm_colori.IndexColorSel(2)
            If enterColor <> -10 Then
                lbl_colore.BackColor = GlobalColorTable.GlobalColorTable.ColorTable(enterColor)
                lbl_colore.Text = enterColor.ToString.Trim()
                frm_colori.checkBackgroundColor(enterColor, lbl_colore)
            End If
        Catch ex As Exception

        End Try
        frm_colori = Nothing
    End Sub

    Private Sub btn_annulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        ' The global flag is set before closing so it is already True when the form goes away.
        var_global.Annulla = True
        Me.Close()
    End Sub

    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        ' When validation fails, a warning has been shown and the form stays open, with nothing
        ' saved.
        If ControlloValori() Then
            '***SALVATAGGIO LOOKUP DEI DATI OPZIONI PER PREGEO***
            SalvaInfoPregeo()
            My.Settings.AggWebAuto = OpAggAuto.Checked
            Me.Hide()

        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, showing one warning and returning
    ''' False. Val reads only the leading numeric part of the text, so empty or non-numeric input
    ''' counts as 0. For example, an empty rotation field passes (0 is within 0 to under 400), but
    ''' an empty polar step fails (0 is below 1).
    ''' </summary>
    Private Function ControlloValori() As Boolean
        If Val(TxtRotazAssi.Text) < 0 Or Val(TxtRotazAssi.Text) >= 400 Then
            MessageBox.Show(MsgLoader.GetMsg(11718), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf Val(txtFattZoom.Text) < 0 Or Val(txtFattZoom.Text) >= 32000 Then
            MessageBox.Show(MsgLoader.GetMsg(11719), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf Val(txtPassoPuntPolar.Text) < 1 Or Val(txtPassoPuntPolar.Text) > 399 Then
            MessageBox.Show(MsgLoader.GetMsg(11720), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf Val(txtDimOsnap.Text) < 10 Or Val(txtDimOsnap.Text) > 200 Then
            MessageBox.Show(MsgLoader.GetMsg(11721), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf Val(txtDimSa.Text) < 4 Or Val(txtDimSa.Text) > 100 Then
            MessageBox.Show(MsgLoader.GetMsg(11722), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf OpAutosave.Checked AndAlso (Val(TxtMinAutosave.Text) < 3 Or Val(TxtMinAutosave.Text) > 1000) Then
            MessageBox.Show(MsgLoader.GetMsg(11723), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            ' These fields are checked only when this option is on. If they all pass, control
            ' continues to the version checks below.
            If op_parametratura.Checked Then
                If Val(txt_dim_croce_param.Text) <= 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(11724), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                ElseIf Val(txt_dim_font_param.Text) <= 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(11725), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                ElseIf Val(txt_passoX_param.Text) <= 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(11726), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                ElseIf Val(txt_passoY_param.Text) <= 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(11727), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                ElseIf Val(txt_minX_param.Text) >= Val(txt_maxX_param.Text) Then
                    MessageBox.Show(MsgLoader.GetMsg(11728), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                ElseIf Val(txt_minY_param.Text) >= Val(txt_maxY_param.Text) Then
                    MessageBox.Show(MsgLoader.GetMsg(11729), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            End If
            ' The two version fields are required whatever the other options are. Blank or
            ' whitespace-only text is rejected.
            If ListVerPregeo.Text.Trim() = "" Then
                MessageBox.Show("Inserire la versione di Pregeo utilizzata (10.60-G)", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            ElseIf TxtVerApag.Text.Trim() = "" Then
                MessageBox.Show(MsgLoader.GetMsg(11730), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Return True
        End If
    End Function
End Class
