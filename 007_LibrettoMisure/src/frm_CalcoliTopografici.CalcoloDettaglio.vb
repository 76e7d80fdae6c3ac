Imports System.IO
Imports AppShared
Imports RefSystemDatum
Imports LibrettoMisure.VarGlobal

Partial Public Class frm_CalcoliTopografici

    ''' <summary>
    ''' Numero della fotografia del libretto scritta all'inizio del calcolo di dettaglio; 0 se il
    ''' calcolo non ha ancora cambiato il libretto.
    ''' </summary>
    Dim UndoDettaglio As Integer

    ''' <summary>
    ''' Mostra i parametri di lavoro con cui si calcola.
    ''' </summary>
    Private Sub PictureBoxParametriLibretto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Testo As String
        ' Only the two angular tolerances are marked with " g". Each value is formatted with the
        ' decimal setting of its own kind of measure.
        Testo = MsgLoader.GetMsg(40068) & ": " & MyOutFormat(TolleranzaLO, Dec_LO, 0) & " g" & vbNewLine & _
                MsgLoader.GetMsg(40069) & ": " & MyOutFormat(TolleranzaLV, Dec_LV, 0) & " g" & vbNewLine & _
                MsgLoader.GetMsg(40015) & ": " & MyOutFormat(TolleranzaDT, Dec_DT, 0) & vbNewLine & _
                MsgLoader.GetMsg(40014) & ": " & MyOutFormat(TolleranzaEN, Dec_Coord, 0) & vbNewLine & _
                MsgLoader.GetMsg(40013) & ": " & MyOutFormat(TolleranzaQt, Dec_Quota, 0) & vbNewLine & _
                MsgLoader.GetMsg(40035) & ": " & MyOutFormat(RifrazioneAtmosferica, "0.00", 0) & vbNewLine & _
                MsgLoader.GetMsg(40040) & ": " & NomeEllissoide
        ' The information is only shown; none of the parameters is changed here.
        MessageBox.Show(Testo, MsgLoader.GetMsg(40211), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Calcolo di dettaglio (celerimensura) delle stazioni in lista. Una stazione si calcola
    ''' quando ha coordinate (nota, di tipo 2, o battuta da una stazione già calcolata) e un
    ''' orientamento: la media di azimut meno lettura sui punti noti che batte. Senza alcuna
    ''' stazione nota si parte dalla stazione di partenza (StartDetailStation, se in lista, o la
    ''' prima) con le sue coordinate e l'azimut StartDetailAzimut sul punto StartDetailPoint, o le
    ''' letture prese come azimut. Le stazioni si ripassano finché se ne aggiunge qualcuna; i punti
    ''' calcolati diventano di tipo 1 e il report va in reportDetail.prt.
    ''' </summary>
    Sub Calcolo_Dettaglio()
        Dim NumStaz As Integer
        ' Reading Length of an unallocated FieldBook throws. That case counts as an empty field
        ' book, and the method returns before taking a snapshot or touching any control.
        Try
            NumStaz = FieldBook.Length
        Catch ex As Exception
            NumStaz = 0
        End Try
        If NumStaz = 0 Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        'la fotografia del libretto prima del calcolo permette a leggeUndo di tornare indietro
        ScriveUndo()
        ' The snapshot number is read from ContaUndo right after ScriveUndo. leggeUndo builds the
        ' FieldBookUndo file name from it and sets ContaUndo back to one less.
        UndoDettaglio = ContaUndo
        CalcoloDettaglioFine = False
        AbilitaCalcoloStazioni()
        AnnullaPuntiCalcolati()
        lst_nonCalcolate.Items.Clear()

        Dim Stazioni As New List(Of Integer)
        ' Items hold 1-based FieldBook indices as text, and Val reads their leading number. The
        ' list order is the order in which stations are tried in each pass.
        For k As Integer = 1 To lst_verticiIndirizzi.Items.Count
            Stazioni.Add(CInt(Val(lst_verticiIndirizzi.Items.Item(k - 1))))
        Next

        'punti noti: stazioni e punti di tipo 2
        Dim Noti As New Dictionary(Of String, co3d)
        For i As Integer = 1 To NumStaz
            ' Only the first occurrence of a name is kept, so a type 2 name repeated in the book
            ' takes its coordinates from its earliest record, stations before their own points.
            If FieldBook(i - 1).NomeStazione <> "" And FieldBook(i - 1).TipoStazione = 2 And Not Noti.ContainsKey(FieldBook(i - 1).NomeStazione) Then
                Noti.Add(FieldBook(i - 1).NomeStazione, FieldBook(i - 1).CoordinateStazione)
            End If
            ' A station without shots has NomePunto Nothing; reading Length on it would throw.
            If FieldBook(i - 1).NomePunto Is Nothing Then Continue For
            For j As Integer = 1 To FieldBook(i - 1).NomePunto.Length
                If FieldBook(i - 1).NomePunto(j - 1) <> "" And FieldBook(i - 1).TipoPunto(j - 1) = 2 And Not Noti.ContainsKey(FieldBook(i - 1).NomePunto(j - 1)) Then
                    Noti.Add(FieldBook(i - 1).NomePunto(j - 1), FieldBook(i - 1).CoordinatePunto(j - 1))
                End If
            Next
        Next

        'senza stazioni note il calcolo parte dalla stazione di partenza
        Dim Partenza As Integer = 0
        Dim OrientamentoPartenza As Double = 0
        Dim ConNoti As Boolean = False
        For Each s As Integer In Stazioni
            If Noti.ContainsKey(FieldBook(s - 1).NomeStazione) Then ConNoti = True
        Next
        If Not ConNoti Then
            If Stazioni.Contains(StartDetailStation) Then Partenza = StartDetailStation Else Partenza = Stazioni(0)
            ' The start station's own recorded coordinates are taken as known even when it is not
            ' type 2, so the first pass can calculate it.
            Noti(FieldBook(Partenza - 1).NomeStazione) = FieldBook(Partenza - 1).CoordinateStazione
            Try
                ' The orientation is the given azimuth minus the reading on the reference point:
                ' azimuth 100 g with reading 30 g gives 70 g. A reading of -1 or less is not
                ' usable. An index past the station's readings throws, and that is handled like
                ' having no reference point: orientation 0, so the readings act as azimuths.
                If StartDetailPoint > 0 AndAlso FieldBook(Partenza - 1).LOcalcolo(StartDetailPoint - 1) > -1 Then
                    OrientamentoPartenza = StartDetailAzimut - FieldBook(Partenza - 1).LOcalcolo(StartDetailPoint - 1)
                Else
                    StartDetailPoint = 0
                    StartDetailAzimut = 0
                End If
            Catch ex As Exception
                StartDetailPoint = 0
                StartDetailAzimut = 0
            End Try
            ' StartDetailType records how the calculation was seeded: 1 from the start station, 0
            ' from known stations.
            StartDetailStation = Partenza
            StartDetailType = 1
        Else
            StartDetailType = 0
        End If

        ReDim ListaOrientamenti(NumStaz - 1)
        ctListaCalcolate = 0
        ' Indexed like FieldBook, so that in each pass every station is calculated at most once.
        Dim Calcolata(NumStaz - 1) As Boolean
        Dim PrimoPunto As Boolean = True
        RigheTab = 3
        ' The table body goes to reportDetail_2.prt first. The header file _1 is written after the
        ' loop, and FormaFileTabella is then called.
        myStream = New StreamWriter(ThpTempDir & "\reportDetail_2.prt")

        ' Passes repeat while the last pass calculated a station. With the list order B, A and
        ' only A known, pass 1 skips B, then calculates A, whose shot on B adds B to Noti. Pass 2
        ' calculates B, and pass 3 finds nothing and stops.
        Dim Avanti As Boolean = True
        Do While Avanti
            Avanti = False
            For Each s As Integer In Stazioni
                If Calcolata(s - 1) Then Continue For
                Dim NomeS As String = FieldBook(s - 1).NomeStazione
                If Not Noti.ContainsKey(NomeS) Then Continue For
                Dim Cs As co3d = Noti(NomeS)
                Dim NumPunt As Integer
                Try
                    NumPunt = FieldBook(s - 1).NomePunto.Length
                Catch ex As Exception
                    NumPunt = 0
                End Try

                'orientamento: azimut meno lettura su ogni punto noto battuto
                Dim Orienta As Ori
                Orienta.Stazione = NomeS
                Orienta.ct = 0
                Dim Rif, Somma As Double
                For j As Integer = 1 To NumPunt
                    Dim NomeP As String = FieldBook(s - 1).NomePunto(j - 1)
                    ' Points that give no orientation are skipped: an empty name, the station
                    ' itself, a point with AttivoPunto -10 or less, and a reading of -1 or less.
                    If NomeP = "" Or NomeP = NomeS Or FieldBook(s - 1).AttivoPunto(j - 1) <= -10 Or FieldBook(s - 1).LOcalcolo(j - 1) <= -1 Then Continue For
                    If Not Noti.ContainsKey(NomeP) Then Continue For
                    Dim DX As Double = Noti(NomeP).x - Cs.x
                    Dim DY As Double = Noti(NomeP).y - Cs.y
                    ' A known point at the station's own position has no direction.
                    If DX = 0 And DY = 0 Then Continue For
                    Dim Az As Double
                    Geodesia.ThDir(Az, DX, DY)
                    If Az < 0.0# Then Az += 2 * Math.PI
                    ' The direction from ThDir is in radians, as the 200/π conversion to gon
                    ' shows, and the reading is subtracted from it. Direction 50 g with reading
                    ' 380 g gives -330, which +400 turns into 70 g.
                    Dim Th As Double = Az * 200.0# / Math.PI - FieldBook(s - 1).LOcalcolo(j - 1)
                    If Th < 0 Then Th += 400
                    Orienta.ct += 1
                    ReDim Preserve Orienta.Punto(Orienta.ct - 1)
                    ReDim Preserve Orienta.Th(Orienta.ct - 1)
                    ReDim Preserve Orienta.Da(Orienta.ct - 1)
                    Orienta.Punto(Orienta.ct - 1) = NomeP
                    Orienta.Th(Orienta.ct - 1) = Th
                    If Orienta.ct = 1 Then Rif = Th
                    Somma += ScartoCentesimale(Th - Rif)
                Next
                Dim Orientamento As Double
                If Orienta.ct > 0 Then
                    Orientamento = Rif + Somma / Orienta.ct
                    For k As Integer = 1 To Orienta.ct
                        ' Da keeps each point's residual from the mean for the orientation table.
                        Orienta.Da(k - 1) = ScartoCentesimale(Orienta.Th(k - 1) - Orientamento)
                    Next
                ElseIf s = Partenza Then
                    Orientamento = OrientamentoPartenza
                Else
                    Continue For
                End If
                If Orientamento < 0 Then Orientamento += 400
                If Orientamento >= 400 Then Orientamento -= 400
                ListaOrientamenti(s - 1) = Orienta
                Calcolata(s - 1) = True
                Avanti = True
                ctListaCalcolate += 1
                ReDim Preserve ListaCalcolate(ctListaCalcolate - 1)
                ListaCalcolate(ctListaCalcolate - 1) = s

                FieldBook(s - 1).CoordinateStazione = Cs
                ' The coordinates may come from a point shot from another station, so they are
                ' written back into the station record. A type 2 station keeps its type, and any
                ' other station becomes type 1.
                If FieldBook(s - 1).TipoStazione <> 2 Then FieldBook(s - 1).TipoStazione = 1
                AggiornaEstremi(Cs, PrimoPunto)
                AggiungeTabellaStazione(s, Cs.x, Cs.y, Cs.z)
                ' The orientation table is written only when two or more points were averaged.
                If Orienta.ct > 1 Then AggiungeTabellaOrientamenti(s, Orientamento)
                AggiungeTestaPunto()

                'punti battuti
                For j As Integer = 1 To NumPunt
                    Dim NomeP As String = FieldBook(s - 1).NomePunto(j - 1)
                    ' Shots without a positive horizontal distance are also skipped.
                    If NomeP = "" Or FieldBook(s - 1).AttivoPunto(j - 1) <= -10 Or FieldBook(s - 1).LOcalcolo(j - 1) <= -1 Or FieldBook(s - 1).DTorizzontale(j - 1) <= 0 Then Continue For
                    Dim Azimut As Double = Orientamento + FieldBook(s - 1).LOcalcolo(j - 1)
                    If Azimut >= 400 Then Azimut -= 400
                    Dim Sez As Double = Azimut * Math.PI / 200.0#
                    Dim Punto As co3d
                    Punto.x = Cs.x + FieldBook(s - 1).DTorizzontale(j - 1) * Math.Sin(Sez)
                    ' Polar coordinates with the azimuth from north: x = DT·sin, y = DT·cos.
                    ' Orientation 70 g with reading 30 g gives azimuth 100 g, so a 10 m distance
                    ' adds 10 to x and about 0 to y.
                    Punto.y = Cs.y + FieldBook(s - 1).DTorizzontale(j - 1) * Math.Cos(Sez)
                    Punto.z = FieldBook(s - 1).CoordinatePunto(j - 1).z
                    ' The height in the record is kept unless height calculation is checked and
                    ' the height difference is not ValoreDaScartare.
                    If cbx_calcolaQuote.Checked And FieldBook(s - 1).Dislivello(j - 1) <> ValoreDaScartare Then Punto.z = Cs.z + FieldBook(s - 1).Dislivello(j - 1)
                    ' A type 2 point keeps its given coordinates in the book. Its name is already
                    ' in Noti, so the computed position is used only for the report and the
                    ' extremes.
                    If FieldBook(s - 1).TipoPunto(j - 1) <> 2 Then
                        FieldBook(s - 1).CoordinatePunto(j - 1) = Punto
                        FieldBook(s - 1).TipoPunto(j - 1) = 1
                    End If
                    'un punto battuto che è anche stazione le dà le coordinate
                    If Not Noti.ContainsKey(NomeP) Then Noti.Add(NomeP, Punto)
                    AggiornaEstremi(Punto, PrimoPunto)

                    RigheTab += 1
                    ' The columns are, in order: name, azimuth, horizontal distance, x, y, z and
                    ' the first 10 characters of the point info.
                    Dim Cella() As String = {NomeP, "", MyOutFormat(FieldBook(s - 1).DTorizzontale(j - 1), Dec_DT, 0), MyOutFormat(Punto.x, Dec_Coord, 0), _
                                            MyOutFormat(Punto.y, Dec_Coord, 0), MyOutFormat(Punto.z, Dec_Quota, 0), Mid(FieldBook(s - 1).InfoPunto(j - 1), 1, 10)}
                    ' With 0 the azimuth is written in gon with Dec_LO decimals; any other value
                    ' writes it as sexagesimal text.
                    If ComeRappresento = 0 Then
                        Cella(1) = MyOutFormat(Azimut, Dec_LO, 0)
                    Else
                        ConverteInSessagesimale(Azimut, Dec_Sec, Cella(1))
                    End If
                    For c As Integer = 1 To Cella.Length
                        ' Each cell takes four lines, the command, row, column and text, which is
                        ' the CELLTEXT layout ShowEditor reads back.
                        myStream.WriteLine("CELLTEXT")
                        myStream.WriteLine(RigheTab.ToString)
                        myStream.WriteLine(c.ToString)
                        myStream.WriteLine(Cella(c - 1))
                    Next
                Next
                AggiungeLineaVuota()

                'segna in lista la stazione calcolata
                For k As Integer = 1 To lst_verticiIndirizzi.Items.Count
                    ' lst_vertici and lst_verticiIndirizzi share positions. The first two
                    ' characters of the matching entry are replaced by "x " to mark the station as
                    ' calculated.
                    If CInt(Val(lst_verticiIndirizzi.Items.Item(k - 1))) = s Then
                        lst_vertici.Items.Item(k - 1) = "x " & Mid(lst_vertici.Items.Item(k - 1), 3)
                    End If
                Next
            Next
        Loop
        ' The body file must be closed before the header is written and FormaFileTabella joins the
        ' files.
        myStream.Close()
        myStream.Dispose()

        For Each s As Integer In Stazioni
            ' Stations never reached by any pass are listed by name, and the warning label shows
            ' their count.
            If Not Calcolata(s - 1) Then lst_nonCalcolate.Items.Add(FieldBook(s - 1).NomeStazione)
        Next
        If lst_nonCalcolate.Items.Count > 0 Then
            Lbl_avvisoStazioniNonCalcolate.ForeColor = Color.Red
            Lbl_avvisoStazioniNonCalcolate.Text = lbl_nonCalcolate.Text & ": " & lst_nonCalcolate.Items.Count.ToString
        Else
            Lbl_avvisoStazioniNonCalcolate.Text = ""
        End If

        'testata del report, scritta per ultima perché contiene il numero delle righe
        myStream = New StreamWriter(ThpTempDir & "\reportDetail_1.prt")
        TestaTabellaDettaglio()
        myStream.Close()
        myStream.Dispose()
        FormaFileTabella()

        ' The extremes exist only if AggiornaEstremi ran, which happens once a station has been
        ' calculated. Only then is the calculation flagged as finished.
        If ctListaCalcolate > 0 Then
            txt_est_minmax.Text = MyOutFormat(estminimo, Dec_Coord, 0) & " / " & MyOutFormat(estmassimo, Dec_Coord, 0)
            txt_nord_minmax.Text = MyOutFormat(nordminimo, Dec_Coord, 0) & " / " & MyOutFormat(nordmassimo, Dec_Coord, 0)
            txt_quota_minmax.Text = MyOutFormat(quotaminima, Dec_Quota, 0) & " / " & MyOutFormat(quotamassima, Dec_Quota, 0)
            lbl_est_minmax.Visible = True
            lbl_nord_minmax.Visible = True
            lbl_quota_minmax.Visible = True
            txt_est_minmax.Visible = True
            txt_nord_minmax.Visible = True
            txt_quota_minmax.Visible = True
            CalcoloDettaglioFine = True
        End If
        ' The report, confirm and repeat buttons appear after every run, even a run in which no
        ' station was calculated.
        btn_report.Visible = True
        btn_conferma.Visible = True
        btn_ripete.Visible = True
        btnAvanti.Enabled = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Allarga gli estremi delle coordinate calcolate; il primo punto li inizializza.
    ''' </summary>
    Private Sub AggiornaEstremi(ByVal P As co3d, ByRef Primo As Boolean)
        ' Primo is passed ByRef, so only the first call of a run sets the extremes and later calls
        ' widen them.
        If Primo Then
            estminimo = P.x : estmassimo = P.x
            nordminimo = P.y : nordmassimo = P.y
            quotaminima = P.z : quotamassima = P.z
            Primo = False
        Else
            estminimo = Math.Min(estminimo, P.x) : estmassimo = Math.Max(estmassimo, P.x)
            nordminimo = Math.Min(nordminimo, P.y) : nordmassimo = Math.Max(nordmassimo, P.y)
            quotaminima = Math.Min(quotaminima, P.z) : quotamassima = Math.Max(quotamassima, P.z)
        End If
    End Sub

    ''' <summary>
    ''' Riporta una differenza di angoli centesimali tra -200 e 200.
    ''' </summary>
    Private Function ScartoCentesimale(ByVal d As Double) As Double
        ' Only one turn is added or removed, so inputs must lie within (-600, 600]. Here they are
        ' differences of values in [0, 400). For example, 250 becomes -150, -200 becomes 200, and
        ' 200 stays 200.
        If d > 200 Then d -= 400
        If d <= -200 Then d += 400
        Return d
    End Function

    ''' <summary>
    ''' Rimette il libretto com'era prima del calcolo di dettaglio e cancella quella fotografia.
    ''' </summary>
    Sub leggeUndo()
        ' 0 means that the current detail calculation has taken no snapshot.
        If UndoDettaglio = 0 Then Exit Sub
        Dim Operazione As String = ""
        Dim Messaggio As String = ""
        Dim Intestazione As String = ""
        Dim Medie As Boolean
        Dim NomeFile As String = ThpTempDir & "\FieldBookUndo_" & UndoDettaglio.ToString & ".tmp"
        LeggeFileUndo(NomeFile, Operazione, Messaggio, Medie, Intestazione)
        ' A failed delete is ignored; the book has already been read back from the file.
        Try
            File.Delete(NomeFile)
        Catch ex As Exception
        End Try
        ' ContaUndo returns to its count before this snapshot. UndoDettaglio 0 stops a second call
        ' from restoring the book again.
        ContaUndo = UndoDettaglio - 1
        UndoDettaglio = 0
    End Sub

End Class
