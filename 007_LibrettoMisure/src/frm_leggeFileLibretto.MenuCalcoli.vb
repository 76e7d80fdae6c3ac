' Holds the menu and panel handlers of the field-book form that edit the loaded measurements and
' hand them to other forms. Edits go into FieldBook, which is indexed by the 1-based station and
' point numbers stored in IndGriglia for each measurement grid row, and are then redrawn and
' re-corrected. Handlers that change data call ScriveUndo before the change so PictureBoxUndo can
' restore it through leggeUndo. The topographic calculations open frm_CalcoliTopografici with a
' TipoCalcolo string; the detail calculation also passes undo counters and start parameters in and
' reads them back when it finishes. Known points come from a chosen text file or from the job's
' TopoPointJob.tmp file.
Imports System.IO
Imports AppShared
Imports ArchPunti
Imports USBConnection
Imports System.Data.SQLite


Partial Public Class frm_leggeFileLibretto
    Inherits Form

    ''' <summary>
    ''' Edits the selected grid cells in column Cmin (1 station name, 2 station height, 3 point
    ''' name, 4 point height, 8 point info) with one value from frm_modificaValore, then redraws the
    ''' edited rows or, after a global rename, the whole grid.
    ''' </summary>
    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs)

        Dim frm_modificavalore As New frm_modificaValore
        Dim i, j, k As Integer
        Dim punto As Integer
        Dim stazione As Integer
        Dim cambiatostazione As Boolean

        '== cosa devo modificare?
        Select Case Cmin
            ' The height columns need a number from the dialog; every other column takes its value
            ' as a string.
            Case 2, 4
                frm_modificavalore.TipoValore = 1
            Case Else
                frm_modificavalore.TipoValore = 0
        End Select
        frm_modificavalore.ShowDialog()
        If frm_modificavalore.Annulla = True Then
            frm_modificavalore.Close()
            frm_modificavalore.Dispose()
            Exit Sub
        End If
        ' The undo snapshot is written after the dialog is confirmed, so a cancelled edit leaves
        ' no undo step.
        OperazioneMenu = "modificacelle"

        ScriveUndo()
        cambiatostazione = False
        '== se è una stazione, cerco / spezzone di stazione: i ricerco le stazioni uguale alla cella (se stazione e punto selezionato)
        '== già ricercata prima.
        If Cmin = 1 Or Cmin = 2 Then
            '== individuo la stazione
            stazione = IndGriglia(Rmax).stazione
            '== inizio
            '== pezzo aggiunto per ciclicità (trovato che prima della cancellazione non era necessario tornare all'inizio della stazione)
            If Rmin > 0 Then
                ' Walks back from Rmax until a row of another station turns up, then starts the
                ' range at the row after it. Example: row stations 1,1,2,2,2,3 with Rmin=Rmax=3
                ' (station 2): k=2 is still station 2, k=1 is station 1, so Rmin becomes 2.
                For k = Rmax - 1 To 0 Step -1
                    If (IndGriglia(k).stazione <> stazione) Then

                        '== posso aver trovato una stazione nuova, ma se e lo stesso numero me la cerca lo stesso!!!
                        Rmin = k + 1
                        stazione = IndGriglia(k + 1).stazione
                        Exit For
                    End If
                Next
            End If
            '== fine pezzo aggiunto per ciclicità
            '== cerco la fine stazione
            For k = Rmin + 1 To UBound(IndGriglia)
                ' The first row after Rmin with another station closes the block. In the example
                ' above k=5 holds station 3, so Rmax becomes 4 and rows 2..4 are all edited.
                If IndGriglia(k).stazione <> stazione Then
                    Rmax = k - 1
                    Exit For
                End If
            Next
        End If
        ' The grid is 0-based, but IndGriglia holds 1-based station and point numbers, hence the
        ' "- 1" on every FieldBook index below.
        For k = Rmin To Rmax

            '== individuo punto e stazione nella cella
            stazione = IndGriglia(k).stazione
            punto = IndGriglia(k).punto

            Select Case Cmin
                Case 1, 3
                    '== modificata stazione o punto
                    Dim VecchioValore, NuovoValore As String
                    VecchioValore = ""
                    NuovoValore = ""
                    '== modifico una sola volta stazione o punto
                    If k = Rmin Then
                        ' The new name is read and confirmed only on the first row of the range.
                        ' On later rows NuovoValore stays empty, so the block at the end of the
                        ' case writes nothing for them.
                        NuovoValore = frm_modificavalore.ValoreStringa
                        If Cmin = 1 Then
                            VecchioValore = FieldBook(stazione - 1).NomeStazione
                        Else
                            VecchioValore = FieldBook(stazione - 1).NomePunto(punto - 1)
                        End If
                        Dim trovato As Boolean
                        trovato = False
                        Dim c As Integer
                        Me.Cursor = Cursors.WaitCursor
                        ' Warns when the new name already exists in boxPoint. The search stops at
                        ' the first match, and the match turns the warning label red.
                        For c = 1 To boxPoint.Count
                            If NuovoValore = boxPoint(c - 1) Then
                                trovato = True
                                Exit For
                            End If
                        Next
                        Me.Cursor = Cursors.Default
                        '== chiedo se la modifica deve essere applicata a tutti
                        Dim frm_controllapunto As New frm_controllaNome
                        If trovato = True Then
                            frm_controllapunto.lbl_avviso.Text = MsgLoader.GetMsg(458) & " " & MsgLoader.GetMsg(40300)
                            frm_controllapunto.lbl_avviso.BackColor = Color.Red
                        Else
                            frm_controllapunto.lbl_avviso.Text = MsgLoader.GetMsg(40301)
                        End If
                        frm_controllapunto.txt_nomenuovo.Text = NuovoValore
                        frm_controllapunto.txt_nomevecchio.Text = VecchioValore
                        frm_controllapunto.ShowDialog()

                        '== annullato
                        If frm_controllapunto.Annulla = True Then
                            frm_controllapunto.Close()
                            frm_controllapunto.Dispose()
                            Exit Sub
                        End If

                        '== aggiorno in memoria per tutti i dati
                        If (frm_controllapunto.chk_assegnatuttestazioni.Checked Or frm_controllapunto.chk_assegnatuttiosservati.Checked) Then
                            '== flag scrive misure per scrivere la misure assegnate a tutte le stazioni o i punti
                            cambiatostazione = True
                            '== in esecuzione segnalo...devo attendere
                            Me.Cursor = Cursors.WaitCursor
                            ' The global rename covers every station in FieldBook: station names,
                            ' point names or both, as the two check boxes select. Only names
                            ' exactly equal to the old value are replaced.
                            Dim NumStazioni As Integer
                            ' If FieldBook is Nothing, reading Length throws. NumStazioni
                            ' then stays 0 and the loop below does nothing.
                            Try
                                NumStazioni = FieldBook.Length
                            Catch ex As Exception
                                ContaStazioni = 0
                            End Try
                            For j = 1 To NumStazioni
                                If frm_controllapunto.chk_assegnatuttestazioni.Checked = True Then
                                    If FieldBook(j - 1).NomeStazione = VecchioValore Then FieldBook(j - 1).NomeStazione = NuovoValore

                                End If
                                If frm_controllapunto.chk_assegnatuttiosservati.Checked = True Then
                                    Dim NumPunti As Integer
                                    Try
                                        ' A station with no point array gives zero points, so its
                                        ' inner loop is skipped instead of failing.
                                        NumPunti = FieldBook(j - 1).NomePunto.Length
                                    Catch ex As Exception
                                        NumPunti = 0
                                    End Try
                                    For i = 1 To NumPunti
                                        If FieldBook(j - 1).NomePunto(i - 1) = VecchioValore Then FieldBook(j - 1).NomePunto(i - 1) = NuovoValore
                                    Next
                                End If
                            Next
                            '== in esecuzione segnalo...devo attendere
                            Me.Cursor = Cursors.Default
                        End If
                        frm_controllapunto.Close()
                        frm_controllapunto.Dispose()
                    End If
                    ' Writes the confirmed name into the row's own station or point. This happens
                    ' even when the global rename has already changed it.
                    If NuovoValore <> "" Then
                        Select Case Cmin
                            Case 1
                                FieldBook(stazione - 1).NomeStazione = NuovoValore
                            Case 3
                                FieldBook(stazione - 1).NomePunto(punto - 1) = NuovoValore
                        End Select
                    End If
                ' Heights and info need no confirmation and are written to every row in the range.
                ' After the widening above, a station height reaches every row of the station.
                Case 2
                    FieldBook(stazione - 1).HsStazione = frm_modificavalore.ValoreNumerico
                Case 4
                    FieldBook(stazione - 1).HpPunto(punto - 1) = frm_modificavalore.ValoreNumerico
                Case 8
                    FieldBook(stazione - 1).InfoPunto(punto - 1) = frm_modificavalore.ValoreStringa
            End Select

        Next

        Me.Cursor = Cursors.WaitCursor
        ' Without a global rename only the rows Rmin..Rmax are redrawn and re-corrected. After a
        ' global rename the whole grid is rebuilt from FieldBook.
        If cambiatostazione = False Then
            Dim coloreoriginale As Color
            ' Rewrites each edited row from FieldBook. The row's background colour is read before
            ' ScriveInGriglia runs and restored afterwards. Out-of-tolerance and missing readings
            ' then override it.
            For k = Rmin To Rmax
                stazione = IndGriglia(k).stazione
                punto = IndGriglia(k).punto
                coloreoriginale = DataGridViewMisure.Rows(k).DefaultCellStyle.BackColor
                ScriveInGriglia(k + 1, Bianco, FieldBook(stazione - 1).NomeStazione, FieldBook(stazione - 1).HsStazione, FieldBook(stazione - 1).NomePunto(punto - 1), FieldBook(stazione - 1).HpPunto(punto - 1), FieldBook(stazione - 1).LOmedia(punto - 1), FieldBook(stazione - 1).LVmedia(punto - 1), FieldBook(stazione - 1).DTmedia(punto - 1), FieldBook(stazione - 1).InfoPunto(punto - 1))
                DataGridViewMisure.Rows(k).DefaultCellStyle.BackColor = coloreoriginale

                '== una lettura è fuori tolleranza se  attivopunto = -1
                If FieldBook(stazione - 1).AttivoPunto(punto - 1) = -1 Then DataGridViewMisure.Rows(k).DefaultCellStyle.BackColor = coloreErrori
                '== evidenzio misura mancante (attivo=-2)
                If FieldBook(stazione - 1).AttivoPunto(punto - 1) = -2 Then DataGridViewMisure.Rows(k).DefaultCellStyle.BackColor = System.Drawing.Color.Cyan
                ' Feeds the row's eccentricities, temperature, pressure, the edited heights and
                ' the elevations to CorreggeTutteMisure, together with the mean, corrected and
                ' calculation values of the three readings.
                CorreggeTutteMisure(FieldBook(stazione - 1).ECCtrasversale(punto - 1), FieldBook(stazione - 1).ECCorizzontale(punto - 1), FieldBook(stazione - 1).Temperatura(punto - 1), FieldBook(stazione - 1).Pressione(punto - 1), FieldBook(stazione - 1).HsStazione, FieldBook(stazione - 1).HpPunto(punto - 1), FieldBook(stazione - 1).CoordinateStazione.z, FieldBook(stazione - 1).CoordinatePunto(punto - 1).z, FieldBook(stazione - 1).LOmedia(punto - 1), FieldBook(stazione - 1).LOcorretta(punto - 1), FieldBook(stazione - 1).LOcalcolo(punto - 1), FieldBook(stazione - 1).LVmedia(punto - 1), FieldBook(stazione - 1).LVcorretta(punto - 1), FieldBook(stazione - 1).LVcalcolo(punto - 1), FieldBook(stazione - 1).DTmedia(punto - 1), FieldBook(stazione - 1).DTcorretta(punto - 1), FieldBook(stazione - 1).DTcalcolo(punto - 1), FieldBook(stazione - 1).DTorizzontale(punto - 1), FieldBook(stazione - 1).Dislivello(punto - 1), FieldBook(stazione - 1).CostantePrisma(punto - 1))
            Next

        Else
            ' Station or point names may have changed in rows outside the selection, so the whole
            ' grid is rebuilt.
            MetteLibrettoInGriglia()
        End If
        Me.Cursor = Cursors.Default
        frm_modificavalore.Close()
        frm_modificavalore.Dispose()
    End Sub
    ''' <summary>
    ''' Deletes lines without writing an undo snapshot first.
    ''' </summary>
    Private Sub ToolStripMenuItem9_Click(sender As Object, e As EventArgs)
        CancellaLinee()
    End Sub

    ''' <summary>
    ''' Writes an undo snapshot before deleting, so this deletion can be undone.
    ''' </summary>
    Private Sub ToolStripMenuItem11_Click_1(sender As Object, e As EventArgs)
        ScriveUndo()
        CancellaLinee()
    End Sub

    ''' <summary>
    ''' Each calculation entry refuses to open when no station is loaded and shows a warning
    ''' instead.
    ''' </summary>
    Private Sub PoligonaleToolStripMenuItem_Click(sender As Object, e As EventArgs)
        '== Calci trovati nel menu?
        If (ContaStazioni = 0) Then
            MessageBox.Show(MsgLoader.GetMsg(40097), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        '== calcola la poligonale aperta
        Dim frm_calcolipoligonale As New frm_CalcoliTopografici
        ' The string in TipoCalcolo selects the calculation that the shared frm_CalcoliTopografici
        ' form runs.
        frm_calcolipoligonale.TipoCalcolo = "poligonale"
        frm_calcolipoligonale.ThpTempDir = ThpTempDir
        frm_calcolipoligonale.NomeLibretto = NomeLibretto
        frm_calcolipoligonale.CartellaLavoroAttuale = CartellaLavoroAttuale
        frm_calcolipoligonale.lbl_istruz.Text = MsgLoader.GetMsg(40100)
        frm_calcolipoligonale.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs the detail calculation in frm_CalcoliTopografici. On success it records the produced
    ''' report, takes back the undo counter and start parameters, and rebuilds the point list.
    ''' </summary>
    Private Sub DettaglioToolStripMenuItem_Click(sender As Object, e As EventArgs)
        '== Calci trovati nel menu?
        If (ContaStazioni = 0) Then
            MessageBox.Show(MsgLoader.GetMsg(40097), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        '== calcolo di dettaglio
        Dim frm_calcolidettaglio As New frm_CalcoliTopografici
        frm_calcolidettaglio.TipoCalcolo = "dettaglio"
        frm_calcolidettaglio.ThpTempDir = ThpTempDir
        frm_calcolidettaglio.NomeLibretto = NomeLibretto
        frm_calcolidettaglio.ComeRappresento = ComeRappresento
        frm_calcolidettaglio.CartellaLavoroAttuale = CartellaLavoroAttuale
        frm_calcolidettaglio.lbl_istruz.Text = MsgLoader.GetMsg(40226)
        frm_calcolidettaglio.EsistonoMedie = EsistonoMedie
        frm_calcolidettaglio.OperazioneMenu = OperazioneMenu
        frm_calcolidettaglio.TestoMess = LabelMessaggio.Text

        '== le parti per le merge di Undo
        frm_calcolidettaglio.ContaUndo = ContaUndo
        ' The start azimuth, station, point and type go in here and come back after a finished
        ' calculation, so a second detail calculation can start from the last one.
        frm_calcolidettaglio.StartDetailAzimut = StartDetailAzimut
        frm_calcolidettaglio.StartDetailStation = StartDetailStation
        frm_calcolidettaglio.StartDetailPoint = StartDetailPoint
        frm_calcolidettaglio.StartDetailType = StartDetailType

        '== compongono info libretto
        Dim separatore As String
        separatore = Chr(1)
        ' Joins the header fields into one string separated by Chr(1). The report list is appended
        ' as the last field.
        frm_calcolidettaglio.StriIntest = txt_NomeLibretto.Text & separatore & txt_dataStampa.Text & separatore & txt_località.Text & separatore & txt_operatore.Text & separatore & txt_strumento.Text & separatore & txt_serialnumber.Text & separatore & txt_descrizione.Text & separatore & txt_Nota1.Text & separatore & txt_nota2.Text & separatore & txt_nota3.Text & separatore & txt_nota4.Text & separatore & txt_nota5.Text & separatore & txt_nota6.Text & separatore & txt_nota7.Text & separatore & AllReport

        frm_calcolidettaglio.ShowDialog()
        If frm_calcolidettaglio.Annulla = True Then
            frm_calcolidettaglio.Close()
            frm_calcolidettaglio.Dispose()
            Exit Sub
        End If

        '== Dettaglio ricevuto: leggo Report

        Try
            ' A missing report name gives an empty string, and then no report is recorded.
            NomeReportDettaglio = frm_calcolidettaglio.NomeReport.Trim
        Catch
            NomeReportDettaglio = ""
        End Try
        '== ricavo ListaReport relativa
        If NomeReportDettaglio <> "" Then
            '== protezione...controllo che non sia finita in tmp
            If InStr(NomeReportDettaglio.ToLower, Path.GetTempPath.ToLower) <> 0 Then
                ' Report names under the system temp folder are dropped and never stored.
                NomeReportDettaglio = ""
            End If
            If NomeReportDettaglio <> "" Then

                '== controllo se nella  stessa cartella lavoro--memorizzo in relativo

                ContaReport += 1
                ' ListaReport grows by one slot for each accepted report, and ContaReport keeps
                ' its count.
                ReDim Preserve ListaReport(ContaReport - 1)
                ' Stores the name relative to the work folder by removing that folder from the
                ' lowercased path. Example: work folder W\ and report W\r.txt give "r.txt".
                ' AllReport gets the same name followed by "|".
                ListaReport(ContaReport - 1) = Replace(NomeReportDettaglio.ToLower, CartellaLavoroAttuale.ToLower, "")
                AllReport += ListaReport(ContaReport - 1) & "|"
            End If
        End If

        ' Only a completed calculation updates the data. A closed dialog without completion keeps
        ' only any report that was recorded.
        If frm_calcolidettaglio.CalcoloDettaglioFine = True Then
            '== aggiorno contaundo (serve caso di più calcoli dettaglio....a Merge da reinizializzare)
            ContaUndo = frm_calcolidettaglio.ContaUndo
            ' UndoCalcolo marks the undo count reached by the calculation.
            UndoCalcolo = ContaUndo
            CalcoloEseguito = True
            '== in esecuzione segnalo...devo attendere
            Me.Cursor = Cursors.WaitCursor
            ' Order matters here: points are taken from the field book, then averaged, then the
            ' averaged list is drawn in the point grid.
            ConsegnaPuntiDaLibretto()
            MediaPunti()
            ScriveInGrigliaPunti()

            '== in esecuzione segnalo...devo attendere
            Me.Cursor = Cursors.Default
            LabelMessaggio.Text = MsgLoader.GetMsg(40098)
            LabelMessaggio.Visible = True
            LabelMessaggio.Text = MsgLoader.GetMsg(40197)
            '== messaggio per salva ma resta sempre in modalità inserisceinlavoro

            OperazioneMenu = "inserisceinlavoro"
            ' The form stays in "inserisceinlavoro" mode with the point undo counter reset to
            ' zero.
            ContaUndoPoint = 0
            '== i retrieve dei parametri iniziali:
            StartDetailAzimut = frm_calcolidettaglio.StartDetailAzimut
            StartDetailStation = frm_calcolidettaglio.StartDetailStation
            StartDetailPoint = frm_calcolidettaglio.StartDetailPoint
            StartDetailType = frm_calcolidettaglio.StartDetailType
        End If
        frm_calcolidettaglio.Close()
        frm_calcolidettaglio.Dispose()

    End Sub


    Private Sub CalcoliVariToolStripMenuItem_Click(sender As Object, e As EventArgs)
        '== Calci trovati nel menu?
        If (ContaStazioni = 0) Then
            MessageBox.Show(MsgLoader.GetMsg(40097), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        '== calcoli vari
        Dim frm_calcolivari As New frm_CalcoliTopografici
        frm_calcolivari.TipoCalcolo = "calcolivari"
        frm_calcolivari.lbl_istruz.Text = MsgLoader.GetMsg(40102)
        frm_calcolivari.ShowDialog()
    End Sub

    Private Sub CalcolaReteToolStripMenuItem_Click(sender As Object, e As EventArgs)
        '== Calci trovati nel menu?
        If (ContaStazioni = 0) Then
            MessageBox.Show(MsgLoader.GetMsg(40097), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        '== calcola la Rete
        Dim frm_calcolirete As New frm_CalcoliTopografici
        frm_calcolirete.TipoCalcolo = "rete"
        frm_calcolirete.lbl_istruz.Text = MsgLoader.GetMsg(40103)
        frm_calcolirete.ShowDialog()
    End Sub

    Private Sub CalcolaMedieToolStripMenuItem_Click(sender As Object, e As EventArgs)

        '== apri il pannello per definire le opzioni di calcolo delle medie: opzioni: tollerenza, libretto o punti...
        OperazioneMenu = "calcolamedie"
        ' Opens the averaging options panel with the field-book and point choices disabled. The
        ' averaging itself is started from the panel.
        PanelParametri.Visible = True
        rbt_Libretto.Enabled = False
        rbt_Punti.Enabled = False
        PanelParametri.BringToFront()

    End Sub

    Private Sub PanelParametri_Paint(sender As Object, e As PaintEventArgs)

    End Sub
    Private Sub PictureBoxUndo_Click(sender As Object, e As EventArgs)
        ' With no undo snapshots there is nothing to restore, and no message is shown.
        If ContaUndo = 0 Then Exit Sub
        '== in esecuzione segnalo...devo attendere
        Me.Cursor = Cursors.WaitCursor
        leggeUndo()
        Me.Cursor = Cursors.Default
        MessageBox.Show(MsgLoader.GetMsg(40215), MsgLoader.GetMsg(11542), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub
    Private Sub LeggeDaFileToolStripMenuItem_Click(sender As Object, e As EventArgs)

        '== seleziona un file ed importa come nuovi punti noti nel libretto
        Dim frm_importafile As New ArchPunti.frmImpFileTesto
        ' "filepunti" asks the import dialog for a known-points file. The dialog returns the file
        ' name and the separator chosen by the user.
        frm_importafile.InputCosa = "filepunti"
        frm_importafile.CartellaLavoroAttuale = CartellaLavoroAttuale
        frm_importafile.ShowDialog()
        '== è annullato
        If frm_importafile.Annulla = True Then
            frm_importafile.Close()
            frm_importafile.Dispose()
            Exit Sub
        End If
        Dim FileDaCaricare, Separatore As String
        FileDaCaricare = frm_importafile.FileTesto
        Separatore = frm_importafile.Separatore

        ' The dialog is disposed before loading. The file name and separator are copied out first.
        frm_importafile.Close()
        frm_importafile.Dispose()

        CaricaPuntiNotiDaFile(FileDaCaricare, Separatore)
    End Sub
    Private Sub LeggeDaLavoroPresenteToolStripMenuItem_Click(sender As Object, e As EventArgs)

        '== carica punti noti se ha trovato il file dei punti del lavoro
        Dim NomeFile As String
        ' Loads the job's known points from TopoPointJob.tmp in ThpTempDir, whose fields are
        ' separated by Chr(1). A missing file only gives a warning.
        NomeFile = ThpTempDir & "\" & "TopoPointJob.tmp"
        If File.Exists(NomeFile) Then
            CaricaPuntiNotiDaFile(NomeFile, Chr(1))
        Else
            MessageBox.Show(MsgLoader.GetMsg(40216), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub
    ''' <summary>
    ''' Deletes the same TopoPointJob.tmp. A missing file is skipped, and deletion errors are
    ''' ignored.
    ''' </summary>
    Public Sub CancellaFilePuntitopoServizio()
        Dim NomeFile As String
        Try
            NomeFile = ThpTempDir & "\" & "TopoPointJob.tmp"
            If File.Exists(NomeFile) Then File.Delete(NomeFile)
        Catch ex As Exception
            '== ignoro eventuale errore di cancellazione
        End Try
    End Sub
    ''' <summary>
    ''' Removes the known-point status from the field book: station and point type 2 becomes 0. An
    ''' undo snapshot is written first.
    ''' </summary>
    Private Sub AnnullaPuntiNotiToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ScriveUndo()
        Dim i, j As Integer
        For j = 1 To FieldBook.Length
            '== stazione lasciata data
            If FieldBook(j - 1).TipoStazione = 2 Then
                FieldBook(j - 1).TipoStazione = 0
            End If
            '== punti tolti da nota a lasciati
            For i = 1 To FieldBook(j - 1).NomePunto.Length
                If FieldBook(j - 1).TipoPunto(i - 1) = 2 Then
                    FieldBook(j - 1).TipoPunto(i - 1) = 0
                End If
            Next
        Next
        MessageBox.Show(MsgLoader.GetMsg(40200), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' InPuntiNoti is cleared once every type 2 entry is reset.
        InPuntiNoti = False

    End Sub

    ''' <summary>
    ''' Opens the coordinate dialog for the clicked point row. It can delete the point or store
    ''' edited values, and then redraws the point grid.
    ''' </summary>
    Private Sub DataGridViewPunti_CellClick(sender As Object, e As DataGridViewCellEventArgs)

        Dim riga, colonna As Integer
        Dim contapunti_elencati As Integer

        riga = e.RowIndex
        colonna = e.ColumnIndex

        '== nuovi codici dialog per aggiungere il punto nel libretto
        contapunti_elencati = 0
        ' The grid lists only CoordP entries with Tipo above -10, so the row index is matched by
        ' counting those. Example: Tipo values 0, -10, 0 put CoordP(2) on grid row 1.
        For i = 1 To ContaPunti
            '== è un valido punto della griglia
            If CoordP(i - 1).Tipo > -10 Then
                contapunti_elencati += 1
                If riga = contapunti_elencati - 1 Then

                    Dim dialog_aggiuntapunto As New frm_ModificaCoordinate
                    dialog_aggiuntapunto.Dadove = ""
                    dialog_aggiuntapunto.txt_nome_punto.Text = CoordP(i - 1).Nome
                    dialog_aggiuntapunto.txt_coord_x.Text = MyOutFormat(CoordP(i - 1).Cx, Dec_Coord, 0)
                    dialog_aggiuntapunto.txt_coord_y.Text = MyOutFormat(CoordP(i - 1).Cy, Dec_Coord, 0)
                    dialog_aggiuntapunto.txt_coord_z.Text = MyOutFormat(CoordP(i - 1).Cz, Dec_Quota, 0)
                    dialog_aggiuntapunto.txt_info.Text = CoordP(i - 1).Info

                    dialog_aggiuntapunto.ShowDialog()
                    If dialog_aggiuntapunto.Annulla = True Then
                        dialog_aggiuntapunto.Close()
                        dialog_aggiuntapunto.Dispose()
                        Exit Sub
                    End If

                    '== segna punto come da cancella
                    If dialog_aggiuntapunto.CancellaPunto = True Then
                        ScriveUndo()
                        ' An empty name marks the point as deleted. The averages are recomputed
                        ' and the grid is redrawn.
                        CoordP(i - 1).Nome = "" '== indica da cancellare

                        '== ricalcolo le medie...potrebbe essere che: (1)  punto superstite
                        '== sia un punto recuperato non usato nelle medie
                        RicalcolaMediaPunti()

                        ScriveInGrigliaPunti()
                        dialog_aggiuntapunto.Close()
                        dialog_aggiuntapunto.Dispose()
                        Exit Sub
                    End If

                    '== verifica modifiche a punto
                    If dialog_aggiuntapunto.txt_nome_punto.Text.Trim <> DataGridViewPunti.Rows(contapunti_elencati - 1).Cells(1).Value _
        Or dialog_aggiuntapunto.txt_coord_x.Text.Trim <> DataGridViewPunti.Rows(contapunti_elencati - 1).Cells(2).Value _
        Or dialog_aggiuntapunto.txt_coord_y.Text.Trim <> DataGridViewPunti.Rows(contapunti_elencati - 1).Cells(3).Value _
        Or dialog_aggiuntapunto.txt_coord_z.Text.Trim <> DataGridViewPunti.Rows(contapunti_elencati - 1).Cells(4).Value _
        Or dialog_aggiuntapunto.txt_info.Text.Trim <> DataGridViewPunti.Rows(contapunti_elencati - 1).Cells(5).Value Then

                        ' The undo snapshot and recalculation happen only when at least one
                        ' trimmed field differs from the text shown in its grid cell. An unchanged
                        ' dialog does nothing.
                        ScriveUndo()
                        '== memorizza i nuovi parametri inserita nel punto
                        CoordP(i - 1).Nome = dialog_aggiuntapunto.txt_nome_punto.Text
                        ' Commas become dots because Val reads only a dot as the decimal
                        ' separator. Text that does not start with a number gives 0.
                        CoordP(i - 1).Cx = Val(dialog_aggiuntapunto.txt_coord_x.Text.Trim.Replace(",", "."))
                        CoordP(i - 1).Cy = Val(dialog_aggiuntapunto.txt_coord_y.Text.Trim.Replace(",", "."))
                        CoordP(i - 1).Cz = Val(dialog_aggiuntapunto.txt_coord_z.Text.Trim.Replace(",", "."))
                        CoordP(i - 1).Info = dialog_aggiuntapunto.txt_info.Text
                        '== ricalcolo le medie e punti supererrore
                        RicalcolaMediaPunti()
                        ScriveInGrigliaPunti()
                        dialog_aggiuntapunto.Close()
                        dialog_aggiuntapunto.Dispose()
                        Exit Sub

                    End If


                End If
            End If
        Next

    End Sub

    Private Sub btn_sel_font_Click(sender As Object, e As EventArgs)

        ' Shows the chosen font name in its own face. A font that cannot be created leaves a
        ' warning instead.
        Dim font_dialog As New FontDialog

        If font_dialog.ShowDialog() = DialogResult.OK Then
            Try
                lbl_font.Text = font_dialog.Font.Name
                ' The size is passed as the string "10" and converted to a number by Visual
                ' Basic's implicit conversion.
                lbl_font.Font = New Font(font_dialog.Font.Name, "10")
            Catch ex As Exception
                MessageBox.Show(MsgLoader.GetMsg(10306), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
        font_dialog.Dispose()
    End Sub

    Private Sub CheckBoxSfericitàDistanze_CheckedChanged(sender As Object, e As EventArgs)
        ' The sea-level and mean-elevation choices, and the mean-elevation box, are enabled only
        ' while the sphericity correction is checked.
        RadioButtonLivelloMare.Enabled = CheckBoxSfericitàDistanze.Checked
        RadioButtonQuotaMedia.Enabled = CheckBoxSfericitàDistanze.Checked
        TextBoxQuotaMedia.Enabled = CheckBoxSfericitàDistanze.Checked
    End Sub

    Private Sub btnIndietro_Click(sender As Object, e As EventArgs)
        ' Closes the advanced panel and enables again the buttons and menu that it blocks.
        PanelAdvanced.Visible = False
        btnAvanti.Enabled = True
        btnAnnulla.Enabled = True
        LibrettoMisureToolStripMenuItem.Enabled = True
        btnSelFile.Enabled = True
    End Sub

    Private Sub PanelSfericità_Paint(sender As Object, e As PaintEventArgs)

    End Sub


    Private Sub listRappresentazioneAngolare_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Noclick suppresses the handler while the list is set from code. Picking the current
        ' representation changes nothing.
        If Noclick = True Then Exit Sub
        RappresentazioneAngolare = listRappresentazioneAngolare.Text
        If RappresentazioneAngolare = RappresentazioneAngolarePrecedente Then Exit Sub
        Dim punti As String
        punti = ""
        Dim tollLO, tollLV As Double
        Try
            ' Commas become dots before Val. Text that cannot be read gives a tolerance of 0.
            tollLO = Val(Replace(TextBoxTolleranzaLO.Text, ",", "."))
            tollLV = Val(Replace(TextBoxTolleranzaLV.Text, ",", "."))
        Catch ex As Exception

        End Try

        Dim Local_decCoordP As String = Dec_LO
        Dim Local_decPuntiNoti As String = Dec_LV

        ' The first list item is gon. The tolerances are converted from seconds, since 324000
        ' seconds make 90 degrees, or 100 gon. Example: 324" gives 324/324000*100 = 0.1 g.
        If RappresentazioneAngolare = listRappresentazioneAngolare.Items(0) Then
            punti = "(g)"

            '== tasforma per 100 in gon
            tollLO = tollLO / 324000 * 100
            tollLV = tollLV / 324000 * 100
            ComeRappresento = 0

            Local_decCoordP = Dec_LO
            Local_decPuntiNoti = Dec_LV


        Else
            ' Any other item means sexagesimal. Gon go back to seconds through the same ratio: 0.1
            ' g gives 0.1*3600*90/100 = 324".
            punti = "("")"

            '== trasforma in secondi
            tollLO = tollLO * 3600 * 90 / 100
            tollLV = tollLV * 3600 * 90 / 100
            '== sessadecimale
            ComeRappresento = 1

            ' Seconds are shown with Dec_Sec decimals for both tolerances, while gon use the LO
            ' and LV decimal settings.
            Local_decCoordP = Dec_Sec
            Local_decPuntiNoti = Dec_Sec
        End If

        lblTollLO.Text = MsgLoader.GetMsg(40068) & " " & punti
        lblTollLV.Text = MsgLoader.GetMsg(40069) & " " & punti
        ' The converted tolerances are written back, and the current representation becomes the
        ' one to compare against next time.
        TextBoxTolleranzaLO.Text = MyOutFormat(tollLO, Local_decCoordP, 0)
        TextBoxTolleranzaLV.Text = MyOutFormat(tollLV, Local_decPuntiNoti, 0)
        '== segnalo per scattare ricalcolo libretto
        RappresentazioneAngolarePrecedente = RappresentazioneAngolare
    End Sub

    Private Sub LibrettoMisureToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Imports from the given device through UsbClass. The resulting work file is returned in
    ''' FileLavoro and the work folder is taken over from the class.
    ''' </summary>
    Sub USBtest(ByVal Periferica As String, ByRef FileLavoro As String)
        Dim Libro As String
        Try
            ' FileLavoro is emptied first. If the import throws, the exception is swallowed and
            ' the caller may get an empty name.
            FileLavoro = ""
            Dim usb As New UsbClass
            usb.CartellaLavoroAttuale = CartellaLavoroAttuale
            usb.TipoImportazione = Periferica
            usb.CartellaFoto = CartellaFoto
            usb.CartellaDB = CartellaDB
            usb.usb(Periferica, FileLavoro)
            Libro = FileLavoro

            txt_file.Text = FileLavoro
            '== memorizzo cartella lavoro attuale e apro cartella libretto
            CartellaLavoroAttuale = usb.CartellaLavoroAttuale
            usb.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes the out-of-tolerance panel and enables again the controls that btn_fuoriTolleranza
    ''' disabled.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs)
        btnAvanti.Enabled = True
        btnAnnulla.Enabled = True
        btnSelFile.Enabled = True
        PictureBoxUndo.Enabled = True
        PanelMisureFuoriTolleranza.Visible = False
        btn_fuoriTolleranza.Enabled = True
    End Sub
    ''' <summary>
    ''' Lists the contaFt out-of-tolerance readings in a panel and disables the main buttons and
    ''' undo while the panel is open.
    ''' </summary>
    Private Sub btn_fuoriTolleranza_Click(sender As Object, e As EventArgs)
        btnAvanti.Enabled = False
        btnAnnulla.Enabled = False
        btnSelFile.Enabled = False
        PictureBoxUndo.Enabled = False
        Dim stringafuoritollerenza As String
        ListBoxElencoFuoritolleranza.Items.Clear()
        For I = 1 To contaFt
            stringafuoritollerenza = LettureFuoriTolleranza(I - 1).Stazione & " "
            ' An order number of 0 is shown as two blank spaces, any other value as "(n)". The
            ' station and point names are padded to 10 characters to line up the columns.
            If LettureFuoriTolleranza(I - 1).NumeroOrdine = 0 Then
                stringafuoritollerenza += "  "
            Else
                stringafuoritollerenza += "(" & LettureFuoriTolleranza(I - 1).NumeroOrdine.ToString & ")"
            End If
            stringafuoritollerenza = MsgLoader.GetMsg(1557) & " " & stringafuoritollerenza.PadRight(10) & " " & MsgLoader.GetMsg(10549) & " " & LettureFuoriTolleranza(I - 1).Punto.PadRight(10) & " "
            ' Type 0 shows two labels joined by "/", and type 1 shows a single label. Any other
            ' type gets no label.
            Select Case LettureFuoriTolleranza(I - 1).TipoMisura
                Case 0
                    stringafuoritollerenza += MsgLoader.GetMsg(40083) & "/" & MsgLoader.GetMsg(40084)
                Case 1
                    stringafuoritollerenza += MsgLoader.GetMsg(40258)
            End Select
            ListBoxElencoFuoritolleranza.Items.Add(stringafuoritollerenza)
        Next
        PanelMisureFuoriTolleranza.Visible = True
        PanelMisureFuoriTolleranza.BringToFront()
        btn_fuoriTolleranza.Enabled = False
    End Sub

End Class
