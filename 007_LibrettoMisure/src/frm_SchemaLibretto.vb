Imports AppShared

''' <summary>
''' Opzioni dello schema del libretto nel disegno: collegamenti GPS e polari da mostrare e da
''' stampare, e i colori di GPS, stazione avanti e punto di orientamento. Le scelte vanno
''' nell'oggetto passato solo con OK.
''' </summary>
Public Class frm_SchemaLibretto
    Inherits System.Windows.Forms.Form

    Private Variabili As VarGlobal.structVariabiliSchemaLibrettoAbstract

    Friend WithEvents chk_visualizzaCollegamentiGPS As New CheckBox
    Friend WithEvents chk_visualizzaCollegamentiPolare As New CheckBox
    Friend WithEvents chk_StampaGPS As New CheckBox
    Friend WithEvents chk_StampaPolare As New CheckBox
    Friend WithEvents lbl_ColoreGPS As New Label
    Friend WithEvents lbl_ColoreStazioneAvanti As New Label
    Friend WithEvents lbl_ColorePuntoOrientamento As New Label
    Friend WithEvents lbl_colore_GPS As New Label
    Friend WithEvents lbl_colore_stazioneavanti As New Label
    Friend WithEvents lbl_colore_puntoorientamento As New Label
    Friend WithEvents btn_sel_colore_GPS As New Button
    Friend WithEvents btn_sel_colore_stazioneavanti As New Button
    Friend WithEvents btn_sel_colore_puntoorientamento As New Button
    Friend WithEvents btnAvanti As New Button
    Friend WithEvents btnAnnulla As New Button

    Public Sub New(ByVal variabiliSchemaLibretto As VarGlobal.structVariabiliSchemaLibrettoAbstract)
        Variabili = variabiliSchemaLibretto
        chk_visualizzaCollegamentiGPS.Text = "Collegamenti GPS"
        chk_visualizzaCollegamentiPolare.Text = "Collegamenti polari"
        chk_StampaGPS.Text = "Stampa collegamenti GPS"
        chk_StampaPolare.Text = "Stampa collegamenti polari"
        lbl_ColoreGPS.Text = "Colore GPS"
        lbl_ColoreStazioneAvanti.Text = "Colore stazione avanti"
        lbl_ColorePuntoOrientamento.Text = "Colore punto di orientamento"
        Dim y As Integer = 12
        For Each c As CheckBox In New CheckBox() {chk_visualizzaCollegamentiGPS, chk_visualizzaCollegamentiPolare, chk_StampaGPS, chk_StampaPolare}
            c.Location = New Point(12, y)
            c.Size = New Size(300, 22)
            Controls.Add(c)
            y += 28
        Next
        For Each Riga As Control() In New Control()() {New Control() {lbl_ColoreGPS, lbl_colore_GPS, btn_sel_colore_GPS}, _
                                                       New Control() {lbl_ColoreStazioneAvanti, lbl_colore_stazioneavanti, btn_sel_colore_stazioneavanti}, _
                                                       New Control() {lbl_ColorePuntoOrientamento, lbl_colore_puntoorientamento, btn_sel_colore_puntoorientamento}}
            Riga(0).Location = New Point(12, y + 3)
            Riga(0).Size = New Size(200, 20)
            Riga(1).Location = New Point(220, y + 3)
            Riga(1).Size = New Size(60, 20)
            CType(Riga(1), Label).BorderStyle = BorderStyle.FixedSingle
            CType(Riga(1), Label).TextAlign = ContentAlignment.MiddleCenter
            Riga(2).Location = New Point(288, y)
            Riga(2).Size = New Size(30, 24)
            Riga(2).Text = "..."
            Controls.AddRange(Riga)
            y += 30
        Next
        btnAvanti.Location = New Point(72, y + 10)
        btnAvanti.Size = New Size(120, 30)
        btnAvanti.DialogResult = DialogResult.OK
        btnAnnulla.Location = New Point(198, y + 10)
        btnAnnulla.Size = New Size(120, 30)
        btnAnnulla.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {btnAvanti, btnAnnulla})
        AcceptButton = btnAvanti
        CancelButton = btnAnnulla
        ClientSize = New Size(332, y + 52)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        Text = " "
    End Sub

    Private Sub frm_SchemaLibretto_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        btnAvanti.Text = MsgLoader.GetMsg(40105)
        btnAnnulla.Text = MsgLoader.GetMsg(40104)
        chk_visualizzaCollegamentiGPS.Checked = Variabili.visualizzaCollegamentiGPS
        chk_visualizzaCollegamentiPolare.Checked = Variabili.visualizzaCollegamentiPolare
        chk_StampaGPS.Checked = Variabili.StampaGPS
        chk_StampaPolare.Checked = Variabili.StampaPolare
        MostraColore(lbl_colore_GPS, Variabili.ColoreGPS)
        MostraColore(lbl_colore_stazioneavanti, Variabili.Colorestazioneavanti)
        MostraColore(lbl_colore_puntoorientamento, Variabili.Colorepuntoorientamento)
    End Sub

    Private Sub MostraColore(ByVal lbl As Label, ByVal Colore As Short)
        lbl.Text = Colore.ToString
        lbl.BackColor = GlobalColorTable.GlobalColorTable.ColorTable(Colore)
    End Sub

    Private Sub ScegliColore(ByVal lbl As Label)
        Dim colori As New frm_colori
        Dim ColoreSel As Short = colori.IndexColorSel(1)
        If ColoreSel >= 0 Then MostraColore(lbl, ColoreSel)
    End Sub

    Private Sub btn_sel_colore_GPS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_sel_colore_GPS.Click
        ScegliColore(lbl_colore_GPS)
    End Sub

    Private Sub btn_sel_colore_stazioneavanti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_sel_colore_stazioneavanti.Click
        ScegliColore(lbl_colore_stazioneavanti)
    End Sub

    Private Sub btn_sel_colore_puntoorientamento_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_sel_colore_puntoorientamento.Click
        ScegliColore(lbl_colore_puntoorientamento)
    End Sub

    Private Sub btnAvanti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAvanti.Click
        Variabili.visualizzaCollegamentiGPS = chk_visualizzaCollegamentiGPS.Checked
        Variabili.visualizzaCollegamentiPolare = chk_visualizzaCollegamentiPolare.Checked
        Variabili.StampaGPS = chk_StampaGPS.Checked
        Variabili.StampaPolare = chk_StampaPolare.Checked
        Variabili.ColoreGPS = CShort(Val(lbl_colore_GPS.Text))
        Variabili.Colorestazioneavanti = CShort(Val(lbl_colore_stazioneavanti.Text))
        Variabili.Colorepuntoorientamento = CShort(Val(lbl_colore_puntoorientamento.Text))
    End Sub

End Class
