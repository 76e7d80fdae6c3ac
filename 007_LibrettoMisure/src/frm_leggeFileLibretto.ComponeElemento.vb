' Builds the in-memory field book from a total-station file, one parsed line per call, and
' optionally writes a table report as it goes. ComponeElementoLibretto either opens a station or
' stores a point under the current station. A point repeated with a reading about 200 units away
' on the 400-unit circle is treated as the other face: it is paired with the earlier reading,
' averaged and checked against the VARGLOBAL tolerances. Report lines go through myStream in the
' order stations and points are closed, with RigheTab counting rows. When TrasferisceInLibretto is
' False, only coordinates are collected into CoordP.
Imports AppShared
Imports ThEditor
Imports USBConnection
Imports RefSystemDatum

Partial Public Class frm_leggeFileLibretto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only by FormaFileTabella, to the merged file it produces.
    ''' </summary>
    Public NomeReport As String

    'variabili in uscita 
    Private TipoStazione As Short   '5
    ''' <summary>
    ''' The three geographic fields are handed unchanged to both SetMemoStazione and SetMemoPunto.
    ''' </summary>
    Private Latitudine As Double
    Private Longitudine As Double
    Private Altitudine As Double '6,7,8,9,10,11
    'variabili in uscita per cerca 

    'DA APPOPGGIO come campo
    Private EccTrasversale As Single
    ''' <summary>
    ''' Both eccentricities are passed first to CorreggeTutteMisure and then stored with the point
    ''' by SetMemoPunto.
    ''' </summary>
    Private EccOrizzontale As Single
    ''' <summary>
    ''' Copied from QuotaStaz when a station opens, so every later point of that station is
    ''' corrected with the station height as it stood at that moment.
    ''' </summary>
    Private QuotaStazione As Double

    'DA APPOPGGIO come campo
    'Valori destrogira/sinistrogira dei punti da memorizzare
    Private Dislivello As Double

    'variabili in uscita 
    Private StratoPunto As Short

    'Invio in triangolazione

    ' gestione delle letture fuori tolleranza
    Private LettureFuoriTolleranza() As FuoriTolleranza

    'Trovacampanile
    Private NumeroOrdine As Short

    ''' <summary>
    ''' Lighter variant of ComponeElementoLibretto: it stores stations and points but does no face
    ''' pairing, averaging, tolerance checks or report output. Righe and Stazio are not touched.
    ''' </summary>
    Public Sub ComponeElementoLibrettoLettura(ByVal FaiPunto As Boolean, ByVal FaiStazione As Boolean, ByVal Est As Double, ByVal Nord As Double, ByVal quota As Double, ByRef Righe As Integer, ByRef Stazio As String)
        If FaiPunto Then
            If FaiStazione Then
                NumeroOrdine = 0
                Dim Posizione As Integer
                ' Drops any suffix starting at "(", so "S1(2)" is stored and compared as "S1".
                Posizione = InStr(PuntoLibretto, "(")
                If Posizione > 0 Then PuntoLibretto = Mid$(PuntoLibretto, 1, Posizione - 1)
                Dim T As Integer
                ' NumeroOrdine becomes the count of earlier stations with the same name: the first
                ' occurrence gets 0 and the second gets 1. IncreContaf copies this value, so
                ' repeated stations can be told apart.
                For t = 1 To Me.cmb_stazioni.Items.Count
                    If PuntoLibretto = Me.cmb_stazioni.Items(t - 1) Then
                        NumeroOrdine = NumeroOrdine + 1
                    End If
                Next
                Me.cmb_stazioni.Items.Add(PuntoLibretto)
                ' The counter is raised before SetMemoStazione, so the station is stored at this
                ' 1-based index. ContaPunti is reset below, so its points restart at 1.
                ContaStazioni += 1
                NomeStazione = PuntoLibretto
                'stringa passata al controllo
                VARGLOBAL.SetMemoStazione(True, ContaStazioni, PuntoLibretto, Hstaz, Info, CodiceStazione, TipoStazione, EstStaz, _
                NordStaz, QuotaStaz, Latitudine, Longitudine, Altitudine, AttivoStazione, 0, 0, Nothing)
                Info = ""
                ContaPunti = 0 'Misure azzerate

                ' LunghezzaCampo keeps the longest station or point name seen so far.
                If Len(PuntoLibretto) > LunghezzaCampo Then
                    LunghezzaCampo = Len(PuntoLibretto)
                End If
                QuotaStazione = QuotaStaz
                LabelMessaggio.Text = MsgLoader.GetMsg(40077) & " " & NomeStazione
                ' Lets the label repaint during a long load.
                Application.DoEvents()

            Else
                'faipunto
                If NomeStazione <> "" Then
                    ' Points are stored only after a station has been opened. Before that,
                    ' NomeStazione is empty and the line is ignored.
                    If Len(PuntoLibretto) > LunghezzaCampo Then
                        LunghezzaCampo = Len(PuntoLibretto)
                    End If
                    ContaPunti += 1

                    ' -1 marks every reverse-face and mean value as absent. Each point is always
                    ' stored as a new entry at index ContaPunti.
                    Dim lop As Double = -1
                    Dim loc As Double = -1
                    Dim lovc As Double = -1
                    Dim lvp As Double = -1
                    Dim dtp As Double = -1
                    Dim dlp As Double = -1
                    Dim dmed As Double = -1
                    Dim lomed As Double = -1
                    Dim lvmed As Double = -1
                    VARGLOBAL.SetMemoPunto(True, ContaStazioni, ContaPunti, PuntoLibretto, Hprisma, Info, CodicePunto, LetturaOrizzontale, lop, LetturaOmedia, _
                    loc, lovc, LetturaVerticale, lvp, LetturaVmedia, dtp, dlp, DistanzaInclinata, dmed, DistanzaMedia, lomed, _
                    lvmed, DtOrizzontale, Dislivello, Temperatura, Pressione, EccTrasversale, EccOrizzontale, CostantePrisma, TipoPunto, _
                    Est, Nord, quota, Latitudine, Longitudine, _
                    Altitudine, SchedaPunto, PhotoPunto, StratoPunto, AttivoPunto, TempoMisura, Nothing, Nothing, Nothing)
                    Info = ""
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends one record to LettureFuoriTolleranza, growing the array by one slot. contaFt is both
    ''' the count and the next slot index plus one. NumeroOrdine is taken from the current field,
    ''' not from a parameter.
    ''' </summary>
    Public Sub IncreContaf(ByVal NomeS As String, ByVal NomeP As String, ByVal ContaS As Integer, ByVal ContaP As Integer, ByVal Ty As Byte)
        contaFt += 1
        ReDim Preserve LettureFuoriTolleranza(contaFt - 1)
        LettureFuoriTolleranza(contaFt - 1).Stazione = NomeS
        LettureFuoriTolleranza(contaFt - 1).NumeroOrdine = NumeroOrdine
        LettureFuoriTolleranza(contaFt - 1).Punto = NomeP
        LettureFuoriTolleranza(contaFt - 1).IndStazione = ContaS
        LettureFuoriTolleranza(contaFt - 1).IndPunto = ContaP
        LettureFuoriTolleranza(contaFt - 1).TipoMisura = Ty
    End Sub
    ''' <summary>
    ''' Main entry per parsed line. A station line closes the previous station (means, grid, report)
    ''' and opens a new one. A point line is either paired with an earlier single-face reading of
    ''' the same name at this station, or appended as a new point. Either way it is corrected and
    ''' stored.
    ''' </summary>
    Public Sub ComponeElementoLibretto(ByVal FaiPunto As Boolean, ByVal FaiStazione As Boolean, ByVal Est As Double, ByVal Nord As Double, ByVal Quota As Double, ByRef Righe As Integer, ByRef Stazio As String)
        Dim Ind As Integer
        Dim lop, lvp, dtp, dtTemp As Double
        Dim lomed, lovc, dmed, ldmed, Dmed1f, Dmed2f As Double

        ' When False, nothing goes into the field book; the line only contributes a coordinate to
        ' CoordP.
        If TrasferisceInLibretto = True Then

            If FaiPunto = True Then

                If PuntoLibretto <> "" Then
                    If FaiStazione Then
                        NumeroOrdine = 0
                        Dim Posizione As Integer
                        ' Same name normalisation and duplicate count as in
                        ' ComponeElementoLibrettoLettura.
                        Posizione = InStr(PuntoLibretto, "(")
                        If Posizione > 0 Then PuntoLibretto = Mid$(PuntoLibretto, 1, Posizione - 1)
                        Dim ff As Integer
                        For ff = 1 To Me.cmb_stazioni.Items.Count
                            If PuntoLibretto = Me.cmb_stazioni.Items(ff - 1) Then
                                NumeroOrdine = NumeroOrdine + 1
                            End If
                        Next

                        Me.cmb_stazioni.Items.Add(PuntoLibretto)
                        NomeStazione = PuntoLibretto
                        'Faipunto=true:preso dalla tabella punti
                        'faipunto=false processalinea da f5
                        If ContaStazioni > 0 Then
                            If ContaPunti > 0 Then
                                ComponeMediaMisure(ContaStazioni, ContaPunti)
                                ScriveTabellaStazione(True, Bianco, ContaStazioni, ContaPunti, Righe)
                                ' Keeps the last written grid row in view.
                                If DataGridViewMisure.RowCount > 0 Then DataGridViewMisure.FirstDisplayedScrollingRowIndex = DataGridViewMisure.RowCount - 1
                                If ScriveReport = True Then
                                    AggiungeTabellaPunti(ContaStazioni, ContaPunti)
                                End If
                            Else
                                ' A station with no points is overwritten: for example, 3 drops to
                                ' 2 and the increment below brings it back to 3, so the empty slot
                                ' is reused.
                                ContaStazioni -= 1
                            End If
                        End If

                        ContaStazioni += 1
                        ' Each new station is stored with AttivoStazione False.
                        AttivoStazione = False
                        'stringa passata al controllo
                        VARGLOBAL.SetMemoStazione(True, ContaStazioni, NomeStazione, Hstaz, Info, _
                         CodiceStazione, TipoStazione, EstStaz, NordStaz, QuotaStaz, Latitudine, Longitudine, Altitudine, _
                          AttivoStazione, Nothing, Nothing, Nothing)
                        Info = ""
                        ContaPunti = 0 'Misure azzerate

                        If Len(PuntoLibretto) > LunghezzaCampo Then
                            LunghezzaCampo = Len(PuntoLibretto)
                        End If
                        QuotaStazione = QuotaStaz

                        ' Written after SetMemoStazione because AggiungeTabellaStazione reads the
                        ' station back from FieldBook.
                        If ScriveReport = True Then
                            AggiungeTabellaStazione(ContaStazioni)
                        End If

                        LabelMessaggio.Text = MsgLoader.GetMsg(40077) & " " & NomeStazione
                        Application.DoEvents()

                    Else
                        If NomeStazione <> "" Then

                            If Len(PuntoLibretto) > LunghezzaCampo Then
                                LunghezzaCampo = Len(PuntoLibretto)
                            End If
                            ' -1 means no reverse-face reading. The three values stay -1 unless a
                            ' pairing is found below.
                            lop = -1
                            lvp = -1
                            dtp = -1

                            ' The prism constant is subtracted only from positive distances, so a
                            ' missing distance (0 or -1) stays as it is.
                            If DistanzaInclinata > 0 Then
                                DistanzaInclinata -= CostantePrisma
                            End If
                            DistanzaMedia = DistanzaInclinata

                            Dim EsistePuntoOUnoSaldo As Boolean = False
                            Dim PresenzaDoppioSaldo As Boolean = False
                            Dim Indice As Integer
                            Dim ControlloLettureF As Boolean = False

                            ' Pairing is attempted only when the station already has points and
                            ' this line carries a horizontal reading.
                            If ContaPunti > 0 And LetturaOrizzontale > -1 Then
                                Try
                                    ' Searches backwards, so the most recent same-name point that
                                    ' still has only its direct reading is the one paired.
                                    For Indice = ContaPunti To 1 Step -1
                                        Dim NomeP As String = FieldBook(ContaStazioni - 1).NomePunto(Indice - 1)
                                        Dim LOdir As Double = FieldBook(ContaStazioni - 1).LOdiritta(Indice - 1)
                                        Dim LOrov As Double = FieldBook(ContaStazioni - 1).LOrovescia(Indice - 1)
                                        Dim LVdi As Double = FieldBook(ContaStazioni - 1).LVdiritta(Indice - 1)
                                        Dim DTdi As Double = FieldBook(ContaStazioni - 1).DTdiritta(Indice - 1)
                                        If NomeP = PuntoLibretto Then
                                            If LOdir > -1 And LOrov = -1 Then
                                                Dim ltolrovescia As Double
                                                ltolrovescia = Math.Abs(LOdir - LetturaOrizzontale)
                                                ' A face change shifts the horizontal reading by 200
                                                ' on the 400-unit circle. For example, with LOdir
                                                ' 50.0000, a reading of 250.0008 and TolleranzaLO
                                                ' 0.001, the difference is 200.0008, which is inside
                                                ' the window.
                                                If ltolrovescia > 200 - VARGLOBAL.TolleranzaLO And ltolrovescia < 200 + VARGLOBAL.TolleranzaLO Then
                                                    lop = LetturaOrizzontale
                                                    lvp = LetturaVerticale
                                                    dtp = DistanzaInclinata

                                                    ' The current line becomes the reverse face (lop,
                                                    ' lvp, dtp), and the stored direct readings are
                                                    ' reloaded into the shared fields. Ind then points
                                                    ' at the earlier entry, which is rewritten rather
                                                    ' than duplicated.
                                                    LetturaOrizzontale = LOdir
                                                    LetturaVerticale = LVdi
                                                    DistanzaInclinata = DTdi
                                                    Ind = Indice


                                                    EsistePuntoOUnoSaldo = True
                                                    Exit For
                                                End If
                                            End If
                                        End If

                                    Next Indice
                                Catch ex As Exception

                                End Try
                            End If
                            Dim ti As Double
                            If EsistePuntoOUnoSaldo = True Then

                                Dim tipom As Double
                                ' The reverse reading is moved by 200 towards the direct one and
                                ' the two are averaged. For example, LO 50.0000 and lop 250.0010
                                ' give Somma 50.0010 and a mean of 50.0005. ti is the
                                ' half-difference, 0.0005, and it is this value that is compared
                                ' with TolleranzaLO.
                                If LetturaOrizzontale > -1 And lop > -1 Then
                                    Dim Somma As Double = lop

                                    If LetturaOrizzontale > lop Then
                                        Somma += 200
                                    Else
                                        Somma += -200
                                    End If

                                    LetturaOmedia = (LetturaOrizzontale + Somma) / 2
                                    ti = (Math.Abs(LetturaOmedia - LetturaOrizzontale))
                                    If ti > VARGLOBAL.TolleranzaLO Then
                                        ControlloLettureF = True
                                    End If
                                    ' Brings the mean back into 0–400. For example, LO 399.9980
                                    ' and lop 200.0030 give 400.0005, which becomes 0.0005.
                                    If LetturaOmedia < 0 Then LetturaOmedia += 400
                                    If LetturaOmedia > 400 Then LetturaOmedia += -400

                                End If


                                ' Reverse zenith readings are reflected as 400 - lvp before
                                ' averaging. For example, LV 98.0000 and lvp 302.0010 give Somma
                                ' 97.9990, a mean of 97.9995 and tipom 0.0005.
                                If LetturaVerticale > -1 And lvp > -1 Then
                                    Dim Somma As Double = 400 - lvp
                                    LetturaVmedia = (LetturaVerticale + Somma) / 2
                                    tipom = (Math.Abs(LetturaVmedia - LetturaVerticale))
                                    If tipom > VARGLOBAL.TolleranzaLV Then
                                        ControlloLettureF = True
                                    End If
                                End If


                                ' Averages the two slope distances. dtTemp is half their
                                ' difference and is checked against TolleranzaDT.
                                If DistanzaInclinata > 0 And dtp > 0 Then
                                    DistanzaMedia = (DistanzaInclinata + dtp) / 2
                                    dtTemp = (Math.Abs(DistanzaMedia - DistanzaInclinata))
                                    If dtTemp > VARGLOBAL.TolleranzaDT Then
                                        ControlloLettureF = True
                                    End If

                                End If
                                ' Writes one report row per pair, with direct, reverse, mean and
                                ' half-difference for each of the three measures.
                                If ScriveReport Then
                                    AggiungeTabellaMisureDiritteRovesce(LetturaOrizzontale, lop, LetturaOmedia, ti, LetturaVerticale, lvp, LetturaVmedia, tipom, DistanzaInclinata, dtp, DistanzaMedia, dtTemp)
                                End If

                            Else
                                ' No pairing was found, so the point gets the next index at this
                                ' station. PresenzaDoppioSaldo is True only on this path.
                                ContaPunti += 1
                                Ind = ContaPunti
                                PresenzaDoppioSaldo = True

                            End If


                            'correzione delle misure
                            VARGLOBAL.CorreggeTutteMisure(EccTrasversale, EccOrizzontale, Temperatura, Pressione, Hstaz, _
                            Hprisma, QuotaStazione, Quota, LetturaOmedia, lomed, lovc, LetturaVmedia, dmed, ldmed, DistanzaMedia, Dmed1f, Dmed2f, DtOrizzontale, Dislivello, CostantePrisma)

                            AttivoPunto = 0 'non faccio niente
                            ' Out-of-tolerance pairs are logged with the current station
                            ' counter and the paired point's index, and the point is stored
                            ' with AttivoPunto -2 rather than being dropped.
                            If ControlloLettureF = True Then
                                'cancello la misura 
                                IncreContaf(NomeStazione, PuntoLibretto, ContaStazioni, Ind, 0)
                                LettureFuoriTolleranza(contaFt - 1).TipoMisura = False
                                AttivoPunto = -2 'punto velato
                            End If
                            ' The point is stored with an empty code.
                            CodicePunto = ""
                            ' The first argument is True when Ind is a newly allocated index and
                            ' False when Ind is the earlier entry being completed with its reverse
                            ' face.
                            VARGLOBAL.SetMemoPunto(PresenzaDoppioSaldo, ContaStazioni, Ind, PuntoLibretto, Hprisma, Info, CodicePunto, LetturaOrizzontale, lop, LetturaOmedia, lomed, lovc, _
                            LetturaVerticale, lvp, LetturaVmedia, dmed, ldmed, DistanzaInclinata, dtp, DistanzaMedia, dmed1f, dmed2f, _
                            DtOrizzontale, Dislivello, Temperatura, Pressione, EccTrasversale, EccOrizzontale, CostantePrisma, TipoPunto, _
                            Est, Nord, Quota, Latitudine, Longitudine, _
                            Altitudine, SchedaPunto, PhotoPunto, StratoPunto, AttivoPunto, TempoMisura, Nothing, Nothing, Nothing)
                            Info = ""

                        End If  'NomeStazione

                    End If  'FaiStazione
                End If  'if Puntolibretto=""
            End If   'Faipunto


        Else
            ' Coordinate-only path: a valid point is appended to CoordP with zero deltas, indices
            ' and type.
            If PuntoLibretto <> "" Then
                If PuntoValido Then
                    If FaiStazione Then
                        ' A station line takes the station's own coordinates. Est, Nord and Quota
                        ' are ByVal, so the caller's values are unchanged.
                        Est = EstStaz
                        Nord = NordStaz
                        Quota = QuotaStaz
                    End If
                    ContaPuntiCoord += 1
                    ' CoordP grows by one slot per point, and ContaPuntiCoord holds its length.
                    ReDim Preserve CoordP(ContaPuntiCoord - 1)
                    CoordP(ContaPuntiCoord - 1).Nome = PuntoLibretto
                    CoordP(ContaPuntiCoord - 1).Cx = Est
                    CoordP(ContaPuntiCoord - 1).Cy = Nord
                    CoordP(ContaPuntiCoord - 1).Cz = Quota
                    CoordP(ContaPuntiCoord - 1).Info = Info
                    CoordP(ContaPuntiCoord - 1).dx = 0
                    CoordP(ContaPuntiCoord - 1).dy = 0
                    CoordP(ContaPuntiCoord - 1).dz = 0
                    CoordP(ContaPuntiCoord - 1).IndS = 0
                    CoordP(ContaPuntiCoord - 1).IndP = 0
                    CoordP(ContaPuntiCoord - 1).Tipo = 0
                End If
            End If

        End If 'trasferisce in libretto
    End Sub

    ''' <summary>
    ''' Writes the report header: page size and margins, then a table of RigheTab rows and 6
    ''' columns. Row 1 is merged and holds the title, row 2 holds the current date in column 6, and
    ''' row 3 column 1 is left blank.
    ''' </summary>
    Private Sub TestaTabella()
        myStream.WriteLine("PAGESIZE")
        myStream.WriteLine("210")
        myStream.WriteLine("297")
        myStream.WriteLine("PAGEMARGIN")
        myStream.WriteLine("15")
        myStream.WriteLine("15")
        myStream.WriteLine("10")
        myStream.WriteLine("15")
        myStream.WriteLine("ADDTABLE")
        ' Takes RigheTab as it is when this runs, so the declared row count covers only rows
        ' counted by then.
        myStream.WriteLine(RigheTab.ToString.Trim)
        myStream.WriteLine("6")
        myStream.WriteLine((NumTab + 10).ToString.Trim)
        ' Only row 1 is merged, so the title spans the whole table.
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
        myStream.WriteLine(NomeLibretto & ": " & MsgLoader.GetMsg(40078))
        myStream.WriteLine("ROWFORMAT")
        myStream.WriteLine("2")
        myStream.WriteLine("Verdana")
        myStream.WriteLine("220")
        myStream.WriteLine("&HFF000000")
        myStream.WriteLine("1")
        myStream.WriteLine("0")
        myStream.WriteLine("0")
        myStream.WriteLine("sx")
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine("2")
        myStream.WriteLine("6")
        ' Day, month and year are separated by spaces with no zero padding.
        myStream.WriteLine(Now.Day.ToString & " " & Now.Month.ToString & " " & Now.Year.ToString)
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine("3")
        myStream.WriteLine("1")
        myStream.WriteLine("")

    End Sub

    ''' <summary>
    ''' Joins reportlib_1.prt and then reportlib_2.prt, in that order, into reportlib.prt, replacing
    ''' any earlier copy. Writers still open on either part must be closed first, or their buffered
    ''' lines will be missing. myStream is reassigned here and closed at the end.
    ''' </summary>
    Private Sub FormaFileTabella()
        NomeReport = ThpTempDir & "\reportlib.prt"
        myStream = New System.IO.StreamWriter(ThpTempDir & "\reportlib.prt")

        Dim ReadStream As System.IO.StreamReader
        ReadStream = New System.IO.StreamReader(ThpTempDir & "\reportlib_1.prt")
        While ReadStream.EndOfStream = False
            myStream.WriteLine(ReadStream.ReadLine)
        End While
        ReadStream.Close()
        ReadStream.Dispose()

        ReadStream = New System.IO.StreamReader(ThpTempDir & "\reportlib_2.prt")
        While ReadStream.EndOfStream = False
            myStream.WriteLine(ReadStream.ReadLine)
        End While
        ReadStream.Close()
        ReadStream.Dispose()

        myStream.Close()
        myStream.Dispose()

    End Sub
    ''' <summary>
    ''' Adds the station's row (name, instrument height with Dec_HP decimals, first 10 characters of
    ''' info) and formats the row after it. Conta is 1-based, and the station must already be in
    ''' FieldBook.
    ''' </summary>
    Private Sub AggiungeTabellaStazione(ByVal Conta As Integer)
        RigheTab += 1

        myStream.WriteLine("ROWFORMAT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("Verdana")
        myStream.WriteLine("250")
        myStream.WriteLine("&HFF000000")
        myStream.WriteLine("1")
        myStream.WriteLine("0")
        myStream.WriteLine("0")
        myStream.WriteLine("sx")

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("1")
        myStream.WriteLine(FieldBook(Conta - 1).NomeStazione)

        'ALTEZZA STRUMENTI
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("2")
        myStream.WriteLine(MyOutFormat(FieldBook(Conta - 1).HsStazione, Dec_HP, 0))


        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("3")
        ' Mid keeps at most 10 characters; shorter text passes through unchanged.
        myStream.WriteLine(Mid(FieldBook(Conta - 1).InfoStazione, 1, 10))

        ' Formats one more row in a smaller font after the station row.
        RigheTab += 1

        myStream.WriteLine("ROWFORMAT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("Verdana")
        myStream.WriteLine("220")
        myStream.WriteLine("&HFF000000")
        myStream.WriteLine("1")
        myStream.WriteLine("0")
        myStream.WriteLine("0")
        myStream.WriteLine("sx")

    End Sub

    ''' <summary>
    ''' Writes a header row of six localised labels, then one row per point of station Contas, then
    ''' a blank row. Contap is the station's point count, 1-based.
    ''' </summary>
    Private Sub AggiungeTabellaPunti(ByVal Contas As Integer, ByVal Contap As Integer)
        Dim p As Integer
        Dim ti As String

        ' Stations with fewer than two points get no table at all, not even the header.
        If Contap < 2 Then Exit Sub

        RigheTab += 1

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("1")
        myStream.WriteLine(MsgLoader.GetMsg(40002))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("2")
        myStream.WriteLine(MsgLoader.GetMsg(40079))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("3")
        myStream.WriteLine(MsgLoader.GetMsg(40080))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("4")
        myStream.WriteLine(MsgLoader.GetMsg(40081))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("5")
        myStream.WriteLine(MsgLoader.GetMsg(40006))


        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("6")
        myStream.WriteLine(MsgLoader.GetMsg(40007))

        ti = ""
        For p = 1 To Contap
            ' Points marked -2 as out of tolerance are still listed, since only values of -10 or
            ' lower are skipped.
            If FieldBook(Contas - 1).AttivoPunto(p - 1) > -10 Then
                RigheTab += 1

                myStream.WriteLine("CELLTEXT")
                myStream.WriteLine(RigheTab.ToString)
                myStream.WriteLine("1")
                myStream.WriteLine(FieldBook(Contas - 1).NomePunto(p - 1))


                myStream.WriteLine("CELLTEXT")
                myStream.WriteLine(RigheTab.ToString)
                myStream.WriteLine("2")
                myStream.WriteLine(MyOutFormat(FieldBook(Contas - 1).HpPunto(p - 1), Dec_HP, 0))


                myStream.WriteLine("CELLTEXT")
                myStream.WriteLine(RigheTab.ToString)
                myStream.WriteLine("3")
                ' ComeRappresento selects decimal output with Dec_LO decimals or sexagesimal
                ' output with Dec_Sec. The vertical column below follows the same rule. ti is
                ' overwritten for each cell.
                If ComeRappresento = False Then
                    ti = MyOutFormat(FieldBook(Contas - 1).LOmedia(p - 1), Dec_LO, 0)
                Else
                    ConverteInSessagesimale(FieldBook(Contas - 1).LOmedia(p - 1), Dec_Sec, ti)
                End If
                myStream.WriteLine(ti)

                myStream.WriteLine("CELLTEXT")
                myStream.WriteLine(RigheTab.ToString)
                myStream.WriteLine("4")
                If ComeRappresento = False Then
                    ti = MyOutFormat(FieldBook(Contas - 1).LVmedia(p - 1), Dec_LO, 0)
                Else
                    ConverteInSessagesimale(FieldBook(Contas - 1).LVmedia(p - 1), Dec_Sec, ti)
                End If
                myStream.WriteLine(ti)

                myStream.WriteLine("CELLTEXT")
                myStream.WriteLine(RigheTab.ToString)
                myStream.WriteLine("5")
                myStream.WriteLine(MyOutFormat(FieldBook(Contas - 1).DTmedia(p - 1), Dec_DT, 0))

                myStream.WriteLine("CELLTEXT")
                myStream.WriteLine(RigheTab.ToString)
                myStream.WriteLine("6")
                myStream.WriteLine(Mid(FieldBook(Contas - 1).InfoPunto(p - 1), 1, 10))


            End If
        Next p
        ' A blank row separates this station's points from whatever is written next.
        RigheTab += 1
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("1")
        myStream.WriteLine("")

    End Sub

End Class
