' Reads a field-book text file line by line and turns its comma-separated records into book
' elements, either as measurements for DataGridViewMisure or as coordinate points for
' DataGridViewPunti, depending on rbt_Libretto. Each line is split by VarGlobal.estrai into
' VarGlobal.StrEstr and dispatched on its first field code. It is then passed to
' ComponeElementoLibretto with the flags fer and PuntAperta, while form fields such as
' PuntoLibretto, LetturaOrizzontale and Hstaz carry the parsed values to that call. A one-line
' look-ahead buffer reorders BK lines so a station declared by OC is added only after its LS
' heights. After the file ends, the average working elevation is computed and, in book mode,
' averages, tables and report files are produced.
Imports System.IO
Imports System.Math
Imports AppShared
Imports ThEditor
Imports CubeDoc

Partial Public Class frm_leggeFileLibretto
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Horizontal distance from the HD field of the last SS/TR/OB/BD/BR/FD/FR line. It is zeroed at
  ''' the start of each such line, so a line without HD leaves 0.
  ''' </summary>
  Private DtOrizzontale As Double

#Region "legge gli elementi del libretto focusato"
  ''' <summary>
  ''' Runs the whole import in one pass: it resets the form state, parses every line, emits each
  ''' element, and then fills the grids. It expects txt_file to name a readable file, because the
  ''' StreamReader is opened before any other work.
  ''' </summary>
  Public Sub LeggeLibrettoFocus()

    Dim EstStazRif, NordStazRif, quotaStazRif As Double
    Dim IndiceInListboxStazioni As Integer
    Dim TippoStrumento As Short

    ' Marks the loaded book as type 3 and fixes the reference system to 1 for the rest of the
    ' program before any parsing happens.
    VarGlobal.TipoLibretto = 3
    VarGlobal.SistemaDiRiferimento = 1

    Dim myStreamReader As New StreamReader(Me.txt_file.Text, GetFileEncoding(Me.txt_file.Text))
    Me.Cursor = Cursors.WaitCursor

    'crea nome file libretto
    Me.NomeLibretto = Me.txt_file.Text

    Dim Rigarimossa, RigaRimandata As String
    Dim PuntAperta, fer, StazioneInAttesa As Boolean

    Dim IndiceLibretto As Integer = Len(Me.NomeLibretto)

    While IndiceLibretto >= 1
      ' Keeps only the text after the last "\", "/" or ":", e.g. "C:\dati\lib.txt" gives "lib.txt".
      ' Without either character the whole path stays.
      If Mid(Me.NomeLibretto, IndiceLibretto, 1) = "\" Or Mid(Me.NomeLibretto, IndiceLibretto, 1) = "/" Or Mid(Me.NomeLibretto, IndiceLibretto, 1) = ":" Then
        Me.NomeLibretto = Mid(Me.NomeLibretto, IndiceLibretto + 1)
        Exit While
      End If
      IndiceLibretto = IndiceLibretto - 1
    End While

    ' Counters and current-station/point state are reset so a second import does not continue from
    ' the previous file's values. Temperatura and Pressione start at 20 and 760 for every file.
    Me.ContaRigheG = 0

    Me.AttivoStazione = 0
    Me.AttivoPunto = 0
    Me.SchedaPunto = 0
    Me.PhotoPunto = 0
    Me.TipoPunto = 0
    Me.AttivoPunto = 0
    Me.CodiceStazione = ""
    Me.CodicePunto = ""
    Me.Temperatura = 20
    Me.Pressione = 760


    ' In book mode the measurement grid and the report are used; otherwise the points grid is
    ' shown and ContaPuntiCoord restarts from 0.
    Me.TrasferisceInLibretto = Me.rbt_Libretto.Checked
    If Me.TrasferisceInLibretto Then
      Me.DataGridViewMisure.Visible = True
      Me.DataGridViewMisure.BringToFront()
      Me.ScriveReport = True
    Else
      Me.DataGridViewPunti.Visible = True
      Me.DataGridViewPunti.BringToFront()
      Me.btn_fuoriTolleranza.Visible = False
      Me.ScriveReport = False
      Me.ContaPuntiCoord = 0
    End If

    Dim IndicePar, contaelev As Integer

    Try
      If Me.ScriveReport Then
        ' The body of the report goes to reportlib_2.prt; if the temp file cannot be created,
        ' reporting is switched off instead of stopping the import.
        Me.myStream = New System.IO.StreamWriter(Me.ThpTempDir & "\reportlib_2.prt")
      End If
    Catch ex As Exception
      Me.ScriveReport = False
    End Try

    'aggiorna data grid libretti
    Me.RigheTab = 3

    Me.ContaStazioni = 0

    Me.TrasferisceInLibretto = Me.rbt_Libretto.Checked
    ' Persists the book/points choice so the radio button can be restored on the next run.
    My.Settings.TrasferisceInLibretto = Me.TrasferisceInLibretto
    My.Settings.Save()

    Me.EsistonoMedie = False
    Me.ContaUndo = 0
    Me.cmb_stazioni.Items.Clear()

    Me.contaFt = 0
    Me.ListBoxStazioniDaMediare.Items.Clear()

    ' QuotaMediaLavoro is used as a running sum here, with contaelev counting the terms; it
    ' becomes an average only after the loop.
    VarGlobal.QuotaMediaLavoro = 0
    contaelev = 0

    RigaRimandata = ""
    ' The loop keeps going after end of file while a deferred line is still pending, so a BK held
    ' back near the end is not lost.
    While Not myStreamReader.EndOfStream Or RigaRimandata <> ""


      ' il rigo rimandato (un BK prima dei LS della stazione, o il rigo che lo ha fatto leggere) viene prima del file
      If RigaRimandata <> "" And (Not StazioneInAttesa Or myStreamReader.EndOfStream) Then
        Rigarimossa = RigaRimandata
        RigaRimandata = ""
      Else
        Rigarimossa = myStreamReader.ReadLine
      End If

      ' Blank lines are skipped before the flags are reset, so they never reach
      ' ComponeElementoLibretto.
      If (Rigarimossa.Trim = "") Then Continue While

      ' fer, PuntAperta and PuntoValido start False on every line; only the branches below raise
      ' them, so unknown codes pass False/False.
      PuntAperta = False
      fer = False
      Me.PuntoValido = False
      ' di seguito azzera tutte le variabili di lavoro
      'stringa estratta per verificare la tipologia della riga
      IndicePar = VarGlobal.estrai(",", Rigarimossa)

      ' IndicePar is the field count returned by estrai; a line with no fields is ignored
      ' entirely.
      If IndicePar > 0 Then

        ' la stazione dell'OC entra nel libretto al primo rigo dopo i suoi LS, che ne danno l'altezza;
        ' un BK che li precede (OC, BK, LS, SS) si legge dopo la stazione
        If StazioneInAttesa And VarGlobal.StrEstr(0) = "BK" And RigaRimandata = "" And Not myStreamReader.EndOfStream Then
          RigaRimandata = Rigarimossa
          Continue While
        End If
        ' For OC, BK, LS, SS: the BK was deferred and the LS was read while waiting. The SS now
        ' emits the station with fer and PuntAperta True. The swap then makes the BK the current
        ' line and defers the SS, which the next iteration reads because StazioneInAttesa is now
        ' False.
        If StazioneInAttesa And VarGlobal.StrEstr(0) <> "LS" Then
          StazioneInAttesa = False
          ComponeElementoLibretto(True, True, EstStazRif, NordStazRif, quotaStazRif, IndiceInListboxStazioni, NomeStazione)
          If RigaRimandata <> "" Then
            Dim RigaBK As String = RigaRimandata
            RigaRimandata = Rigarimossa
            Rigarimossa = RigaBK
            ' The BK line is re-split so StrEstr holds its fields rather than those of the line
            ' that released the station.
            IndicePar = VarGlobal.estrai(",", Rigarimossa)
          End If
        End If

        ' The first field is the record code; every branch reads its values from StrEstr(1)
        ' onward.
        Select Case VarGlobal.StrEstr(0)

          Case "JB"
            'dichiarazione libretto
            TempoMisura = ""
            Try
              For pippo As Integer = 1 To 3
                ' Fields 1 to 3 are checked by prefix in any order. TempoMisura gets the DT text,
                ' and TM appends " " and the time, so DT must come before TM to keep both.
                If VarGlobal.StrEstr(pippo).StartsWith("NM") Then NomeLibretto = Mid(VarGlobal.StrEstr(pippo), 3)
                If VarGlobal.StrEstr(pippo).StartsWith("DT") Then TempoMisura = Mid(VarGlobal.StrEstr(pippo), 3)
                If VarGlobal.StrEstr(pippo).StartsWith("TM") Then TempoMisura &= " " & Mid(VarGlobal.StrEstr(pippo), 3)
              Next
            Catch ex As Exception

            End Try
          Case "MO"
            'parametri di montaggio
            Try
              For ind As Integer = 1 To IndicePar - 1
                If VarGlobal.StrEstr(ind).StartsWith("AD") Then 'AD angolo di deflessione

                End If
                ' Only the AU field has an effect. Its third character becomes TippoStrumento,
                ' which decides below whether angle readings go through TraAngCG (value 0) or are
                ' kept as read.
                If VarGlobal.StrEstr(ind).StartsWith("UN") Then 'unità nonio
                  If Mid(VarGlobal.StrEstr(ind), 3, 1) = "0" Then
                    'UNITA ANGOLARE
                  ElseIf Mid(VarGlobal.StrEstr(ind), 3, 1) = "1" Then

                  End If

                End If
                If VarGlobal.StrEstr(ind).StartsWith("SF") Then 'scala di lavoro

                End If
                If VarGlobal.StrEstr(ind).StartsWith("EC") Then 'errore di collimazione

                End If
                If VarGlobal.StrEstr(ind).StartsWith("EO") Then 'errore di orizzonte

                End If
                If VarGlobal.StrEstr(ind).StartsWith("AU") Then 'affinamento ultime cifre
                  TippoStrumento = CShort(Val(Mid(VarGlobal.StrEstr(ind), 3, 1)))

                End If

              Next


            Catch ex As Exception

            End Try

          Case "LS"
            'stazione
            'la stazione di cui in lettura ha le coordinate note e devono essere validate con una media ponderata
            'rispetto gli altri punti della stessa battuta

            HStazione = 0
            Hstaz = 0
            Hprisma = 0
            Try
              For ind As Integer = 1 To 2

                ' Decimal commas are turned into dots because Val reads only a dot as the decimal
                ' separator. For example, "HI1,55" gives "1.55" and the value 1.55, where
                ' Val("1,55") would give 1.
                If VarGlobal.StrEstr(ind).StartsWith("HI") Then Hstaz = Val(Replace(Mid(VarGlobal.StrEstr(ind), 3), ",", "."))


                If VarGlobal.StrEstr(ind).StartsWith("HR") Then Hprisma = Val(Replace(Mid(VarGlobal.StrEstr(ind), 3), ",", "."))

              Next
            Catch x As Exception

            End Try

          Case "OC"
            'dati coordinate punti const, genera elenco punti con le coordinate note
            Try
              'valuta campi valorizzati nella riga
              PuntoLibretto = ""

              ' controlla se c'e' un nome nel campo
              If VarGlobal.StrEstr(1).StartsWith("OP") Then
                PuntoLibretto = Mid(VarGlobal.StrEstr(1), 3)
              End If

              If PuntoLibretto <> "" Then
                ' The N, E and EL prefixes are removed from fields 2 to 4. Replace removes every
                ' occurrence, not just a leading one.
                VarGlobal.StrEstr(2) = Replace(VarGlobal.StrEstr(2), "N", "").Trim
                VarGlobal.StrEstr(3) = Replace(VarGlobal.StrEstr(3), "E", "").Trim
                VarGlobal.StrEstr(4) = Replace(VarGlobal.StrEstr(4), "EL", "").Trim

                ' LtestoMax tracks the longest point name seen, for later column sizing.
                If Len(PuntoLibretto) > LtestoMax Then
                  LtestoMax = CShort(Len(PuntoLibretto))
                End If

                Me.NordStaz = Val(Replace(VarGlobal.StrEstr(2), ",", "."))
                Me.EstStaz = Val(Replace(VarGlobal.StrEstr(3), ",", "."))
                Me.QuotaStaz = Val(Replace(VarGlobal.StrEstr(4), ",", "."))

                ' Only non-zero OC elevations count towards the average, so a station with no
                ' elevation does not pull it towards 0.
                If QuotaStaz <> 0 Then
                  VarGlobal.QuotaMediaLavoro += QuotaStaz
                  contaelev += 1
                End If

                Me.Info = Replace(VarGlobal.StrEstr(5), "--", "")

                ' SP lines set only PuntoValido, not these two flags. In the book the station
                ' waits for its LS lines (StazioneInAttesa).
                PuntAperta = Not Me.TrasferisceInLibretto
                fer = PuntAperta
                StazioneInAttesa = Me.TrasferisceInLibretto

                Me.PuntoValido = True

              End If

            Catch ex As Exception

            End Try

          Case "SS", "TR", "OB", "BD", "BR", "FD", "FR"
            'IMPOSTA STAZIONE
            'estrae i parametri stazione
            ' il parametro SS indica la stazione da cui avvengono le letture
            ' il parametro TR indica le letture successive in traversa

            PuntoLibretto = ""
            ' -1 marks a missing angle reading, so the check after the field loop can tell "no
            ' AR/AZ" apart from a real reading of 0.
            LetturaOrizzontale = -1
            LetturaVerticale = -1
            DistanzaInclinata = 0
            DtOrizzontale = 0


            ' LetturaVerticale, DistanzaInclinata and DtOrizzontale are reset for these codes too,
            ' so a line without ZE, SD or HD does not keep the previous line's values.
            Try 'cerca dati sullo stesso rigo
              ' Fields can appear in any order. If both AR and AZ are present, the later one wins.
              For ind As Integer = 1 To IndicePar - 1

                If VarGlobal.StrEstr(ind).StartsWith("OP") Then

                End If
                If VarGlobal.StrEstr(ind).StartsWith("FP") Then
                  PuntoLibretto = Mid(VarGlobal.StrEstr(ind), 3)
                End If


                If VarGlobal.StrEstr(ind).StartsWith("BP") Then

                End If

                Try
                  If VarGlobal.StrEstr(ind).StartsWith("AR") Then
                    'angolo orizzontale
                    LetturaOrizzontale = Val(Replace(Mid(VarGlobal.StrEstr(ind), 3), ",", "."))
                    If TippoStrumento = 0 Then TraAngCG(LetturaOrizzontale)
                  End If
                Catch ex As Exception

                End Try

                Try
                  If VarGlobal.StrEstr(ind).StartsWith("AZ") Then
                    'angolo orizzontale
                    LetturaOrizzontale = Val(Replace(Mid(VarGlobal.StrEstr(ind), 3), ",", "."))
                    If TippoStrumento = 0 Then TraAngCG(LetturaOrizzontale)
                  End If
                Catch ex As Exception

                End Try


                Try
                  If VarGlobal.StrEstr(ind).StartsWith("ZE") Then
                    'angolo verticale
                    LetturaVerticale = Val(Replace(Mid(VarGlobal.StrEstr(ind), 3), ",", "."))
                    If TippoStrumento = 0 Then TraAngCG(LetturaVerticale)
                  End If
                Catch ex As Exception
                  LetturaVerticale = -1

                End Try

                If VarGlobal.StrEstr(ind).StartsWith("SD") Then
                  'distanza inclinata

                  DistanzaInclinata = Val(Replace(Mid(VarGlobal.StrEstr(ind), 3), ",", "."))

                End If

                If VarGlobal.StrEstr(ind).StartsWith("HD") Then
                  'distanza orizzontale 
                  DtOrizzontale = Val(Replace(Mid(VarGlobal.StrEstr(ind), 3), ",", "."))


                End If

                If VarGlobal.StrEstr(ind).StartsWith("--") Then
                  Info = Mid(VarGlobal.StrEstr(ind), 3)

                End If


              Next


            Catch ex As Exception

            End Try

            ' A reading needs both an FP name and a horizontal angle; otherwise the line is passed
            ' on with fer and PuntoValido False.
            If PuntoLibretto = "" Or LetturaOrizzontale = -1 Then Exit Select

            ' The single reading is copied into the averaged fields, so a point seen once has its
            ' own values as its averages.
            LetturaOmedia = LetturaOrizzontale
            LetturaVmedia = LetturaVerticale
            DistanzaMedia = DistanzaInclinata


            fer = True
            Me.PuntoValido = True

          Case "BK"

            LetturaOrizzontale = -1
            LetturaVerticale = -1
            DistanzaInclinata = 0

            PuntoLibretto = ""
            Dim ubs As Double = 0
            Dim uor As Double = 0

            ' Only fields 1 to 4 are examined for BK. The per-field Try lets a missing field skip
            ' that check without dropping the others.
            For ind As Integer = 1 To 4

              Try

                If VarGlobal.StrEstr(ind).StartsWith("OP") Then

                End If
                If VarGlobal.StrEstr(ind).StartsWith("BP") Then
                  'punto indicato da BK
                  PuntoLibretto = Mid(VarGlobal.StrEstr(ind), 3)
                  ' BP sets the reading to 0, and a later BC overrides it. A BK with BP but no BC
                  ' therefore gives a horizontal reading of 0. If BC comes before BP in the line,
                  ' the 0 replaces it.
                  LetturaOrizzontale = 0

                End If

                If VarGlobal.StrEstr(ind).StartsWith("BS") Then

                  ' The BS value is converted like the others but kept only in the local ubs.
                  ubs = Val(Replace(Mid(VarGlobal.StrEstr(ind), 3), ",", "."))
                  If TippoStrumento = 0 Then TraAngCG(ubs)

                End If

                If VarGlobal.StrEstr(ind).StartsWith("BC") Then
                  uor = Val(Replace(Mid(VarGlobal.StrEstr(ind), 3), ",", "."))
                  If TippoStrumento = 0 Then TraAngCG(uor)

                  LetturaOrizzontale = uor

                End If

              Catch ex As Exception

              End Try

            Next

            If PuntoLibretto = "" Or LetturaOrizzontale = -1 Then Exit Select


            LetturaOmedia = LetturaOrizzontale
            ' A BK has no vertical angle or distance, so the averages get -1 and 0.
            LetturaVmedia = LetturaVerticale
            DistanzaMedia = DistanzaInclinata

            fer = True

            Me.PuntoValido = True

          Case "--"

            For ind As Integer = 1 To 2

              Try
                ' Comment lines can also carry heights, as "HI:" or "HR:", with the value after
                ' the colon, hence Mid from position 4.
                If VarGlobal.StrEstr(ind).StartsWith("HI:") Then Hstaz = Val(Replace(Mid(VarGlobal.StrEstr(ind), 4), ",", "."))


                If VarGlobal.StrEstr(ind).StartsWith("HR:") Then Hprisma = Val(Replace(Mid(VarGlobal.StrEstr(ind), 4), ",", "."))

              Catch ex As Exception

              End Try


            Next

          Case "SP"
            'DATI COORDINATE PUNTI SPEC, genera elenco punti con le coordinate note
            Try
              'valuta campi valorizzati nella riga
              PuntoLibretto = ""

              ' controlla se c'e' un nome nel campo
              If VarGlobal.StrEstr(1).StartsWith("PN") Then
                PuntoLibretto = Mid(VarGlobal.StrEstr(1), 3)
              End If

              If PuntoLibretto <> "" Then

                VarGlobal.StrEstr(2) = Replace(VarGlobal.StrEstr(2), "N", "").Trim
                VarGlobal.StrEstr(3) = Replace(VarGlobal.StrEstr(3), "E", "").Trim
                VarGlobal.StrEstr(4) = Replace(VarGlobal.StrEstr(4), "EL", "").Trim

                If Len(PuntoLibretto) > LtestoMax Then
                  LtestoMax = CShort(Len(PuntoLibretto))
                End If

                ' SP coordinates go into the locals passed to ComponeElementoLibretto as the
                ' reference station, not into NordStaz/EstStaz/QuotaStaz.
                NordStazRif = Val(Replace(VarGlobal.StrEstr(2), ",", "."))
                EstStazRif = Val(Replace(VarGlobal.StrEstr(3), ",", "."))
                quotaStazRif = Val(Replace(VarGlobal.StrEstr(4), ",", "."))

                ' Unlike OC, every SP elevation counts towards the average, including 0.
                VarGlobal.QuotaMediaLavoro += quotaStazRif
                contaelev += 1


                Info = Replace(VarGlobal.StrEstr(5), "--", "")
                Me.PuntoValido = True

              End If

            Catch ex As Exception

            End Try


        End Select

        ' Every line with fields reaches this call, with the flags set by its branch and the
        ' latest SP reference coordinates.
        ComponeElementoLibretto(fer, PuntAperta, EstStazRif, NordStazRif, quotaStazRif, IndiceInListboxStazioni, NomeStazione)


      End If ' termine IF in caso di righe vuote

    End While 'LOOP LETTURA FILE
    ' A station still waiting at end of file, for example OC followed only by LS lines, is emitted
    ' here so it is not dropped.
    If StazioneInAttesa Then ComponeElementoLibretto(True, True, EstStazRif, NordStazRif, quotaStazRif, IndiceInListboxStazioni, NomeStazione)



    myStreamReader.Close()
    myStreamReader.Dispose()

    ' For example, elevations 100 and 110 give 210 / 2 = 105. With no elevations at all, the
    ' working elevation defaults to 100.
    If contaelev > 0 Then
      VarGlobal.QuotaMediaLavoro = VarGlobal.QuotaMediaLavoro / contaelev
    Else
      VarGlobal.QuotaMediaLavoro = 100
    End If

    Me.TextBoxQuotaMedia.Text = VarGlobal.MyOutFormat(VarGlobal.QuotaMediaLavoro, VarGlobal.Dec_Quota, 0)


    If Me.TrasferisceInLibretto Then

      ' Averaging and the station table are produced only if at least one station was counted,
      ' using the last station index from the loop.
      If Me.ContaStazioni > 0 Then
        ComponeMediaMisure(Me.ContaStazioni, Me.ContaPunti)
        ScriveTabellaStazione(True, Bianco, Me.ContaStazioni, Me.ContaPunti, IndiceInListboxStazioni)
        If Me.ScriveReport Then AggiungeTabellaPunti(Me.ContaStazioni, Me.ContaPunti)
      End If

      ' The body file is closed first. Then reportlib_1.prt is written with TestaTabella before
      ' FormaFileTabella runs.
      If Me.ScriveReport Then
        Me.myStream.Close()
        Me.myStream.Dispose()

        Me.myStream = New System.IO.StreamWriter(Me.ThpTempDir & "\reportlib_1.prt")


        TestaTabella()
        Me.myStream.Close()
        Me.myStream.Dispose()
        FormaFileTabella()
      End If

      Me.Cursor = Cursors.Default

      LabelMessaggio.Visible = False

      ' Scrolling to row 0 is guarded because setting FirstDisplayedScrollingRowIndex on an empty
      ' grid throws.
      If Me.DataGridViewMisure.Rows.Count > 0 Then
        Me.DataGridViewMisure.FirstDisplayedScrollingRowIndex = 0
      End If
      MessaggiReport()

    Else

      ' In points mode, MediaPunti runs before ScriveInGrigliaPunti fills the grid.
      MediaPunti()
      ScriveInGrigliaPunti()
      Me.Cursor = Cursors.Default

    End If
    ' Noclick is cleared only at the end, after the grids are filled.
    Noclick = False


  End Sub

#End Region

End Class
