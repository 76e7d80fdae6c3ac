''' <summary>
''' Shows a dialog whose captions come from MsgLoader at load time, offering opNuovoVuoto and
''' opNuovoModello, and closes with OK or Cancel.
''' </summary>
Public Class frm_NewJobOpts

    Private Sub frm_NewJobOpts_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ApplicaMessaggi()
    End Sub

    Private Sub ApplicaMessaggi()
        ' Captions are set in Load, so any text placed in the designer is replaced by what
        ' MsgLoader returns.
        Me.Text = MsgLoader.GetMsg(207)
        Me.Pannello3.Text = MsgLoader.GetMsg(10451)
        Me.opNuovoVuoto.Text = MsgLoader.GetMsg(10452)
        Me.opNuovoModello.Text = MsgLoader.GetMsg(10453)
        Me.btn_annulla.Text = MsgLoader.GetMsg(10454)
        Me.btn_sel.Text = MsgLoader.GetMsg(10455)
    End Sub

    Private Sub btn_annulla_Click(sender As Object, e As System.EventArgs) Handles btn_annulla.Click
        ' Setting DialogResult closes a modal form, and ShowDialog returns this value to the
        ' caller.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btn_sel_Click(sender As Object, e As System.EventArgs) Handles btn_sel.Click
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
