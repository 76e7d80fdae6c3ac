' Reads a comma-separated survey record file: a header line gives the book name, time fields, a
' prism value, pressure and temperature, then each line is tagged A (station with coordinates), B
' (coordinates for the next observation), C (observation) or F (observation carrying its own
' coordinates). The helper estrai splits each line into the shared StrEstr array, and the parsed
' values are left in shared form fields before ComponeElementoLibretto is called once per
' non-empty record. A B record sets GiaFornito so that only the next C record takes B's
' coordinates instead of its own. After the loop, the average elevation is computed. Depending on
' rbt_Libretto, the results go either to the measurement table plus two report files, or to the
' points grid.
Imports CubeDoc.ThCalcoli
Partial Public Class frm_leggeFileLibretto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set from header field 12 divided by 1000, so a value of 30 becomes 0.03.
    ''' </summary>
    Dim CostantePrisma As Single

    Public Sub LeggeLeicaStyle()
        'prende i dati in formato libretto elettronico automatico Leica Style
        TipoLibretto = 3
        SistemaDiRiferimento = 1

        ' The encoding comes from GetFileEncoding. The reader is closed only after the record
        ' loop.
        Dim Stream As New System.IO.StreamReader(txt_file.Text, GetFileEncoding(txt_file.Text))
        Dim fa As String
        Dim SiStazione As Boolean
        Dim SiPunto As Boolean
        Dim GiaFornito As Boolean
        Dim Hshift As Double
        Dim Nstaz As Integer
        Dim Orizzontale, Verticale, QuotaPunto As Double

        Me.Cursor = Cursors.WaitCursor

        UnitàPressione = 2
        UnitàTemperatura = 0

        NomeLibretto = txt_file.Text

        ' Keeps only the text after the last \, / or :, so C:\dati\rilievo.txt becomes
        ' rilievo.txt. If the header parses, field 0 replaces this name.
        For npt As Integer = Len(NomeLibretto) To 1 Step -1
            If Mid(NomeLibretto, npt, 1) = "\" Or Mid(NomeLibretto, npt, 1) = "/" Or Mid(NomeLibretto, npt, 1) = ":" Then
                NomeLibretto = Mid(NomeLibretto, npt + 1)
                Exit For
            End If
        Next

        ' Shared counters and point state are reset so that values from a previous file do not
        ' leak into this one.
        ContaRigheG = 0
        AttivoStazione = 0

        AttivoPunto = 0
        SchedaPunto = 0
        PhotoPunto = 0
        TipoPunto = 0
        AttivoPunto = 0

        CodiceStazione = ""
        CodicePunto = ""

        ' These defaults remain if the header does not supply pressure and temperature.
        Temperatura = 20
        Pressione = 760

        TrasferisceInLibretto = rbt_Libretto.Checked

        ' The radio button decides the target: the measurement grid with a report, or the
        ' coordinate grid without one.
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

        ' If the report file cannot be created, ScriveReport turns False and every later report
        ' step is skipped.
        Try
            If ScriveReport Then
                myStream = New IO.StreamWriter(ThpTempDir & "\reportlib_2.prt")
            End If
        Catch ex As Exception
            ScriveReport = False
        End Try


        RigheTab = 3
        ContaStazioni = 0

        TrasferisceInLibretto = rbt_Libretto.Checked

        ' The chosen mode is persisted in the user settings.
        My.Settings.TrasferisceInLibretto = TrasferisceInLibretto
        My.Settings.Save()

        EsistonoMedie = False
        ContaUndo = 0

        cmb_stazioni.Items.Clear()

        contaFt = 0

        ListBoxStazioniDaMediare.Items.Clear()

        ' Any exception inside this block stops the remaining header assignments, and those values
        ' keep the defaults set above.
        Try

            fa = Stream.ReadLine
            estrai(",", fa)
            NomeLibretto = StrEstr(0).Trim
            TempoMisura = ""
            ' Joins fields 3 to 8 with single spaces, e.g. 1,2,3,4,5,6 becomes "1 2 3 4 5 6".
            For k As Integer = 3 To 8
                TempoMisura &= StrEstr(k)
                If k < 8 Then
                    TempoMisura &= " "
                End If
            Next
            CostantePrisma = Val(StrEstr(12).Replace(",", ".")) / 1000
            ' Example: 10132 gives 1013.2, then times 750/1000 gives 759.9.
            Pressione = Val(StrEstr(13).Replace(",", ".")) / 10 * 750 / 1000
            Temperatura = Val(StrEstr(14).Replace(",", ".")) / 10
            Hshift = Val(StrEstr(16).Replace(",", "."))
        Catch ex As Exception
        End Try


        ' Sums every elevation read from A, B, F and those C records without a preceding B.
        ' contaMedie counts these terms for the average.
        QuotaMediaLavoro = 0
        Dim contaMedie As Integer = 0
        Do While Not Stream.EndOfStream
            fa = Stream.ReadLine
            If fa.Trim = "" Then Continue Do
            ' Flags are cleared per record, so an unknown tag or a failed A record reaches
            ' ComponeElementoLibretto as neither station nor point.
            SiStazione = False
            SiPunto = False
            PuntoValido = False
            If estrai(",", fa) > 0 Then
                Select Case StrEstr(0)
                    ' The station flags are set only at the end of the Try, so a parse failure
                    ' anywhere before them leaves the record unflagged.
                    Case "A"
                        Try
                            PuntoLibretto = StrEstr(1).Trim
                            If Len(PuntoLibretto) > LtestoMax Then LtestoMax = Len(PuntoLibretto)
                            NordStaz = Val(Replace(StrEstr(2), ",", "."))
                            EstStaz = Val(Replace(StrEstr(3), ",", "."))
                            QuotaStaz = Val(Replace(StrEstr(4), ",", "."))
                            QuotaMediaLavoro += QuotaStaz
                            contaMedie += 1
                            Hstaz = Val(Replace(StrEstr(5), ",", "."))
                            TempoMisura = ""
                            For k As Integer = 7 To 12
                                TempoMisura &= StrEstr(k)
                                If k < 12 Then
                                    TempoMisura &= " "
                                End If
                            Next
                            ' Info is guarded on its own so that a missing field 13 does not
                            ' discard the station.
                            Try
                                Info = StrEstr(13).Trim
                            Catch ex As Exception
                                Info = ""
                            End Try
                            SiStazione = True
                            SiPunto = True
                            PuntoValido = True
                        Catch ex As Exception
                        End Try

                    ' GiaFornito is set even if parsing throws. The parsed coordinates stay in the
                    ' locals for the following C record.
                    Case "B"
                        Try
                            PuntoLibretto = StrEstr(1).Trim
                            Verticale = Val(Replace(StrEstr(3), ",", "."))
                            Orizzontale = Val(Replace(StrEstr(4), ",", "."))
                            QuotaPunto = Val(Replace(StrEstr(5), ",", "."))
                            QuotaMediaLavoro += QuotaPunto
                            contaMedie += 1
                            TempoMisura = ""
                            For k As Integer = 7 To 12
                                TempoMisura &= StrEstr(k)
                                If k < 12 Then
                                    TempoMisura &= " "
                                End If
                            Next
                            Try
                                Info = StrEstr(13).Trim
                            Catch ex As Exception
                                Info = ""
                            End Try
                        Catch ex As Exception
                        End Try
                        GiaFornito = True
                        PuntoValido = True

                    ' Fields: 1 point name, 2 and 3 readings, 5 slope distance, 7 prism height, 8
                    ' to 10 coordinates, 13 to 18 time, 19 info. PuntoValido is not set here, so
                    ' it stays False from the reset above.
                    Case "C"
                        PuntoLibretto = StrEstr(1).Trim
                        If Len(PuntoLibretto) > LtestoMax Then LtestoMax = Len(PuntoLibretto)
                        Try
                            Hprisma = Val(Replace(StrEstr(7), ",", "."))
                        Catch ex As Exception
                        End Try
                        ' The distances are zeroed first, so a failed parse yields 0 rather than
                        ' the previous record's value.
                        DistanzaInclinata = 0
                        DistanzaMedia = 0
                        Try
                            DistanzaInclinata = Val(Replace(StrEstr(5), ",", "."))
                            DistanzaMedia = DistanzaInclinata
                        Catch ex As Exception
                        End Try
                        Try
                            ' The reading is divided by 7200, then scaled by 100/90. For example,
                            ' 648000 gives 90, then 100.
                            LetturaOrizzontale = Val(Replace(StrEstr(2), ",", ".")) / (3600 * 2) * 100 / 90
                            LetturaOmedia = LetturaOrizzontale
                        Catch ex As Exception
                        End Try
                        Try
                            LetturaVerticale = Val(Replace(StrEstr(3), ",", ".")) / (3600 * 2) * 100 / 90
                            LetturaVmedia = LetturaVerticale
                        Catch ex As Exception
                        End Try
                        TempoMisura = ""
                        For k As Integer = 13 To 18
                            TempoMisura &= StrEstr(k)
                            If k < 18 Then
                                TempoMisura &= " "
                            End If
                        Next
                        Try
                            Info = StrEstr(19).Trim
                        Catch ex As Exception
                            Info = ""
                        End Try
                        ' When a B record came just before, its coordinates are kept and were
                        ' already added to the average, so they are not counted twice.
                        If Not GiaFornito Then
                            Verticale = Val(Replace(StrEstr(8), ",", "."))
                            Orizzontale = Val(Replace(StrEstr(9), ",", "."))
                            QuotaPunto = Val(Replace(StrEstr(10), ",", "."))
                            QuotaMediaLavoro += QuotaPunto
                            contaMedie += 1
                        End If
                        ' Cleared so that a B record applies to exactly one following observation.
                        GiaFornito = False
                        SiStazione = False
                        SiPunto = True

                    ' Same layout as C, but coordinates always come from fields 8 to 10,
                    ' GiaFornito is ignored, and PuntoValido is set.
                    Case "F" ' PUNTO PER TERREMOTI - STESSO DEL PRECEDENTE

                        PuntoLibretto = StrEstr(1).Trim
                        If Len(PuntoLibretto) > LtestoMax Then LtestoMax = Len(PuntoLibretto)
                        Try
                            Hprisma = Val(Replace(StrEstr(7), ",", "."))
                        Catch ex As Exception
                        End Try
                        DistanzaInclinata = 0
                        DistanzaMedia = 0
                        Try
                            DistanzaInclinata = Val(Replace(StrEstr(5), ",", "."))
                            DistanzaMedia = DistanzaInclinata
                        Catch ex As Exception
                        End Try
                        Try
                            LetturaOrizzontale = Val(Replace(StrEstr(2), ",", ".")) / (3600 * 2) * 100 / 90
                            LetturaOmedia = LetturaOrizzontale
                        Catch ex As Exception
                        End Try
                        Try
                            LetturaVerticale = Val(Replace(StrEstr(3), ",", ".")) / (3600 * 2) * 100 / 90
                            LetturaVmedia = LetturaVerticale
                        Catch ex As Exception
                        End Try
                        TempoMisura = ""
                        For k As Integer = 13 To 18
                            TempoMisura &= StrEstr(k)
                            If k < 18 Then
                                TempoMisura &= " "
                            End If
                        Next
                        Try
                            Info = StrEstr(19).Trim
                        Catch ex As Exception
                            Info = ""
                        End Try
                        Verticale = Val(Replace(StrEstr(8), ",", "."))
                        Orizzontale = Val(Replace(StrEstr(9), ",", "."))
                        QuotaPunto = Val(Replace(StrEstr(10), ",", "."))
                        QuotaMediaLavoro += QuotaPunto
                        contaMedie += 1
                        SiStazione = False
                        SiPunto = True
                        PuntoValido = True
                End Select

                ' Receives the coordinate locals, which keep their last assigned values when the
                ' current record does not set them.
                ComponeElementoLibretto(SiPunto, SiStazione, Orizzontale, Verticale, QuotaPunto, Nstaz, NomeStazione)
            End If
        Loop

        Stream.Close()
        Stream.Dispose()

        'calcola quota libera media stazioni

        If contaMedie > 0 Then
            ' For example, elevations 100, 102 and 104 give 102. With no elevations, 100 is used.
            QuotaMediaLavoro /= contaMedie
        Else
            QuotaMediaLavoro = 100
        End If
        ' Formatted with Dec_Quota decimals.
        TextBoxQuotaMedia.Text = MyOutFormat(QuotaMediaLavoro, Dec_Quota, 0)
        If TrasferisceInLibretto Then
            ' Station averaging and the station table run only if at least one station was
            ' registered. The point table is appended to the open report.
            If ContaStazioni > 0 Then
                ComponeMediaMisure(ContaStazioni, ContaPunti)
                ScriveTabellaStazione(True, Bianco, ContaStazioni, ContaPunti, Nstaz)
                If ScriveReport Then
                    AggiungeTabellaPunti(ContaStazioni, ContaPunti)
                End If
            End If
            ' The body report is closed first, then the header is written to a separate file.
            ' FormaFileTabella runs only after both files are closed.
            If ScriveReport Then
                myStream.Close()
                myStream.Dispose()
                myStream = New IO.StreamWriter(ThpTempDir & "\reportlib_1.prt")
                TestaTabella()
                myStream.Close()
                myStream.Dispose()
                FormaFileTabella()
            End If
            Me.Cursor = Cursors.Default
            LabelMessaggio.Visible = False
            ' Scrolls to the top only when rows exist, since setting the index on an empty grid is
            ' not valid.
            If DataGridViewMisure.Rows.Count > 0 Then
                DataGridViewMisure.FirstDisplayedScrollingRowIndex = 0
            End If
            MessaggiReport()
        Else
            ' In coordinate mode, the points are averaged and then written to the points grid.
            MediaPunti()
            ScriveInGrigliaPunti()
        End If

        ' Cleared only after loading completes.
        Noclick = False

    End Sub

End Class
