' Writes the in-memory field book (VarGlobal.FieldBook) and the form's header fields to a text
' file whose fields are separated by Chr(1), and writes numbered undo snapshots to the temporary
' directory. MemorizzaLibretto first copies the form's symbol, colour, layer and font settings
' into each station and point it keeps. It then emits a header section, one block per kept station
' with its kept points, and a closing marker. ScriveUndo snapshots either the point-grid list or
' the whole field book, depending on whether DataGridViewPunti is visible, each time into a new
' file named from an incremented counter. Numbers are written with '.' as the decimal separator
' whatever the current culture.
Option Explicit On
Imports AppShared

Partial Public Class frm_leggeFileLibretto
    Inherits System.Windows.Forms.Form

    '**** codice per le funzioni che memorizzano lùelaborazione
    Dim FileUndo As String
    ''' <summary>
    ''' Numbers the point-grid undo files only. It is incremented before the file name is built, so
    ''' starting from its default of 0 the first snapshot is FieldPointUndo_1.tmp.
    ''' </summary>
    Dim ContaUndoPoint As Integer

    ''' <summary>
    ''' Display settings read by MemorizzaLibretto. The font and symbol size boxes, the symbol combo
    ''' boxes and the colour labels, whose Text is parsed with Val as a numeric colour, are stamped
    ''' onto each station and point that gets saved.
    ''' </summary>
    Friend WithEvents txtDimFont As System.Windows.Forms.TextBox
    Friend WithEvents txtDimSimbolo As System.Windows.Forms.TextBox
    Friend WithEvents listSimbDett As System.Windows.Forms.ComboBox
    Friend WithEvents listSimbStazionni As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_colore_txt As System.Windows.Forms.Label
    Friend WithEvents lbl_colore_puntinoti As System.Windows.Forms.Label
    Friend WithEvents lbl_colore_puntistazione As System.Windows.Forms.Label
    Friend WithEvents lbl_colore_puntidettaglio As System.Windows.Forms.Label
    Friend WithEvents listSimbNoti As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_font As System.Windows.Forms.Label

    ''' <summary>
    ''' Returns True only when every line was written and the file closed. It returns False when the
    ''' file cannot be created, after showing a message, or when any later step throws. With append
    ''' set to False an existing file is overwritten from the start. The method also changes
    ''' FieldBook entries in memory, not just in the file.
    ''' </summary>
    Public Function MemorizzaLibretto(ByVal FileLavoro As String) As Boolean
        Dim OutLib As System.IO.StreamWriter
        Try
            OutLib = New System.IO.StreamWriter(FileLavoro, False, System.Text.Encoding.Default)
        Catch Excep As Exception
            ' The caller gets False and nothing has been written; the message joins a loaded text
            ' with the exception's own message.
            MessageBox.Show(MsgLoader.GetMsg(40096) & vbCrLf & Excep.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
        ' una nuova riga scrive intestazione del libretto
        Try
            ' nnS is reused: first as the count of kept stations, then, inside each station, as
            ' the count of its kept points.
            Dim nnS, numPunti, nn, mm As Integer
            OutLib.WriteLine("[filedbook]")
            ' The header is one line. The four start-detail values share a single Chr(1) field,
            ' separated by '|', with the azimuth's decimal comma turned into a dot. For example,
            ' station 3, point 7, type 0 and azimuth 12,5 give 3|7|0|12.5. The final field is
            ' TipoLibretto.
            OutLib.WriteLine(txt_NomeLibretto.Text & Chr(1) & txt_dataStampa.Text & Chr(1) & txt_località.Text & Chr(1) & txt_operatore.Text & Chr(1) & txt_strumento.Text & Chr(1) & txt_serialnumber.Text & Chr(1) & txt_descrizione.Text & Chr(1) & txt_Nota1.Text & Chr(1) & txt_nota2.Text & Chr(1) & txt_nota3.Text & Chr(1) & txt_nota4.Text & Chr(1) & txt_nota5.Text & Chr(1) & txt_nota6.Text & Chr(1) & txt_nota7.Text & Chr(1) & AllReport & Chr(1) & ComeRappresento.ToString & Chr(1) & StartDetailStation.ToString & "|" & StartDetailPoint.ToString & "|" & StartDetailType.ToString & "|" & Replace(CStr(StartDetailAzimut), ",", ".") & Chr(1) & VarGlobal.TipoLibretto.ToString)  ' ultimo campo indica se è un libretto di misura o un modulo di stampa del libretto
            nnS = 0 ' non considera stazioni cancellate
            For I As Integer = 1 To VarGlobal.FieldBook.Length
                ' A station is kept when its name is non-empty and AttivoStazione is above -10: -9
                ' is kept, -10 is dropped. This count is written before the blocks, so it must use
                ' the same test as the loop below, or dm would not match the number of blocks.
                If VarGlobal.FieldBook(I - 1).NomeStazione <> "" And VarGlobal.FieldBook(I - 1).AttivoStazione > -10 Then nnS = nnS + 1
            Next
            OutLib.WriteLine("dm" & Chr(1) & nnS.ToString)
            For nn = 1 To VarGlobal.FieldBook.Length
                ' Same filter as the count above. VB 'And' evaluates both sides, so NomeStazione
                ' and AttivoStazione are both read for every entry.
                If VarGlobal.FieldBook(nn - 1).NomeStazione <> "" And VarGlobal.FieldBook(nn - 1).AttivoStazione > -10 Then ' stazione attiva
                    OutLib.WriteLine("[misurefieldbook]")
                    nnS = 0  ' conta punti attivzi
                    Try
                        ' A station with no point arrays (NomePunto is Nothing) throws on .Length.
                        ' The Catch turns this into zero points, so the station is still written,
                        ' with dm 0 and no 'mi' lines.
                        numPunti = VarGlobal.FieldBook(nn - 1).NomePunto.Length
                    Catch
                        numPunti = 0
                    End Try
                    For mm = 1 To numPunti
                        ' Points are kept by the same rule as stations: a non-empty name and
                        ' AttivoPunto above -10. The resulting count goes in the block's dm line,
                        ' ahead of the ds line.
                        If VarGlobal.FieldBook(nn - 1).NomePunto(mm - 1) <> "" And VarGlobal.FieldBook(nn - 1).AttivoPunto(mm - 1) > -10 Then nnS = nnS + 1
                    Next
                    OutLib.WriteLine("dm" & Chr(1) & nnS.ToString)
                    ' Symbol, colour and layer depend on the station type. Types 0 and 1 use the
                    ' station settings and type 2 uses the known-point settings. Any other type
                    ' keeps its current values, while symbol size, font and text colour below are
                    ' set for every type.
                    Select Case VarGlobal.FieldBook(nn - 1).TipoStazione
                        Case 0, 1
                            VarGlobal.FieldBook(nn - 1).ColoreSimbStazione = Val(lbl_colore_puntistazione.Text)
                            ' SelectedIndex is -1 when nothing is selected in the combo box, and
                            ' that -1 is stored as the symbol.
                            VarGlobal.FieldBook(nn - 1).SimboloStazione = listSimbStazionni.SelectedIndex
                            VarGlobal.FieldBook(nn - 1).LayerStazione = VarGlobal.LayerStazione
                        Case 2
                            VarGlobal.FieldBook(nn - 1).SimboloStazione = listSimbNoti.SelectedIndex
                            VarGlobal.FieldBook(nn - 1).ColoreSimbStazione = Val(lbl_colore_puntinoti.Text)
                            VarGlobal.FieldBook(nn - 1).LayerStazione = VarGlobal.LayerNoto
                    End Select
                    ' The comma is replaced before Val because Val reads only '.' as a decimal
                    ' point. So '2,5' becomes 2.5, whereas Val on '2,5' alone would give 2. Text
                    ' that is not numeric gives 0.
                    VarGlobal.FieldBook(nn - 1).DimSimbStazione = CSng(Val(Replace(txtDimSimbolo.Text, ",", ".")))
                    VarGlobal.FieldBook(nn - 1).NomeFontStazione = lbl_font.Text
                    VarGlobal.FieldBook(nn - 1).HFontStazione = CSng(Val(Replace(txtDimFont.Text, ",", ".")))
                    VarGlobal.FieldBook(nn - 1).ColoreTxtStazione = Val(lbl_colore_txt.Text)
                    ' 'ds' line: 22 Chr(1)-separated fields after the tag, from NomeStazione to
                    ' SimboloStazione. Whatever reads this file has to take the fields in exactly
                    ' this order. Text fields such as name, info, code, layer and font are written
                    ' as they are.
                    OutLib.WriteLine("ds" & Chr(1) & VarGlobal.FieldBook(nn - 1).NomeStazione & Chr(1) & VarGlobal.FieldBook(nn - 1).HsStazione.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).InfoStazione & Chr(1) & VarGlobal.FieldBook(nn - 1).CodiceStazione & Chr(1) & VarGlobal.FieldBook(nn - 1).TipoStazione.ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).CoordinateStazione.x.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).CoordinateStazione.y.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).CoordinateStazione.z.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).GeograficheStazione.Lat.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).GeograficheStazione.Lon.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).GeograficheStazione.Alt.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).AttivoStazione.ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).LayerStazione & Chr(1) & VarGlobal.FieldBook(nn - 1).ColoreSimbStazione.ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).ColoreTxtStazione.ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).DimSimbStazione.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).RotSimbStazione.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).HFontStazione.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).NomeFontStazione & Chr(1) & VarGlobal.FieldBook(nn - 1).OffsetStazione.x.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).OffsetStazione.y.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).SimboloStazione)
                    For mm = 1 To numPunti
                        If VarGlobal.FieldBook(nn - 1).NomePunto(mm - 1) <> "" And VarGlobal.FieldBook(nn - 1).AttivoPunto(mm - 1) > -10 Then
                            ' An AttivoPunto of 1 is reset to 0, both in FieldBook and in the line
                            ' written below. Other values pass through unchanged.
                            If VarGlobal.FieldBook(nn - 1).AttivoPunto(mm - 1) = 1 Then VarGlobal.FieldBook(nn - 1).AttivoPunto(mm - 1) = 0
                            ' Types 0 and 1 take the detail-point settings and type 2 takes the
                            ' known-point settings. Other types keep their existing symbol, colour
                            ' and layer but still receive the size, font and text colour set
                            ' below.
                            Select Case VarGlobal.FieldBook(nn - 1).TipoPunto(mm - 1)
                                Case 0, 1 '  punto di base 
                                    VarGlobal.FieldBook(nn - 1).ColoreSimbPunto(mm - 1) = Val(lbl_colore_puntidettaglio.Text)
                                    VarGlobal.FieldBook(nn - 1).SimboloPunto(mm - 1) = listSimbDett.SelectedIndex
                                    VarGlobal.FieldBook(nn - 1).LayerPunto(mm - 1) = VarGlobal.LayerPunto
                                Case 2 ' punto not
                                    VarGlobal.FieldBook(nn - 1).ColoreSimbPunto(mm - 1) = Val(lbl_colore_puntinoti.Text)
                                    VarGlobal.FieldBook(nn - 1).SimboloPunto(mm - 1) = listSimbNoti.SelectedIndex
                                    VarGlobal.FieldBook(nn - 1).LayerPunto(mm - 1) = VarGlobal.LayerNoto
                            End Select
                            VarGlobal.FieldBook(nn - 1).DimSimbPunto(mm - 1) = CSng(Val(Replace(txtDimSimbolo.Text, ",", ".")))
                            VarGlobal.FieldBook(nn - 1).NomeFontPunto(mm - 1) = lbl_font.Text
                            VarGlobal.FieldBook(nn - 1).HFontPunto(mm - 1) = CSng(Val(Replace(txtDimFont.Text, ",", ".")))
                            VarGlobal.FieldBook(nn - 1).ColoreTxtPunto(mm - 1) = Val(lbl_colore_txt.Text)
                            ' 'mi' line: one per kept point, with Chr(1)-separated fields ending
                            ' in TempoMisura. Each number goes through ToString and then a
                            ' comma-to-dot replace, so 123,456 under an Italian culture is written
                            ' as 123.456.
                            OutLib.WriteLine("mi" & Chr(1) & VarGlobal.FieldBook(nn - 1).NomePunto(mm - 1) & Chr(1) & VarGlobal.FieldBook(nn - 1).HpPunto(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).InfoPunto(mm - 1) & Chr(1) & VarGlobal.FieldBook(nn - 1).CodicePunto(mm - 1) & Chr(1) & VarGlobal.FieldBook(nn - 1).LOdiritta(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).LOrovescia(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).LOmedia(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).LOcorretta(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).LOcalcolo(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).LVdiritta(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).LVrovescia(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).LVmedia(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).LVcorretta(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).LVcalcolo(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).DTdiritta(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).DTrovescia(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).DTmedia(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).DTcorretta(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).DTcalcolo(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).DTorizzontale(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).Dislivello(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).Temperatura(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).Pressione(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).ECCtrasversale(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).ECCorizzontale(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).CostantePrisma(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).TipoPunto(mm - 1).ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).CoordinatePunto(mm - 1).x.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).CoordinatePunto(mm - 1).y.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).CoordinatePunto(mm - 1).z.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).GeografichePunto(mm - 1).Lat.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).GeografichePunto(mm - 1).Lon.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).GeografichePunto(mm - 1).Alt.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).SchedaPunto(mm - 1).ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).PhotoPunto(mm - 1).ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).StratoPunto(mm - 1).ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).AttivoPunto(mm - 1).ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).LayerPunto(mm - 1).ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).ColoreSimbPunto(mm - 1).ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).ColoreTxtPunto(mm - 1).ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).DimSimbPunto(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).RotSimbPunto(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).HFontPunto(mm - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).NomeFontPunto(mm - 1) & Chr(1) & VarGlobal.FieldBook(nn - 1).OffsetPunto(mm - 1).x.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).OffsetPunto(mm - 1).y.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(nn - 1).SimboloPunto(mm - 1).ToString & Chr(1) & VarGlobal.FieldBook(nn - 1).TempoMisura(mm - 1))
                        End If
                    Next
                    ' 'eob' with 0 closes each station block. The whole file then ends with
                    ' [finefieldbook] and one more 'eob' 0 line.
                    OutLib.WriteLine("eob" & Chr(1) & "0") ' fine stazione
                End If
            Next
            OutLib.WriteLine("[finefieldbook]")
            OutLib.WriteLine("eob" & Chr(1) & "0")
            ' Closing flushes the buffered lines to disk; before this the file may hold only part
            ' of what was written.
            OutLib.Close() ' chiude il file
            OutLib.Dispose()
            Return True
        Catch ex As Exception
            Try
                OutLib.Dispose()
            Catch
            End Try
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Picks the snapshot from the active view: the point grid when DataGridViewPunti is visible,
    ''' otherwise the full field book. Each call increments its own counter and writes a new file in
    ''' ThpTempDir. FileUndo is left holding the path just written.
    ''' </summary>
    Public Sub ScriveUndo()
        Dim OutUndo As System.IO.StreamWriter = Nothing
        Dim i, ii As Integer
        If DataGridViewPunti.Visible = True Then
            ContaUndoPoint += 1
            FileUndo = ThpTempDir & "\" & "FieldPointUndo_" & ContaUndoPoint.ToString & ".tmp"
            ' In this branch the writer is created outside any Try. A failure to create the file
            ' therefore reaches the caller, instead of showing a message as the other branch does.
            OutUndo = New System.IO.StreamWriter(FileUndo, False, System.Text.Encoding.Default)
            Try
                ' Layout: the point count, then 11 lines per point with one value per line. For
                ' example, ContaPunti = 2 gives 1 + 2 × 11 = 23 lines. Only the first ContaPunti
                ' entries of CoordP are written.
                OutUndo.WriteLine(ContaPunti.ToString)
                For i = 1 To ContaPunti
                    OutUndo.WriteLine(CoordP(i - 1).Nome)
                    OutUndo.WriteLine(CoordP(i - 1).Cx.ToString.Replace(",", "."))
                    OutUndo.WriteLine(CoordP(i - 1).Cy.ToString.Replace(",", "."))
                    OutUndo.WriteLine(CoordP(i - 1).Cz.ToString.Replace(",", "."))
                    OutUndo.WriteLine(CoordP(i - 1).dx.ToString.Replace(",", "."))
                    OutUndo.WriteLine(CoordP(i - 1).dy.ToString.Replace(",", "."))
                    OutUndo.WriteLine(CoordP(i - 1).dz.ToString.Replace(",", "."))
                    OutUndo.WriteLine(CoordP(i - 1).Info)
                    OutUndo.WriteLine(CoordP(i - 1).IndS.ToString)
                    OutUndo.WriteLine(CoordP(i - 1).IndP.ToString)
                    OutUndo.WriteLine(CoordP(i - 1).Tipo.ToString)
                Next
            Catch ex As Exception
            End Try
        Else
            ' ContaUndo numbers the field-book snapshots separately from ContaUndoPoint, so the
            ' two kinds of undo file have independent sequences.
            ContaUndo += 1
            FileUndo = ThpTempDir & "\" & "FieldBookUndo_" & ContaUndo.ToString & ".tmp"

            ' Create the undo file
            Try
                OutUndo = New System.IO.StreamWriter(FileUndo, False, System.Text.Encoding.Default)
            Catch exc As Exception
                ' After the message the Sub exits before the Close at the end, because no writer
                ' exists.
                MessageBox.Show(MsgLoader.GetMsg(40096) & vbCrLf & exc.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try

            ' scrive tutti punti
            Try
                ' Snapshot header: the menu operation, the status label text, EsistonoMedie, then
                ' the 15 form header fields. Unlike the saved file, it leaves out the display
                ' mode, the start-detail values and TipoLibretto.
                OutUndo.WriteLine(OperazioneMenu)    ' operation done
                OutUndo.WriteLine(LabelMessaggio.Text)  ' describe operation
                OutUndo.WriteLine(EsistonoMedie.ToString)
                OutUndo.WriteLine(txt_NomeLibretto.Text & Chr(1) & txt_dataStampa.Text & Chr(1) & txt_località.Text & Chr(1) & txt_operatore.Text & Chr(1) & txt_strumento.Text & Chr(1) & txt_serialnumber.Text & Chr(1) & txt_descrizione.Text & Chr(1) & txt_Nota1.Text & Chr(1) & txt_nota2.Text & Chr(1) & txt_nota3.Text & Chr(1) & txt_nota4.Text & Chr(1) & txt_nota5.Text & Chr(1) & txt_nota6.Text & Chr(1) & txt_nota7.Text & Chr(1) & AllReport)
                ' Every station is recorded, with no filter on name or AttivoStazione. Entries
                ' here therefore match FieldBook positions one to one, unlike MemorizzaLibretto,
                ' which drops stations.
                OutUndo.WriteLine(VarGlobal.FieldBook.Length.ToString)
                For i = 1 To VarGlobal.FieldBook.Length
                    ' The same 22 station fields, in the same order, as the saved 'ds' line, but
                    ' without the tag. The form's symbol and colour settings are not applied here,
                    ' so stored values are captured as they are.
                    OutUndo.WriteLine(VarGlobal.FieldBook(i - 1).NomeStazione & Chr(1) & VarGlobal.FieldBook(i - 1).HsStazione.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).InfoStazione & Chr(1) & VarGlobal.FieldBook(i - 1).CodiceStazione & Chr(1) & VarGlobal.FieldBook(i - 1).TipoStazione.ToString & Chr(1) & VarGlobal.FieldBook(i - 1).CoordinateStazione.x.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).CoordinateStazione.y.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).CoordinateStazione.z.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).GeograficheStazione.Lat.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).GeograficheStazione.Lon.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).GeograficheStazione.Alt.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).AttivoStazione.ToString & Chr(1) & VarGlobal.FieldBook(i - 1).LayerStazione & Chr(1) & VarGlobal.FieldBook(i - 1).ColoreSimbStazione.ToString & Chr(1) & VarGlobal.FieldBook(i - 1).ColoreTxtStazione.ToString & Chr(1) & VarGlobal.FieldBook(i - 1).DimSimbStazione.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).RotSimbStazione.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).HFontStazione.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).NomeFontStazione & Chr(1) & VarGlobal.FieldBook(i - 1).OffsetStazione.x.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).OffsetStazione.y.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).SimboloStazione)
                    Dim numP As Integer = 0
                    ' A point array that is Nothing is written as a count of 0 with no point
                    ' lines; the test avoids the caught exception used in MemorizzaLibretto.
                    If VarGlobal.FieldBook(i - 1).NomePunto IsNot Nothing Then numP = VarGlobal.FieldBook(i - 1).NomePunto.Length
                    OutUndo.WriteLine(numP.ToString)
                    For ii = 1 To numP
                        ' Every point is written regardless of its name or AttivoPunto, with the
                        ' same fields as the 'mi' line minus the tag. AttivoPunto is not reset
                        ' here.
                        OutUndo.WriteLine(VarGlobal.FieldBook(i - 1).NomePunto(ii - 1) & Chr(1) & VarGlobal.FieldBook(i - 1).HpPunto(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).InfoPunto(ii - 1) & Chr(1) & VarGlobal.FieldBook(i - 1).CodicePunto(ii - 1) & Chr(1) & VarGlobal.FieldBook(i - 1).LOdiritta(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).LOrovescia(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).LOmedia(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).LOcorretta(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).LOcalcolo(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).LVdiritta(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).LVrovescia(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).LVmedia(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).LVcorretta(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).LVcalcolo(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).DTdiritta(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).DTrovescia(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).DTmedia(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).DTcorretta(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).DTcalcolo(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).DTorizzontale(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).Dislivello(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).Temperatura(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).Pressione(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).ECCtrasversale(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).ECCorizzontale(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).CostantePrisma(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).TipoPunto(ii - 1).ToString & Chr(1) & VarGlobal.FieldBook(i - 1).CoordinatePunto(ii - 1).x.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).CoordinatePunto(ii - 1).y.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).CoordinatePunto(ii - 1).z.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).GeografichePunto(ii - 1).Lat.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).GeografichePunto(ii - 1).Lon.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).GeografichePunto(ii - 1).Alt.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).SchedaPunto(ii - 1).ToString & Chr(1) & VarGlobal.FieldBook(i - 1).PhotoPunto(ii - 1).ToString & Chr(1) & VarGlobal.FieldBook(i - 1).StratoPunto(ii - 1).ToString & Chr(1) & VarGlobal.FieldBook(i - 1).AttivoPunto(ii - 1).ToString & Chr(1) & VarGlobal.FieldBook(i - 1).LayerPunto(ii - 1).ToString & Chr(1) & VarGlobal.FieldBook(i - 1).ColoreSimbPunto(ii - 1).ToString & Chr(1) & VarGlobal.FieldBook(i - 1).ColoreTxtPunto(ii - 1).ToString & Chr(1) & VarGlobal.FieldBook(i - 1).DimSimbPunto(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).RotSimbPunto(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).HFontPunto(ii - 1).ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).NomeFontPunto(ii - 1) & Chr(1) & VarGlobal.FieldBook(i - 1).OffsetPunto(ii - 1).x.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).OffsetPunto(ii - 1).y.ToString.Replace(",", ".") & Chr(1) & VarGlobal.FieldBook(i - 1).SimboloPunto(ii - 1).ToString & Chr(1) & VarGlobal.FieldBook(i - 1).TempoMisura(ii - 1))
                    Next
                Next

                ' Runs only when all station and point lines were written without an exception; a
                ' failure inside the loops skips it.
                RiempieBoxPoint()

            Catch ex As Exception
            End Try
        End If
        ' Reached by both branches and flushes the buffered lines. Any exception while writing was
        ' swallowed above, so the file may end early yet still be closed here.
        OutUndo.Close()
        OutUndo.Dispose()
    End Sub
End Class
