' Runs topographic computations on the shared field book FieldBook from a single form. On load it
' shows the panel chosen by TipoCalcolo and fills the station list. Each station the user picks
' goes through AnalisiPunto, which appends it to ListaStazioniPoliginale with its back and forward
' readings and orientation sightings and returns a code that classifies the traverse. btnAvanti
' then runs Calcolo_Poligonale, which averages the start orientation, carries bearings and
' coordinates leg by leg and writes a report. All report writers share myStream and the RigheTab
' row counter, so they must run while a stream is open and in row order. ScriveUndo serialises
' FieldBook to a numbered temp file, and the cancel and repeat paths call leggeUndo.
Imports System.IO
Imports AppShared
Imports RefSystemDatum
Imports LibrettoMisure.VarGlobal

Public Class frm_CalcoliTopografici

    ''' <summary>
    ''' Set to True by btnAnnulla just before Hide; btn_conferma hides the form without touching it,
    ''' so after Hide the two exits differ by this flag.
    ''' </summary>
    Public Annulla As Boolean
    ''' <summary>
    ''' Chooses the panel in Load and the branch in several handlers; the cases handled are
    ''' "poligonale", "dettaglio", "calcolivari" and "rete", and any other value matches no case.
    ''' </summary>
    Public TipoCalcolo As String
 
    'variabili poligonali
    Dim ContaStazioni As Integer        'Numero stazioni registrate nel libretto
    Dim ContaPunti As Integer           'Numero punti se stazione di orinetamento
    ''' <summary>
    ''' Per-station orientation record read by AggiungeTabellaOrientamenti: ct is the number of
    ''' entries in the parallel arrays Punto, Th and Da.
    ''' </summary>
    Private Structure Ori
        Dim Stazione As String
        Dim ct As Short
        Dim Punto() As String
        Dim Th() As Double
        Dim Da() As Double
    End Structure

    ''' <summary>
    ''' Indexed 1-based by AggiungeTabellaOrientamenti, which subtracts one before indexing.
    ''' </summary>
    Dim ListaOrientamenti() As Ori    'Lista orientamento
    Dim ContaOrientamenti As Integer  'Numero di orientamenti in una stazione poligonale
    ''' <summary>
    ''' One entry per traverse station in the order the user picked them. The Indietro fields hold
    ''' readings from this station back to the previous one, and the Avanti fields hold readings to
    ''' the next one. Orientamento, Azimut, LOOrientamento and DOrientamento are parallel arrays of
    ''' equal length, and all their angles are in gon (400 per circle).
    ''' </summary>
    Private Structure Traverse
        Dim Stazione As String                  'Nome stazione
        Dim Orientamento() As String            'Nome punti di orientamento
        Dim Azimut() As Double                  'Letture orizzontali prima riduzione
        Dim LOOrientamento() As Double          'Letture orizzontali al punto di orientamento
        Dim DOrientamento() As Double           'Errori azimut
        Dim MediaOrientamento As Double         'Media errori azimut
        Dim DMediaOrientamento As Double        'Media errori azimut per aggiustamento
        Dim ContaOrientamenti As Integer        'Numero di orientamenti assegnati
        Dim LOIndietro As Double
        Dim LOAvanti As Double
        Dim LVIndietro As Double
        Dim LVAvanti As Double
        Dim DTIndietro As Double
        Dim DTAvanti As Double
        Dim DislivelloIndietro As Double
        Dim DislivelloAvanti As Double
        Dim CoorrdinateMisurate As co3d         'Coordinate della stazione misuarate
        Dim CoorrdinateCorrettee As co3d        'Coordinate della stazione compensate
        ''' <summary>
        ''' 1-based index into FieldBook; every access subtracts one.
        ''' </summary>
        Dim IndiLibretto As Integer             'Indice in libretto
    End Structure

    ''' <summary>
    ''' Grows one slot at a time through ReDim Preserve in AnalisiPunto. ContaStazioniPoligonale is
    ''' the count in use; when a station is rejected the count is lowered but the array keeps its
    ''' length, so the next station overwrites the stale last slot.
    ''' </summary>
    Dim ListaStazioniPoliginale() As Traverse
    ''' <summary>
    ''' Reset to 0 by lst_stazioni_SelectedIndexChanged whenever the vertex list is empty, which
    ''' starts a new traverse.
    ''' </summary>
    Dim ContaStazioniPoligonale As Integer      'Conta stazioni inserite nella lista della poligonale

    ''' <summary>
    ''' Set when AnalisiPunto returns 1, meaning the first station has orientation sightings with
    ''' coordinates; it gates both orientation averaging and code 4 for later stations.
    ''' </summary>
    Dim PoligonaleVincolataAperta As Boolean    'Indica se è una poligonale vincolta
    ''' <summary>
    ''' Set when AnalisiPunto returns 4; Calcolo_Poligonale then also averages the last station's
    ''' orientations and keeps the last station at its field-book coordinates.
    ''' </summary>
    Dim PoligonaleVincolata As Boolean          'Indica se è una poligonale vincolta
    Dim PoligonaleChiusa As Boolean             'Indica se è una poligonale chiusa
    ''' <summary>
    ''' Single writer shared by every report routine; each of them writes to whichever file is open
    ''' at the time of the call.
    ''' </summary>
    Dim myStream As StreamWriter
    ''' <summary>
    ''' Report row counter. Each writer increments it before it writes a row, and
    ''' TestaTabellaDettaglio writes its final value as the table's row count, which is why the
    ''' table body is written before the header.
    ''' </summary>
    Dim RigheTab As Integer
    ''' <summary>
    ''' Written as NumTab + 10 in the ADDTABLE block, so the default 1 gives 11.
    ''' </summary>
    Dim NumTab As Short = 1
    Public ThpTempDir As String
    Public NomeLibretto As String
    Public NomeReport As String
    ''' <summary>
    ''' 0 writes angles in decimal form through MyOutFormat; any other value converts them with
    ''' ConverteInSessagesimale.
    ''' </summary>
    Public ComeRappresento As Short
    ''' <summary>
    ''' Becomes True in Calcolo_Poligonale when any orientation deviates from the mean by more than
    ''' TolleranzaLO, and it turns the warning label red.
    ''' </summary>
    Dim OrientamentoFuori As Boolean        'Verifica se tutti orientamenti di una stazione sono fuori lolleranza

    'rerum serie di falg per verificare aavvenite compensazioni
    Public CalcoloDettaglioFine As Boolean
    Public CalcoloPoligonaleFine As Boolean
    Public CalcoloCalcoliVariFine As Boolean
    Public CalcoloReteFine As Boolean

    Public CartellaLavoroAttuale As String      'contiene la cartella attuale del programma
    ''' <summary>
    ''' Size written in the ROWFORMAT blocks of ordinary report rows; the title row uses 320
    ''' instead.
    ''' </summary>
    Dim chhReport As Integer = 200              'altezza ccarattere grid
    Dim FileUndo As String
    ''' <summary>
    ''' Raised by one on each ScriveUndo before the file name is built, so the first undo file is
    ''' FieldBookUndo_1.tmp.
    ''' </summary>
    Public ContaUndo As Integer                 'Conta quanti undo sono riuscito a registrare
    Public EsistonoMedie As Boolean
    Public TestoMess As String
    Public OperazioneMenu As String
    Public StriIntest As String
    Dim ListaCalcolate() As Integer
    Dim ctListaCalcolate As Integer
    Public StartDetailStation As Integer                   'Indirizzo stazione di partenza del calcolo
    Public StartDetailPoint As Integer                     'Indirizzo punto di partenza del calcolo
    Public StartDetailAzimut As Double                     'Azimut di partenza
    Public StartDetailType As Short
    Dim quotaminima As Double
    Dim quotamassima As Double
    Dim estminimo As Double
    Dim estmassimo As Double
    Dim nordminimo As Double
    Dim nordmassimo As Double

    Public Sub New()
        InitializeComponent()
        ' The click is wired with AddHandler instead of a Handles clause, so this line is the only
        ' connection between the picture box and its handler.
        AddHandler PictureBoxParametriLibretto.Click, AddressOf PictureBoxParametriLibretto_Click
    End Sub

    ''' <summary>
    ''' Hides all four panels at one position, then moves the shared lists, labels and buttons into
    ''' the panel for TipoCalcolo. A WinForms control has a single parent, so Controls.Add
    ''' re-parents a control instead of copying it.
    ''' </summary>
    Private Sub frm_CalcoliTopografici_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplicaMessaggi()
        'nasconde tutti i pannelli
        PanelPoligonale.Location = New Point(16, 60)
        PanelCalcoliVari.Location = New Point(16, 60)
        PanelDettaglio.Location = New Point(16, 60)
        PanelRete.Location = New Point(16, 60)

        PanelPoligonale.Visible = False
        PanelCalcoliVari.Visible = False
        PanelDettaglio.Visible = False
        PanelRete.Visible = False

        'Nasconde bottoni cdi comando procedure calcolo
        btn_report.Location = New Point(528, 230)
        btn_conferma.Location = New Point(528, 283)
        btn_ripete.Location = New Point(528, 335)

        lbl_avvisoOrientamenti.Location = New Point(529, 189)
        lbl_avvisoOrientamenti.Text = ""
        Lbl_avvisoStazioniNonCalcolate.Text = ""

        lbl_est_minmax.Visible = False
        lbl_nord_minmax.Visible = False
        lbl_quota_minmax.Visible = False

        txt_est_minmax.Visible = False
        txt_nord_minmax.Visible = False
        txt_quota_minmax.Visible = False

        btn_report.Visible = False
        btn_conferma.Visible = False
        btn_ripete.Visible = False

        'se stazione di orinetamento mette in lable punti di orientamento
        lbl_stazioni.Text = MsgLoader.GetMsg(40109)
        cbx_calcolaQuote.Checked = True
        cbx_compensaQuote.Checked = True

        ' Each case moves the shared controls into its own panel. "rete" moves none of them, so
        ' the lists stay where the designer placed them.
        Select Case TipoCalcolo
            Case "poligonale"
                PanelPoligonale.Controls.Add(lbl_stazioni)
                PanelPoligonale.Controls.Add(lbl_vertici)
                lbl_vertici.Text = MsgLoader.GetMsg(40230)
                PanelPoligonale.Controls.Add(pct_trasferisceTutte)
                PanelPoligonale.Controls.Add(lst_stazioni)
                PanelPoligonale.Controls.Add(lst_vertici)
                PanelPoligonale.Controls.Add(pct_cancellaselezionato)
                PanelPoligonale.Controls.Add(pct_cancellaTutto)
                PanelPoligonale.Controls.Add(cbx_calcolaQuote)
                PanelPoligonale.Controls.Add(btn_trasferisce)

                PanelPoligonale.Controls.Add(btn_report)
                PanelPoligonale.Controls.Add(btn_conferma)
                PanelPoligonale.Controls.Add(btn_ripete)
                PanelPoligonale.Controls.Add(lbl_avvisoOrientamenti)

                PanelPoligonale.Visible = True
                PanelPoligonale.BringToFront()
                ' The station list is filled for "poligonale" and "dettaglio" but is left empty
                ' for "calcolivari" and "rete".
                RiempieListaStazioni_Stazioni()

            Case "dettaglio"
                PanelDettaglio.Controls.Add(lbl_stazioni)
                PanelDettaglio.Controls.Add(lbl_vertici)
                lbl_vertici.Text = MsgLoader.GetMsg(40231)
                PanelDettaglio.Controls.Add(pct_trasferisceTutte)
                PanelDettaglio.Controls.Add(lst_stazioni)
                PanelDettaglio.Controls.Add(lst_vertici)
                PanelDettaglio.Controls.Add(pct_cancellaselezionato)
                PanelDettaglio.Controls.Add(pct_cancellaTutto)
                PanelDettaglio.Controls.Add(cbx_calcolaQuote)
                PanelDettaglio.Controls.Add(btn_trasferisce)
                PanelDettaglio.Controls.Add(btn_report)
                PanelDettaglio.Controls.Add(btn_conferma)
                PanelDettaglio.Controls.Add(btn_ripete)
                PanelDettaglio.Controls.Add(lbl_avvisoOrientamenti)
                PanelDettaglio.Visible = True
                PanelDettaglio.BringToFront()
                RiempieListaStazioni_Stazioni()

            Case "calcolivari"
                PanelCalcoliVari.Controls.Add(lbl_stazioni)
                lbl_stazioni.Text = MsgLoader.GetMsg(40232)
                PanelCalcoliVari.Controls.Add(lbl_vertici)
                lbl_vertici.Text = MsgLoader.GetMsg(40128)
                PanelDettaglio.Controls.Add(pct_trasferisceTutte)
                PanelCalcoliVari.Controls.Add(lst_stazioni)
                PanelCalcoliVari.Controls.Add(lst_vertici)
                PanelCalcoliVari.Controls.Add(pct_cancellaselezionato)
                PanelCalcoliVari.Controls.Add(pct_cancellaTutto)
                PanelCalcoliVari.Controls.Add(btn_trasferisce)
                btn_trasferisce.Visible = False

                PanelCalcoliVari.Visible = True
                PanelCalcoliVari.BringToFront()

            Case "rete"
                PanelRete.Visible = True
                PanelRete.BringToFront()

        End Select

    End Sub
    ''' <summary>
    ''' lst_stazioniIndirizzi runs parallel to lst_stazioni and holds the 1-based FieldBook index as
    ''' text, so item i of one matches item i of the other. Stations with an empty name are skipped,
    ''' so a list position can differ from the FieldBook position, and the index list is what maps
    ''' it back.
    ''' </summary>
    Sub RiempieListaStazioni_Stazioni()
        'Riempie la lista delle stazioni
        lst_stazioni.Items.Clear()
        lst_stazioniIndirizzi.Items.Clear()

        Try
            ' Length on a FieldBook that is Nothing throws, and the catch turns that case into
            ' zero stations and an empty list.
            ContaStazioni = FieldBook.Length
        Catch ex As Exception
            ContaStazioni = 0
        End Try


        For i As Integer = 1 To ContaStazioni
            If FieldBook(i - 1).NomeStazione <> "" Then
                lst_stazioni.Items.Add(FieldBook(i - 1).NomeStazione)
                lst_stazioniIndirizzi.Items.Add(i.ToString)
            End If
        Next
    End Sub

    ''' <summary>
    ''' If a detail calculation has finished, the user must confirm. Answering No leaves the form
    ''' open unchanged, and Yes calls leggeUndo before the form is hidden as cancelled.
    ''' </summary>
    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        'annulla
        If CalcoloDettaglioFine Then
            If MessageBox.Show(MsgLoader.GetMsg(40254), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
            leggeUndo()
        End If

        Annulla = True
        Me.Hide()
    End Sub

    Private Sub frm_CalcoliTopografici_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        'carica simbolo programma 32 per 32

        Dim myWhiteBrush As New SolidBrush(Color.White)
        ' Paints a white band from y 20 to 60 across the client width, and the instruction label
        ' gets the same background so it blends into the band.
        e.Graphics.FillRectangle(myWhiteBrush, 0, 20, ClientRectangle.Width, 40)
        lbl_istruz.BackColor = myWhiteBrush.Color

        ' Draws the 32-pixel icon resource scaled to 30 by 30 at 10,25, inside the white band.
        e.Graphics.DrawImage(My.Resources.LibrettoEsistente32, 10, 25, 30, 30)

        myWhiteBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Loads every caption from MsgLoader by numeric id. Load calls this first, so text that Load
    ''' assigns afterwards overrides these captions.
    ''' </summary>
    Private Sub ApplicaMessaggi()

        btn_ripete.Text = MsgLoader.GetMsg(40324)
        btnAnnulla.Text = MsgLoader.GetMsg(40104)
        btnAvanti.Text = MsgLoader.GetMsg(40105)
        lbl_tipo.Text = MsgLoader.GetMsg(40106)
        ToolTip.SetToolTip(pct_trasferisceTutte, MsgLoader.GetMsg(40107))
        lbl_vertici.Text = MsgLoader.GetMsg(40108)
        lbl_stazioni.Text = MsgLoader.GetMsg(40109)
        lbl_istruz.Text = MsgLoader.GetMsg(40110)
        ToolTip.SetToolTip(pct_cancellaselezionato, MsgLoader.GetMsg(40111))
        cbx_calcolaQuote.Text = MsgLoader.GetMsg(40112)
        ToolTip.SetToolTip(pct_cancellaTutto, MsgLoader.GetMsg(40113))
        cbx_compensaQuote.Text = MsgLoader.GetMsg(40114)

        gpb_exCentro.Text = MsgLoader.GetMsg(40115)

        lbl_distanza1.Text = MsgLoader.GetMsg(40006)
        lbl_lo1.Text = MsgLoader.GetMsg(40080)
        lbl_quota1.Text = MsgLoader.GetMsg(40116)
        lbl_nord1.Text = MsgLoader.GetMsg(40117)
        lbl_est1.Text = MsgLoader.GetMsg(40118)

        lbl_distanz2.Text = MsgLoader.GetMsg(40006)
        lbl_lo2.Text = MsgLoader.GetMsg(40080)
        lbl_quota2.Text = MsgLoader.GetMsg(40116)
        lbl_nord2.Text = MsgLoader.GetMsg(40117)
        lbl_est2.Text = MsgLoader.GetMsg(40118)

        btnCalcolaexCentro.Text = MsgLoader.GetMsg(40119)
        gpb_intersezioneDiretta.Text = MsgLoader.GetMsg(40120)
        btnDiretta.Text = MsgLoader.GetMsg(40121)
        gpb_intersezioneInversa.Text = MsgLoader.GetMsg(40122)
        btnInversa.Text = MsgLoader.GetMsg(40123)
        CheckBoxQ1.Text = MsgLoader.GetMsg(40124)
        CheckBoxQ2.Text = MsgLoader.GetMsg(40124)
        CheckBoxQ3.Text = MsgLoader.GetMsg(40124)

        'pannello dettaglio
        lbl_nonCalcolate.Text = MsgLoader.GetMsg(40125)

        'pannello precisioni
        gpb_precisioni.Text = MsgLoader.GetMsg(40126)
        lbl_puntinoti.Text = MsgLoader.GetMsg(40127)
        lbl_dacalcolare.Text = MsgLoader.GetMsg(40128)
        ckb_sqm.Text = MsgLoader.GetMsg(40129)
        gpb_assegnate.Text = MsgLoader.GetMsg(40131)
        lbl_Angolo.Text = MsgLoader.GetMsg(40132)
        lbl_distanzePPM.Text = MsgLoader.GetMsg(40133)
        lbl_DistanzeK.Text = MsgLoader.GetMsg(40134)
        btn_assegna.Text = MsgLoader.GetMsg(40135)
        btn_visualizza.Text = MsgLoader.GetMsg(40136)
        btn_annullaValore.Text = MsgLoader.GetMsg(40104)
        gpb_simulazione.Text = MsgLoader.GetMsg(40137)
        ckb_simulazione.Text = MsgLoader.GetMsg(40138)
        lbl_peso.Text = MsgLoader.GetMsg(40139)

        'form
        Me.Text = MsgLoader.GetMsg(40140)

        'pannello poligonale e dettaglio
        btn_trasferisce.Text = MsgLoader.GetMsg(40227)
        ToolTip.SetToolTip(PictureBoxParametriLibretto, MsgLoader.GetMsg(40211))

        btn_conferma.Text = MsgLoader.GetMsg(40228)
        btn_report.Text = MsgLoader.GetMsg(40229)

        lbl_est_minmax.Text = MsgLoader.GetMsg(40270)
        lbl_nord_minmax.Text = MsgLoader.GetMsg(40271)
        lbl_quota_minmax.Text = MsgLoader.GetMsg(40272)

    End Sub

    ''' <summary>
    ''' Clears the vertex list and, for "dettaglio", copies every listed station into it with its
    ''' index. The "  " prefix matches the one added on single selection. AnalisiPunto is not called
    ''' here, so ListaStazioniPoliginale is left unchanged.
    ''' </summary>
    Private Sub btn_trasferisce_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_trasferisce.Click

        lst_vertici.Items.Clear()
        lst_verticiIndirizzi.Items.Clear()

        Select Case TipoCalcolo 'Operazione selezionata dall'utente
            Case "poligonale"

            Case "dettaglio"
                ' Walks the station list by position, so both vertex lists receive names and
                ' indices in the same order and stay aligned.
                For i As Integer = 1 To lst_stazioni.Items.Count
                    lst_vertici.Items.Add("  " & lst_stazioni.Items.Item(i - 1))
                    lst_verticiIndirizzi.Items.Add(lst_stazioniIndirizzi.Items.Item(i - 1))
                Next


            Case "calcolivari"

            Case "rete"

        End Select

    End Sub


    Private Sub pct_cancellaselezionato_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pct_cancellaselezionato.Click
        'Cancella il vertici susoelezionato nella lista
        Dim IndS As Integer
        Dim v1 As String

        IndS = lst_vertici.SelectedIndex

        ' -1 means nothing is selected.
        If IndS < 0 Then Exit Sub
        v1 = lst_vertici.Items.Item(IndS) & ": " & MsgLoader.GetMsg(40233)

        If MessageBox.Show(v1, MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub

        ' Removes the entry from both parallel lists at the same index so that names and FieldBook
        ' indices stay paired.
        lst_vertici.Items.RemoveAt(IndS)
        lst_verticiIndirizzi.Items.RemoveAt(IndS)
    End Sub

    Private Sub pct_cancellaTutto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pct_cancellaTutto.Click
        'cancella tutti i vertici dell calcolo

        If MessageBox.Show(MsgLoader.GetMsg(40234) & " " & lbl_vertici.Text.Trim, MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub

        ' After confirmation, RipetizioneCalcolo clears both vertex lists, hides the results and
        ' calls leggeUndo.
        RipetizioneCalcolo()
    End Sub

    ''' <summary>
    ''' "poligonale" and "dettaglio" start their calculation when the vertex list has at least one
    ''' entry; "calcolivari" runs the check without starting anything, and "rete" does nothing.
    ''' </summary>
    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click
        'Chiecca che almeno sia stato inserito una stazione nella lista e poi attive il calcolo
        Select Case TipoCalcolo
            Case "poligonale"
                If lstVerticiCount() Then Calcolo_Poligonale()
            Case "dettaglio"
                If lstVerticiCount() Then Calcolo_Dettaglio()
            Case "calcolivari"
                lstVerticiCount()
            Case "rete"
        End Select


    End Sub

    ''' <summary>
    ''' Returns False after showing a message when lst_vertici is empty; the button the user presses
    ''' in that message is not read.
    ''' </summary>
    Function lstVerticiCount() As Boolean

        If lst_vertici.Items.Count = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(40235), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            lstVerticiCount = False
        Else
            lstVerticiCount = True
        End If

    End Function

    ''' <summary>
    ''' Appends station Nome, found at 1-based FieldBook index ii, to ListaStazioniPoliginale and
    ''' returns a code. -1 means the field book or a station's point list is empty; 0 means the
    ''' station is rejected because of a missing mutual sighting or missing distances; 1 means the
    ''' first station has orientation sightings on points with coordinates; 2 means a first station
    ''' without them; 3 means a later station; 4 means a later station with orientation sightings
    ''' while the start is constrained. Every rejection after the append lowers
    ''' ContaStazioniPoligonale again.
    ''' </summary>
    Public Function AnalisiPunto(ByVal Nome As String, ByVal ii As Integer) As Short
        Dim Az As Double
        Dim al As Double

        Dim TotalLibr As Integer

        Try
            TotalLibr = FieldBook.Length
        Catch ex As Exception
            TotalLibr = 0
        End Try

        ' This check runs before the count is raised, so it needs no rollback.
        If TotalLibr = 0 Then
            MessageBox.Show("Errore unaspettato: Libretto misure corrotto", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            AnalisiPunto = -1
            Exit Function
        End If

        ' The slot is reserved before any check, so every later failure path must lower the count
        ' again.
        ContaStazioniPoligonale += 1
        ReDim Preserve ListaStazioniPoliginale(ContaStazioniPoligonale - 1)
        ListaStazioniPoliginale(ContaStazioniPoligonale - 1).Stazione = Nome
        ' Seeds the measured coordinates with the station's field-book coordinates.
        ' Calcolo_Poligonale overwrites these for every station after the first, except the last
        ' station of a constrained traverse.
        ListaStazioniPoliginale(ContaStazioniPoligonale - 1).CoorrdinateMisurate.x = FieldBook(ii - 1).CoordinateStazione.x
        ListaStazioniPoliginale(ContaStazioniPoligonale - 1).CoorrdinateMisurate.y = FieldBook(ii - 1).CoordinateStazione.y
        ListaStazioniPoliginale(ContaStazioniPoligonale - 1).CoorrdinateMisurate.z = FieldBook(ii - 1).CoordinateStazione.z

        ' The FieldBook index is kept so that the next call can look up this station's sightings
        ' as the back station.
        ListaStazioniPoliginale(ContaStazioniPoligonale - 1).IndiLibretto = ii

        ' Tests the visible vertex list rather than ContaStazioniPoligonale; the selection handler
        ' resets the count to 0 whenever the list is empty, so both tests agree.
        If lst_vertici.Items.Count = 0 Then 'Questa è la prima stazione della (eventualmente) lista
            ListaStazioniPoliginale(0).DTIndietro = 0.0#
            ListaStazioniPoliginale(0).LOIndietro = 0.0#

            ' TipoStazione 2 selects the branch that builds orientations from sightings on points
            ' with stored coordinates.
            If FieldBook(ii - 1).TipoStazione = 2 Then 'se è una stazione di orientamento

                Try
                    ' Length on a NomePunto that is Nothing throws, and the catch turns that into
                    ' zero points and a -1 result.
                    TotalLibr = FieldBook(ii - 1).NomePunto.Length
                Catch ex As Exception
                    TotalLibr = 0
                End Try

                If TotalLibr = 0 Then
                    MessageBox.Show("Errore unaspettato: Libretto misure corrotto", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ContaStazioniPoligonale -= 1
                    AnalisiPunto = -1
                    Exit Function
                End If

                ContaOrientamenti = 0
                For i As Integer = 1 To TotalLibr
                    'se è misurato, ha letture orizzontali calcolate e il nome punto è diverso da ""
                    If FieldBook(ii - 1).TipoPunto(i - 1) = 2 And FieldBook(ii - 1).LOcalcolo(i - 1) > -1.0# And FieldBook(ii - 1).NomePunto(i - 1) <> "" Then
                        'Calcola azimut da FieldBook(ii - 1).CoordinateStazione a FieldBook(ii - 1).CoordinatePunto(i - 1)
                        Dim DX As Double = FieldBook(ii - 1).CoordinatePunto(i - 1).x - FieldBook(ii - 1).CoordinateStazione.x
                        Dim DY As Double = FieldBook(ii - 1).CoordinatePunto(i - 1).y - FieldBook(ii - 1).CoordinateStazione.y
                        ' ThDir takes the east and north differences. A negative result is wrapped
                        ' by 2π before conversion, so the stored azimuth lies in 0 to 400 gon; for
                        ' example π/2 radians times 200/π gives 100 gon.
                        Call Geodesia.ThDir(Az, DX, DY)
                        If Az < 0.0# Then Az += 2 * Math.PI
                        'se il punto è ciò che l'utente ha selelzionato come punto di orientamento lo aggiunge nell'elenco
                        ContaOrientamenti += 1
                        ' The four parallel arrays grow together. DOrientamento is only sized
                        ' here, and Calcolo_Poligonale fills it later.
                        ReDim Preserve ListaStazioniPoliginale(0).Orientamento(ContaOrientamenti - 1)
                        ReDim Preserve ListaStazioniPoliginale(0).Azimut(ContaOrientamenti - 1)
                        ReDim Preserve ListaStazioniPoliginale(0).LOOrientamento(ContaOrientamenti - 1)
                        ReDim Preserve ListaStazioniPoliginale(0).DOrientamento(ContaOrientamenti - 1)

                        ListaStazioniPoliginale(0).Orientamento(ContaOrientamenti - 1) = FieldBook(ii - 1).NomePunto(i - 1)
                        ListaStazioniPoliginale(0).Azimut(ContaOrientamenti - 1) = Az * 200.0# / Math.PI
                        ListaStazioniPoliginale(0).LOOrientamento(ContaOrientamenti - 1) = FieldBook(ii - 1).LOcalcolo(i - 1)
                        ' The reading to the first valid orientation point becomes the first
                        ' station's back reading.
                        If ContaOrientamenti = 1 Then ListaStazioniPoliginale(0).LOIndietro = FieldBook(ii - 1).LOcalcolo(i - 1)
                    End If
                Next

                If ContaOrientamenti > 0 Then 'Questa stazione di orientamento è misurata
                    AnalisiPunto = 1
                    Exit Function
                End If


                ' Fallback when no sighting qualifies: the first point with a reading above -1 and
                ' a name is stored as a single orientation without an azimut, and the result is 2,
                ' an open traverse.
                For i As Integer = 1 To TotalLibr
                    If (FieldBook(ii - 1).LOcalcolo(i - 1) > -1.0#) And (FieldBook(ii - 1).NomePunto(i - 1) <> "") Then
                        ContaOrientamenti = 1
                        ReDim Preserve ListaStazioniPoliginale(0).Orientamento(ContaOrientamenti - 1)
                        ReDim Preserve ListaStazioniPoliginale(0).LOOrientamento(ContaOrientamenti - 1)
                        ListaStazioniPoliginale(0).Orientamento(ContaOrientamenti - 1) = FieldBook(ii - 1).NomePunto(i - 1)
                        ListaStazioniPoliginale(0).LOOrientamento(ContaOrientamenti - 1) = FieldBook(ii - 1).LOcalcolo(i - 1)
                        Exit For
                    End If
                Next
                AnalisiPunto = 2
            Else
                ' A first station with a TipoStazione other than 2 has no orientations at all.
                AnalisiPunto = 2
            End If

        Else 'E' una successiva stazione; ci sono dati in lista

            Dim StazioneIndietro As String
            Dim StazioneControllo As String
            Dim trovata As Boolean

            ' The current station has already been appended, so the previous station sits at count
            ' minus two.
            StazioneIndietro = ListaStazioniPoliginale(ContaStazioniPoligonale - 2).Stazione ' Conta stazioni è sovradimensionato di uno
            trovata = False
            StazioneControllo = ""

            'sistema distanze ed orientamenti per la stazione indietro (se è
            ContaOrientamenti = 0
            '.. la prima 'assegnata' nella poligonale e se orientamento faccio il calcolo degli azimut
            Dim Indi As Integer

            Indi = ListaStazioniPoliginale(ContaStazioniPoligonale - 2).IndiLibretto
            Try
                TotalLibr = FieldBook(Indi - 1).NomePunto.Length
            Catch ex As Exception
                TotalLibr = 0
            End Try

            If TotalLibr = 0 Then
                MessageBox.Show("Errore unaspettato: Libretto misure corrotto", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                ContaStazioniPoligonale -= 1
                AnalisiPunto = -1
                Exit Function
            End If

            'sistema LOAvanti e DTAvanti per la stazione di arrivo
            For i As Integer = 1 To TotalLibr
                If (FieldBook(Indi - 1).LOcalcolo(i - 1) > -1.0#) And (FieldBook(Indi - 1).NomePunto(i - 1) = Nome) Then
                    ListaStazioniPoliginale(ContaStazioniPoligonale - 2).LOAvanti = FieldBook(Indi - 1).LOcalcolo(i - 1)
                    ListaStazioniPoliginale(ContaStazioniPoligonale - 2).DTAvanti = FieldBook(Indi - 1).DTorizzontale(i - 1)
                    ListaStazioniPoliginale(ContaStazioniPoligonale - 2).DislivelloAvanti = FieldBook(Indi - 1).Dislivello(i - 1)
                    trovata = True
                    Exit For
                End If
            Next

            ' If the previous station never sighted this one, the new slot is given back and 0 is
            ' returned, so the caller does not add the vertex.
            If Not trovata Then
                MessageBox.Show(Nome & " non collimato da " & StazioneIndietro, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                ContaStazioniPoligonale -= 1
                AnalisiPunto = 0
                Exit Function
            End If

            'Cerca indirizzo libretto  e passa a controllare parametri IndietroConta stazioni è sovradimensionato di uno

            Try
                TotalLibr = FieldBook(ii - 1).NomePunto.Length
            Catch ex As Exception
                TotalLibr = 0
            End Try

            If TotalLibr = 0 Then
                MessageBox.Show("Errore unaspettato: Libretto misure corrotto", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                ContaStazioniPoligonale -= 1
                AnalisiPunto = -1
                Exit Function
            End If

            trovata = False

            Dim DX As Double
            Dim DY As Double

            'sistema LOIndietro e DTIndietro per la stazione di  per stazione a cui si è collimato indietro
            'e se distanza indietro e avanati dell'ultima stazione è nulla ma immessa precedentemente esce
            For i As Integer = 1 To TotalLibr
                If FieldBook(ii - 1).LOcalcolo(i - 1) > -1.0# And FieldBook(ii - 1).NomePunto(i - 1) = StazioneIndietro Then
                    ListaStazioniPoliginale(ContaStazioniPoligonale - 1).LOIndietro = FieldBook(ii - 1).LOcalcolo(i - 1)
                    ListaStazioniPoliginale(ContaStazioniPoligonale - 1).DTIndietro = FieldBook(ii - 1).DTorizzontale(i - 1)
                    ListaStazioniPoliginale(ContaStazioniPoligonale - 1).DislivelloIndietro = FieldBook(ii - 1).Dislivello(i - 1)
                    ' Rejects the leg when both distances are zero. One distance is enough,
                    ' because Calcolo_Poligonale uses the back distance when the forward one is
                    ' zero.
                    If ListaStazioniPoliginale(ContaStazioniPoligonale - 1).DTIndietro = 0.0# And ListaStazioniPoliginale(ContaStazioniPoligonale - 2).DTAvanti = 0.0# Then
                        MessageBox.Show("Distanza indietro e avanti assente", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ContaStazioniPoligonale -= 1
                        AnalisiPunto = 0
                        Exit Function
                    End If
                    trovata = True
                    Exit For
                End If
            Next

            If Not trovata Then
                MessageBox.Show(Nome & " non collima " & StazioneIndietro, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                ContaStazioniPoligonale -= 1
                AnalisiPunto = 0
                Exit Function
            End If

            ' Orientations of later stations are collected when the start was constrained (code
            ' 1); otherwise a TipoStazione 2 station still returns 3.
            If PoligonaleVincolataAperta Then 'Ho già individuato allmeno uno punto con problemi
                If FieldBook(ii - 1).TipoStazione = 2 Then

                    For i As Integer = 1 To TotalLibr
                        'se è misurato, ha letture orizzontali calcolate e il nome punto è diverso da ""
                        If FieldBook(ii - 1).TipoPunto(i - 1) = 2 And FieldBook(ii - 1).LOcalcolo(i - 1) > -1.0# And FieldBook(ii - 1).NomePunto(i - 1) <> "" Then
                            'Calcola azimut da FieldBook(ii - 1).CoordinateStazione a FieldBook(ii - 1).CoordinatePunto(i - 1)
                            DX = FieldBook(ii - 1).CoordinatePunto(i - 1).x - FieldBook(ii - 1).CoordinateStazione.x
                            DY = FieldBook(ii - 1).CoordinatePunto(i - 1).y - FieldBook(ii - 1).CoordinateStazione.y
                            Call Geodesia.ThDir(al, DX, DY)
                            If al < 0.0# Then al += 2 * Math.PI
                            'se il punto è ciò che l'utente ha selelzionato come punto di orientamento lo aggiunge nell'elenco
                            ContaOrientamenti += 1
                            ReDim Preserve ListaStazioniPoliginale(ContaStazioniPoligonale - 1).Orientamento(ContaOrientamenti - 1)
                            ReDim Preserve ListaStazioniPoliginale(ContaStazioniPoligonale - 1).Azimut(ContaOrientamenti - 1)
                            ReDim Preserve ListaStazioniPoliginale(ContaStazioniPoligonale - 1).LOOrientamento(ContaOrientamenti - 1)
                            ReDim Preserve ListaStazioniPoliginale(ContaStazioniPoligonale - 1).DOrientamento(ContaOrientamenti - 1)

                            ListaStazioniPoliginale(ContaStazioniPoligonale - 1).Orientamento(ContaOrientamenti - 1) = FieldBook(ii - 1).NomePunto(i - 1)
                            ListaStazioniPoliginale(ContaStazioniPoligonale - 1).Azimut(ContaOrientamenti - 1) = al * 200.0# / Math.PI
                            ListaStazioniPoliginale(ContaStazioniPoligonale - 1).LOOrientamento(ContaOrientamenti - 1) = FieldBook(ii - 1).LOcalcolo(i - 1)
                            ' The first orientation reading becomes this station's forward
                            ' reading, because it is the last station and has no further leg.
                            If ContaOrientamenti = 1 Then ListaStazioniPoliginale(ContaStazioniPoligonale - 1).LOAvanti = FieldBook(ii - 1).LOcalcolo(i - 1)
                        End If
                    Next
                    If ContaOrientamenti > 0 Then 'Questa stazione di orientamento è misurata
                        AnalisiPunto = 4
                        Exit Function
                    End If

                End If

            End If

            AnalisiPunto = 3

        End If

    End Function

    ''' <summary>
    ''' Runs AnalisiPunto and turns its code into the traverse-type label and flags. AddS becomes
    ''' False on 0, which stops the caller from listing the station; on -1 AddS keeps the value the
    ''' caller passed in. Code 3 changes nothing.
    ''' </summary>
    Public Sub AnalisiStazionePoligonale(ByVal PuntoSelezionato As String, ByVal Indi As Integer, ByRef AddS As Boolean)
        'ATTENZIONE; se aggiunge semplicemente punti che sono punti attivi; non sono battuti misurati;
        ' l'utente dovrà inserirli successivamente nella lista da calcolare e saranno riconosciuti da apposita subroutine

        ' sub che aggiunge uno o più punti intervisibili in una di una  stazione poligonale
        ' aggiunge stazioni e verifcia se vi sono dati assenti

        Dim ris As Short

        ' A wait cursor is shown while the field book is scanned.
        Me.Cursor = Cursors.WaitCursor
        ris = AnalisiPunto(PuntoSelezionato, Indi)
        Me.Cursor = Cursors.Default

        Select Case ris
            Case 0
                AddS = False
                Exit Sub
            Case -1
                Exit Sub
            Case 1
                lbl_tipo.Text = "POLIGONALE VINCOLATA APERTA"
                PoligonaleVincolataAperta = True
            Case 2
                lbl_tipo.Text = "POLIGONALE APERTA"
            Case 3

            Case 4
                lbl_tipo.Text = "POLIGONALE VINCOLATA"
                PoligonaleVincolata = True
        End Select

    End Sub
    ''' <summary>
    ''' Reads the clicked station's name and its FieldBook index from the parallel list. An empty
    ''' vertex list resets the traverse state so that this station starts a new traverse, and a
    ''' station already listed is refused by comparing indices, not names.
    ''' </summary>
    Private Sub lst_stazioni_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_stazioni.SelectedIndexChanged
        'sub che attivala funzione di controllo quando viene selezionata una stazione
        Dim i As Integer
        Dim Indirizzo As Integer
        Dim PuntoSelezionato As String
        Dim Passato As Boolean

        i = lst_stazioni.SelectedIndex
        If i < 0 Then Exit Sub
        PuntoSelezionato = lst_stazioni.Items.Item(i)
        ' Val parses the index text; index text that does not parse gives 0.
        Indirizzo = Val(lst_stazioniIndirizzi.Items.Item(i))
        Passato = True

        'controlla che il punto selezionato non sia già stato inserito nella lista
        Dim tt As Double

        If lst_vertici.Items.Count = 0 Then
            PoligonaleVincolataAperta = False
            PoligonaleVincolata = False
            PoligonaleChiusa = False
            ContaStazioniPoligonale = 0
        Else
            Dim TOT As Integer
            TOT = lst_vertici.Items.Count
            i = 1 : Do While i <= TOT
                tt = Val(lst_verticiIndirizzi.Items.Item(i - 1))
                If tt = Indirizzo Then
                    MessageBox.Show("Stazione in lista", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Passato = False
                    Exit Sub
                End If
                i += 1
            Loop
        End If

        Select Case TipoCalcolo 'Operazione selezionata dall'utente
            Case "poligonale"
                ' Only "poligonale" analyses the station; in the other modes Passato stays True
                ' and the station is listed without any check.
                AnalisiStazionePoligonale(PuntoSelezionato, Indirizzo, Passato)
            Case "dettaglio"

            Case "calcolivari"

            Case "rete"

        End Select

        If Passato Then 'Ha accettato che la stazione venga calcolata
            ' The two-space prefix is the plain form of an entry; AbilitaCalcoloStazioni turns
            ' entries that start with "x " back into this form.
            lst_vertici.Items.Add("  " & PuntoSelezionato)
            lst_verticiIndirizzi.Items.Add(Indirizzo.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Sets TipoStazione and every TipoPunto back to 0 unless the value is 2. Any exception, such
    ''' as a station whose NomePunto is Nothing, ends the whole loop silently and leaves the later
    ''' stations unchanged.
    ''' </summary>
    Sub AnnullaPuntiCalcolati()
        'annulla nel libretto i punti calcolati
        Dim ContaStaz As Integer

        Try
            'stazione
            For ContaStaz = 1 To FieldBook.Length

                If FieldBook(ContaStaz - 1).TipoStazione <> 2 Then
                    FieldBook(ContaStaz - 1).TipoStazione = 0
                End If


                'punti battuti da quella stazione è anulla valore ed inserisce immaggine
                For i As Integer = 1 To FieldBook(ContaStaz - 1).NomePunto.Length
                    If FieldBook(ContaStaz - 1).TipoPunto(i - 1) <> 2 Then
                        FieldBook(ContaStaz - 1).TipoPunto(i - 1) = 0
                    End If
                Next
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Replaces a leading "x " with two spaces on each vertex entry, keeping the rest of the text;
    ''' entries without that prefix are left as they are.
    ''' </summary>
    Sub AbilitaCalcoloStazioni()
        'Se una stazione o punto battuto è già stato calcolato esce con un avviso e fa uscire l'utente dal calcolo
        Dim stri As String
        Dim TOT As Integer

        TOT = lst_vertici.Items.Count
        For i As Integer = 1 To TOT
            stri = lst_vertici.Items.Item(i - 1)
            If Mid(stri, 1, 2) = "x " Then
                stri = "  " & Mid(stri, 3)
                lst_vertici.Items.Item(i - 1) = stri
            End If
        Next

    End Sub

    ''' <summary>
    ''' Works in four phases: average the start orientation (and the end orientation if constrained)
    ''' and flag deviations, carry the bearing through each leg, turn each leg into coordinates,
    ''' then write the report and show the result buttons. A failure in the orientation phase exits
    ''' before any coordinates or report are produced.
    ''' </summary>
    Sub Calcolo_Poligonale()
        'Fa il calcolo della poligonale inserita dall'utente nella list
        ' crea la coordinata relativa alla stazione

        Dim ri As Double
        Dim rf As Double
        Dim dz As Double

        Dim dd As Double
        Dim AzimutLato As Double
        Dim Sez As Double

        ' With no analysed station there is nothing to compute, and the result buttons stay as
        ' they were.
        If ContaStazioniPoligonale = 0 Then Exit Sub

        OrientamentoFuori = False

        btn_report.Visible = False
        btn_conferma.Visible = False
        btn_ripete.Visible = False


        '********************* Sistema Azimut se possibile
        Dim Xiniziale As Double = ListaStazioniPoliginale(0).CoorrdinateMisurate.x
        Dim YInziale As Double = ListaStazioniPoliginale(0).CoorrdinateMisurate.x

        '*********************************************************************************************************************************************'
        '                                                     POLIGONALE VINCOLATA APERTA                                                             '
        '        Vale per tutte le poligonali con almeno una stazione di orientazione ma dove la prima stazione non è a precedente che prenda         '
        '        orientamento da un punto dell'elenco dei punti battuti dalla stazione di partenza                                                       '
        '*********************************************************************************************************************************************'
        If PoligonaleVincolataAperta Then ' Se orientamento faccio il calcolo degli azimut e verifico punti

            Dim errore As Double
            Dim SeriAngoli As Double
            Dim c As Integer

            'Fa il calcolo del coeficiente orizzontale effettivo con la letteratura sulla istazione di partenza

            'Mette in vettore i vari azimut ottenuti a partire dalla prima stazione
            'DtOrientamento è lo scostamento dalla LOAvanti all'azimut di LOAvanti

            Try
                ' Length on an Orientamento that is Nothing throws, and the catch leaves the
                ' method before any coordinates are computed.
                ContaOrientamenti = ListaStazioniPoliginale(0).Orientamento.Length
            Catch ex As Exception
                ContaOrientamenti = 0
                Exit Sub
            End Try

            SeriAngoli = 0.0#
            c = 0
            For i As Integer = 1 To ContaOrientamenti 'Numero orientamenti della prima stazione
                'enegativo; LO avanti stazione -1 ed LO indietro stessa stazione; gli azimt sono in senso orario
                errore = ListaStazioniPoliginale(0).LOAvanti - ListaStazioniPoliginale(0).LOOrientamento(i - 1)
                If errore < 0 Then errore += 400.0#
                errore += ListaStazioniPoliginale(0).Azimut(i - 1)
                If errore >= 400.0# Then errore -= 400.0#
                SeriAngoli += errore
                c = c + 1
                'mette in linearita azimut e Lo orientamento
                ListaStazioniPoliginale(0).Azimut(i - 1) = errore
            Next

            If c <= 0 Then Exit Sub
            'preso l'orientamento come queloa ppena calcolato

            dd = SeriAngoli / c
            AzimutLato = dd
            ' Deviations are computed with two or more orientations; with one, DOrientamento keeps
            ' the 0 set by ReDim and cannot trigger the warning.
            If c > 1 Then
                Dim DOk As Double
                For i As Integer = 1 To ContaOrientamenti
                    ' Deviation from the mean, folded into -200..200; for example, a mean of 10
                    ' and a value of 395 give -385, which becomes +15.
                    DOk = dd - ListaStazioniPoliginale(0).Azimut(i - 1)
                    If Math.Abs(DOk) > 200.0# Then
                        If DOk < 0.0# Then
                            DOk += 400.0#
                        Else
                            DOk -= 400.0#
                        End If
                    End If
                    ListaStazioniPoliginale(0).DOrientamento(i - 1) = DOk

                    'se fuori dalla tolleranza
                    If Math.Abs(DOk) > TolleranzaLO Then
                        OrientamentoFuori = True
                    End If
                Next
            End If


            '**********************************************************************************************************************************************''
            '                                                       POLIGONALE SIA APERTA DOPPIA O MIXTE                                                   ''
            '     Verifica errore azimut sull'orientamento iniziale inizialme entre per doppia LOAvanti lo porta dalla prima estazione con azimut         ''
            '     a quello con calcolato LOIdietro. Questo errore verrà porado a seguito in tutti gli azimut delle altre stazioni                        ''
            '     Per le poligonali doppie effettua anche il confronto dell'orientamento finale e vede se poligonale aperta o mista                      ''
            '**********************************************************************************************************************************************''
            If PoligonaleVincolata Then 'Ho già individuato almeno un punto con problemi

                Try
                    ContaOrientamenti = ListaStazioniPoliginale(ContaStazioniPoligonale - 1).Orientamento.Length
                Catch ex As Exception
                    ContaOrientamenti = 0
                    Exit Sub
                End Try


                SeriAngoli = 0.0#
                c = 0
                For i As Integer = 1 To ContaOrientamenti
                    errore = ListaStazioniPoliginale(ContaStazioniPoligonale - 1).LOAvanti - ListaStazioniPoliginale(ContaStazioniPoligonale - 1).LOOrientamento(i - 1)
                    If errore < 0 Then errore += 400.0#
                    errore += ListaStazioniPoliginale(ContaStazioniPoligonale - 1).Azimut(i - 1)
                    If errore >= 400.0# Then errore -= 400.0#
                    SeriAngoli = SeriAngoli + errore
                    c += 1
                    ' Stores the implied bearing in place of the azimut, as for the first station.
                    ListaStazioniPoliginale(ContaStazioniPoligonale - 1).Azimut(i - 1) = errore 'In questo modo successivi calcoli hanno valore assoluto esatto
                Next

                If c <= 0 Then Exit Sub
                dd = SeriAngoli / c 'dichiarato variabile genrica valida anche per le dopp
                If c > 1 Then

                    Dim DOk As Double
                    For i As Integer = 1 To ContaOrientamenti
                        DOk = dd - ListaStazioniPoliginale(ContaStazioniPoligonale - 1).Azimut(i - 1)
                        If Math.Abs(DOk) > 200.0# Then
                            If DOk < 0.0# Then
                                DOk += 400.0#
                            Else
                                DOk -= 400.0#
                            End If
                        End If
                        ListaStazioniPoliginale(ContaStazioniPoligonale - 1).DOrientamento(i - 1) = DOk

                        'se fuori dalla tolleranza
                        If Math.Abs(DOk) > TolleranzaLO Then
                            OrientamentoFuori = True
                        End If
                    Next
                End If
            End If

            ' Red text when any deviation exceeded tolerance, black otherwise; this label is
            ' written only on the constrained path.
            If OrientamentoFuori Then
                lbl_avvisoOrientamenti.ForeColor = Color.Red
                lbl_avvisoOrientamenti.Text = MsgLoader.GetMsg(40239)
            Else
                lbl_avvisoOrientamenti.ForeColor = Color.Black
                lbl_avvisoOrientamenti.Text = MsgLoader.GetMsg(40240)
            End If
            '********************************************************************************************************************************************************'
            '                                                                POLIGONALE APERTA SEMPLICE                                                              '
            '********************************************************************************************************************************************************'
        Else 'E' una poligonale aperta senza orientamenti a partire da una stazione
            'Il coeficiente esatto  la letteratura della stazione di partenza
            AzimutLato = ListaStazioniPoliginale(0).LOAvanti
        End If

        '******************************************************************************************************************************************************'
        '     Dopo aver completato lo scorrimento poligonale ha calcolato il cefficiente di errore  e lo finisce                                    '
        '     di porta su tutte le orizzontali collimate avanti apartire dalla prima stazione e lo sottrae                                          '
        '******************************************************************************************************************************************************'
        ' Algoritmo di moderamento orientamento
        For jj As Integer = 1 To ContaStazioniPoligonale - 1
            'stazione  di arrivo
            rf = ListaStazioniPoliginale(jj - 1).DTAvanti
            dz = ListaStazioniPoliginale(jj - 1).DislivelloAvanti

            '  Somma coeficente errore orientamento
            If jj > 1 Then
                ' Carries the bearing forward from the second leg on: previous bearing + 200 +
                ' (forward - back reading). For example, AzimutLato 50, LOAvanti 120 and LOIndietro 30
                ' give 340 gon.
                AzimutLato += 200.0# + (ListaStazioniPoliginale(jj - 1).LOAvanti - ListaStazioniPoliginale(jj - 1).LOIndietro)
            End If

            ' Mediare rf e dz
            If rf = 0.0# Then
                rf = ListaStazioniPoliginale(jj).DTIndietro
                dz = -ListaStazioniPoliginale(jj).DislivelloIndietro
            End If

            ' When both distances exist, rf is their mean and dz the mean of the forward
            ' difference and the negated back difference; for example, 100.02 and 99.98 give
            ' 100.00, and +1.50 with -1.46 gives 1.48.
            If ListaStazioniPoliginale(jj - 1).DTAvanti > 0 And ListaStazioniPoliginale(jj).DTIndietro > 0 Then
                rf = (ListaStazioniPoliginale(jj - 1).DTAvanti + ListaStazioniPoliginale(jj).DTIndietro) / 2.0#
                dd = Math.Abs(rf - ListaStazioniPoliginale(jj - 1).DTAvanti)
                ri = TolleranzaDT

                dz = (ListaStazioniPoliginale(jj - 1).DislivelloAvanti - ListaStazioniPoliginale(jj).DislivelloIndietro) / 2.0#
                dd = Math.Abs(dz - ListaStazioniPoliginale(jj - 1).DislivelloAvanti)
                dd = TolleranzaQt

            End If

            ' Brings the bearing back into 0..400 before use; for example, 450 becomes 50.
            If AzimutLato < 0.0# Then AzimutLato = AzimutLato + 400.0#
            If AzimutLato >= 400.0# Then AzimutLato -= 400.0#
            ' Gon to radians: 100 gon becomes π/2.
            Sez = AzimutLato * Math.PI / 200.0#

            If jj < ContaStazioniPoligonale - 1 Then
                ' Bearings run clockwise from north, so east uses sine and north uses cosine; rf
                ' 100 at 100 gon adds 100 to x and 0 to y.
                ListaStazioniPoliginale(jj).CoorrdinateMisurate.x = ListaStazioniPoliginale(jj - 1).CoorrdinateMisurate.x + rf * Math.Sin(Sez)
                ListaStazioniPoliginale(jj).CoorrdinateMisurate.y = ListaStazioniPoliginale(jj - 1).CoorrdinateMisurate.y + rf * Math.Cos(Sez)
                ListaStazioniPoliginale(jj).CoorrdinateMisurate.z = ListaStazioniPoliginale(jj - 1).CoorrdinateMisurate.z + dz
            End If

            ' For the last station the new position is computed separately. In a constrained
            ' traverse the last station keeps its field-book coordinates; otherwise the computed
            ' position is stored.
            If jj = ContaStazioniPoligonale - 1 Then
                Dim CoordinateMisurate As co3d
                CoordinateMisurate.x = ListaStazioniPoliginale(jj - 1).CoorrdinateMisurate.x + rf * Math.Sin(Sez)
                CoordinateMisurate.y = ListaStazioniPoliginale(jj - 1).CoorrdinateMisurate.y + rf * Math.Cos(Sez)
                CoordinateMisurate.z = ListaStazioniPoliginale(jj - 1).CoorrdinateMisurate.z + dz

                If PoligonaleVincolata Then
                    Dim CoordinateVincolo As co3d
                    CoordinateVincolo = ListaStazioniPoliginale(jj).CoorrdinateMisurate
                Else
                    ListaStazioniPoliginale(jj).CoorrdinateMisurate.x = CoordinateMisurate.x
                    ListaStazioniPoliginale(jj).CoorrdinateMisurate.y = CoordinateMisurate.y
                    ListaStazioniPoliginale(jj).CoorrdinateMisurate.z = CoordinateMisurate.z
                End If
            End If

        Next

        'report: le stazioni con le coordinate calcolate, nelle tabelle del dettaglio
        RigheTab = 3
        ' The body goes to the _2 file first, because the header needs the final RigheTab. The
        ' header then goes to _1, and FormaFileTabella joins _1 and _2 into reportDetail.prt.
        myStream = New StreamWriter(ThpTempDir & "\reportDetail_2.prt")
        For jj As Integer = 1 To ContaStazioniPoligonale
            With ListaStazioniPoliginale(jj - 1)
                AggiungeTabellaStazione(.IndiLibretto, .CoorrdinateMisurate.x, .CoorrdinateMisurate.y, .CoorrdinateMisurate.z)
            End With
        Next
        myStream.Close()
        myStream = New StreamWriter(ThpTempDir & "\reportDetail_1.prt")
        TestaTabellaDettaglio()
        myStream.Close()
        FormaFileTabella()

        btn_report.Visible = True
        btn_conferma.Visible = True
        btn_ripete.Visible = True


    End Sub

    ''' <summary>
    ''' Writes the page and table setup as keyword lines, each followed by its argument lines: page
    ''' size, margins, a 7-column table with RigheTab rows, a merged first row holding the
    ''' field-book title, a date cell and an empty row 3.
    ''' </summary>
    Private Sub TestaTabellaDettaglio()
        myStream.WriteLine("PAGESIZE")
        myStream.WriteLine("210")
        myStream.WriteLine("297")
        myStream.WriteLine("PAGEMARGIN")
        myStream.WriteLine("15")
        myStream.WriteLine("15")
        myStream.WriteLine("10")
        myStream.WriteLine("15")

        myStream.WriteLine("ADDTABLE")
        ' RigheTab must already hold the body's last row number here, so this routine has to run
        ' after every body row has been written.
        myStream.WriteLine(RigheTab.ToString.Trim)
        myStream.WriteLine("7")
        myStream.WriteLine((NumTab + 10).ToString.Trim)
        myStream.WriteLine("ROWMERGE")
        myStream.WriteLine(1)
        myStream.WriteLine("ROWFORMAT")
        myStream.WriteLine("1")
        myStream.WriteLine("Verdana")
        myStream.WriteLine("320")
        myStream.WriteLine("&HFF0000FF")
        myStream.WriteLine("1")
        myStream.WriteLine("0")
        myStream.WriteLine("0")
        myStream.WriteLine("ce")
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine("1")
        myStream.WriteLine("1")
        myStream.WriteLine(NomeLibretto & ": " & MsgLoader.GetMsg(40101))

        myStream.WriteLine("ROWFORMAT")
        myStream.WriteLine("2")
        myStream.WriteLine("Verdana")
        myStream.WriteLine(chhReport)
        myStream.WriteLine("&HFF000000")
        myStream.WriteLine("1")
        myStream.WriteLine("0")
        myStream.WriteLine("0")
        myStream.WriteLine("sx")
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine("2")
        myStream.WriteLine("7")
        ' Day, month and year separated by spaces, without zero padding.
        myStream.WriteLine(Now.Day.ToString & " " & Now.Month.ToString & " " & Now.Year.ToString)

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine("3")
        myStream.WriteLine("1")

        myStream.WriteLine("")

    End Sub
    ' Aggiunge Tabella stazione
    Private Sub AggiungeTabellaStazione(ByVal Conta As Integer, ByVal EstStaz As Double, ByVal NordStaz As Double, ByVal QStaz As Double)

        RigheTab += 1

        myStream.WriteLine("ROWFORMAT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("Verdana")
        myStream.WriteLine(chhReport)
        myStream.WriteLine("&HFF0000FF")
        myStream.WriteLine("0")
        myStream.WriteLine("0")
        myStream.WriteLine("0")
        myStream.WriteLine("sx")

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("1")
        myStream.WriteLine(FieldBook(Conta - 1).NomeStazione)

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("4")
        myStream.WriteLine(MyOutFormat(EstStaz, VarGlobal.Dec_Coord, 0))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("5")
        myStream.WriteLine(MyOutFormat(NordStaz, Dec_Coord, 0))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("6")
        ' With cbx_calcolaQuote unchecked, the height is replaced by "-" and the z value is not
        ' written.
        If cbx_calcolaQuote.Checked Then
            myStream.WriteLine(MyOutFormat(QStaz, Dec_Quota, 0))
        Else
            myStream.WriteLine("-")
        End If

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("7")
        myStream.WriteLine(Mid(FieldBook(Conta - 1).InfoStazione, 1, 10))

        'riga di separazione
        RigheTab += 1
        myStream.WriteLine("ROWFORMAT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("Verdana")
        myStream.WriteLine(chhReport)
        myStream.WriteLine("&HFF000000")
        myStream.WriteLine("1")
        myStream.WriteLine("")
        myStream.WriteLine("0")
        myStream.WriteLine("sx")
    End Sub
    ''' <summary>
    ''' Writes one row of column headings for shot points in the same seven columns as the station
    ''' rows.
    ''' </summary>
    Public Sub AggiungeTestaPunto()

        RigheTab += 1
        'Scrive testatina punti battuti
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("1")
        myStream.WriteLine(MsgLoader.GetMsg(40002))


        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("2")
        myStream.WriteLine("Azimut")

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("3")
        myStream.WriteLine(MsgLoader.GetMsg(40006))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("4")
        myStream.WriteLine(MsgLoader.GetMsg(10157))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("5")
        myStream.WriteLine(MsgLoader.GetMsg(10158))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("6")
        myStream.WriteLine(MsgLoader.GetMsg(10159))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("7")
        myStream.WriteLine(MsgLoader.GetMsg(40007))
    End Sub

    ''' <summary>
    ''' Writes nothing when the station has one orientation (ct = 1). Otherwise it writes a heading
    ''' row, one row per orientation with the point, its Th and its Da, a "Media" row with Azimut
    ''' and an empty row, so RigheTab advances by ct + 3; ct 3 gives 6 rows.
    ''' </summary>
    Sub AggiungeTabellaOrientamenti(ByVal i As Integer, ByVal Azimut As Double)
        Dim stri As String
        'Aggiunge tabella orientamento
        If ListaOrientamenti(i - 1).ct = 1 Then Exit Sub

        RigheTab += 1
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("1")
        myStream.WriteLine("Orientamenti")

        stri = ""
        For ii As Integer = 1 To ListaOrientamenti(i - 1).ct
            RigheTab += 1
            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("1")
            myStream.WriteLine(ListaOrientamenti(i - 1).Punto(ii - 1))
            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("2")

            ' Each angle cell follows ComeRappresento: decimal with Dec_LO decimals, or
            ' sexagesimal with Dec_Sec decimals.
            If ComeRappresento = 0 Then
                stri = MyOutFormat(ListaOrientamenti(i - 1).Th(ii - 1), VarGlobal.Dec_LO, 0)
            Else
                ConverteInSessagesimale(ListaOrientamenti(i - 1).Th(ii - 1), VarGlobal.Dec_Sec, stri)
            End If
            myStream.WriteLine(stri)

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("3")
            If ComeRappresento = 0 Then
                stri = MyOutFormat(ListaOrientamenti(i - 1).Da(ii - 1), VarGlobal.Dec_LO, 0)
            Else
                ConverteInSessagesimale(ListaOrientamenti(i - 1).Da(ii - 1), VarGlobal.Dec_Sec, stri)
            End If
            myStream.WriteLine(stri)

        Next

        RigheTab += 1
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("1")
        myStream.WriteLine("Media")

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("2")
        If ComeRappresento = 0 Then
            stri = MyOutFormat(Azimut, VarGlobal.Dec_LO, 0)
        Else
            ConverteInSessagesimale(Azimut, VarGlobal.Dec_Sec, stri)
        End If
        myStream.WriteLine(stri)

        RigheTab += 1
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("1")
        myStream.WriteLine("")
    End Sub
    ''' <summary>
    ''' An empty row is one CELLTEXT with blank text in column 1.
    ''' </summary>
    Sub AggiungeLineaVuota()
        RigheTab += 1
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("1")
        myStream.WriteLine("")

    End Sub
    ''' <summary>
    ''' Copies _1 and then _2 line by line into reportDetail.prt, which puts the header ahead of the
    ''' body. NomeReport is set to that exact path, and MostraReport uses it to recognise the temp
    ''' report.
    ''' </summary>
    Private Sub FormaFileTabella()
        Dim StreamLetto As StreamReader

        NomeReport = ThpTempDir & "\reportDetail.prt"
        myStream = New StreamWriter(ThpTempDir & "\reportDetail.prt")
        'apre prima parte e copia
        StreamLetto = New StreamReader(ThpTempDir & "\reportDetail_1.prt")
        Do While Not StreamLetto.EndOfStream
            myStream.WriteLine(StreamLetto.ReadLine)
        Loop

        StreamLetto.Close()
        StreamLetto.Dispose()

        StreamLetto = New StreamReader(ThpTempDir & "\reportDetail_2.prt")
        Do While Not StreamLetto.EndOfStream
            myStream.WriteLine(StreamLetto.ReadLine)
        Loop

        StreamLetto.Close()
        StreamLetto.Dispose()

        myStream.Close()
        myStream.Dispose()

    End Sub
    ''' <summary>
    ''' The temp report is opened in editor mode 2; any other NomeReport is treated as relative to
    ''' CartellaLavoroAttuale and opened in mode 6. After the editor closes, an existing file named
    ''' by the editor replaces NomeReport.
    ''' </summary>
    Sub MostraReport()
        Dim stri As String
        Dim Editor As ThEditor.ShowEditor

        Me.Cursor = Cursors.WaitCursor
        Editor = New ThEditor.ShowEditor

        If NomeReport = ThpTempDir & "\reportDetail.prt" Then
            Editor.VisualizzaEditor(NomeReport, 2, New Point(), 0, 0)
        Else
            stri = CartellaLavoroAttuale & NomeReport
            Editor.VisualizzaEditor(stri, 6, New Point(), 0, 0)
        End If

        Try
            stri = Editor.Nomereport
            Editor = Nothing
            If stri <> "" And File.Exists(stri) = True Then
                ' Both strings are lowercased before the folder is removed, so the stored name is
                ' a lowercase path relative to the working folder, and the next call takes the
                ' mode 6 branch.
                NomeReport = Replace(stri.ToLower, CartellaLavoroAttuale.ToLower, "")
            End If
        Catch ex As Exception
        End Try

        Me.Cursor = Cursors.Default
    End Sub
    Private Sub btn_report_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_report.Click

        MostraReport()

    End Sub
    ''' <summary>
    ''' Writes four header lines, the station count, one line per station with fields separated by
    ''' ChrW(1), and for each station its point count followed by one line per point. Decimal commas
    ''' are turned into dots so that the numbers do not depend on the culture's separator.
    ''' </summary>
    Sub ScriveUndo()
        ' Scrive il corrente libretto misure al fine di permette una revoca
        Dim StreamScrive As StreamWriter = Nothing
        Dim i As Integer
        Dim ii As Integer

        ContaUndo += 1
        FileUndo = ThpTempDir & "\FieldBookUndo_" & ContaUndo.ToString & ".tmp"
        Try
            ' If the file cannot be created, the error is shown and nothing is written, but
            ' ContaUndo has already been raised.
            StreamScrive = New StreamWriter(FileUndo, False, System.Text.Encoding.Default)
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(40096) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        Try
            'Scrive il nome dell'operazione che è stata eseguita e provoca la scrittura del file di undo
            StreamScrive.WriteLine(OperazioneMenu)
            'Scrive il messaggio che verrà visualizzato quando si richiederà l'operazione di undo
            StreamScrive.WriteLine(TestoMess)
            'Scrive l'info se ci sono medie da ricalcolare
            StreamScrive.WriteLine(EsistonoMedie.ToString)
            'Scrive la stringa che contiene l'intestazione del disegnoStazione/punto battuto
            StreamScrive.WriteLine(StriIntest)

            StreamScrive.WriteLine(FieldBook.Length.ToString)
            For i = 1 To FieldBook.Length
                StreamScrive.WriteLine(FieldBook(i - 1).NomeStazione & ChrW(1) &
                                   FieldBook(i - 1).HsStazione.ToString.Replace(",", ".") & ChrW(1) &
                                   FieldBook(i - 1).InfoStazione & ChrW(1) &
                                   FieldBook(i - 1).CodiceStazione & ChrW(1) &
                                   FieldBook(i - 1).TipoStazione.ToString & ChrW(1) &
                                   FieldBook(i - 1).CoordinateStazione.x.ToString.Replace(",", ".") & ChrW(1) &
                                   FieldBook(i - 1).CoordinateStazione.y.ToString.Replace(",", ".") & ChrW(1) &
                                   FieldBook(i - 1).CoordinateStazione.z.ToString.Replace(",", ".") & ChrW(1) &
                                   FieldBook(i - 1).GeograficheStazione.Lat.ToString.Replace(",", ".") & ChrW(1) &
                                   FieldBook(i - 1).GeograficheStazione.Lon.ToString.Replace(",", ".") & ChrW(1) &
                                   FieldBook(i - 1).GeograficheStazione.Alt.ToString.Replace(",", ".") & ChrW(1) &
                                   FieldBook(i - 1).AttivoStazione.ToString & ChrW(1) &
                                   FieldBook(i - 1).LayerStazione & ChrW(1) &
                                   FieldBook(i - 1).ColoreSimbStazione.ToString & ChrW(1) &
                                   FieldBook(i - 1).ColoreTxtStazione.ToString & ChrW(1) &
                                   FieldBook(i - 1).DimSimbStazione.ToString.Replace(",", ".") & ChrW(1) &
                                   FieldBook(i - 1).RotSimbStazione.ToString.Replace(",", ".") & ChrW(1) &
                                   FieldBook(i - 1).HFontStazione.ToString.Replace(",", ".") & ChrW(1) &
                                   FieldBook(i - 1).NomeFontStazione & ChrW(1) &
                                   FieldBook(i - 1).OffsetStazione.x.ToString.Replace(",", ".") & ChrW(1) &
                                   FieldBook(i - 1).OffsetStazione.y.ToString.Replace(",", ".") & ChrW(1) &
                                   FieldBook(i - 1).SimboloStazione)

                Dim numP As Integer = 0
                ' A station whose NomePunto is Nothing writes 0 and no point lines.
                If FieldBook(i - 1).NomePunto IsNot Nothing Then numP = FieldBook(i - 1).NomePunto.Length
                StreamScrive.WriteLine(numP.ToString)
                For ii = 1 To numP
                    StreamScrive.WriteLine(FieldBook(i - 1).NomePunto(ii - 1) & ChrW(1) &
                                       FieldBook(i - 1).HpPunto(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).InfoPunto(ii - 1) & ChrW(1) &
                                       FieldBook(i - 1).CodicePunto(ii - 1) & ChrW(1) &
                                       FieldBook(i - 1).LOdiritta(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).LOrovescia(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).LOmedia(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).LOcorretta(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).LOcalcolo(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).LVdiritta(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).LVrovescia(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).LVmedia(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).LVcorretta(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).LVcalcolo(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).DTdiritta(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).DTrovescia(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).DTmedia(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).DTcorretta(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).DTcalcolo(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).DTorizzontale(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).Dislivello(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).Temperatura(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).Pressione(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).ECCtrasversale(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).ECCorizzontale(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).CostantePrisma(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).TipoPunto(ii - 1).ToString & ChrW(1) &
                                       FieldBook(i - 1).CoordinatePunto(ii - 1).x.ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).CoordinatePunto(ii - 1).y.ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).CoordinatePunto(ii - 1).z.ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).GeografichePunto(ii - 1).Lat.ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).GeografichePunto(ii - 1).Lon.ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).GeografichePunto(ii - 1).Alt.ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).SchedaPunto(ii - 1).ToString & ChrW(1) &
                                       FieldBook(i - 1).PhotoPunto(ii - 1).ToString & ChrW(1) &
                                       FieldBook(i - 1).StratoPunto(ii - 1).ToString & ChrW(1) &
                                       FieldBook(i - 1).AttivoPunto(ii - 1).ToString & ChrW(1) &
                                       FieldBook(i - 1).LayerPunto(ii - 1).ToString & ChrW(1) &
                                       FieldBook(i - 1).ColoreSimbPunto(ii - 1).ToString & ChrW(1) &
                                       FieldBook(i - 1).ColoreTxtPunto(ii - 1).ToString & ChrW(1) &
                                       FieldBook(i - 1).DimSimbPunto(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).RotSimbPunto(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).HFontPunto(ii - 1).ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).NomeFontPunto(ii - 1) & ChrW(1) &
                                       FieldBook(i - 1).OffsetPunto(ii - 1).x.ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).OffsetPunto(ii - 1).y.ToString.Replace(",", ".") & ChrW(1) &
                                       FieldBook(i - 1).SimboloPunto(ii - 1).ToString & ChrW(1) &
                                       FieldBook(i - 1).TempoMisura(ii - 1))
                Next
            Next
        Catch ex As Exception
        End Try
        ' Any exception while writing is swallowed above, and whatever was written before it is
        ' still flushed and closed here.
        StreamScrive.Close()
        StreamScrive.Dispose()
    End Sub
    ''' <summary>
    ''' Calls leggeUndo, then hides the min/max fields and result buttons, re-enables btnAvanti,
    ''' clears both vertex lists, the uncomputed list and the warnings, and resets the detail and
    ''' traverse finished flags. ListaStazioniPoliginale is reset when the next station is picked
    ''' with the vertex list empty.
    ''' </summary>
    Sub RipetizioneCalcolo()

        leggeUndo()

        'nasconde tuttle le infomriazioni stampbpili nel calcolo
        lbl_est_minmax.Visible = False
        lbl_nord_minmax.Visible = False
        lbl_quota_minmax.Visible = False

        txt_est_minmax.Visible = False
        txt_nord_minmax.Visible = False
        txt_quota_minmax.Visible = False

        txt_est_minmax.Visible = False
        txt_nord_minmax.Visible = False
        txt_quota_minmax.Visible = False

        txt_est_minmax.BackColor = Color.White
        txt_nord_minmax.BackColor = Color.White
        txt_quota_minmax.BackColor = Color.White

        btn_conferma.Visible = False
        btn_report.Visible = False
        btn_ripete.Visible = False
        btnAvanti.Enabled = True
        lst_vertici.Items.Clear()
        lst_verticiIndirizzi.Items.Clear()

        lst_nonCalcolate.Items.Clear()
        lbl_avvisoOrientamenti.Text = ""
        Lbl_avvisoStazioniNonCalcolate.Text = ""

        CalcoloDettaglioFine = False
        CalcoloPoligonaleFine = False
    End Sub

    Private Sub btn_ripete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ripete.Click
        RipetizioneCalcolo()
    End Sub

    Private Sub btn_conferma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_conferma.Click
        ' Hides without setting Annulla, so the form's state and computed lists stay available
        ' after it closes.
        Me.Hide()
    End Sub
End Class
