Imports System.IO
Imports CubeOffice

Namespace Global.ArchPunti

''' <summary>
''' Archivio dei punti (TAF, vedi GestArch). Flag 1: i punti scelti si esportano nel file FileEsp
''' (in ThpTempDir, campi Nome, X, Y, Z, Descrizione separati da ChrW(1)) che il chiamante importa
''' nel rilievo. Flag 2: si cerca NomePuntoCerca e le coordinate del punto scelto tornano in
''' cpX, cpY, cpZ (restano come sono se si annulla).
''' </summary>
Public Class frm_arch

    Public ThpResDir As String = ""
    Public ThpTempDir As String = ""
    Public FileEsp As String = ""
    Public Flag As Short = 1
    Public TabletMode As Boolean = False
    Public NomePuntoCerca As String = ""
    Public cpX As Double
    Public cpY As Double
    Public cpZ As Double

    Private Punti As New List(Of PuntoArchivio)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frm_arch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = MsgLoader.GetMsg(964)
        lbl_cerca.Text = MsgLoader.GetMsg(11421)
        ColonnaNome.HeaderText = MsgLoader.GetMsg(1355)
        ColonnaDescrizione.HeaderText = MsgLoader.GetMsg(663)
        btnAnnulla.Text = MsgLoader.GetMsg(1324)
        If Flag = 2 Then
            btnAvanti.Text = MsgLoader.GetMsg(1323)
            DataGridViewPunti.MultiSelect = False
        Else
            btnAvanti.Text = MsgLoader.GetMsg(159)
        End If
        If TabletMode Then
            DataGridViewPunti.RowTemplate.Height = 36
            Me.Font = New Font(Me.Font.FontFamily, 12.0!)
        End If

        Dim Gest As New GestArch
        Gest.ThpResDir = ThpResDir
        Punti = Gest.LeggiArchivio()
        txt_cerca.Text = NomePuntoCerca
        RiempiGriglia()
    End Sub

    ''' <summary>
    ''' Mostra i punti il cui nome contiene il testo cercato (tutti se è vuoto).
    ''' </summary>
    Private Sub RiempiGriglia()
        Dim Cerca As String = txt_cerca.Text.Trim.ToUpper
        DataGridViewPunti.Rows.Clear()
        For Each p As PuntoArchivio In Punti
            If Cerca = "" OrElse p.Nome.ToUpper.Contains(Cerca) Then
                Dim r As Integer = DataGridViewPunti.Rows.Add(p.Comune, p.Nome, GestArch.NumeroTesto(p.X), GestArch.NumeroTesto(p.Y), GestArch.NumeroTesto(p.Z), p.Descrizione)
                DataGridViewPunti.Rows(r).Tag = p
            End If
        Next
    End Sub

    Private Sub txt_cerca_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_cerca.TextChanged
        RiempiGriglia()
    End Sub

    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click
        If DataGridViewPunti.SelectedRows.Count = 0 Then Exit Sub
        If Flag = 2 Then
            Dim p As PuntoArchivio = CType(DataGridViewPunti.SelectedRows(0).Tag, PuntoArchivio)
            cpX = p.X
            cpY = p.Y
            cpZ = p.Z
        Else
            ' i punti nell'ordine della griglia
            Dim Righe As New List(Of DataGridViewRow)
            For Each r As DataGridViewRow In DataGridViewPunti.SelectedRows
                Righe.Add(r)
            Next
            Righe.Sort(Function(a, b) a.Index.CompareTo(b.Index))
            FileEsp = Path.Combine(ThpTempDir, "archpunti.tmp")
            Using Scrivi As New StreamWriter(FileEsp, False, System.Text.Encoding.Default)
                For Each r As DataGridViewRow In Righe
                    Dim p As PuntoArchivio = CType(r.Tag, PuntoArchivio)
                    Scrivi.WriteLine(p.Nome & ChrW(1) & GestArch.NumeroTesto(p.X) & ChrW(1) & GestArch.NumeroTesto(p.Y) & ChrW(1) & GestArch.NumeroTesto(p.Z) & ChrW(1) & p.Descrizione)
                Next
            End Using
        End If
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub DataGridViewPunti_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPunti.CellDoubleClick
        If e.RowIndex >= 0 Then btnAvanti.PerformClick()
    End Sub

End Class

End Namespace
