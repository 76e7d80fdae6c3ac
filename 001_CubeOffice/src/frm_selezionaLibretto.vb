' Exports one measurement book chosen from a list box into a temporary text file, and records
' whether the user cancelled. The list holds ListElement items whose id selects an entry in the
' shared LibrettiMisure array. The Avanti handler walks that entry's stations and, for each
' station, its points, writing one line per record. Fields are joined with ChrW(1), and section
' markers bracket each block. Load clears the Annulla flag, only the cancel button sets it, and
' both buttons hide the form rather than close it, so the flag is what tells the two outcomes
' apart.
Imports System.Globalization.CultureInfo
Imports System.IO

Public Class frm_selezionaLibretto

    ''' <summary>
    ''' Pairs the text shown in the list with the id used as the index into LibrettiMisure.
    ''' </summary>
    Public Class ListElement
        Public nomeLibretto As String
        Public idLibretto As Integer
        Public Sub New(ByVal nome As String, ByVal id As Integer)
            Me.nomeLibretto = nome
            Me.idLibretto = id
        End Sub
        ''' <summary>
        ''' ListBox shows an item by calling ToString, so each row displays the book name and never
        ''' the id.
        ''' </summary>
        Public Overrides Function tostring() As String
            Return Me.nomeLibretto
        End Function
    End Class

    Private Sub frm_selezionaLibretto_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        ' Captions come from the message table by numeric id, so the form follows the loaded
        ' language.
        Me.btnAvanti.Text = MsgLoader.getmsg(40105)
        Me.btnAnnulla.Text = MsgLoader.getmsg(40104)
        Me.LabelSeleziona.Text = MsgLoader.getmsg(40213)

        Me.Text = MsgLoader.getmsg(40214)


        ' Preselecting the first row lets Avanti export straight away without a click; an empty
        ' list leaves nothing selected.
        If (ListBoxLibretti.Items.Count >= 1) Then
            Me.ListBoxLibretti.SelectedIndex = 0
        End If


        ' Reset on every load so a cancel from an earlier showing does not carry over.
        annulla = False


    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click

        Annulla = True

        Me.Hide()


    End Sub

    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click

        ' Character code 1 separates fields, so commas, dots or spaces inside names and notes do
        ' not split a field.
        Const DBfield As String = ChrW(1)

        Dim pnt0 As frm_selezionaLibretto.ListElement
        pnt0 = DirectCast(ListBoxLibretti.SelectedItem, frm_selezionaLibretto.ListElement)

        ' With no selected row, Avanti does nothing and the form stays open.
        If (IsNothing(pnt0)) = True Then

            Exit Sub

        End If

        Dim IDone As Int16 = CShort(pnt0.idLibretto)

        ' An id of 0 is treated as no book: nothing is written and the form stays open.
        If IDone = 0 Then
            Exit Sub
        End If


        'crea il file temporaneo con il libretto da esportare
        Dim NumeroFiedlBook As Integer
        Dim NumeroMisure As Integer

        Dim filetemp As String
        ' A fixed name in the temp folder; opening with append False overwrites any earlier
        ' export, and Encoding.Default writes in the system ANSI code page.
        filetemp = ThpTempDir & "\" & "FieldBook.mis"
        Dim sw As StreamWriter = Nothing

        Try
            ' If the file cannot be created, the error is shown, nothing is written and the
            ' dialog stays open.
            sw = New StreamWriter(filetemp, False, System.Text.Encoding.Default)
        Catch ex As Exception
            MessageBox.Show(ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' The Finally block restores the cursor even if writing fails.
        Me.Cursor = Cursors.WaitCursor
        Try

            Dim top As Int16
            Try
                ' If FieldBook is Nothing, GetUpperBound throws and top becomes 0, so only the
                ' header and end markers are written. An upper bound beyond the Int16 range also
                ' ends up here as 0.
                top = CShort((LibrettiMisure(IDone).FieldBook.GetUpperBound(0)))
            Catch ex As Exception
                top = 0
            End Try

            ' Header order is title, the [filedbook] marker, the notes, then a "dm" line with the
            ' station count. For example, an upper bound of 2 gives the line dm, separator, 2,
            ' followed by two station blocks.
            sw.WriteLine(LibrettiMisure(IDone).Titolo)
            sw.writeline("[filedbook]")

            sw.writeline(LibrettiMisure(IDone).Annotazioni)

            sw.writeline("dm" & DBfield & top.ToString)

            ' Stations start at index 1, so element 0 of FieldBook is never written.
            For NumeroFiedlBook = 1 To CInt(top)

                sw.writeline("[misurefieldbook]")

                Dim topm As Int16
                Try
                    ' As for stations, a point array that is Nothing or out of range gives a count
                    ' of 0, and the block then holds only its "dm" and "ds" lines.
                    topm = CShort(LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).NomePunto.GetUpperBound(0))
                Catch ex As Exception
                    topm = 0
                End Try

                sw.writeline("dm" & DBfield & topm.ToString)

                ' The "ds" line carries 22 station fields after the tag, in a fixed order that a
                ' reader must match. Numbers are formatted with the current culture and then have
                ' commas turned into dots, so a value written as 1,5 under an Italian locale
                ' appears as 1.5.
                sw.writeline("ds" & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).NomeStazione & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).HsStazione.ToString.Replace(",", ".") & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).InfoStazione & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).CodiceStazione & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).TipoStazione.ToString & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).CoordinateStazione.x.ToString.Replace(",", ".") & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).CoordinateStazione.y.ToString.Replace(",", ".") & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).CoordinateStazione.z.ToString.Replace(",", ".") & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).GeograficheStazione.Lat.ToString.Replace(",", ".") & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).GeograficheStazione.Lon.ToString.Replace(",", ".") & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).GeograficheStazione.Alt.ToString.Replace(",", ".") & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).AttivoStazione.ToString & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).LayerStazione & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).ColoreSimbStazione.ToString & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).ColoreTxtStazione.ToString & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).DimSimbStazione.ToString.Replace(",", ".") & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).RotSimbStazione.ToString.Replace(",", ".") & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).HFontStazione.ToString.Replace(",", ".") & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).NomeFontStazione & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).OffsetStazione.x.ToString.Replace(",", ".") & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).OffsetStazione.y.ToString.Replace(",", ".") & DBfield & _
                             LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).SimboloStazione)

                ' Points are also read from index 1 up to the upper bound, one "mi" line each.
                For NumeroMisure = 1 To CInt(topm)

                    ' Same dot-decimal rule as the station line. Enum, colour and flag fields use
                    ' plain ToString, and TempoMisura, the last field, is written as it converts
                    ' to a string.
                    sw.writeline("mi" & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).NomePunto(NumeroMisure) & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).HpPunto(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).InfoPunto(NumeroMisure) & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).CodicePunto(NumeroMisure) & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).LOdiritta(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).LOrovescia(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).LOmedia(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).LOcorretta(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).LOcalcolo(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).LVdiritta(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).LVrovescia(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).LVmedia(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).LVcorretta(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).LVcalcolo(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).DTdiritta(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).DTrovescia(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).DTmedia(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).DTcorretta(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).DTcalcolo(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).DTorizzontale(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).Dislivello(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).Temperatura(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).Pressione(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).ECCtrasversale(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).ECCorizzontale(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).CostantePrisma(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).TipoPunto(NumeroMisure).ToString & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).CoordinatePunto(NumeroMisure).x.ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).CoordinatePunto(NumeroMisure).y.ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).CoordinatePunto(NumeroMisure).z.ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).GeografichePunto(NumeroMisure).Lat.ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).GeografichePunto(NumeroMisure).Lon.ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).GeografichePunto(NumeroMisure).Alt.ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).SchedaPunto(NumeroMisure).ToString & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).PhotoPunto(NumeroMisure).ToString & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).StratoPunto(NumeroMisure).ToString & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).AttivoPunto(NumeroMisure).ToString & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).LayerPunto(NumeroMisure).ToString & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).ColoreSimbPunto(NumeroMisure).ToString & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).ColoreTxtPunto(NumeroMisure).ToString & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).DimSimbPunto(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).RotSimbPunto(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).HFontPunto(NumeroMisure).ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).NomeFontPunto(NumeroMisure) & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).OffsetPunto(NumeroMisure).x.ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).OffsetPunto(NumeroMisure).y.ToString.Replace(",", ".") & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).SimboloPunto(NumeroMisure).ToString & DBfield & _
                                 LibrettiMisure(IDone).FieldBook(NumeroFiedlBook).TempoMisura(NumeroMisure))

                Next
                ' Each station block ends with an "eob" line whose value is 0.
                sw.writeline("eob" & DBfield & "0")
            Next

            ' The closing marker and a final "eob" line end the file.
            sw.writeline("[finefieldbook]")
            sw.writeline("eob" & DBfield & "0")

            ' Closing flushes the buffered text to disk before the form is hidden. The later
            ' Dispose in Finally has no further effect on a StreamWriter that is already closed.
            sw.Close()
            sw.Dispose()

            Me.Cursor = Cursors.Default

            ' On success the form is hidden with Annulla still False from Load.
            Me.Hide()
        Catch ex As Exception
            ' Any failure while writing shows the message and keeps the dialog open, and the
            ' partly written file stays on disk.
            MessageBox.Show(ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Releases the file on the error path, where Close was never reached.
            If sw IsNot Nothing Then sw.Dispose()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

End Class
