Imports AppShared

''' <summary>
''' Pagina di un'osservazione del libretto: stazione, altezza strumento, punto, altezza prisma,
''' letture medie e informazione. Modifica o cancella l'osservazione Ipnt della stazione Istaz
''' (1-based) direttamente nel libretto, e dice che cosa ha cambiato; con AggiungeLinea prepara
''' invece una nuova osservazione (su una nuova stazione con Inserimentolinea) che il chiamante
''' scrive nel libretto. Letture mancanti: -1 per gli angoli, 0 per la distanza.
''' </summary>
Public Class frm_PaginaLibretto
    Inherits System.Windows.Forms.Form

    Public Istaz As Integer
    Public Ipnt As Integer
    Public ComeRappresento As Short
    Public EsistonoMedie As Boolean
    Public Inserimentolinea As Boolean
    Public AggiungeLinea As Boolean

    Public Annulla As Boolean = True
    Public CancellaPunto As Boolean
    Public CancellaStazione As Boolean
    Public ModificaStazione As Boolean
    Public ModificaPuntoSemplice As Boolean
    Public ModificaPuntoControllo As Boolean

    Public NomeStazione As String = ""
    Public HStazione As Double
    Public NomePunto As String = ""
    Public HpPunto As Double
    Public LOmedia As Double = -1
    Public LVmedia As Double = -1
    Public DTmedia As Double
    Public InfoPunto As String = ""

    Friend WithEvents txt_NomeStazione As New TextBox
    Friend WithEvents txt_HStazione As New TextBox
    Friend WithEvents txt_NomePunto As New TextBox
    Friend WithEvents txt_HpPunto As New TextBox
    Friend WithEvents txt_LO As New TextBox
    Friend WithEvents txt_LV As New TextBox
    Friend WithEvents txt_DT As New TextBox
    Friend WithEvents txt_Info As New TextBox
    Private Etichette(7) As Label
    Friend WithEvents btnAvanti As New Button
    Friend WithEvents btnAnnulla As New Button
    Friend WithEvents btnCancellaPunto As New Button
    Friend WithEvents btnCancellaStazione As New Button

    Public Sub New()
        Dim Campi() As TextBox = {txt_NomeStazione, txt_HStazione, txt_NomePunto, txt_HpPunto, txt_LO, txt_LV, txt_DT, txt_Info}
        For i As Integer = 0 To 7
            Etichette(i) = New Label
            Etichette(i).Location = New Point(12, 15 + 30 * i)
            Etichette(i).Size = New Size(160, 20)
            Campi(i).Location = New Point(180, 12 + 30 * i)
            Campi(i).Size = New Size(220, 22)
            Controls.Add(Etichette(i))
            Controls.Add(Campi(i))
        Next
        btnCancellaPunto.Location = New Point(12, 256)
        btnCancellaPunto.Size = New Size(190, 30)
        btnCancellaStazione.Location = New Point(210, 256)
        btnCancellaStazione.Size = New Size(190, 30)
        btnAvanti.Location = New Point(154, 296)
        btnAvanti.Size = New Size(120, 30)
        btnAnnulla.Location = New Point(280, 296)
        btnAnnulla.Size = New Size(120, 30)
        Controls.AddRange(New Control() {btnCancellaPunto, btnCancellaStazione, btnAvanti, btnAnnulla})
        AcceptButton = btnAvanti
        ClientSize = New Size(414, 338)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        Text = " "
    End Sub

    Private Sub frm_PaginaLibretto_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        For i As Integer = 0 To 7
            Etichette(i).Text = MsgLoader.GetMsg(40000 + i)
        Next
        btnAvanti.Text = MsgLoader.GetMsg(40105)
        btnAnnulla.Text = MsgLoader.GetMsg(40104)
        btnCancellaPunto.Text = MsgLoader.GetMsg(40063) & " (" & MsgLoader.GetMsg(40002) & ")"
        btnCancellaStazione.Text = MsgLoader.GetMsg(40063) & " (" & MsgLoader.GetMsg(40000) & ")"
        If AggiungeLinea Then
            btnCancellaPunto.Visible = False
            btnCancellaStazione.Visible = False
            If Not Inserimentolinea Then
                txt_NomeStazione.Text = NomeStazione
                txt_HStazione.Text = MyOutFormat(HStazione, Dec_HP, 0)
                txt_NomeStazione.ReadOnly = True
                txt_HStazione.ReadOnly = True
            End If
            Exit Sub
        End If
        NomeStazione = FieldBook(Istaz - 1).NomeStazione
        HStazione = FieldBook(Istaz - 1).HsStazione
        NomePunto = FieldBook(Istaz - 1).NomePunto(Ipnt - 1)
        HpPunto = FieldBook(Istaz - 1).HpPunto(Ipnt - 1)
        LOmedia = FieldBook(Istaz - 1).LOmedia(Ipnt - 1)
        LVmedia = FieldBook(Istaz - 1).LVmedia(Ipnt - 1)
        DTmedia = FieldBook(Istaz - 1).DTmedia(Ipnt - 1)
        InfoPunto = FieldBook(Istaz - 1).InfoPunto(Ipnt - 1)
        txt_NomeStazione.Text = NomeStazione
        txt_HStazione.Text = MyOutFormat(HStazione, Dec_HP, 0)
        txt_NomePunto.Text = NomePunto
        txt_HpPunto.Text = MyOutFormat(HpPunto, Dec_HP, 0)
        txt_LO.Text = TestoAngolo(LOmedia, Dec_LO)
        txt_LV.Text = TestoAngolo(LVmedia, Dec_LV)
        If DTmedia > 0 Then txt_DT.Text = MyOutFormat(DTmedia, Dec_DT, 0)
        txt_Info.Text = InfoPunto
    End Sub

    Private Function TestoAngolo(ByVal Angolo As Double, ByVal Dec As String) As String
        Dim s As String = ""
        If Angolo <= -1 Then Return ""
        If ComeRappresento = 0 Then Return MyOutFormat(Angolo, Dec, 0)
        ConverteInSessagesimale(Angolo, Dec_Sec, s)
        Return s
    End Function

    Private Function AngoloDaTesto(ByVal Testo As String) As Double
        Dim Angolo As Double
        If Testo.Trim = "" Then Return -1
        If ComeRappresento = 0 Then Return Val(Testo.Trim.Replace(",", "."))
        ConverteInCentesimale(Testo, Angolo)
        Return Angolo
    End Function

    Private Sub btnAvanti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAvanti.Click
        If txt_NomeStazione.Text.Trim = "" Or txt_NomePunto.Text.Trim = "" Then Exit Sub
        Dim NuovaHs As Double = Val(txt_HStazione.Text.Trim.Replace(",", "."))
        Dim NuovaHp As Double = Val(txt_HpPunto.Text.Trim.Replace(",", "."))
        Dim NuovaLO As Double = AngoloDaTesto(txt_LO.Text)
        Dim NuovaLV As Double = AngoloDaTesto(txt_LV.Text)
        Dim NuovaDT As Double = Val(txt_DT.Text.Trim.Replace(",", "."))
        'i valori mostrati sono arrotondati: conta solo ciò che l'utente ha cambiato
        If txt_LO.Text = TestoAngolo(LOmedia, Dec_LO) Then NuovaLO = LOmedia
        If txt_LV.Text = TestoAngolo(LVmedia, Dec_LV) Then NuovaLV = LVmedia
        If DTmedia > 0 AndAlso txt_DT.Text = MyOutFormat(DTmedia, Dec_DT, 0) Then NuovaDT = DTmedia
        If txt_HStazione.Text = MyOutFormat(HStazione, Dec_HP, 0) Then NuovaHs = HStazione
        If txt_HpPunto.Text = MyOutFormat(HpPunto, Dec_HP, 0) Then NuovaHp = HpPunto

        If Not AggiungeLinea Then
            If txt_NomeStazione.Text.Trim <> NomeStazione Or NuovaHs <> HStazione Then
                FieldBook(Istaz - 1).NomeStazione = txt_NomeStazione.Text.Trim
                FieldBook(Istaz - 1).HsStazione = NuovaHs
                ModificaStazione = True
                'l'altezza dello strumento entra nel dislivello di tutti i punti della stazione
                For p As Integer = 1 To FieldBook(Istaz - 1).NomePunto.Length
                    CorreggePunto(p)
                Next
            End If
            If txt_NomePunto.Text.Trim <> NomePunto Or txt_Info.Text.Trim <> InfoPunto Then
                FieldBook(Istaz - 1).NomePunto(Ipnt - 1) = txt_NomePunto.Text.Trim
                FieldBook(Istaz - 1).InfoPunto(Ipnt - 1) = txt_Info.Text.Trim
                ModificaPuntoSemplice = True
            End If
            If NuovaHp <> HpPunto Or NuovaLO <> LOmedia Or NuovaLV <> LVmedia Or NuovaDT <> DTmedia Then
                FieldBook(Istaz - 1).HpPunto(Ipnt - 1) = NuovaHp
                FieldBook(Istaz - 1).LOmedia(Ipnt - 1) = NuovaLO
                FieldBook(Istaz - 1).LVmedia(Ipnt - 1) = NuovaLV
                FieldBook(Istaz - 1).DTmedia(Ipnt - 1) = NuovaDT
                CorreggePunto(Ipnt)
                ModificaPuntoControllo = True
            End If
        End If
        NomeStazione = txt_NomeStazione.Text.Trim
        HStazione = NuovaHs
        NomePunto = txt_NomePunto.Text.Trim
        HpPunto = NuovaHp
        LOmedia = NuovaLO
        LVmedia = NuovaLV
        DTmedia = NuovaDT
        InfoPunto = txt_Info.Text.Trim
        Annulla = False
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Ricalcola le correzioni del punto p della stazione dalle sue letture medie.
    ''' </summary>
    Private Sub CorreggePunto(ByVal p As Integer)
        CorreggeTutteMisure(FieldBook(Istaz - 1).ECCtrasversale(p - 1), FieldBook(Istaz - 1).ECCorizzontale(p - 1), FieldBook(Istaz - 1).Temperatura(p - 1), FieldBook(Istaz - 1).Pressione(p - 1), _
                            FieldBook(Istaz - 1).HsStazione, FieldBook(Istaz - 1).HpPunto(p - 1), FieldBook(Istaz - 1).CoordinateStazione.z, FieldBook(Istaz - 1).CoordinatePunto(p - 1).z, _
                            FieldBook(Istaz - 1).LOmedia(p - 1), FieldBook(Istaz - 1).LOcorretta(p - 1), FieldBook(Istaz - 1).LOcalcolo(p - 1), _
                            FieldBook(Istaz - 1).LVmedia(p - 1), FieldBook(Istaz - 1).LVcorretta(p - 1), FieldBook(Istaz - 1).LVcalcolo(p - 1), _
                            FieldBook(Istaz - 1).DTmedia(p - 1), FieldBook(Istaz - 1).DTcorretta(p - 1), FieldBook(Istaz - 1).DTcalcolo(p - 1), _
                            FieldBook(Istaz - 1).DTorizzontale(p - 1), FieldBook(Istaz - 1).Dislivello(p - 1), FieldBook(Istaz - 1).CostantePrisma(p - 1))
    End Sub

    Private Sub btnCancellaPunto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancellaPunto.Click
        'un punto senza nome non si mostra e non si salva
        FieldBook(Istaz - 1).NomePunto(Ipnt - 1) = ""
        CancellaPunto = True
        Annulla = False
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancellaStazione_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancellaStazione.Click
        FieldBook(Istaz - 1).NomeStazione = ""
        CancellaStazione = True
        Annulla = False
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnnulla.Click
        Annulla = True
        DialogResult = DialogResult.Cancel
    End Sub

End Class
