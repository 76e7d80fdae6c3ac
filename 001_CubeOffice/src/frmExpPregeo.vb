' Builds a pipe-delimited .dat export from the measurement books in LibrettiMisure through a
' tabbed form. The caller sets NumGPS, NumTopo, indGPS and indTopo before the form loads. Load
' restores the settings saved by MemoParametriPregeo and calls LeggeListaPunti, which fills the
' base and point lists, the start and end times and the rounded averages, and preloads base
' coordinates through trovaBase or trovaPunto. btnAvanti_Click validates with LeggeValori, which
' also saves the settings, writes header records and then GPS or topo records, and copies every
' written line into ListBoxListaPregeo; a later click with that list visible closes the form.
Imports CubeOffice.var_global

Public Class frmExpPregeo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Running sum of point z coordinates built by LeggeListaPunti, then divided by the point count
    ''' and rounded into TextBoxQuota.
    ''' </summary>
    Dim QuotaMedia As Double
    ''' <summary>
    ''' Running sum of point x coordinates built the same way as QuotaMedia, ending rounded in
    ''' TextBoxEst.
    ''' </summary>
    Dim EstMedio As Double
    ''' <summary>
    ''' While True, the two list selection handlers return at once, so refilling the lists in code
    ''' does not overwrite the base fields.
    ''' </summary>
    Dim NoClick As Boolean
    ''' <summary>
    ''' Count of active GPS books, set by the caller; zero disables the GPS tab and check boxes and
    ''' skips every GPS path.
    ''' </summary>
    Public NumGPS As Int16
    ''' <summary>
    ''' Count of selected topo books; the topo averaging and export paths run only when it equals
    ''' exactly 1.
    ''' </summary>
    Public NumTopo As Int16
    ''' <summary>
    ''' Zero-based list of LibrettiMisure indices for active GPS books: entry ii - 1 is compared
    ''' with book number i, so the books themselves are numbered from 1.
    ''' </summary>
    Public indGPS() As Integer
    ''' <summary>
    ''' Only element 0 is read, as the single topo book to average and export.
    ''' </summary>
    Public indTopo() As Integer
    Public InputCosa As String
    ''' <summary>
    ''' Culture used for the first, full date-and-time parse attempt in GetDataFromString and
    ''' GetTimeFromString.
    ''' </summary>
    Dim itIT As New System.Globalization.CultureInfo("it-IT")


    Private Sub frmExpPregeo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts on the first tab; btnAnnulla and btnAvanti also treat index 0 as the home tab.
        TabPregeo.SelectedIndex = 0
        ' With no GPS books the second tab and the matrix and antenna options stay disabled, since
        ' none of their values are exported.
        If NumGPS = 0 Then
            TabPage2.Enabled = False
            CheckBoxMat.Enabled = False
            CheckBoxAntenna.Enabled = False
        End If
        ' Precision inputs are disabled when there is no topo book, even though they are still
        ' validated and written in the header.
        If NumTopo = 0 Then
            GroupBoxPrecisioni.Enabled = False
        End If
        ' The output list is laid over the tab control at the same size and place and stays hidden
        ' until an export has been written.
        ListBoxListaPregeo.Visible = False
        ListBoxListaPregeo.Size = TabPregeo.Size
        ListBoxListaPregeo.Location = TabPregeo.Location

        ' Builds the default date as ddMMyyyy with zero-padding; for day 5 of month 3 the text
        ' starts with "05" "03" followed by the four-digit year.
        Dim anno As String = CStr(Year(Date.Now))
        Dim mese As String = CStr(Month(Date.Now))
        If Len(mese) < 2 Then mese = "0" & mese
        Dim giorno As String = CStr(DateAndTime.Day(Date.Now))
        If Len(giorno) < 2 Then giorno = "0" & giorno

        TextBoxData.Text = giorno & mese & anno
        TextBoxProtocollo.Text = ""

        ' Fallback values shown when the settings file is missing or shorter than expected.
        Dim Cognome As String = ""
        Dim Nome As String = ""
        Dim Qualifica As String = "GEOMETRA"
        Dim Provincia As String = "Milano"
        Dim Comune As String = ""
        Dim Lineare As String = "10"
        Dim Angolare As String = "20"
        Dim Tipo As String = "FR=Frazionamento"
        Dim MetodologiaR As String = "1"
        Dim RicevitoreR As String = "1"
        Dim NotaR As String = ""

        ' Settings file in the data folder; its line order must match what MemoParametriPregeo
        ' writes.
        Dim fileIniPregeo As String = GetDataFolder() & "WPreGeo.txt"
        Cursor.Current = Cursors.WaitCursor
        ' Set before any list is touched and cleared only after LeggeListaPunti, so selection
        ' events raised while the lists are rebuilt do nothing.
        NoClick = True
        If System.IO.File.Exists(fileIniPregeo) Then
            Dim fileReader As System.IO.StreamReader
            ' Read with the system default encoding, the same one StreamWriter in
            ' MemoParametriPregeo does not specify, so text round-trips on the same machine.
            fileReader = New System.IO.StreamReader(fileIniPregeo, System.Text.Encoding.Default)
            Try
                ' StreamReader.ReadLine returns Nothing at end of file instead of throwing, so a
                ' short file leaves later variables as Nothing, which the controls show as empty
                ' text.
                Cognome = fileReader.ReadLine
                Nome = fileReader.ReadLine
                Qualifica = fileReader.ReadLine
                Provincia = fileReader.ReadLine
                Comune = fileReader.ReadLine

                fileReader.ReadLine()           'Quota
                fileReader.ReadLine()           'Est

                Lineare = fileReader.ReadLine
                Angolare = fileReader.ReadLine
                Tipo = fileReader.ReadLine

                fileReader.ReadLine()   ' sfuso 
                fileReader.ReadLine()

                MetodologiaR = fileReader.ReadLine
                RicevitoreR = fileReader.ReadLine
                NotaR = fileReader.ReadLine
            Catch ex As Exception
            End Try
            ' The reader is closed outside the Try, so a failed read still releases the file.
            fileReader.Close()
            fileReader.Dispose()
        End If

        TextBoxCognome.Text = Cognome
        TextBoxNome.Text = Nome
        ComboBoxQualifica.Text = Qualifica
        ComboBoxProvincia.Text = Provincia
        TextBoxComune.Text = Comune
        TextBoxFoglio.Text = ""
        TextBoxMappali.Text = ""
        ComboBoxLineare.Text = Lineare
        ComboBoxAngolare.Text = Angolare
        ComboBoxTipo.Text = Tipo
        ' Sheet, parcels and note are never restored and must be typed for each export.
        TextBoxNota.Text = ""

        RadioButtonRTK.Checked = True
        RadioButtonBase.Checked = False
        ' Restores the method radio choice saved as "1" for RTK and "2" for base.
        If MetodologiaR = "2" Then
            RadioButtonRTK.Checked = False
            RadioButtonBase.Checked = True
        End If
        RadioButtonDoppia.Checked = True
        RadioButtonMono.Checked = False
        ' Restores the receiver choice saved as "1" for dual and "2" for single.
        If RicevitoreR = "2" Then
            RadioButtonDoppia.Checked = False
            RadioButtonMono.Checked = True
        End If

        ' Base fields start empty; LeggeListaPunti fills them from the first base or first point
        ' when GPS books exist.
        TextBoxBase.Text = ""
        TextBoxGx.Text = ""
        TextBoxGy.Text = ""
        TextBoxGz.Text = ""
        TextBoxDataInizio.Text = ""
        TextBoxOraInizio.Text = ""
        TextBoxDataFine.Text = ""
        TextBoxOraFine.Text = ""
        TextBoxNotaR.Text = NotaR

        ' Antenna height starts at zero and the antenna check box starts checked, which forces
        ' zero heights in the export until the user unchecks it.
        Dim hcAntenna As Double = 0.0
        TextBoxHAntenna.Text = MyOutFormat(hcAntenna, "0.000", 0)
        CheckBoxAntenna.Checked = True
        CheckBoxMat.Checked = True
        CheckBox4_5.Checked = True

        ' Must run after the controls above are reset, because it overwrites the base, time and
        ' average fields.
        LeggeListaPunti()
        NoClick = False
    End Sub
    ''' <summary>
    ''' Finds base name S among the GPS records of every book and copies its base coordinates into
    ''' the base fields, formatted to three decimals.
    ''' </summary>
    Public Sub trovaBase(ByVal S As String)
        Dim i, k As Int32
        Dim b As String
        ' Books and records are scanned from index 1; element 0 of each array is never read.
        For k = 1 To LibrettiMisure.GetUpperBound(0)
            ' A book with no PuntiGPS array makes GetUpperBound throw, which is treated as zero
            ' records.
            Try
                i = LibrettiMisure(k).PuntiGPS.GetUpperBound(0)
            Catch ex As Exception
                i = 0
            End Try
            For h = 1 To i
                b = LibrettiMisure(k).PuntiGPS(h).gpsBase
                If b = S Then
                    TextBoxBase.Text = b
                    TextBoxGx.Text = MyOutFormat(LibrettiMisure(k).PuntiGPS(h).gpsBCoord.x, "0.000", 0)
                    TextBoxGy.Text = MyOutFormat(LibrettiMisure(k).PuntiGPS(h).gpsBCoord.y, "0.000", 0)
                    TextBoxGz.Text = MyOutFormat(LibrettiMisure(k).PuntiGPS(h).gpsBCoord.z, "0.000", 0)
                    ' Exit For leaves only the h loop, so the scan continues with later books and
                    ' a later match overwrites the fields.
                    Exit For
                End If
            Next h
        Next k
    End Sub
    ''' <summary>
    ''' Finds the first measured point named S, converts its stored latitude, longitude and altitude
    ''' to geocentric x, y, z and shows them as the base, so a point can serve as base when it has
    ''' no base record.
    ''' </summary>
    Public Sub trovaPunto(ByVal S As String)
        Dim i, k, j, nk As Int32
        Dim b As String = ""
        Dim lat, lon, quota As Double
        For k = 1 To LibrettiMisure.GetUpperBound(0)
            Try
                i = LibrettiMisure(k).PuntiGPS.GetUpperBound(0)
            Catch ex As Exception
                i = 0
            End Try
            For h = 1 To i
                For j = 1 To LibrettiMisure(k).PuntiGPS(h).gpsNomiP.GetUpperBound(0)
                    ' Empty slots in gpsNomiP are skipped; names and coordinates share index j.
                    If LibrettiMisure(k).PuntiGPS(h).gpsNomiP(j) <> "" Then
                        b = LibrettiMisure(k).PuntiGPS(h).gpsNomiP(j)
                        If b = S Then
                            TextBoxBase.Text = b
                            ' The stored angles are in degrees and are converted to radians before
                            ' the conversion call; for example 45 degrees becomes about 0.7854.
                            lat = LibrettiMisure(k).PuntiGPS(h).gpsCoordg(j).Lat * Math.PI / 180
                            lon = LibrettiMisure(k).PuntiGPS(h).gpsCoordg(j).Lon * Math.PI / 180
                            quota = LibrettiMisure(k).PuntiGPS(h).gpsCoordg(j).Alt
                            Dim xg, yg, zg As Double
                            RefSystemDatum.Geodesia.Da_Geografiche_a_Geocentriche(lat, lon, quota, xg, yg, zg, _
                            AsseMaggioreWGS, eWGS)
                            TextBoxGx.Text = MyOutFormat(xg, "0.000", 0)
                            TextBoxGy.Text = MyOutFormat(yg, "0.000", 0)
                            TextBoxGz.Text = MyOutFormat(zg, "0.000", 0)
                            ' Returns on the first match, unlike trovaBase, so an earlier book
                            ' wins when names repeat.
                            Return
                        End If
                    End If
                Next j
            Next h
        Next k
    End Sub

    ''' <summary>
    ''' Returns the date part as dd/MM/yyyy. A full "dd/MM/yyyy HH:mm:ss" stamp is tried first, then
    ''' a bare date. Any other input, including an empty string, returns today's date.
    ''' </summary>
    Public Function GetDataFromString(ByVal d As String) As String
        Try
            Dim a As Date
            ' In these patterns "HH" is the 24-hour hour field.
            If Date.TryParseExact(d, "dd/MM/yyyy HH:mm:ss", itIT, System.Globalization.DateTimeStyles.None, a) = False Then
                ' The fallback parse uses the current culture, so a bare date must still match
                ' dd/MM/yyyy exactly.
                a = Date.ParseExact(d, "dd/MM/yyyy", Nothing)
            End If
            Return a.ToString("dd/MM/yyyy")
        Catch ex As Exception
            Return Date.Now.ToString("dd/MM/yyyy")
        End Try
    End Function
    ''' <summary>
    ''' Returns the time part as HH:mm:ss, accepting a full stamp or a bare time. Any other input,
    ''' including an empty string, returns the current time.
    ''' </summary>
    Public Function GetTimeFromString(ByVal d As String) As String
        Try
            Dim a As Date
            If Date.TryParseExact(d, "dd/MM/yyyy HH:mm:ss", itIT, System.Globalization.DateTimeStyles.None, a) = False Then
                ' A bare time must match HH:mm:ss exactly; "9:05:00" fails and gives the current
                ' time.
                a = Date.ParseExact(d, "HH:mm:ss", Nothing)
            End If

            Return a.ToString("HH:mm:ss")
        Catch ex As Exception
            Return Date.Now.ToString("HH:mm:ss")
        End Try
    End Function


    ''' <summary>
    ''' Rebuilds the base and point lists from active GPS books, sets the start and end date and
    ''' time fields, preloads base coordinates and computes the rounded x and z averages from GPS
    ''' points or, with no GPS and one topo book, from topo points.
    ''' </summary>
    Public Sub LeggeListaPunti()

        ListBoxPunti.Items.Clear()
        ListBoxBasi.Items.Clear()
        Dim s As String
        Dim NumLibretto, ii As Int32
        Dim i, k, jj As Int32
        Dim NumPt As Integer
        Dim gpsDataInizio As String = ""
        Dim gpsOraInizio As String = ""
        Dim gpsDataFine As String = ""
        Dim gpsOraFine As String = ""
        Dim InizioTrovato As Boolean = False
        Cursor = Cursors.WaitCursor
        If NumGPS > 0 Then
            For i = 1 To LibrettiMisure.GetUpperBound(0)
                Try
                    ' A book without PuntiGPS throws here and is handled as having no GPS records.
                    NumLibretto = LibrettiMisure(i).PuntiGPS.GetUpperBound(0)
                Catch ex As Exception
                    NumLibretto = 0
                End Try

                'tronca eventuali registrazioni non attive
                Dim TrovatoLibrettoAttivo As Boolean = False
                ' A book is exported only when its number appears in indGPS; the inner Exit For
                ' stops at the first hit.
                For ii = 1 To NumGPS
                    If indGPS(ii - 1) = i Then TrovatoLibrettoAttivo = True : Exit For
                Next ' Ii

                If TrovatoLibrettoAttivo Then
                    For k = 1 To NumLibretto
                        s = LibrettiMisure(i).PuntiGPS(k).gpsBase
                        ListBoxBasi.Items.Add(s)
                        ' The start time comes only from the first record of the first active
                        ' book.
                        If Not InizioTrovato Then
                            gpsDataInizio = LibrettiMisure(i).PuntiGPS(k).gpsDataInizio
                            gpsOraInizio = LibrettiMisure(i).PuntiGPS(k).gpsOraInizio
                            InizioTrovato = True
                        End If
                        ' The end time is overwritten by every record, so it ends as the last
                        ' record of the last active book.
                        gpsDataFine = LibrettiMisure(i).PuntiGPS(k).gpsDataFine
                        gpsOraFine = LibrettiMisure(i).PuntiGPS(k).gpsOraFine
                        ' Only non-empty names are listed and averaged; a name can appear in
                        ' several records and is then counted each time.
                        For jj = 1 To LibrettiMisure(i).PuntiGPS(k).gpsNomiP.GetUpperBound(0)
                            If LibrettiMisure(i).PuntiGPS(k).gpsNomiP(jj) <> "" Then
                                s = LibrettiMisure(i).PuntiGPS(k).gpsNomiP(jj)
                                ListBoxPunti.Items.Add(s)
                                EstMedio += LibrettiMisure(i).PuntiGPS(k).gpsCoord(jj).x
                                QuotaMedia += LibrettiMisure(i).PuntiGPS(k).gpsCoord(jj).z
                                NumPt += 1
                            End If
                        Next jj
                    Next k
                End If
            Next i
        End If

        ' Ricerca punti topo selezionati
        If NumGPS = 0 And NumTopo = 1 Then
            EstMedio = 0.0
            QuotaMedia = 0.0
            NumPt = 0
            Dim indPt As Integer = indTopo(0)
            Try
                ' A topo book without FieldBook throws here and gives zero stations, leaving the
                ' averages at zero.
                NumLibretto = LibrettiMisure(indPt).FieldBook.GetUpperBound(0)
            Catch ex As Exception
                NumLibretto = 0
            End Try
            For k = 1 To NumLibretto
                For jj = 1 To LibrettiMisure(indPt).FieldBook(k).NomePunto.GetUpperBound(0)
                    If LibrettiMisure(indPt).FieldBook(k).NomePunto(jj) <> "" Then
                        EstMedio += LibrettiMisure(indPt).FieldBook(k).CoordinatePunto(jj).x
                        QuotaMedia += LibrettiMisure(indPt).FieldBook(k).CoordinatePunto(jj).z
                        NumPt += 1
                    End If
                Next jj
            Next k
        End If
        ' Empty or unparsable times fall back to the current date and time in these helpers.
        TextBoxDataInizio.Text = GetDataFromString(gpsDataInizio)
        TextBoxOraInizio.Text = GetTimeFromString(gpsOraInizio)
        TextBoxDataFine.Text = GetDataFromString(gpsDataFine)
        TextBoxOraFine.Text = GetTimeFromString(gpsOraFine)
        If NumGPS > 0 Then
            Dim p As String
            ' The first base is preferred; only when no base names exist is the first point used
            ' as base through trovaPunto.
            If ListBoxBasi.Items.Count > 0 Then
                p = ListBoxBasi.Items(0)
                trovaBase(p)
            ElseIf ListBoxPunti.Items.Count > 0 Then
                p = ListBoxPunti.Items(0)
                trovaPunto(p)
            End If
        End If

        ' With no points the sums stay as they are instead of dividing by zero.
        If NumPt > 0 Then
            EstMedio /= NumPt
            QuotaMedia /= NumPt
        End If

        ' Rounds half up to a whole number: an average of 123.5 gives 124 and 123.4 gives 123.
        TextBoxQuota.Text = Math.Floor(QuotaMedia + 0.5)
        TextBoxEst.Text = Math.Floor(EstMedio + 0.5)
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Paints a white band 60 pixels tall across the top, gives the instruction label the same
    ''' white background and draws the resource image at 10,4 scaled to 47 by 53.
    ''' </summary>
    Private Sub frmExpPregeo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        'Colorazione sfondo scritte
        Dim colorbrush As New SolidBrush(System.Drawing.Color.White)
        e.Graphics.FillRectangle(colorbrush, 0, 0, Me.ClientRectangle.Width, 60)
        Me.lbl_istruz.BackColor = colorbrush.Color
        e.Graphics.DrawImage(My.Resources.Pregeo32, 10, 4, 47, 53)
        ' The brush is released after its colour has been copied to the label.
        colorbrush.Dispose()        
    End Sub

    ''' <summary>
    ''' On a secondary tab this returns to the first tab; only from the first tab does it close the
    ''' form.
    ''' </summary>
    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        If TabPregeo.SelectedIndex > 0 Then
            TabPregeo.SelectedIndex = 0
        Else
            Me.Close()
            Me.Dispose()
        End If
    End Sub
    Private Sub ComboBoxQualifica_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxQualifica.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Checks the fields in a fixed order and on the first empty one shows its message and returns
    ''' False; after all pass it saves the settings and returns True.
    ''' </summary>
    Public Function LeggeValori() As Boolean
        Dim s As String
        Dim msg1 As String = "Data errata"
        Dim msg2 As String = "Protocollo errato"
        Dim msg3 As String = "Cognome errato"
        Dim msg4 As String = "Nome errato"
        Dim msg5 As String = "Qualifica errata"
        Dim msg6 As String = "Provincia errata"
        Dim msg7 As String = "Comune errato"
        Dim msg8 As String = "Foglio mancante o errato"
        Dim msg9 As String = "Mappali errati"
        Dim msg10 As String = "Quota media errata"
        Dim msg11 As String = "Est medio errato"
        Dim msg12 As String = "Precisione lineare errata"
        Dim msg13 As String = "Precisione angolare errata"
        Dim msg14 As String = "Tipo aggiornamento errato"
        Dim msg15 As String = "Nome base errata"
        Dim msg16 As String = "Geocentrica X errata"
        Dim msg17 As String = "Geocentrica Y errata"
        Dim msg18 As String = "Geocentrica Z errata"
        Dim msg19 As String = "Altezza antenna errata"
        Dim msg20 As String = "Data inizio errata"
        Dim msg21 As String = "Ora inizio errata"
        Dim msg22 As String = "Data fine errata"
        Dim msg23 As String = "Ora fine errata"

        Try
            s = TextBoxData.Text
            ' Only emptiness is checked; the date text itself is not parsed.
            If s = "" Then
                MessageBox.Show(msg1, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(msg1, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            ' This catch moves to the second tab while the empty case above stays on the current
            ' tab.
            TabPregeo.SelectedIndex = 1
            Return False
        End Try
        Try
            s = TextBoxProtocollo.Text
            If s = "" Then
                MessageBox.Show(msg2, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(msg2, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Try
            s = TextBoxCognome.Text
            If s = "" Then
                MessageBox.Show(msg3, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(msg3, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Try
            s = TextBoxNome.Text
            If s = "" Then
                MessageBox.Show(msg4, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(msg4, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Try
            s = ComboBoxQualifica.Text
            If s = "" Then
                MessageBox.Show(msg5, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(msg5, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try

        Try
            s = ComboBoxProvincia.Text
            If s = "" Then
                MessageBox.Show(msg6, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(msg6, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Try
            s = TextBoxComune.Text
            If s = "" Then
                MessageBox.Show(msg7, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(msg7, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Try
            s = TextBoxFoglio.Text
            If s = "" Then
                MessageBox.Show(msg8, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
            ' A sheet longer than four characters is refused because btnAvanti_Click pads shorter
            ' values to four; for example "12" becomes "0120".
            If Len(s) > 4 Then
                MessageBox.Show(msg8, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(msg8, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Try
            s = TextBoxMappali.Text
            If s = "" Then
                MessageBox.Show(msg9, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(msg9, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try

        Dim valore As Double
        Try
            s = TextBoxQuota.Text
            If s = "" Then
                MessageBox.Show(msg10, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
            ' Val returns 0 for text it cannot read rather than throwing, so these numeric fields
            ' are in practice rejected only when empty.
            valore = Val(s)
        Catch ex As Exception
            MessageBox.Show(msg10, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Try
            s = TextBoxEst.Text
            If s = "" Then
                MessageBox.Show(msg11, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
            valore = Val(s)
        Catch ex As Exception
            MessageBox.Show(msg11, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Try
            s = ComboBoxLineare.Text
            If s = "" Then
                MessageBox.Show(msg12, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
            valore = Val(s)
        Catch ex As Exception
            MessageBox.Show(msg12, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Try
            s = ComboBoxAngolare.Text
            If s = "" Then
                MessageBox.Show(msg13, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
            valore = Val(s)
        Catch ex As Exception
            MessageBox.Show(msg13, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Try
            s = ComboBoxTipo.Text
            If s = "" Then
                MessageBox.Show(msg14, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(msg14, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try

        ' Base, geocentric coordinates, antenna height and times are required only when GPS books
        ' exist; each failure switches to the second tab where those fields sit.
        If NumGPS > 0 Then
            Try
                s = TextBoxBase.Text
                If s = "" Then
                    MessageBox.Show(msg15, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TabPregeo.SelectedIndex = 1
                    Return False
                End If
            Catch ex As Exception
                MessageBox.Show(msg15, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                TabPregeo.SelectedIndex = 1
                Return False
            End Try
            Try
                s = TextBoxGx.Text
                If s = "" Then
                    MessageBox.Show(msg16, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TabPregeo.SelectedIndex = 1
                    Return False
                End If
                valore = Val(s)
            Catch ex As Exception
                MessageBox.Show(msg16, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                TabPregeo.SelectedIndex = 1
                Return False
            End Try
            Try
                s = TextBoxGy.Text
                If s = "" Then
                    MessageBox.Show(msg17, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TabPregeo.SelectedIndex = 1
                    Return False
                End If
                valore = Val(s)
            Catch ex As Exception
                MessageBox.Show(msg17, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                TabPregeo.SelectedIndex = 1
                Return False
            End Try
            Try
                s = TextBoxGz.Text
                If s = "" Then
                    MessageBox.Show(msg18, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TabPregeo.SelectedIndex = 1
                    Return False
                End If
                valore = Val(s)
            Catch ex As Exception
                MessageBox.Show(msg18, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                TabPregeo.SelectedIndex = 1
                Return False
            End Try
            Try
                s = TextBoxHAntenna.Text
                If s = "" Then
                    MessageBox.Show(msg19, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TabPregeo.SelectedIndex = 1
                    Return False
                End If
                valore = Val(s)
            Catch ex As Exception
                MessageBox.Show(msg19, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                TabPregeo.SelectedIndex = 1
                Return False
            End Try
            Try
                s = TextBoxDataInizio.Text
                If s = "" Then
                    MessageBox.Show(msg20, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TabPregeo.SelectedIndex = 1
                    Return False
                End If
            Catch ex As Exception
                MessageBox.Show(msg20, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                TabPregeo.SelectedIndex = 1
                Return False
            End Try

            Try
                s = TextBoxOraInizio.Text
                If s = "" Then
                    MessageBox.Show(msg21, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TabPregeo.SelectedIndex = 1
                    Return False
                End If
            Catch ex As Exception
                MessageBox.Show(msg21, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                TabPregeo.SelectedIndex = 1
                Return False
            End Try

            Try
                s = TextBoxDataFine.Text
                If s = "" Then
                    MessageBox.Show(msg22, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TabPregeo.SelectedIndex = 1
                    Return False
                End If
            Catch ex As Exception
                MessageBox.Show(msg22, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                TabPregeo.SelectedIndex = 1
                Return False
            End Try
            Try
                s = TextBoxOraFine.Text
                If s = "" Then
                    MessageBox.Show(msg23, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TabPregeo.SelectedIndex = 1
                    Return False
                End If
            Catch ex As Exception
                MessageBox.Show(msg23, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                TabPregeo.SelectedIndex = 1
                Return False
            End Try

        End If

        ' Saving happens inside validation, so a successful check overwrites the settings file
        ' even before the export file is written.
        MemoParametriPregeo()
        Return True

    End Function
    ''' <summary>
    ''' Handles the main button: it needs a file name, returns to the first tab from any other tab,
    ''' closes once the output list is showing, and otherwise validates and writes the export file.
    ''' </summary>
    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click
        If txt_file.Text.Trim = "" Then
            MessageBox.Show("File Pregeo da creare: inserire nome di file ", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        If TabPregeo.SelectedIndex > 0 Then
            TabPregeo.SelectedIndex = 0
        Else
            ' The list becomes visible only after a completed export, so this second press ends
            ' the form.
            If ListBoxListaPregeo.Visible Then
                Me.Close()
                Me.Dispose()
                Return
            End If

            Dim cDoc As CubeDoc.CubeDocument = getActiveDocument()
            cDoc.GetLayers()
            ' The document's topo points are used below to keep only GPS points whose names exist
            ' in the document.
            Dim CPT As CubeDoc.CubePuntiTopo = cDoc.GetPuntiTopo()
            ' prima fase : creare il file
            If LeggeValori() Then

                Cursor = Cursors.WaitCursor

                Dim fileWrite As String
                fileWrite = txt_file.Text.Trim
                ' Adds the extension when missing, case-insensitively: "survey" becomes
                ' "survey.dat" while "survey.DAT" is kept.
                If Not fileWrite.ToLower.EndsWith(".dat") Then fileWrite = fileWrite & ".dat"

                Dim writer As System.IO.StreamWriter = Nothing

                Dim NumLibretto As Int32
                ' The writer is created before the Try and closed in the Finally, so any early
                ' Exit Sub or exception still releases the file; an existing file is overwritten.
                writer = New System.IO.StreamWriter(fileWrite)
                Try
                ' Fixed value written as the fifth field of every type 9 line.
                Dim EstCdr As String = "10.00-G"       ' per ora si assume costante

                If NumGPS > 0 Then ' estrazione punti gps
                    If Trim(TextBoxBase.Text) = "" Then
                        System.Windows.Forms.MessageBox.Show("Definire Base", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        TabPregeo.SelectedIndex = 1
                        writer.Close()
                        writer.Dispose()
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Dim xx, yy, zz As Double
                    Try
                        ' Val does not throw on text, so bad coordinates become 0 rather than
                        ' reaching the catch.
                        xx = Val(TextBoxGx.Text)
                        yy = Val(TextBoxGy.Text)
                        zz = Val(TextBoxGz.Text)
                    Catch ex As Exception
                        System.Windows.Forms.MessageBox.Show("Geocentriche Base Errate", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        TabPregeo.SelectedIndex = 1
                        writer.Close()
                        writer.Dispose()
                        Cursor = Cursors.Default
                        Exit Sub

                    End Try
                    Dim s As String
                    Dim foglio As String = TextBoxFoglio.Text
                    ' Pads the sheet to four characters: "123" becomes "1230", "12" becomes "0120"
                    ' and "7" becomes "0070"; four characters pass unchanged.
                    If Len(foglio) = 3 Then foglio = foglio & "0"
                    If Len(foglio) = 2 Then foglio = foglio & "0" : foglio = "0" & foglio

                    If Len(foglio) = 1 Then foglio = foglio & "0" : foglio = "00" & foglio

                    ' Type 0 header: date, protocol, municipality, padded sheet, parcels,
                    ' upper-case surname and name, qualification and province, each ended by a
                    ' pipe.
                    s = "0|" & TextBoxData.Text & "|" & TextBoxProtocollo.Text & "|" & TextBoxComune.Text & "|" & foglio & "|" & TextBoxMappali.Text & "|" & UCase(TextBoxCognome.Text) & " " & UCase(TextBoxNome.Text) & "|" & UCase(ComboBoxQualifica.Text) & "|" & UCase(ComboBoxProvincia.Text) & "|"
                    writer.WriteLine(s)
                    ListBoxListaPregeo.Items.Add(s)

                    Dim quota As Double
                    Dim est As Double
                    Try

                        ' Commas are replaced before Val, because Val reads only a dot as the
                        ' decimal separator, then Int drops the fraction: "123,7" gives 123.
                        quota = Val(TextBoxQuota.Text.Trim.Replace(",", "."))
                        quota = Int(quota)
                    Catch ex As Exception
                        quota = 0
                    End Try
                    Try
                        est = Val(TextBoxEst.Text.Trim.Replace(",", "."))
                        est = Int(est)
                    Catch ex As Exception
                        est = 0
                    End Try
                    ' Only the code before "=" in the update type is kept: "FR=Frazionamento"
                    ' becomes "FR".
                    foglio = UCase(ComboBoxTipo.Text)
                    Dim ind As Integer = InStr(foglio, "=")
                    If ind > 0 Then foglio = Mid(foglio, 1, ind - 1)
                    s = "9|" & quota.ToString & "|" & _
                    ComboBoxLineare.Text.Trim.Replace(",", ".") & "|" & _
                    ComboBoxAngolare.Text.Trim.Replace(",", ".") & "|" & _
                    est.ToString & "|" & _
                    EstCdr.Trim & "|" & foglio & "|"
                    ' An empty note is written as the literal placeholder "Nota:  " so the field
                    ' is never blank.
                    If Trim(TextBoxNota.Text) = "" Then
                        s = s & "Nota:  |"
                    Else
                        s = s & TextBoxNota.Text.Trim & "|"
                    End If
                    writer.WriteLine(s)
                    ListBoxListaPregeo.Items.Add(s)

                    Dim hcantenna As Double = Val(TextBoxHAntenna.Text)
                    ' When the antenna box is checked, heights are written as zero whatever the
                    ' typed value.
                    If CheckBoxAntenna.Checked Then hcantenna = 0.0
                    s = "1|" & TextBoxBase.Text & "|" & MyOutFormat(xx, _
                    dec_coord, 0) & "," & MyOutFormat(yy, dec_coord, _
                    0) & "," & MyOutFormat(zz, dec_coord, 0) & "|" & _
                    MyOutFormat(hcantenna, dec_coord, 0) & "|"

                    ' The receiver note is appended as an extra field only when present.
                    If TextBoxNotaR.Text.Trim <> "" Then s = s & TextBoxNotaR.Text.Trim & "|"
                    writer.WriteLine(s)
                    ListBoxListaPregeo.Items.Add(s)

                    ' ok parte fissa estratta

                    Dim t1 As String = "L1"
                    ' Dual frequency gives "L2", single gives "L1".
                    If RadioButtonDoppia.Checked Then t1 = "L2"
                    Dim t2 As String = TextBoxDataInizio.Text

                    ' A ten-character dd/MM/yyyy date loses its slashes to become ddMMyyyy; any
                    ' other length is written as typed.
                    If Len(t2) = 10 Then t2 = Mid(TextBoxDataInizio.Text, 1, 2) & Mid(TextBoxDataInizio.Text, 4, 2) & _
                    Mid(TextBoxDataInizio.Text, 7, 4)

                    Dim t3 As String = TextBoxOraInizio.Text
                    ' An eight-character HH:mm:ss time is cut to HH:mm; "14:30:15" becomes
                    ' "14:30".
                    If Len(t3) = 8 Then t3 = Mid(TextBoxOraInizio.Text, 1, 2) & ":" & _
                    Mid(TextBoxOraInizio.Text, 4, 2)

                    Dim t4 As String = TextBoxDataFine.Text
                    If Len(t4) = 10 Then t4 = Mid(TextBoxDataFine.Text, 1, 2) & Mid(TextBoxDataFine.Text, 4, 2) & _
                    Mid(TextBoxDataFine.Text, 7, 4)

                    Dim t5 As String = TextBoxOraFine.Text
                    If Len(t5) = 8 Then t5 = Mid(TextBoxOraFine.Text, 1, 2) & ":" & _
                    Mid(TextBoxOraFine.Text, 4, 2)

                    Dim t6 As String = "RTK"
                    If RadioButtonBase.Checked Then t6 = "BAS"

                    ' Type 6 line: frequency tag, start date-time, end date-time, method "RTK" or
                    ' "BAS" and a fixed PDOP field.
                    s = "6|" & t1 & "|" & t2 & "-" & t3 & "|" & t4 & "-" & t5 & "|" & t6 & "|PDOP=1|"
                    writer.WriteLine(s)
                    ListBoxListaPregeo.Items.Add(s)
                    Dim matrix As String
                    Dim maxg As Integer
                    Dim check_code As String
                    Dim indice_precldg As Double
                    For NumLibretto = 1 To LibrettiMisure.GetUpperBound(0)
                        Try
                            maxg = LibrettiMisure(NumLibretto).PuntiGPS.GetUpperBound(0)
                        Catch ex As Exception
                            maxg = 0
                        End Try

                        Dim TrovatoLibrettoAttivo As Boolean = False
                        For ii = 1 To NumGPS
                            If indGPS(ii - 1) = NumLibretto Then TrovatoLibrettoAttivo = True : Exit For
                        Next
                        Dim nopt As Integer = 0
                        Try
                            ' If the document's point count cannot be read, nopt stays 0 and no
                            ' GPS point passes the name check below.
                            nopt = CPT.GetCount()
                        Catch ex As Exception

                        End Try
                        If TrovatoLibrettoAttivo Then
                            ' Only transformation types 0 and 2 produce records; books with other
                            ' values write nothing here.
                            Select Case LibrettiMisure(NumLibretto).TipoTrasfGPS
                                Case 0, 2 ' geografiche
                                    For nj = 1 To maxg
                                        Dim nomeP As String
                                        For ik = 1 To LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsNomiP.GetUpperBound(0)
                                            nomeP = LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsNomiP(ik)
                                            If nomeP <> "" Then
                                                Dim check As Boolean = False
                                                For ikk As Integer = 1 To nopt
                                                    ' Point names are matched exactly, case included; a
                                                    ' point missing from the document is dropped by
                                                    ' clearing nomeP.
                                                    If nomeP = CPT.PointByIndex(ikk).Nome Then
                                                        check = True
                                                        Exit For
                                                    End If

                                                Next
                                                If Not check Then
                                                    nomeP = ""
                                                End If

                                            End If

                                            If nomeP <> "" Then
                                                nomeP = LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsNomiP(ik)
                                                ' Point type 0 writes a type 2 vector line; type 1
                                                ' writes plane lines; other types are skipped.
                                                Dim codicepunto As Short = LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsPointType(ik)
                                                Select Case codicepunto
                                                    Case 0
                                                        Dim Alt As Double
                                                        Dim latg As Double = LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsCoordg(ik).Lat * Math.PI / 180.0
                                                        Dim lonh As Double = LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsCoordg(ik).Lon * Math.PI / 180.0
                                                        Alt = LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsCoordg(ik).Alt
                                                        Dim x, y, z As Double
                                                        RefSystemDatum.Geodesia.Da_Geografiche_a_Geocentriche(latg, lonh, Alt, x, y, _
                                                        z, AsseMaggioreWGS, eWGS)
                                                        Dim dx, dy, dz As Double
                                                        ' The vector is the point minus the base typed on
                                                        ' the second tab; for example x 4400010.5 against
                                                        ' base 4400000.0 gives dx 10.5.
                                                        dx = x - xx
                                                        dy = y - yy
                                                        dz = z - zz

                                                        s = "2|" & nomeP & "|" & MyOutFormat(dx, dec_coord, 0) & "," & _
                                                        MyOutFormat(dy, dec_coord, 0) & "," & MyOutFormat(dz, dec_coord, _
                                                        0) & "|"
                                                        matrix = LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsMat(ik)
                                                        If CheckBoxMat.Checked = False Then
                                                            ' With the matrix box unchecked a fixed all-zero
                                                            ' matrix replaces the stored one.
                                                            matrix = "0.00000,0.00000,0.00000,0.00000,0.00000,000000"
                                                        End If

                                                        s = s & matrix & "|"
                                                        ' indice_precldg starts at 0 and is not changed in
                                                        ' this method, so the guard makes it 1 and the line
                                                        ' carries PDOP=1.
                                                        If indice_precldg <= 0 Then indice_precldg = 1
                                                        s = s & "PDOP=" & Trim(Int(indice_precldg + 0.5).ToString) & "|"
                                                        ' The per-point antenna height is used unless the
                                                        ' antenna box forces zero.
                                                        hcantenna = LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsHantenna(ik)

                                                        If CheckBoxAntenna.Checked Then hcantenna = 0.0
                                                        s = s & MyOutFormat(hcantenna, dec_mis, 0) & "|"
                                                        check_code = Trim(LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsCodeP(ik))
                                                        If check_code <> "" Then
                                                            s = s & check_code & "|"
                                                        End If
                                                        writer.WriteLine(s)
                                                        ListBoxListaPregeo.Items.Add(s)
                                                    Case 1 ' coordinate piane
                                                        ' cioè 
                                                        ' =4|SX|M.27+..|M.29-40-45.76|
                                                        '       =4|SX|QUOTA|quota|
                                                        '       =5|SAN GER|45.23435|0.000
                                                        '       =4|DX|M.27+..|M.29-40-45.76|
                                                        '       =4|DX|QUOTA|quota|
                                                        '       =5|SAN GER|45.23435|0.000
                                                        If CheckBox4_5.Checked Then
                                                            matrix = LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsMat(ik)
                                                            ' The stored matrix is comma separated; when estrai
                                                            ' returns a positive value, StrEstr entries 1 to 10
                                                            ' feed eight lines, alternating four type 4 and four
                                                            ' type 5 lines.
                                                            If estrai(",", matrix) > 0 Then
                                                                ' estrarre coordinata x
                                                                s = "4|" & StrEstr(1) & "|" & StrEstr(2) & "|" & StrEstr(3) & "|"
                                                                writer.WriteLine(s)
                                                                ListBoxListaPregeo.Items.Add(s)
                                                                ' Each type 5 line repeats the point name and
                                                                ' appends the point code when it is non-empty.
                                                                s = "5|" & nomeP & "|" & StrEstr(4) & "|0.000|"
                                                                check_code = Trim(LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsCodeP(ik))
                                                                If check_code <> "" Then
                                                                    s = s & check_code & "|"
                                                                End If
                                                                writer.WriteLine(s)
                                                                ListBoxListaPregeo.Items.Add(s)

                                                                s = "4|" & StrEstr(1) & "|" & StrEstr(7) & "|"
                                                                check_code = Trim(LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsCodeP(ik))
                                                                If check_code <> "" Then
                                                                    s = s & check_code & "|"
                                                                End If
                                                                writer.WriteLine(s)
                                                                ListBoxListaPregeo.Items.Add(s)
                                                                s = "5|" & nomeP & "|" & StrEstr(9) & "|"
                                                                check_code = Trim(LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsCodeP(ik))
                                                                If check_code <> "" Then
                                                                    s = s & check_code & "|"
                                                                End If
                                                                writer.WriteLine(s)
                                                                ListBoxListaPregeo.Items.Add(s)
                                                                s = "4|" & StrEstr(2) & "|" & StrEstr(1) & "|" & StrEstr(5) & "|"
                                                                writer.WriteLine(s)
                                                                ListBoxListaPregeo.Items.Add(s)
                                                                s = "5|" & nomeP & "|" & StrEstr(6) & "|0.000|"
                                                                check_code = Trim(LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsCodeP(ik))
                                                                If check_code <> "" Then
                                                                    s = s & check_code & "|"
                                                                End If
                                                                writer.WriteLine(s)
                                                                ListBoxListaPregeo.Items.Add(s)

                                                                s = "4|" & StrEstr(2) & "|" & StrEstr(8) & "|"
                                                                check_code = Trim(LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsCodeP(ik))
                                                                If check_code <> "" Then
                                                                    s = s & check_code & "|"
                                                                End If
                                                                writer.WriteLine(s)
                                                                ListBoxListaPregeo.Items.Add(s)
                                                                s = "5|" & nomeP & "|" & StrEstr(10) & "|"
                                                                check_code = Trim(LibrettiMisure(NumLibretto).PuntiGPS(nj).gpsCodeP(ik))
                                                                If check_code <> "" Then
                                                                    s = s & check_code & "|"
                                                                End If
                                                                writer.WriteLine(s)
                                                                ListBoxListaPregeo.Items.Add(s)
                                                            End If
                                                        End If
                                                End Select
                                            End If
                                        Next 'Ik
                                    Next 'Nj
                            End Select
                        End If
                    Next 'NumLibretto
                End If ' NUmGps > 0

                ' Topo export handles exactly one book, indTopo(0), and writes its own header and
                ' type 9 line.
                If NumTopo = 1 Then
                    Dim indPtTp As Integer = indTopo(0)
                    Dim ii, kk, iii As Integer
                    Try
                        iii = LibrettiMisure(indPtTp).FieldBook.GetUpperBound(0)
                    Catch ex As Exception
                        iii = 0
                    End Try

                    Dim foglio As String
                    Dim s As String

                    foglio = TextBoxFoglio.Text
                    If Len(foglio) = 3 Then foglio = foglio & "0"
                    If Len(foglio) = 2 Then foglio = foglio & "0" : foglio = "0" & foglio

                    If Len(foglio) = 1 Then foglio = foglio & "0" : foglio = "00" & foglio

                    s = "0|" & TextBoxData.Text & "|" & TextBoxProtocollo.Text & "|" & TextBoxComune.Text & "|" & foglio & "|" & TextBoxMappali.Text & "|" & UCase(TextBoxCognome.Text) & " " & UCase(TextBoxNome.Text) & "|" & UCase(ComboBoxQualifica.Text) & "|" & UCase(ComboBoxProvincia.Text) & "|"
                    writer.WriteLine(s)
                    ListBoxListaPregeo.Items.Add(s)
                    Dim quota As Double
                    foglio = UCase(ComboBoxTipo.Text)
                    Dim ind As Integer = InStr(foglio, "=")
                    If ind > 0 Then foglio = Mid(foglio, 1, ind - 1)

                    ' Unlike the GPS header, the averages are written as typed with commas changed
                    ' to dots, without truncation.
                    s = "9|" & TextBoxQuota.Text.Trim.Replace(",", ".") & "|" & _
                    ComboBoxLineare.Text.Trim.Replace(",", ".") & "|" & _
                    ComboBoxAngolare.Text.Trim.Replace(",", ".") & "|" & _
                    TextBoxEst.Text.Trim.Replace(",", ".") & "|" & _
                    EstCdr.Trim & "|" & foglio.Trim & "|"
                    If Trim(TextBoxNota.Text.Trim) = "" Then
                        s = s & "Nota:  |"
                    Else
                        s = s & TextBoxNota.Text.Trim & "|"
                    End If
                    writer.WriteLine(s)
                    ListBoxListaPregeo.Items.Add(s)

                    For k = 1 To iii
                        ' Only stations with a non-blank name and AttivoStazione equal to 0 are
                        ' written, each followed by its point lines.
                        If Trim(LibrettiMisure(indPtTp).FieldBook(k).NomeStazione) <> "" And LibrettiMisure(indPtTp).FieldBook(k).AttivoStazione = 0 Then
                            ' Type 1 station line: name, station height with dec_mis decimals and
                            ' optional info.
                            s = "1|" & LibrettiMisure(indPtTp).FieldBook(k).NomeStazione & "|" & MyOutFormat(LibrettiMisure(indPtTp).FieldBook(k).HsStazione, dec_mis, 0) & "|"
                            If Trim(LibrettiMisure(indPtTp).FieldBook(k).InfoStazione) <> "" Then
                                s = s & LibrettiMisure(indPtTp).FieldBook(k).InfoStazione.Trim & "|"
                            End If
                            writer.WriteLine(s)
                            ListBoxListaPregeo.Items.Add(s)
                            For j = 1 To LibrettiMisure(indPtTp).FieldBook(k).NomePunto.GetUpperBound(0)
                                ' A point is written only when AttivoPunto is above -10, its name
                                ' is non-empty and LOmedia is above -1.0.
                                If LibrettiMisure(indPtTp).FieldBook(k).AttivoPunto(j) > -10 And
                                    LibrettiMisure(indPtTp).FieldBook(k).NomePunto(j) <> "" And LibrettiMisure(indPtTp).FieldBook(k).LOmedia(j) > -1.0 Then
                                    ' Type 2 topo line: point name, LOmedia and LVmedia with
                                    ' dec_ang decimals, then DTmedia and HpPunto with dec_mis
                                    ' decimals, plus optional info.
                                    s = "2|" & LibrettiMisure(indPtTp).FieldBook(k).NomePunto(j) & "|" & _
                                    MyOutFormat(LibrettiMisure(indPtTp).FieldBook(k).LOmedia(j), dec_ang, 0) & "|" & _
                                    MyOutFormat(LibrettiMisure(indPtTp).FieldBook(k).LVmedia(j), dec_ang, 0) & "|" & _
                                    MyOutFormat(LibrettiMisure(indPtTp).FieldBook(k).DTmedia(j), dec_mis, 0) & "|" & _
                                    MyOutFormat(LibrettiMisure(indPtTp).FieldBook(k).HpPunto(j), dec_mis, 0) & "|"
                                    If Trim(LibrettiMisure(indPtTp).FieldBook(k).InfoPunto(j)) <> "" Then
                                        s = s & LibrettiMisure(indPtTp).FieldBook(k).InfoPunto(j).Trim & "|"
                                    End If
                                    writer.WriteLine(s)
                                    ListBoxListaPregeo.Items.Add(s)
                                End If
                            Next ' J
                        End If
                    Next 'k
                End If

                Finally
                    writer.Close()
                    writer.Dispose()
                End Try
                ' Showing the list covers the tabs with the written lines and makes the next press
                ' of btnAvanti close the form.
                ListBoxListaPregeo.Visible = True
                Cursor = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the base fields from the chosen base name unless NoClick is set during loading.
    ''' </summary>
    Private Sub ListBoxBasi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxBasi.SelectedIndexChanged
        If NoClick Then Exit Sub
        Dim i As Int32
        i = ListBoxBasi.SelectedIndex
        Dim p As String
        p = ListBoxBasi.Items(i)
        trovaBase(p)
    End Sub

    ''' <summary>
    ''' Uses the chosen point as base by converting its coordinates through trovaPunto, unless
    ''' NoClick is set.
    ''' </summary>
    Private Sub ListBoxPunti_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxPunti.SelectedIndexChanged
        If NoClick Then Exit Sub
        Dim i As Int32
        i = ListBoxPunti.SelectedIndex
        Dim p As String
        p = ListBoxPunti.Items(i)
        trovaPunto(p)
    End Sub
    ''' <summary>
    ''' Overwrites the settings file with 15 lines in the order frmExpPregeo_Load reads them:
    ''' identity fields, the averages, precisions, type, two empty lines, method, receiver and
    ''' receiver note.
    ''' </summary>
    Public Sub MemoParametriPregeo()
        Dim fileIniPregeo As String = GetDataFolder() & "WPreGeo.txt"
        Cursor.Current = Cursors.WaitCursor
        Dim fileWriter As New System.IO.StreamWriter(fileIniPregeo, False)
        Try
            fileWriter.WriteLine(TextBoxCognome.Text)
            fileWriter.WriteLine(TextBoxNome.Text)
            fileWriter.WriteLine(ComboBoxQualifica.Text)
            fileWriter.WriteLine(ComboBoxProvincia.Text)
            fileWriter.WriteLine(TextBoxComune.Text)
            fileWriter.WriteLine(TextBoxQuota.Text)
            fileWriter.WriteLine(TextBoxEst.Text)
            fileWriter.WriteLine(ComboBoxLineare.Text)
            fileWriter.WriteLine(ComboBoxAngolare.Text)
            fileWriter.WriteLine(ComboBoxTipo.Text)
            fileWriter.WriteLine("")
            fileWriter.WriteLine("")
            ' Method is stored as "1" for RTK and "2" otherwise, matching the check for "2" in
            ' frmExpPregeo_Load.
            Dim r As String = "2"
            If RadioButtonRTK.Checked Then r = "1"
            ' Receiver is stored as "2" for single frequency and "1" otherwise.
            Dim b As String = "1"
            If RadioButtonMono.Checked Then b = "2"
            fileWriter.WriteLine(r)
            fileWriter.WriteLine(b)
            fileWriter.WriteLine(TextBoxNotaR.Text)
        Catch ex As Exception

        End Try
        ' Closed outside the Try, so a failed write still releases the file.
        fileWriter.Close()
        fileWriter.Dispose()
        Cursor.Current = Cursors.Default
    End Sub


    Private Sub btnSelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelFile.Click
        Dim w As New SaveFileDialog
        ' Filter text is the message-catalog description followed by the pattern, in the
        ' description|pattern form the dialog expects.
        w.Filter = MsgLoader.GetMsg(818) & " Pregeo (*.dat)|*.dat"
        w.FilterIndex = 1
        If w.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txt_file.Text = w.FileName
        End If
        w.Dispose()
        w = Nothing
    End Sub
    ''' <summary>
    ''' Sets the first tab's title and the plane-record check box text from the message catalog.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        TabPage1.Text = MsgLoader.GetMsg(14600)
        CheckBox4_5.Text = MsgLoader.GetMsg(14601)

    End Sub

End Class
