Imports AppShared

''' <summary>
''' Nome, coordinate e informazione di un punto da correggere, o da cancellare (non per i punti
''' comuni, Dadove = "punticomuni").
''' </summary>
Public Class frm_ModificaCoordinate
    Inherits System.Windows.Forms.Form

    Public Dadove As String = ""
    Public Annulla As Boolean = True
    Public CancellaPunto As Boolean = False

    Public WithEvents lbl_nome_punto As New Label
    Public WithEvents txt_nome_punto As New TextBox
    Public WithEvents lbl_coord_x As New Label
    Public WithEvents txt_coord_x As New TextBox
    Public WithEvents lbl_coord_y As New Label
    Public WithEvents txt_coord_y As New TextBox
    Public WithEvents lbl_coord_z As New Label
    Public WithEvents txt_coord_z As New TextBox
    Public WithEvents lbl_info As New Label
    Public WithEvents txt_info As New TextBox
    Friend WithEvents btnAvanti As New Button
    Friend WithEvents btnAnnulla As New Button
    Friend WithEvents btnCancella As New Button

    Public Sub New()
        Dim y As Integer = 12
        For Each Riga As Control() In New Control()() {New Control() {lbl_nome_punto, txt_nome_punto}, New Control() {lbl_coord_x, txt_coord_x}, _
                                                       New Control() {lbl_coord_y, txt_coord_y}, New Control() {lbl_coord_z, txt_coord_z}, New Control() {lbl_info, txt_info}}
            Riga(0).Location = New Point(12, y + 3)
            Riga(0).Size = New Size(130, 20)
            Riga(1).Location = New Point(150, y)
            Riga(1).Size = New Size(250, 22)
            Controls.AddRange(Riga)
            y += 30
        Next
        btnCancella.Location = New Point(12, y + 8)
        btnCancella.Size = New Size(120, 30)
        btnAvanti.Location = New Point(154, y + 8)
        btnAvanti.Size = New Size(120, 30)
        btnAnnulla.Location = New Point(280, y + 8)
        btnAnnulla.Size = New Size(120, 30)
        Controls.AddRange(New Control() {btnCancella, btnAvanti, btnAnnulla})
        ClientSize = New Size(414, y + 50)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub frm_ModificaCoordinate_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        lbl_nome_punto.Text = MsgLoader.GetMsg(40002)
        lbl_coord_x.Text = MsgLoader.GetMsg(40118)
        lbl_coord_y.Text = MsgLoader.GetMsg(40117)
        lbl_coord_z.Text = MsgLoader.GetMsg(40116)
        lbl_info.Text = MsgLoader.GetMsg(40007)
        btnAvanti.Text = MsgLoader.GetMsg(40105)
        btnAnnulla.Text = MsgLoader.GetMsg(40104)
        btnCancella.Text = MsgLoader.GetMsg(40063)
        btnCancella.Visible = (Dadove <> "punticomuni")
    End Sub

    Private Sub btnAvanti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAvanti.Click
        Annulla = False
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancella_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancella.Click
        CancellaPunto = True
        Annulla = False
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnnulla.Click
        Annulla = True
        DialogResult = DialogResult.Cancel
    End Sub

End Class
