' Handles the right-click menus and cell clicks on the measurements grid, plus the colour and
' symbol pickers, printing, saving, importing into the job, control texts and deleting selected
' observations. A right-click stores the bounding rectangle of the selected cells in the shared
' fields Rmin, Rmax, Cmin and Cmax. DeselezionaGridMisure and CancellaLinee later read that
' rectangle, so they depend on a right-click having happened first. Many handlers set the
' OperazioneMenu string, and the cell-click handler reads it to choose which grid view to rebuild.
' Edits go through VarGlobal.FieldBook, using IndGriglia to map grid rows to 1-based station and
' point indices, and then the grid is rebuilt from that data.
Imports AppShared

''' <summary>
''' Namespace che definisce il form per gestire il libretto delle misure
''' Il libretto delle misure consente la gestione dei file in formato GSI: lettura da PC/libretto strumenti; calcoli sulle misure e medie;
''' inserimento e stampa dei dati in un lavoro esistente; salvataggio su file in formato GSI
''' </summary>
''' <remarks></remarks>
Partial Public Class frm_leggeFileLibretto
    Inherits System.Windows.Forms.Form

#Region "Eventi form per visualizzazione menù di selezione su griglia"


    ''' <summary>
    ''' Only the right button counts, matched by its enum name "Right". The menu appears only when
    ''' at least one cell is selected and the whole grid is not selected.
    ''' </summary>
    Private Sub DataGridViewMisure_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        If e.Button.ToString = "Right" Then
            selectedCellCount = DataGridViewMisure.GetCellCount(DataGridViewElementStates.Selected)
            'verifica se ci sono delle celle selezionate tramite mouse
            If selectedCellCount > 0 Then
                ' Passing True makes invisible cells count too, so a full-grid selection such as
                ' Ctrl+A opens no menu at all.
                If DataGridViewMisure.AreAllCellsSelected(True) = False Then
                    'righe e colonne selezionate
                    Try
                        Dim riga1 As Integer
                        Dim colonna1 As Integer
                        'variabili per gestire il menù opzioni su griglia
                        For i As Integer = 1 To selectedCellCount

                            ' SelectedCells has no fixed order, so the first cell seeds all four
                            ' bounds and each later cell widens them. For example, cells (5,3),
                            ' (2,3) and (4,3) give Rmin=2, Rmax=5 and Cmin=Cmax=3.
                            riga1 = DataGridViewMisure.SelectedCells(i - 1).RowIndex
                            colonna1 = DataGridViewMisure.SelectedCells(i - 1).ColumnIndex

                            ' The seeding must happen before the comparisons below; otherwise the
                            ' bounds would keep stale values from the previous right-click.
                            If i = 1 Then
                                Rmax = riga1
                                Cmax = colonna1
                                Rmin = riga1
                                Cmin = colonna1
                            End If
                            'dimensioni range di righe e colonne
                            If riga1 < Rmin Then Rmin = riga1
                            If colonna1 < Cmin Then Cmin = colonna1
                            If riga1 > Rmax Then Rmax = riga1
                            If colonna1 > Cmax Then Cmax = colonna1

                        Next
                        'attivare le opzioni su menu
                        ToolStripMenuInserireOsservazione.Enabled = True
                        ToolStripMenuAggiungeOsservazione.Enabled = True
                        ' Inserting or appending an observation is offered only when the selection
                        ' spans a single row.
                        If Rmax > Rmin Then
                            'più righe selezionate
                            ToolStripMenuInserireOsservazione.Enabled = False
                            ToolStripMenuAggiungeOsservazione.Enabled = False
                        End If

                        ' A single-column selection opens PopMenuColonna. Edit and rename start
                        ' disabled and delete starts enabled, then the column index turns on the
                        ' items that apply. When the rectangle spans several columns,
                        ' PopMenuColonneRighe opens instead.
                        If Cmin = Cmax Then
                            'una colonna
                            If InserimentoManuale Then
                                'inserimento manuale
                                ToolStripMenuAggiungeOsservazione.Enabled = False
                            End If
                            ' These reset values hold for any column not listed below, so a column
                            ' that does not match keeps only delete enabled.
                            ToolStripMenuModificaValore.Enabled = False
                            ToolStripMenuRinominaPuntiOsservati.Enabled = False
                            ToolStripMenuCancellaRigheSelezionate.Enabled = True
                            PopMenuColonna.Show(Cursor.Position.X, Cursor.Position.Y)
                            ' Columns 1 and 2 allow editing the value. Column 3 allows editing for
                            ' one row or renaming for several rows. Columns 4 and 8 allow editing
                            ' with rename kept off.
                            Select Case Cmin
                                Case 1, 2
                                    'stazione
                                    ToolStripMenuModificaValore.Enabled = True
                                Case 3
                                    'punti osservati
                                    If Rmin = Rmax Then ToolStripMenuModificaValore.Enabled = True
                                    If Rmax > Rmin Then ToolStripMenuRinominaPuntiOsservati.Enabled = True
                                Case 4, 8
                                    ToolStripMenuModificaValore.Enabled = True
                                    ToolStripMenuRinominaPuntiOsservati.Enabled = False
                                Case Else
                                    ' For any other column the menu is still shown, but the
                                    ' highlighted rectangle is cleared.
                                    DeselezionaGridMisure()
                            End Select
                        Else
                            'multiple colonne e righe
                            PopMenuColonneRighe.Show(Cursor.Position.X, Cursor.Position.Y)
                        End If


                    Catch ex As Exception

                    End Try

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Clears Selected on every cell inside the stored rectangle, including cells in the box that
    ''' were never selected. It is called when either popup closes and for unsupported columns. Any
    ''' exception, for example a row index that no longer exists after a rebuild, ends the loop
    ''' silently and leaves the remaining cells as they are.
    ''' </summary>
    Public Sub DeselezionaGridMisure()
        Try

            For j As Integer = Cmin To Cmax
                For i As Integer = Rmin To Rmax

                    DataGridViewMisure.Rows(i).Cells(j).Selected = False

                Next
            Next

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Eventi che disegnano le voci del menu menu principale "

    ''' <summary>
    ''' Evento subroutine che disegna le voci del menu.
    ''' </summary>
    ''' <param name="sender">listobj 1 delle voci</param>
    ''' <param name="e">Evento tipo System.Windows.Forms.DrawItemEventArgs delle voci di menu in contesto grafico</param>
    ''' <remarks>Carica su listarray tutti i simboli
    ''' Vengono caricati simboli per linee, punti, ue e altro.</remarks>
    Private Sub listSimbNoti_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Drawing is handed to the shared symbol manager, which receives the list control itself
        ' so it can read that list's items.
        AppShared.LocalizeSimb.getSimbManager.ListSimboli_DrawItem(listSimbNoti, sender, e)

    End Sub

    Private Sub listSimbStazionni_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        AppShared.LocalizeSimb.getSimbManager.ListSimboli_DrawItem(listSimbStazionni, sender, e)

    End Sub

    Private Sub listSimbDett_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        AppShared.LocalizeSimb.getSimbManager.ListSimboli_DrawItem(listSimbDett, sender, e)

    End Sub

#End Region

#Region "Colori"

    ''' <summary>
    ''' Consente di caricare colore selezionatoo da palette
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <param name="lbl_colore"></param>
    ''' <remarks></remarks>
    Private Sub caricaColori(ByVal sender As System.Object, ByVal e As System.EventArgs, ByVal lbl_colore As System.Windows.Forms.Label)
        'Colori Dxf
        Dim ColoreSel As Short
        ' frm_colori returns the chosen index from IndexColorSel. When the result is -10 the label
        ' is left unchanged. When it is -1 the label becomes white with a catalogue message. Any
        ' other value is used as an index into the global colour table.
        Dim colori As New frm_colori
        ColoreSel = colori.IndexColorSel()
        If ColoreSel <> -10 Then
            If ColoreSel = -1 Then
                lbl_colore.BackColor = Color.White
                lbl_colore.Text = MsgLoader.GetMsg(10327)
            Else
                ' For example, an index of 5 gives the label ColorTable(5) as its background and
                ' "5" as its text. checkBackgroundColor also receives the label so it can adjust
                ' its look for that colour.
                lbl_colore.BackColor = GlobalColorTable.GlobalColorTable.ColorTable(ColoreSel)
                colori.checkBackgroundColor(ColoreSel, lbl_colore)
                lbl_colore.Text = ColoreSel.ToString.Trim
            End If
        End If

        colori = Nothing


    End Sub

    ''' <summary>
    ''' Each of the four colour buttons reuses caricaColori and passes the label that stores its own
    ''' choice.
    ''' </summary>
    Private Sub btn_sel_colore_puntinoti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Colori dxf
        caricaColori(sender, e, lbl_colore_puntinoti)

    End Sub

    Private Sub PopMenuSelez_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub


    Private Sub btn_sel_colore_puntistazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Colori Dxf
        caricaColori(sender, e, lbl_colore_puntistazione)

    End Sub


    Private Sub btn_sel_colore_puntidettaglio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'colori dxf
        caricaColori(sender, e, lbl_colore_puntidettaglio)

    End Sub

    Private Sub btn_sel_colore_txt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Colori Dxf
        caricaColori(sender, e, lbl_colore_txt)

    End Sub

