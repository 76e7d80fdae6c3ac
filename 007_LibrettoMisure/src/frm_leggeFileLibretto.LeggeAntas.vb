' Reads a comma-separated survey file line by line and turns its rows into booklet elements
' through ComponeElementoLibretto. The form's shared fields (StrEstr, PuntoLibretto and the
' station and reading values) carry data from parsing to composition. Rows with fewer than six
' columns are coordinate points. Longer rows hold a station in columns 1 to 6 and an observed
' point in columns 7 to 15. The rbt_Libretto choice selects the target: the measurements grid with
' a report written to temporary files, or the points grid. After the loop the mean station height
' is shown and the averaging and output routines for the chosen target run.
Imports System.IO

Partial Public Class frm_leggeFileLibretto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the mean station height that LeggeLibrettoAntas computes after the last row is read.
    ''' </summary>
    Friend WithEvents TextBoxQuotaMedia As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Legge i file Grb di Antas, e trasforma in libretto elettronico
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LeggeLibrettoAntas()
        ' leggere il file csv

        TipoLibretto = 3 ' antas grb
        ' Reference system and units are fixed for every file read here and are not taken from its
        ' contents.
        SistemaDiRiferimento = 1 ' SR nazionale
        UnitàPressione = 2 ' MBAR
        UnitàTemperatura = 0 ' centigradi

        ' The encoding comes from GetFileEncoding on the same path. The reader stays open for the
        ' whole loop and is closed after it.
        Dim myStream2 As StreamReader = New StreamReader(txt_file.Text, GetFileEncoding(txt_file.Text))
        Me.Cursor = Cursors.WaitCursor
        Dim riga As String
        Dim i As Integer
        Dim misura As Boolean
        Dim puntoStazione As Boolean
        NomeLibretto = txt_file.Text
        ' Keeps only the file name by cutting at the last backslash, slash or drive colon. A name with
        ' neither stays unchanged.
        For i = Len(NomeLibretto) To 1 Step -1
            ' For example, C:\rilievi\antas.csv is scanned back from the end, stops at the last
            ' backslash and leaves antas.csv.
            If Mid(NomeLibretto, i, 1) = "\" Or Mid(NomeLibretto, i, 1) = "/" Or Mid(NomeLibretto, i, 1) = ":" Then
                NomeLibretto = Mid(NomeLibretto, i + 1)
                Exit For
            End If
        Next
        ' Counters and the current station and point codes are cleared here, so values from an
        ' earlier read do not carry into this file.
        ContaRigheG = 0
        AttivoStazione = 0
        AttivoPunto = 0
        SchedaPunto = 0
        PhotoPunto = 0
        TipoPunto = 0
        AttivoPunto = 0
        CodiceStazione = ""
        CodicePunto = ""
        Temperatura = 20
        Pressione = 760


        ' Libretto mode shows the measurements grid and turns the report on. Points mode shows the
        ' points grid, hides the out-of-tolerance button and restarts ContaPuntiCoord.
        TrasferisceInLibretto = rbt_Libretto.Checked
        If TrasferisceInLibretto Then
            DataGridViewMisure.Visible = True
            DataGridViewMisure.BringToFront()
            ScriveReport = True
        Else
            DataGridViewPunti.Visible = True
            DataGridViewPunti.BringToFront()
            btn_fuoriTolleranza.Visible = False
            ScriveReport = False
            ContaPuntiCoord = 0
        End If
        Dim Est As Double
        Dim Nord As Double
        Dim Quota As Double
        Dim Valida As Boolean
        Dim ContaStaz As Integer
        Dim NumCol As Integer
        Dim PuntoPrecedente As String
        Dim ok As Integer

        ' If the report file cannot be created, report writing is switched off and reading carries on.
        Try
            If ScriveReport = True Then
                ' myStream is a shared writer. After the loop it is closed and reopened on a
                ' second report file, so it must stay open until then.
                myStream = New StreamWriter(ThpTempDir & "\" & "reportlib_2.prt")
            End If
        Catch ex As Exception
            ScriveReport = False
        End Try
        RigheTab = 3 ' contatore delle righe per la matrice inserita nella stampa Libretto
        ContaStazioni = 0 ' contatore delle stazioni
        TrasferisceInLibretto = rbt_Libretto.Checked
        ' The chosen mode is saved in the user settings.
        My.Settings.TrasferisceInLibretto = TrasferisceInLibretto
        My.Settings.Save()
        EsistonoMedie = False ' elementi medi lunghezza t
        ContaUndo = 0
        cmb_stazioni.Items.Clear()
        contaFt = 0
        ListBoxStazioniDaMediare.Items.Clear()
        ' QuotaMediaLavoro holds a running sum of station heights until the loop ends. ContaStaz
        ' counts how many heights went into it.
        QuotaMediaLavoro = 0
        ContaStaz = 0

        ' PuntoPrecedente keeps the last station name that produced a station element.
        PuntoPrecedente = ""
        Do While Not myStream2.EndOfStream
            riga = myStream2.ReadLine
            ' Blank lines jump to NextRiga and reach neither branch.
            If riga.Trim = "" Then
                GoTo NextRiga
            End If
            ' The returned count is used as the number of columns, and StrEstr is read as the
            ' split fields.
            NumCol = estrai(",", riga)
            misura = False
            puntoStazione = False
            PuntoValido = False
            ' Per-row reset: readings start at -1, distance and station height at 0, and Valida at
            ' False, so a rejected previous row does not block this one.
            LetturaOrizzontale = -1
            LetturaVerticale = -1
            DistanzaInclinata = 0
            QuotaStaz = 0
            Valida = False

            ' Short row layout: name, Est, Nord, Quota, and then a fifth field whose quotes are
            ' stripped but which is not used. An empty name sets Valida, so no element is
            ' composed. Val yields 0 for non-numeric text, so a bad number gives 0 rather than
            ' rejecting the row.
            If NumCol < 6 Then ' dati di stesura
                Try
                    StrEstr(0) = Replace(StrEstr(0), """", "", 1)
                    PuntoLibretto = StrEstr(0).Trim
                    If PuntoLibretto = "" Then
                        Valida = True
                    End If
                    Est = 0
                    Nord = 0
                    Quota = 0
                    Try
                        Est = Val(Replace(StrEstr(1), ",", "."))
                    Catch ex As Exception
                        Valida = True
                    End Try
                    Try
                        Nord = Val(Replace(StrEstr(2), ",", "."))
                    Catch ex As Exception
                        Valida = True
                    End Try
                    Try
                        Quota = Val(Replace(StrEstr(3), ",", "."))
                    Catch ex As Exception
                        Valida = True
                    End Try
                    Try
                        StrEstr(4) = Replace(StrEstr(4), """", "", 1)
                        Dim Lavoro As String = StrEstr(4)
                    Catch ex As Exception

                    End Try
                    If Valida = False Then
                        PuntoValido = True
                        ' A plain coordinate point is composed with both puntoStazione and misura
                        ' False.
                        ComponeElementoLibretto(puntoStazione, misura, Nord, Est, Quota, ok, NomeStazione)

                    End If
                Catch ex As Exception

                End Try
            Else

                ' Once Valida is True it stays True for the rest of the row. Continue For only
                ' moves to the next column. An empty name or a failed value therefore blocks the
                ' later station and point calls of that row.
                For i = 1 To NumCol
                    StrEstr(i - 1) = StrEstr(i - 1).Replace("""", "")
                    Select Case i
                        Case 1
                            PuntoLibretto = StrEstr(i - 1).Trim
                            If PuntoLibretto = "" Then
                                Valida = True
                                Continue For
                            End If
                            If Len(PuntoLibretto) > LtestoMax Then LtestoMax = CShort(Len(PuntoLibretto))
                        Case 2
                            Info = StrEstr(i - 1).Trim
                        Case 3 ' Nord stazione
                            Try
                                NordStaz = Val(Replace(StrEstr(i - 1), ",", "."))
                            Catch ex As Exception
                                Valida = True
                                Continue For
                            End Try
                        Case 4 ' Est Stazione
                            Try
                                EstStaz = Val(Replace(StrEstr(i - 1), ",", "."))
                            Catch ex As Exception
                                Valida = True
                                Continue For
                            End Try
                        Case 5 ' Quota stazione
                            Try
                                QuotaStaz = Val(Replace(StrEstr(i - 1), ",", "."))
                                ' Only non-zero heights are averaged. For example, heights 120.5,
                                ' 0 and 130.5 add 251 to the sum and 2 to ContaStaz.
                                If QuotaStaz <> 0 Then
                                    QuotaMediaLavoro += QuotaStaz
                                    ContaStaz += 1
                                End If
                            Catch ex As Exception
                                Valida = True
                                Continue For
                            End Try
                        Case 6 ' altezza strumento
                            Try
                                Hstaz = Val(Replace(StrEstr(i - 1), ",", "."))
                            Catch ex As Exception
                                Valida = True
                                Continue For
                            End Try
                            If Valida Then Continue For
                            ' qui va scritto il dato di stazione in filemem e filestaz
                            ' si fa in componi elemento
                            If PuntoPrecedente = PuntoLibretto Then Continue For
                            ' PuntoPrecedente changes only here, so one station element is
                            ' composed for each run of consecutive rows with the same station
                            ' name. The skip above affects only this call: columns 7 to 15 of the
                            ' repeated rows are still read.
                            PuntoPrecedente = PuntoLibretto
                            misura = True
                            puntoStazione = True
                            PuntoValido = True
                            ' A station is composed with misura and puntoStazione both True. It
                            ' uses the coordinates and height read from columns 3 to 6.
                            ComponeElementoLibretto(puntoStazione, misura, EstStaz, NordStaz, QuotaStaz, ok, NomeStazione)
                        Case 7
                            ' PuntoLibretto is overwritten with the observed point's name.
                            ' LtestoMax keeps the longest name seen in either name column.
                            PuntoLibretto = StrEstr(i - 1).Trim
                            If PuntoLibretto = "" Then
                                Valida = True
                                Continue For
                            End If
                            If Len(PuntoLibretto) > LtestoMax Then LtestoMax = CShort(Len(PuntoLibretto))
                        Case 8
                            Info = StrEstr(i - 1).Trim
                        Case 9
                            Try
                                Hprisma = Val(Replace(StrEstr(i - 1), ",", "."))
                            Catch ex As Exception
                                Valida = True
                                Continue For
                            End Try
                        Case 10
                            Try
                                LetturaOrizzontale = Val(Replace(StrEstr(i - 1), ",", "."))
                            Catch ex As Exception
                                Valida = True
                                Continue For
                            End Try
                        Case 11
                            Try
                                LetturaVerticale = Val(Replace(StrEstr(i - 1), ",", "."))
                            Catch ex As Exception
                                Valida = True
                                Continue For
                            End Try
                        Case 12
                            Try
                                DistanzaInclinata = Val(Replace(StrEstr(i - 1), ",", "."))
                            Catch ex As Exception
                                Valida = True
                                Continue For
                            End Try
                        Case 13
                            Try
                                Est = Val(Replace(StrEstr(i - 1), ",", "."))
                            Catch ex As Exception
                                Valida = True
                                Continue For
                            End Try
                        Case 14
                            Try
                                Nord = Val(Replace(StrEstr(i - 1), ",", "."))
                            Catch ex As Exception
                                Valida = True
                                Continue For
                            End Try
                        Case 15
                            Try
                                Quota = Val(Replace(StrEstr(i - 1), ",", "."))
                            Catch ex As Exception
                                Valida = True
                                Continue For
                            End Try
                            If Not Valida Then
                                ' Column 15 closes the row. Its readings are copied into the mean
                                ' fields, and the point is composed with puntoStazione True and
                                ' misura False. A row with fewer than 15 columns never reaches
                                ' this, so it yields at most a station element.
                                LetturaOmedia = LetturaOrizzontale
                                LetturaVmedia = LetturaVerticale
                                DistanzaMedia = DistanzaInclinata
                                misura = False
                                puntoStazione = True
                                PuntoValido = True
                                ComponeElementoLibretto(puntoStazione, misura, Nord, Est, Quota, ok, NomeStazione)
                            End If

                    End Select

                Next
            End If

NextRiga:
        Loop
        myStream2.Close()
        myStream2.Dispose()
        If ContaStaz > 0 Then
            ' Continuing the example, 251 / 2 gives 125.5. When no station height is non-zero, 100
            ' is used instead.
            QuotaMediaLavoro = QuotaMediaLavoro / ContaStaz
        Else
            QuotaMediaLavoro = 100
        End If
        ' The mean height is formatted with Dec_Quota decimals.
        TextBoxQuotaMedia.Text = MyOutFormat(QuotaMediaLavoro, Dec_Quota, 0)
        Try
            If TrasferisceInLibretto Then
                If ContaStazioni > 0 Then
                    ' Averaging and the station table run only when at least one station was
                    ' counted. The points table goes into the report only when the report writer
                    ' opened.
                    ComponeMediaMisure(ContaStazioni, ContaPunti)
                    ScriveTabellaStazione(True, Bianco, ContaStazioni, ContaPunti, ok)
                    If ScriveReport Then
                        AggiungeTabellaPunti(ContaStazioni, ContaPunti)
                    End If
                End If
                If ScriveReport Then
                    ' Order matters here. The body file reportlib_2 is closed first, so myStream
                    ' can be reopened on reportlib_1 for the header from TestaTabella.
                    ' FormaFileTabella runs only after both files are closed.
                    myStream.Close()
                    myStream.Dispose()
                    myStream = New StreamWriter(ThpTempDir & "\" & "reportlib_1.prt")
                    TestaTabella()
                    myStream.Close()
                    myStream.Dispose()
                    FormaFileTabella()
                End If
                Me.Cursor = Cursors.Default
                LabelMessaggio.Visible = False
                ' The scroll is set only when the grid has rows, so an empty result is never
                ' scrolled.
                If DataGridViewMisure.Rows.Count > 0 Then DataGridViewMisure.FirstDisplayedScrollingRowIndex = 0
                MessaggiReport()
            Else
                ' In points mode MediaPunti runs before ScriveInGrigliaPunti fills the points
                ' grid.
                MediaPunti()
                ScriveInGrigliaPunti()

            End If
        Catch ex As Exception

        End Try


        Noclick = False
    End Sub

End Class
