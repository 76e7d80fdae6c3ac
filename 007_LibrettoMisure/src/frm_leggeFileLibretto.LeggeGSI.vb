' Reads a GSI-format survey field book and loads it either as a measurement book shown in
' DataGridViewMisure with a text report, or as coordinated points in DataGridViewPunti, chosen by
' rbt_Libretto. LeggeFileGSI splits each line into space-separated words and decodes each word by
' its two-digit prefix into shared form and global variables. It then hands each line's flags and
' coordinates to ComponeElementoLibretto. At the end it calls the station, table and report
' routines, or MediaPunti and ScriveInGrigliaPunti. MessaggiReport runs last and reports tolerance
' problems, offers the raw report and sets up the menus.
Imports ThEditor
Imports CubeDoc
Imports AppShared
Imports System.IO

Partial Public Class frm_leggeFileLibretto
    Inherits System.Windows.Forms.Form

    Friend WithEvents VisualizzaTutteLeMisureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisualizzaMisureMediateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalcolaMedieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Public FileLibretto As String
    ''' <summary>
    ''' Length of the longest station name taken from code-42 words; it only grows and is not reset
    ''' in LeggeFileGSI, so it carries over from one read to the next.
    ''' </summary>
    Dim LunghezzaCampo As Short

    ''' <summary>
    ''' Resets the shared counters and options, then reads the file one line at a time; values left
    ''' in the shared variables by earlier words and lines feed ComponeElementoLibretto, so the
    ''' order of words on a line matters.
    ''' </summary>
    Public Sub LeggeFileGSI()
        VarGlobal.TipoLibretto = 3 ' formato misuratore del file libretto (se 0 wild, 1 Trimble, 2 sokkia, 3 GSI, 4 thp,5 linea)

        VarGlobal.SistemaDiRiferimento = 1
        ' The file is opened with the encoding GetFileEncoding reports for the same path, before
        ' any state is reset, so a file that cannot be opened throws with the previous state
        ' intact.
        Dim myFile1 As StreamReader = New StreamReader(txt_file.Text, GetFileEncoding(txt_file.Text))

        Dim stringa As String
        Dim FttOK As Boolean
        Dim PuntoOK As Boolean
        Dim Lista As Integer
        ' Declared outside the line loop and never cleared, so a line with no 81/82/83 word passes
        ' the previous line's coordinates to ComponeElementoLibretto.
        Dim xpunto As Double
        Dim ypunto As Double
        Dim zpunto As Double
        ' Starts at 0 and is passed to ComponeElementoLibretto for every line and to
        ' ScriveTabellaStazione at the end.
        Dim NumeroElemento As Integer

        Me.Cursor = Cursors.WaitCursor

        NomeLibretto = txt_file.Text
        ' Strip the folder part by scanning back to the last "\", "/" or ":"; a name with neither is
        ' kept whole, so "C:\rilievi\job.gsi" gives "job.gsi".
        Dim Nf As Integer = Len(NomeLibretto)
        Do While Nf >= 1
            If Mid(NomeLibretto, Nf, 1) = "\" Or Mid(NomeLibretto, Nf, 1) = "/" Or Mid(NomeLibretto, Nf, 1) = ":" Then
                NomeLibretto = Mid(NomeLibretto, Nf + 1)
                Exit Do
            End If
            Nf = Nf - 1
        Loop


        VarGlobal.UnitàPressione = 2
        VarGlobal.UnitàTemperatura = 0 'temperatura celsius


        ContaRigheG = 0
        AttivoStazione = 0 ';vedi frm_leggefiletopo
        AttivoPunto = 0 ';vedi frm_leggefiletopo
        CodiceStazione = ""
        CodicePunto = ""
        SchedaPunto = 0
        PhotoPunto = 0
        TipoPunto = 0
        Temperatura = 20
        Pressione = 760
        Dim CodiceElemento As String = ""

        ' The radio button choice is saved to settings before any line is read, so it is kept even
        ' if reading fails.
        TrasferisceInLibretto = rbt_Libretto.Checked
        My.Settings.TrasferisceInLibretto = TrasferisceInLibretto
        My.Settings.Save()


        ContaStazioni = 0

        If TrasferisceInLibretto Then
            ' se True--> Crea il Libretto delle misure
            ' se False--> Crea il DB dei punti coordinati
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
        ' The report body goes to reportlib_2.prt in the temp folder; the table header is written
        ' later into reportlib_1.prt.
        If ScriveReport Then myStream = New StreamWriter(ThpTempDir & "\reportlib_2.prt")


        RigheTab = 3
        EsistonoMedie = False
        ContaUndo = 0


        cmb_stazioni.Items.Clear()
        contaFt = 0
        ListBoxStazioniDaMediare.Items.Clear()

        Do While myFile1.EndOfStream = False
            stringa = myFile1.ReadLine()
            ' Lines holding only whitespace are skipped without reaching ComponeElementoLibretto.
            If stringa.Trim = "" Then Continue Do ' salta le righe iniziali eventualmente vuote
            ' Without this, the first word would start with "*" and its two-character code would
            ' not parse.
            If stringa.StartsWith("*") Then
                stringa = Mid(stringa, 2) 'elimina asterisco nelle misure non collimate
            End If

            ' estrai returns the number of words and fills StrEstr from index 0, so word i of the
            ' loop is StrEstr(i - 1).
            Lista = VarGlobal.estrai(" ", stringa)
            ' a questo punto la riga è stata suddivisa in parti e associate ad un array di stringhe.
            ' Ogni parte ha un codice di identificazione..
            ' trovare codici corrispondenti a  : numero punto, bolla, lettura orizzontale, codice,
            ' altezza strismento e prisma, lettura verticale, distanza inclinata, distanza ridotta, distanza oizzontale

            Dim codice As Short

            ' Only these flags are reset per line; readings, distances and heights keep their last
            ' values until a word overwrites them.
            FttOK = False
            PuntoOK = False
            PuntoValido = False

            For i = 1 To Lista
                ' Val reads the first two characters, so "21.324+..." gives 21; a word with a
                ' non-numeric prefix gives 0 and matches no case.
                codice = Val(Mid(VarGlobal.StrEstr((i - 1)), 1, 2))
                Select Case codice

                    Case 11  '  numero punto
                        Dim x As Integer 'var.di scorrimento
                        Dim firstchar As String
                        Dim StrTemp As String
                        Dim Lvalore As Integer

                        Lvalore = 0
                        ' The name is whatever follows the first "+", or failing that the first
                        ' "-", with leading zeros removed: "110012+00000P12" gives "P12". An
                        ' all-zero value ends up empty, and a word with no sign leaves PuntoOK
                        ' False.
                        x = InStr(VarGlobal.StrEstr(i - 1), "+")
                        If x = 0 Then x = InStr(VarGlobal.StrEstr(i - 1), "-")
                        If x > 0 Then
                            PuntoLibretto = Mid(VarGlobal.StrEstr(i - 1), x + 1)
                            StrTemp = PuntoLibretto
                            Lvalore = Len(StrTemp)
                            For x = 1 To Lvalore
                                firstchar = Mid(StrTemp, x, 1)
                                If firstchar <> "0" Then Exit For
                                PuntoLibretto = Mid(StrTemp, x + 1)
                            Next
                            ' LtestoMax keeps the longest point name seen and is only raised here.
                            If Len(PuntoLibretto) > LtestoMax Then
                                LtestoMax = Len(PuntoLibretto)
                            End If

                            PuntoOK = True
                            PuntoValido = True
                        End If

                    Case 41
                        Dim StrTemp As String
                        Dim Lvalore As Integer
                        ' The text starts at character 8, after the two-digit code, the four
                        ' header characters and the sign; "410001+0000OCUPAR" gives "OCUPAR" once
                        ' leading zeros are dropped.
                        StrTemp = Mid(VarGlobal.StrEstr(i - 1), 8)
                        Info = StrTemp
                        Lvalore = Len(StrTemp)
                        For x = 1 To Lvalore
                            If Mid(StrTemp, x, 1) <> "0" Then Exit For
                            Info = Mid(StrTemp, x + 1)  ' esclude zeri iniziali
                        Next

                    Case 42
                        ' cerca codici su riga precedente ('41') per leggere ev. scheda punto
                        ' stazione per ricavare l'indice PuntoTopo(puntolibretto)
                        ' memorizza se esiste codice punto oppure solo scheda e scedi la variabile punto

                        If i - 1 > 0 Then
                            Try
                                ' A station name is taken only when the word just before is a
                                ' code-41 word containing "OCUPAR"; any other 42 word is ignored.
                                ' A valid name sets FttOK to mark the line as a station line.
                                If Mid(VarGlobal.StrEstr(i - 2), 1, 2) = "41" AndAlso InStr(VarGlobal.StrEstr(i - 2), "OCUPAR") > 0 Then
                                    Dim x As Integer 'var.di scorrimento
                                    Dim firstchar As String
                                    Dim StrTemp As String
                                    Dim Lvalore As Integer

                                    Lvalore = 0
                                    x = InStr(VarGlobal.StrEstr(i - 1), "+")
                                    If x = 0 Then x = InStr(VarGlobal.StrEstr(i - 1), "-")
                                    If x > 0 Then
                                        PuntoLibretto = Mid(VarGlobal.StrEstr(i - 1), x + 1)
                                        StrTemp = PuntoLibretto
                                        Lvalore = Len(StrTemp)
                                        For x = 1 To Lvalore
                                            firstchar = Mid(StrTemp, x, 1)
                                            If firstchar <> "0" Then Exit For
                                            PuntoLibretto = Mid(StrTemp, x + 1)
                                        Next
                                        ' serve per proporzionare la larghezza del punto all'elemento più grande
                                        If Len(PuntoLibretto) > LunghezzaCampo Then
                                            LunghezzaCampo = Len(PuntoLibretto)
                                        End If
                                        FttOK = True

                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If

                    Case 43
                        Dim StrTemp As String
                        Dim Lvalore As Integer
                        StrTemp = Mid(VarGlobal.StrEstr(i - 1), 8)
                        ' Info is filled from a 43 word only when it is still empty and the word
                        ' has text; Info is not cleared in this method, so a value set earlier
                        ' stays in place.
                        If Not (Info = "OCUPAR" Or Info = "RE") AndAlso (StrTemp <> "" And Info = "") Then
                            Info = StrTemp
                            Lvalore = Len(StrTemp)
                            For x = 1 To Lvalore
                                If Mid(StrTemp, x, 1) <> "0" Then Exit For
                                Info = Mid(StrTemp, x + 1)  ' esclude zeri iniziali
                            Next
                        End If

                    Case 21 ' lettura orizzontale
                        Dim scale As Double = 100000
                        Dim correzumano As Boolean = False
                        Try
                            ' The sixth character is the unit digit; when it is "4" the value is
                            ' passed through TraAngCG after scaling.
                            If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "4" Then correzumano = True

                        Catch ex As Exception

                        End Try


                        Try
                            ' The value starts at the sign. Commas become dots because Val only
                            ' reads "." as a decimal point, so "+02345678" gives 2345678 / 100000
                            ' = 23.45678. The averaged reading starts equal to this single
                            ' reading.
                            LetturaOrizzontale = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale
                            If correzumano Then TraAngCG(LetturaOrizzontale)
                            LetturaOmedia = LetturaOrizzontale
                        Catch ex As Exception
                        End Try

                    Case 22 ' lettura VERTICALE
                        Dim scale As Double = 100000
                        Dim correzumano As Boolean = False
                        Try
                            If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "4" Then correzumano = True

                        Catch ex As Exception

                        End Try

                        Try
                            ' Same decoding as the horizontal reading; this value is also what
                            ' code 32 uses to turn a horizontal distance into a slope distance.
                            LetturaVerticale = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale
                            If correzumano Then TraAngCG(LetturaVerticale)
                            LetturaVmedia = LetturaVerticale
                        Catch ex As Exception
                        End Try

                    Case 31 ' DISTANZA siDISTINCLINATA
                        Dim scale As Double = 1000

                        Try
                            ' The unit digit picks the divisor: "+00012345" gives 12.345 by
                            ' default, 1.2345 with "6" and 0.12345 with "8".
                            If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "6" Then scale = 10000
                            If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "8" Then scale = 100000
                        Catch ex As Exception

                        End Try

                        Try
                            DistanzaInclinata = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale
                            DistanzaMedia = DistanzaInclinata
                        Catch ex As Exception
                        End Try

                    Case 32 ' distanza ridotta
                        Dim scale As Double = 1000

                        Try
                            If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "6" Then scale = 10000
                            If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "8" Then scale = 100000
                        Catch ex As Exception

                        End Try

                        Try
                            Dim z As Double = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale

                            ' The horizontal distance is divided by the sine of the zenith angle
                            ' in gon (π/200 rad per gon): 100.000 at 50 gon gives 100 / 0.7071 =
                            ' 141.421, and at 100 gon it stays 100. The last LetturaVerticale is
                            ' used, so a 22 word must come before the 32 word on the line or the
                            ' previous line's angle applies. An angle of 0 or less leaves the
                            ' value unchanged.
                            If LetturaVerticale > 0 Then
                                z = z / Math.Sin(LetturaVerticale * Math.PI / 200)
                            End If
                            DistanzaInclinata = z
                        Catch ex As Exception
                            ' A failed conversion stores 0 instead of keeping the old distance,
                            ' and DistanzaMedia follows it.
                            DistanzaInclinata = 0
                        End Try
                        DistanzaMedia = DistanzaInclinata
                    Case 83 ' X punto
                        Dim scale As Double = 1000

                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "6" Then scale = 10000
                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "8" Then scale = 100000

                        Try
                            xpunto = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale
                        Catch ex As Exception
                        End Try

                    Case 82 ' Y punto
                        Dim scale As Double = 1000

                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "6" Then scale = 10000
                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "8" Then scale = 100000

                        Try
                            ypunto = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale
                        Catch ex As Exception
                        End Try

                    Case 81 ' Z punto
                        Dim scale As Double = 1000

                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "6" Then scale = 10000
                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "8" Then scale = 100000

                        Try
                            zpunto = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale
                        Catch ex As Exception
                        End Try

                    Case 58, 51 ' Costante Additiva prisma
                        Dim scale As Double = 10000

                        Try
                            ' Codes 58 and 51 both set the prism constant, always divided by
                            ' 10000, with no unit-digit check.
                            CostantePrisma = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale
                        Catch ex As Exception
                        End Try

                    ' Codes 71 to 80 change nothing, the same as any code not listed.
                    Case 71, 72, 73, 74, 75, 76, 77, 78, 79, 80

                    Case 86 ' N stazione

                        Dim scale As Double = 1000

                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "6" Then scale = 10000
                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "8" Then scale = 100000

                        Try
                            ' Codes 84, 85 and 86 each mark the line as a station line (FttOK and
                            ' PuntoValido); code 86 fills QuotaStaz, 85 NordStaz and 84 EstStaz.
                            QuotaStaz = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale
                            FttOK = True
                            PuntoValido = True
                        Catch ex As Exception
                        End Try

                    Case 85 ' Y stazione
                        Dim scale As Double = 1000

                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "6" Then scale = 10000
                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "8" Then scale = 100000

                        Try
                            NordStaz = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale
                            FttOK = True
                            PuntoValido = True
                        Catch ex As Exception
                        End Try


                    Case 84 ' X stazione
                        Dim scale As Double = 1000

                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "6" Then scale = 10000
                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "8" Then scale = 100000

                        Try
                            EstStaz = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale
                            FttOK = True
                            PuntoValido = True
                        Catch ex As Exception
                        End Try

                    Case 88 ' quota strumento
                        Dim scale As Double = 1000

                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "6" Then scale = 10000
                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "8" Then scale = 100000

                        Try
                            Hstaz = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale
                        Catch ex As Exception
                        End Try

                    Case 87 ' quota prisma
                        Dim scale As Double = 1000

                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "6" Then scale = 10000
                        If Mid(VarGlobal.StrEstr(i - 1), 6, 1) = "8" Then scale = 100000

                        Try
                            Hprisma = Val(Replace(Mid(VarGlobal.StrEstr(i - 1), 7), ",", ".")) / scale
                        Catch ex As Exception
                        End Try

                End Select
            Next
            ' Called once for every non-blank line, even one with no recognised word. PuntoOK says
            ' a code-11 point was found and FttOK says a station was found.
            ComponeElementoLibretto(PuntoOK, FttOK, zpunto, ypunto, xpunto, NumeroElemento, CodiceElemento)

        Loop
        myFile1.Close()
        myFile1.Dispose()

        If TrasferisceInLibretto Then
            ' Averages and station tables are built only when at least one station was read; the
            ' report files are still closed and the header written otherwise.
            If ContaStazioni > 0 Then
                ComponeMediaMisure(ContaStazioni, ContaPunti)
                ScriveTabellaStazione(True, Bianco, ContaStazioni, ContaPunti, NumeroElemento)
                If ScriveReport Then AggiungeTabellaPunti(ContaStazioni, ContaPunti)
            End If

            If ScriveReport Then
                myStream.Close()
                myStream.Dispose()

                ' The header is written into its own file only after the body is complete, then
                ' FormaFileTabella is called.
                myStream = New StreamWriter(ThpTempDir & "\reportlib_1.prt")
                TestaTabella()
                myStream.Close()
                myStream.Dispose()

                FormaFileTabella()
            End If
            Me.Cursor = Cursors.Default
            ' Guarded because an empty grid has no first row to scroll to.
            If DataGridViewMisure.Rows.Count > 0 Then DataGridViewMisure.FirstDisplayedScrollingRowIndex = 0
            LabelMessaggio.Visible = False

            MessaggiReport()
        Else
            ' In coordinate mode no report file was opened, so only the point routines run.
            MediaPunti()
            ScriveInGrigliaPunti()
        End If
        Noclick = False
    End Sub

    ''' <summary>
    ''' Shows a summary dialog when the read left out-of-tolerance measures (contaFt) or stations
    ''' listed for averaging, then sets the menus, label and station combo for the averaged view.
    ''' </summary>
    Public Sub MessaggiReport()
        btn_fuoriTolleranza.Visible = False
        ' No dialog appears when both counts are zero; btn_fuoriTolleranza stays hidden in that
        ' case.
        If contaFt > 0 Or ListBoxStazioniDaMediare.Items.Count > 0 Then
            Dim msgansw As New frm_messaggio
            msgansw.LabelMessaggio.Text = MsgLoader.GetMsg(40073) & " " & txt_file.Text & vbNewLine

            If ListBoxStazioniDaMediare.Items.Count > 0 Then
                msgansw.LabelMessaggio.Text &= MsgLoader.GetMsg(40075) & " " & ListBoxStazioniDaMediare.Items.Count.ToString & vbNewLine
            End If

            If contaFt > 0 Then
                msgansw.LabelMessaggio.Text &= MsgLoader.GetMsg(40074) & " " & contaFt.ToString & vbNewLine
                btn_fuoriTolleranza.Visible = True
            End If
            msgansw.LabelMessaggio.Text &= vbNewLine
            ' The closing message differs depending on whether any measure was out of tolerance.
            If contaFt > 0 Then
                msgansw.LabelMessaggio.Text &= MsgLoader.GetMsg(40076)
            Else
                msgansw.LabelMessaggio.Text &= MsgLoader.GetMsg(40195)
            End If

            msgansw.ShowDialog()
            msgansw.Dispose()
        End If

        ' The raw report is offered only when a report was written and EsistonoMedie is True;
        ' LeggeFileGSI sets it to False before reading.
        If ScriveReport And EsistonoMedie Then
            If MessageBox.Show(FileLibretto & " " & MsgLoader.GetMsg(40196), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                MostraReport("raw")
                Me.Cursor = Cursors.Default
            End If
        End If


        ' All three averaging menu items follow the same EsistonoMedie flag.
        VisualizzaMisureMediateToolStripMenuItem.Enabled = EsistonoMedie
        VisualizzaTutteLeMisureToolStripMenuItem.Enabled = EsistonoMedie
        CalcolaMedieToolStripMenuItem.Enabled = EsistonoMedie
        LabelMessaggio.Visible = True
        LabelMessaggio.Text = MsgLoader.GetMsg(40197)
        OperazioneMenu = "visualizzamediate"
        ' FieldBook may hold no stations; a failed lookup is ignored and leaves the combo text
        ' unchanged.
        Try
            cmb_stazioni.Text = VarGlobal.FieldBook(0).NomeStazione
        Catch ex As Exception

        End Try


    End Sub


End Class