#End Region

#Region "eventi chiusura menu per resettare deselezionaGrigliaMisure"

    ''' <summary>
    ''' Clearing the rectangle when the popup closes removes the highlight left from the
    ''' right-click.
    ''' </summary>
    Private Sub PopMenuColonna_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs)
        DeselezionaGridMisure()
    End Sub

    Private Sub PopMenuColonneRighe_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub

    ''' <summary>
    ''' This does the same clean-up for the multi-column popup.
    ''' </summary>
    Private Sub PopMenuColonneRighe_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs)
        DeselezionaGridMisure()

    End Sub

#End Region

#Region "click su cella datagrid"

    ''' <summary>
    ''' sub permette di richiamare il form per la modifica delle singola cella 
    ''' </summary>
    ''' <param name="sender">
    ''' evento click su cella per selezionare riga da aprire e selezionare nel form
    ''' </param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridViewMisure_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs)
        'Cambiato click con e.ColmnIndex=0 accesso riga per environment
        Dim riga As Integer
        ' Only column 0 of a data row opens the editor; RowIndex is -1 for the header row.
        riga = e.RowIndex
        If e.ColumnIndex = 0 And riga >= 0 Then
            Try
                ' An undo snapshot is taken before the dialog opens. It is removed again through
                ' CancellaUltimoUndo(ContaUndo) plus a decrement when the user cancels or changes
                ' nothing, so ContaUndo always matches the stored snapshots.
                ScriveUndo()
                Dim coloreoriginale As Color
                ' ScriveInGriglia below paints the row with Bianco, so the row's own colour is
                ' saved here and put back afterwards.
                coloreoriginale = DataGridViewMisure.Rows(riga).DefaultCellStyle.BackColor

                Dim punto As New frm_PaginaLibretto
                ' IndGriglia maps the grid row to station and point numbers. These are 1-based, as
                ' the -1 offsets on FieldBook show.
                punto.Istaz = IndGriglia(riga).stazione
                punto.Ipnt = IndGriglia(riga).punto
                punto.ComeRappresento = ComeRappresento
                punto.EsistonoMedie = EsistonoMedie
                punto.Inserimentolinea = False
                punto.AggiungeLinea = False
                ' The dialog is modal, so all its result flags are final when the checks below
                ' run.
                punto.ShowDialog()

                'esce in modo normale da form
                If punto.Annulla Then
                    ' On cancel the snapshot is dropped and the grid is not rebuilt.
                    punto.Close()
                    punto.Dispose()

                    CancellaUltimoUndo(ContaUndo)
                    ContaUndo -= 1
                    Exit Sub
                End If
                'ricarica informazioni su datagrid
                If punto.CancellaPunto = False And punto.CancellaStazione = False And punto.ModificaStazione = False And punto.ModificaPuntoControllo = False And punto.ModificaPuntoSemplice = False Then
                    ' When no change flag is set, the snapshot is dropped but the averaged view is
                    ' still rebuilt.
                    CancellaUltimoUndo(ContaUndo)
                    ContaUndo -= 1
                    punto.Close()
                    punto.Dispose()
                    MetteLibrettoInGriglia()
                    Exit Sub
                End If
                'cancella stazione o punto se richiesto
                If punto.CancellaPunto Or punto.CancellaStazione Or punto.ModificaStazione Then
                    ' Deleting a point or station, or changing a station, keeps the undo snapshot
                    ' and rebuilds the view named by OperazioneMenu. Only "visualizzatutto" shows
                    ' every measure; any other value shows the averaged view.
                    Select Case OperazioneMenu
                        Case "visualizzatutto"
                            MetteTuttoLibrettoInGriglia()
                        Case "visualizzamediate"
                            MetteLibrettoInGriglia()
                        Case Else
                            MetteLibrettoInGriglia()
                    End Select

                    punto.Close()
                    punto.Dispose()
                    Exit Sub
                End If

                'modifica punto su libretto In griglia se esegue modifica
                If punto.ModificaPuntoSemplice Or punto.ModificaPuntoControllo Then
                    ' ScriveInGriglia takes a 1-based row, hence riga + 1. Only this row is
                    ' rewritten, not the whole grid.
                    ScriveInGriglia(riga + 1, Bianco, punto.NomeStazione, punto.HStazione, punto.NomePunto, punto.HpPunto, punto.LOmedia, punto.LVmedia, punto.DTmedia, punto.InfoPunto)
                    DataGridViewMisure.Rows(riga).DefaultCellStyle.BackColor = coloreoriginale

                    'modifica2 cambiato numero di misure
                    If EsistonoMedie Then
                        ' With averages, the edited entry is followed by entries whose AttivoPunto
                        ' is -10. These get the same name, height and info so they stay consistent
                        ' with it.
                        Dim ipnt, istaz As Integer
                        ipnt = punto.Ipnt
                        istaz = punto.Istaz
                        Try
                            'aggiorna la medie senza modificare misure e gradante
                            Do
                                ' For example, with Ipnt=4, if AttivoPunto(4) and AttivoPunto(5)
                                ' are -10 and AttivoPunto(6) is not, then entries 5 and 6
                                ' (1-based) are updated. Running past the end of the arrays raises
                                ' an exception, which the inner Try absorbs.
                                ipnt += 1
                                If VarGlobal.FieldBook(istaz - 1).AttivoPunto(ipnt - 1) <> -10 Then Exit Do
                                VarGlobal.FieldBook(istaz - 1).NomePunto(ipnt - 1) = punto.NomePunto
                                VarGlobal.FieldBook(istaz - 1).HpPunto(ipnt - 1) = punto.HpPunto
                                VarGlobal.FieldBook(istaz - 1).InfoPunto(ipnt - 1) = punto.InfoPunto

                            Loop

                        Catch ex As Exception

                        End Try
                    End If

                End If


                ' The dialog is closed and disposed on this normal path too, not only on the early
                ' exits.
                punto.Close()
                punto.Dispose()
            Catch ex As Exception

            End Try
        End If

    End Sub

#End Region

#Region "Evento per stampa libretto "

    Private Sub StampaLibrettoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Printing needs at least one station; with zero stations only a warning appears.
        If ContaStazioni = 0 Then
            MessageBox.Show(AppShared.MsgLoader.GetMsg(40097), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Else
            ' OperazioneMenu tells PreparaStampaLibretto that this is a print request, as opposed
            ' to "memo" for saving.
            OperazioneMenu = "stampa"
            'sostituito con nuove funzioni di stampa libretto in generale
            Me.PreparaStampaLibretto()
        End If

    End Sub
#End Region

#Region "eventi di importazione nel lavoro e nel salvataggio"

    ''' <summary>
    ''' Evento importazione nel lavoro
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub InserisciLibrettoNrlLavoroToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Confirmation is asked unless LabelMessaggio already shows message 40197. The
        ' averaged-view handler and a finished import set that text.
        PanelStampa.Visible = False
        Dim importaCorretto As Boolean = True

        If LabelMessaggio.Text <> MsgLoader.GetMsg(40197) Then
            importaCorretto = MessageBox.Show(MsgLoader.GetMsg(40198), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes
        End If


        ' When averages have not been calculated the user is asked, and answering No leaves the
        ' handler before anything is imported.
        If Not CalcoloEseguito Then
            Dim Risp As Integer
            'calcola medie in caso di inserimento
            Risp = MessageBox.Show(MsgLoader.GetMsg(2041), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If Risp = vbNo Then Exit Sub
        End If

        If importaCorretto Then
            ' GetValori must succeed before any import step runs. Then the points are prepared,
            ' averaged and written to the points grid, in that order.
            If GetValori() Then
                ' The wait cursor covers the two preparation calls and is reset before the grid is
                ' filled.
                Cursor = Cursors.WaitCursor
                'prepara file inserimento
                ConsegnaPuntiDaLibretto()
                MediaPunti()
                Cursor = Cursors.Default
                ScriveInGrigliaPunti()
                LabelMessaggio.Text = MsgLoader.GetMsg(40098)
                LabelMessaggio.Visible = True
                ' The label ends on message 40197, so a later import from this state skips the
                ' confirmation question.
                LabelMessaggio.Text = MsgLoader.GetMsg(40197)
                OperazioneMenu = "inserisceinlavoro"
            End If

        End If

    End Sub

    ''' <summary>
    ''' salvataggio libretto
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MemorizzaLibrettoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'prepara il libretto per la memorizzazione
        If ContaStazioni = 0 Then
            ' Saving has the same zero-station guard as printing.
            MessageBox.Show(AppShared.MsgLoader.GetMsg(40097), AppShared.MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Else
            ' "memo" together with an empty TipoOperazione sends the shared print preparation
            ' routine down the save path.
            OperazioneMenu = "memo"
            TipoOperazione = ""
            'sostituito con nuove funzioni di stampa libretto in generale
            Me.PreparaStampaLibretto()
        End If
    End Sub

#End Region

#Region "Applicazione messaggi per form principale, pannello calcoli e menu a comparsa, etc"
    ''' <summary>
    '''applica messaggi stringhe form
    '''su costruttore modificato nuovo sistema di localizzazione e calcolo misure
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ApplicaMessaggi()
        'pannello ricerca
        btnConfermaRicerca.Text = MsgLoader.GetMsg(40331)
        ' Every text is looked up by a numeric id in the message catalogue, so control captions
        ' follow the loaded language.
        btnEsceFT.Text = MsgLoader.GetMsg(40104)
        lbl_FuriTolleranza.Text = MsgLoader.GetMsg(40330)
        btn_fuoriTolleranza.Text = MsgLoader.GetMsg(40329)

        'messaggi parti del form principale
        ColonnaNumero.HeaderText = MsgLoader.GetMsg(10124)
        ' The generic DataGridViewTextBoxColumn1 to 8 columns get their headers here as well as
        ' the named columns below.
        DataGridViewTextBoxColumn8.HeaderText = MsgLoader.GetMsg(40007)
        DataGridViewTextBoxColumn7.HeaderText = MsgLoader.GetMsg(40219)
        DataGridViewTextBoxColumn6.HeaderText = MsgLoader.GetMsg(40220)
        DataGridViewTextBoxColumn5.HeaderText = MsgLoader.GetMsg(40221)
        DataGridViewTextBoxColumn4.HeaderText = MsgLoader.GetMsg(40116)
        DataGridViewTextBoxColumn3.HeaderText = MsgLoader.GetMsg(40117)
        DataGridViewTextBoxColumn2.HeaderText = MsgLoader.GetMsg(40118)
        DataGridViewTextBoxColumn1.HeaderText = MsgLoader.GetMsg(40222)
        ColonnaStazione.HeaderText = MsgLoader.GetMsg(40000)
        ColonnaHstazione.HeaderText = MsgLoader.GetMsg(40001)
        ColonnaNome.HeaderText = MsgLoader.GetMsg(40002)
        ColonnaHpunto.HeaderText = MsgLoader.GetMsg(40003)
        ColonnaLetturaOrizzontale.HeaderText = MsgLoader.GetMsg(40004)
        ColonnaLetturaVerticale.HeaderText = MsgLoader.GetMsg(40005)
        ColonnaDistanza.HeaderText = MsgLoader.GetMsg(40006)
        ColonnaInformazione.HeaderText = MsgLoader.GetMsg(40007)
        lbl_istruz.Text = MsgLoader.GetMsg(40008)
        LabelImporta.Text = MsgLoader.GetMsg(40009)
        LabelMessaggio.Text = MsgLoader.GetMsg(40010)
        rbt_Punti.Text = MsgLoader.GetMsg(40011)
        rbt_Libretto.Text = MsgLoader.GetMsg(40012)

        'nel calcolo errore posizionale puntinoti
        lblTollQuota.Text = MsgLoader.GetMsg(40013)
        lblTollCoordinate.Text = MsgLoader.GetMsg(40014)
        lblTollDT.Text = MsgLoader.GetMsg(40015)

        'nel rendering libretto
        btnAdvanced.Text = MsgLoader.GetMsg(40016)
        lblColoreFonte.Text = MsgLoader.GetMsg(40017)
        lblTollLV.Text = MsgLoader.GetMsg(40018)
        lblDimTesti.Text = MsgLoader.GetMsg(40019)
        lblTollLO.Text = MsgLoader.GetMsg(40020)
        lblFonteTesti.Text = MsgLoader.GetMsg(40021)
        lblDimSimb.Text = MsgLoader.GetMsg(40022)
        lblColoriPunti.Text = MsgLoader.GetMsg(40023)
        lblColoriStazioni.Text = MsgLoader.GetMsg(40024)
        lblColoreNoti.Text = MsgLoader.GetMsg(40025)
        lblColori.Text = MsgLoader.GetMsg(40026)
        lblLayerPunti.Text = MsgLoader.GetMsg(40027)
        lblLayerStazionni.Text = MsgLoader.GetMsg(40028)
        lblLayerPuntiNoti.Text = MsgLoader.GetMsg(40029)
        lblLayer.Text = MsgLoader.GetMsg(40030)
        lblSimbPunti.Text = MsgLoader.GetMsg(40031)
        lblStazioni.Text = MsgLoader.GetMsg(40032)
        lblSimbNoti.Text = MsgLoader.GetMsg(40033)
        lblSimboli.Text = MsgLoader.GetMsg(40034)

        'messaggi da tradurre
        'nel pannello calcoli 3d
        lblCoefRifAtm.Text = MsgLoader.GetMsg(40035)
        CheckBoxTemperaturaPressione.Text = MsgLoader.GetMsg(40036)
        CheckBoxRifrazione.Text = MsgLoader.GetMsg(40037)
        lblSferaLocale.Text = MsgLoader.GetMsg(40038)
        lblLatitudine.Text = MsgLoader.GetMsg(40039)
        lblEllissoide.Text = MsgLoader.GetMsg(40040)
        RadioButtonLivelloMare.Text = MsgLoader.GetMsg(40041)
        RadioButtonQuotaMedia.Text = MsgLoader.GetMsg(40042)
        CheckBoxSfericitàDislivelli.Text = MsgLoader.GetMsg(40043)
        CheckBoxSfericitàDistanze.Text = MsgLoader.GetMsg(40044)
        lblDecSecondi.Text = MsgLoader.GetMsg(40045)
        lblRappresentazioneAngolare.Text = MsgLoader.GetMsg(40046)
        lblDecQuota.Text = MsgLoader.GetMsg(40047)
        lblDecCoord.Text = MsgLoader.GetMsg(40048)
        lblDecTP.Text = MsgLoader.GetMsg(40049)
        lblDecECC.Text = MsgLoader.GetMsg(40050)
        lblDecHP.Text = MsgLoader.GetMsg(40051)
        lblDecDT.Text = MsgLoader.GetMsg(40052)
        lblDecLV.Text = MsgLoader.GetMsg(40053)
        lblDecLO.Text = MsgLoader.GetMsg(40054)


        ' All seven note labels show the same catalogue message.
        lbl_nota7.Text = MsgLoader.GetMsg(40055)
        lbl_nota6.Text = MsgLoader.GetMsg(40055)
        lbl_nota5.Text = MsgLoader.GetMsg(40055)
        lbl_nota4.Text = MsgLoader.GetMsg(40055)
        lbl_nota3.Text = MsgLoader.GetMsg(40055)
        lbl_nota2.Text = MsgLoader.GetMsg(40055)
        lbl_nota1.Text = MsgLoader.GetMsg(40055)

        lbl_serialNumber.Text = MsgLoader.GetMsg(40323)
        lbl_descrizione.Text = MsgLoader.GetMsg(40056)
        lbl_strumento.Text = MsgLoader.GetMsg(40057)
        lbl_operatore.Text = MsgLoader.GetMsg(40058)
        lbl_Località.Text = MsgLoader.GetMsg(40059)
        lbl_dataStampa.Text = MsgLoader.GetMsg(40060)
        lbl_NomeLibretto.Text = MsgLoader.GetMsg(40061)

        'menu a comparsa colonne libretto
        ToolStripMenuInserireOsservazione.Text = MsgLoader.GetMsg(40282)
        ToolStripMenuAggiungeOsservazione.Text = MsgLoader.GetMsg(40283)
        ToolStripMenuModificaValore.Text = MsgLoader.GetMsg(40062)
        ToolStripMenuCancellaRigheSelezionate.Text = MsgLoader.GetMsg(40063)
        ToolStripMenuRinominaPuntiOsservati.Text = MsgLoader.GetMsg(40274)
        ToolStripMenuEasce.Text = MsgLoader.GetMsg(40064)
        ' ToolStripMenuItem11 shares its text with the delete item above, and its click handler
        ' runs CancellaLinee. ToolStripMenuItem12 shares its text with ToolStripMenuEasce.
        ToolStripMenuItem11.Text = MsgLoader.GetMsg(40063)
        ToolStripMenuItem12.Text = MsgLoader.GetMsg(40064)


        'menu in alto a sinistra
        MenuStrip.Text = MsgLoader.GetMsg(40066)
        LibrettoMisureToolStripMenuItem.Text = MsgLoader.GetMsg(40065)
        StampaLibrettoToolStripMenuItem.Text = MsgLoader.GetMsg(40067)
        btnAvanti.Text = MsgLoader.GetMsg(40105)
        btnAnnulla.Text = MsgLoader.GetMsg(40104)
        CalcoliToolStripMenuItem.Text = MsgLoader.GetMsg(330)
        PoligonaleToolStripMenuItem.Text = MsgLoader.GetMsg(40100)
        DettaglioToolStripMenuItem.Text = MsgLoader.GetMsg(40226)
        CalcoliVariToolStripMenuItem.Text = MsgLoader.GetMsg(40210)
        CalcolaReteToolStripMenuItem.Text = MsgLoader.GetMsg(40103)
        EsceToolStripMenuItem.Text = MsgLoader.GetMsg(1651)
        VisualizzaTutteLeMisureToolStripMenuItem.Text = MsgLoader.GetMsg(40202)
        VisualizzaMisureMediateToolStripMenuItem.Text = MsgLoader.GetMsg(40203)
        CalcolaMedieToolStripMenuItem.Text = MsgLoader.GetMsg(40212)
        VisualizzaReprortToolStripMenuItem.Text = MsgLoader.GetMsg(40252)
        InserisciLibrettoNelLavoroToolStripMenuItem.Text = MsgLoader.GetMsg(40204)
        MemorizzaLibrettoToolStripMenuItem.Text = MsgLoader.GetMsg(40205)
        CaricaaPuntiToolStripMenuItem.Text = MsgLoader.GetMsg(40206)
        LeggeDaFileToolStripMenuItem.Text = MsgLoader.GetMsg(40207)
        LeggeDaLavoroPresenteToolStripMenuItem.Text = MsgLoader.GetMsg(40208)
        AnnullaPuntiNotiToolStripMenuItem.Text = MsgLoader.GetMsg(40209)
        ParametriDiLavoroToolStripMenuItem.Text = MsgLoader.GetMsg(40211)

        'Nuovi
        btnIndietro.Text = MsgLoader.GetMsg(10505)
        btnUSB.Text = MsgLoader.GetMsg(40224)

        'modifica pannello inserimento manuale

        lbl_listaStazioni.Text = MsgLoader.GetMsg(40256)
        btn_NuovaStazione.Text = MsgLoader.GetMsg(40278)
        btn_nuovaOsservazione.Text = MsgLoader.GetMsg(40279)

        'messaggio export libretto valori formato TXT/xyz
        ToolStripMenuManuale.Text = MsgLoader.GetMsg(40293)

        'gsi
        ToolStripMenuIExpGSI.Text = MsgLoader.GetMsg(40302)
        'idx
        ToolStripMenuItemExpIDX.Text = MsgLoader.GetMsg(40303)


    End Sub

#End Region

#Region "eventi Per mostrare le misure e le medie in griglia, riprende le informazioni da leggifile libretto"
    Private Sub VisualizzaTutteLeMisureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' An undo snapshot is taken before the grid is rebuilt with every measure. OperazioneMenu
        ' records the view so the cell editor rebuilds the same one.
        ScriveUndo()
        MetteTuttoLibrettoInGriglia()
        OperazioneMenu = "visualizzatutto"
        LabelMessaggio.Visible = True
        LabelMessaggio.Text = MsgLoader.GetMsg(40199)

    End Sub

    ''' <summary>
    ''' The averaged view sets message 40197, which the import handler checks to skip its
    ''' confirmation question.
    ''' </summary>
    Private Sub VisualizzaMisureMediateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ScriveUndo()
        MetteLibrettoInGriglia()
        OperazioneMenu = "visualizzamediate"
        LabelMessaggio.Visible = True
        LabelMessaggio.Text = MsgLoader.GetMsg(40197)

    End Sub

    ''' <summary>
    ''' visualizza report su webbrowser
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub VisualizzaReprortToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        ' The "List" argument selects which report MostraReport shows.
        MostraReport("List")

    End Sub

#End Region

#Region "Eventi calcoli e parametri"
    Private Sub CalcoliToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Choosing calculations only hides the message label and records the operation.
        LabelMessaggio.Visible = False
        OperazioneMenu = "calcoli"

    End Sub

    ''' <summary>
    ''' The current ComeRappresento is saved in ComeRappresentoPre before the parameters panel
    ''' opens, so it can be compared with the value after editing. The two view radio buttons are
    ''' disabled while the panel is shown.
    ''' </summary>
    Private Sub ParametriDiLavoroToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OperazioneMenu = "parametri"
        PanelParametri.Visible = True
        btn_fuoriTolleranza.Visible = False
        ComeRappresentoPre = ComeRappresento
        PanelParametri.BringToFront()
        rbt_Libretto.Enabled = False
        rbt_Punti.Enabled = False
    End Sub
#End Region


#Region "Routine per cancellare le misure"
    ''' <summary>
    ''' Da eseguire solo da libretto
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CancellaLinee()
        ' Deletes the rows of the last right-clicked rectangle by setting their NomePunto to an
        ' empty string. It also empties NomeStazione when a whole station run falls inside the
        ' selection. Rmin is used as the loop cursor and ends equal to Rmax. Whatever the current
        ' view, the averaged grid is rebuilt at the end.
        Dim pntSt, ptnPt As Integer
        LabelMessaggio.Visible = False
        If MessageBox.Show(MsgLoader.GetMsg(40099), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim cancStazione As Boolean = False
            OperazioneMenu = "modificacelle"
            'doUndo
            ScriveUndo()
            ' cancStazione starts True when the selection begins at the first row of a station.
            ' That is row 0, or a row whose station name differs from the name in the row above.
            If Rmax > Rmin Then
                If Rmin = 0 Then
                    cancStazione = True
                Else
                    pntSt = IndGriglia(Rmin - 1).stazione
                    ' At this point ptnPt holds the station index of row Rmin, not a point index,
                    ' so the names of two stations are compared.
                    ptnPt = IndGriglia(Rmin).stazione
                    If VarGlobal.FieldBook(pntSt - 1).NomeStazione <> VarGlobal.FieldBook(ptnPt - 1).NomeStazione Then cancStazione = True
                End If
                Dim kRmin As Integer = Rmin
                ' Rmin is stepped back one so that the first increment in the loop lands on the
                ' first selected row, kRmin.
                Rmin = Rmin - 1
                Do
                    Rmin = Rmin + 1
                    pntSt = IndGriglia(Rmin).stazione
                    ptnPt = IndGriglia(Rmin).punto


                    ' Each selected row's point name is emptied, including the last row before the
                    ' checks below.
                    VarGlobal.FieldBook(pntSt - 1).NomePunto(ptnPt - 1) = ""

                    ' On the last selected row, the station name is emptied only if its run began
                    ' inside the selection and also ends here. For example, with station A on rows
                    ' 0 to 3 and B from row 4, selecting rows 0 to 3 sets cancStazione from
                    ' Rmin=0. Row 4 differs, so A's name is cleared.
                    If Rmin = Rmax Then
                        'cancellato ultima riga
                        If Rmin = IndGriglia.Length - 1 Then
                            If cancStazione Then
                                VarGlobal.FieldBook(pntSt - 1).NomeStazione = ""
                            End If
                            Exit Do
                        End If
                        'altri casi
                        If cancStazione Then
                            'se stazione cancellata==stazione successiva deve esser mantenuto il nome stazione
                            If VarGlobal.FieldBook(pntSt - 1).NomeStazione <> VarGlobal.FieldBook(IndGriglia(Rmin + 1).stazione - 1).NomeStazione Then
                                VarGlobal.FieldBook(pntSt - 1).NomeStazione = ""
                            ElseIf VarGlobal.FieldBook(pntSt - 1).NomeStazione <> VarGlobal.FieldBook(IndGriglia(Rmin - 1).stazione - 1).NomeStazione Then
                                VarGlobal.FieldBook(IndGriglia(Rmin - 1).stazione - 1).NomeStazione = ""
                            End If
                        End If
                        Exit Do
                    End If
                    'Se Rmin successivo è a kRmin puo cancellare nome stazione
                    If Rmin > kRmin Then
                        ptnPt = IndGriglia(Rmin - 1).stazione
                        If VarGlobal.FieldBook(pntSt - 1).NomeStazione <> VarGlobal.FieldBook(ptnPt - 1).NomeStazione Then
                            If cancStazione Then
                                VarGlobal.FieldBook(ptnPt - 1).NomeStazione = ""
                            Else
                                cancStazione = True
                            End If
                        End If
                    End If
                Loop

            Else

                ' A single-row selection clears only that row's point name and never touches the
                ' station name.
                pntSt = IndGriglia(Rmin).stazione
                ptnPt = IndGriglia(Rmin).punto
                VarGlobal.FieldBook(pntSt - 1).NomePunto(ptnPt - 1) = ""
            End If
            ' The grid is rebuilt from FieldBook, so rows whose names were emptied above are
            ' refreshed.
            Me.MetteLibrettoInGriglia()

        End If
    End Sub
#End Region

#Region "Utility interne al libretto per inserire o cancellare dati"

    ''' <summary>
    ''' The delete item's click goes straight to CancellaLinee. The confirmation question and the
    ''' undo snapshot both happen inside it.
    ''' </summary>
    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'doUndo
        CancellaLinee()

    End Sub


#End Region

End Class
