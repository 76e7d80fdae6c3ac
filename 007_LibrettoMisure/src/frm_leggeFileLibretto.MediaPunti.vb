' Loads survey field-book data into the form and averages repeated points: the file button picks a
' source file, ConsegnaPuntiDaLibretto flattens the FieldBook stations and observed points into
' CoordP, MediaPunti merges or flags entries sharing a name, and ScriveInGrigliaPunti shows the
' result in the points grid. RicalcolaMediaPunti reruns the last two steps in that order. CoordP
' and ContaPunti are shared by all of them, and the Tipo field of each entry carries state from
' one step to the next. ScriveInGriglia fills single rows of the measurements grid, and the cancel
' button backs out of the open panels one layer at a time.
Imports System.Text
Imports AppShared

Partial Public Class frm_leggeFileLibretto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses the file filter in btnSelFile_Click; the values "newfieldbook" and "" also change
    ''' what the cancel button does.
    ''' </summary>
    Public TipoOperazione As String
    ''' <summary>
    ''' Start folder for the open dialog; after a file is picked it becomes that file's folder,
    ''' including the trailing separator.
    ''' </summary>
    Public CartellaLavoroAttuale As String
    ''' <summary>
    ''' 0 writes angles in ScriveInGriglia as decimals, any other value writes them in sexagesimal
    ''' form.
    ''' </summary>
    Dim ComeRappresento As Short
    ''' <summary>
    ''' Decides what the cancel button restores when it hides the points grid.
    ''' </summary>
    Dim TrasferisceInLibretto As Boolean
    ''' <summary>
    ''' When not empty, the user must confirm before a new file replaces it or the form is closed.
    ''' </summary>
    Public NomeLibretto As String

    ''' <summary>
    ''' Entry count of CoordP; MediaPunti and ScriveInGrigliaPunti recompute it from CoordP.Length.
    ''' </summary>
    Dim ContaPunti As Integer
    ''' <summary>Array dei punti (REFACTORING)</summary>
    Public CoordP() As CtPunti

    Dim Bianco As Boolean
    Dim NomeStazione As String
    Dim AttivoStazione As Short
    Dim HStazione As Double
    Dim AttivoPunto As Short
    Dim Hprisma As Double

    ''' <summary>
    ''' Set to True on every cancel path that hides the form.
    ''' </summary>
    Public Annulla As Boolean
    Dim selectedCellCount As Integer
    ''' <summary>
    ''' "loadfile" after a file is chosen; "parametri" makes cancel close only the parameters panel.
    ''' </summary>
    Dim OperazioneMenu As String

    Friend WithEvents DataGridViewMisure As System.Windows.Forms.DataGridView
    Friend WithEvents txt_file As System.Windows.Forms.TextBox
    Friend WithEvents PanelParametri As System.Windows.Forms.Panel
    Friend WithEvents PanelAdvanced As System.Windows.Forms.Panel
    Friend WithEvents PanelStampa As System.Windows.Forms.Panel
    Friend WithEvents DataGridViewPunti As System.Windows.Forms.DataGridView
    Friend WithEvents LibrettoMisureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_fuoriTolleranza As System.Windows.Forms.Button
    Friend WithEvents lbl_listaStazioni As System.Windows.Forms.Label
    Friend WithEvents cmb_stazioni As System.Windows.Forms.ComboBox

#Region "Comandi"
    Private Sub btnSelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' OrElse short-circuits, so the question is asked only when a field book is already
        ' loaded, and only a No answer stops the load.
        If NomeLibretto = "" OrElse (MessageBox.Show(NomeLibretto & ": " & MsgLoader.GetMsg(40218), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            Dim openFileDialog1 As New OpenFileDialog()
            openFileDialog1.FileName = ""

            Select Case TipoOperazione

                Case "loadfieldbook"

                    openFileDialog1.Filter = MsgLoader.GetMsg(40071) + " (*.gsi)|*.gsi|" + "R2LPlus(*.mes)|*.mes|" + "R2SPlus(*.dat)|*.dat|" + _
                                             "Fieldgenius RAW (*.RAW)|*.raw|" + MsgLoader.GetMsg(1339) + " (*.RW5)|*.rw5|" + _
                                             "AntasMobile CSV (*.CSV)|*.csv|" + MsgLoader.GetMsg(40072) + " (*.*)|*.*"
                    '1)GEOCOM,2)R2LPlus,3)R2SPlus,4)FieldGenius,5)Rilievo Plus,6)Antas Mobile
                Case "r1plus", "r2/r2splus"


                    openFileDialog1.Filter = "R2SPlus(*.dat)|*.dat|" + _
                                            MsgLoader.GetMsg(40072) + " (*.*)|*.*"


                Case "r2lplus"

                    openFileDialog1.Filter = "R2LPlus(*.mes)|*.mes|" + _
                                             MsgLoader.GetMsg(40072) + " (*.*)|*.*"


                Case "r2wfg"



                    openFileDialog1.Filter = "Fieldgenius RAW (*.RAW)|*.raw|" + _
                                             MsgLoader.GetMsg(40072) + " (*.*)|*.*"


                Case "r2wsc"




                    openFileDialog1.Filter = MsgLoader.GetMsg(1339) + " (*.RW5)|*.rw5|" + _
                                             MsgLoader.GetMsg(40072) + " (*.*)|*.*"

                Case "r2wam"


                    openFileDialog1.Filter = "AntasMobile CSV (*.CSV)|*.csv|" + _
                                             MsgLoader.GetMsg(40072) + " (*.*)|*.*"


            End Select


            ' A TipoOperazione not listed above leaves the filter empty, so the dialog shows no
            ' type choices.
            openFileDialog1.InitialDirectory = CartellaLavoroAttuale


            If openFileDialog1.ShowDialog = DialogResult.OK Then
                If CartellaLavoroAttuale <> "" Then
                    openFileDialog1.InitialDirectory = ""
                End If
                txt_file.Text = openFileDialog1.FileName
                OperazioneMenu = "loadfile"
                Dim xx As Integer
                ' Scans backwards for the last "\" or ":" and keeps everything up to it. For
                ' example, "C:\Lavori\a.gsi" gives "C:\Lavori\". If neither character is present,
                ' the folder stays unchanged.
                For xx = Len(txt_file.Text.Trim) To 1 Step -1
                    If (Mid(txt_file.Text.Trim, xx, 1) = "\") Or (Mid(txt_file.Text.Trim, xx, 1) = ":") Then
                        CartellaLavoroAttuale = Mid(txt_file.Text.Trim, 1, xx)
                        Exit For
                    End If
                Next
            End If
            openFileDialog1.Dispose()
        End If
    End Sub
    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Clearing DialogResult keeps a modal form open unless a branch below hides it.
        DialogResult = DialogResult.None
        If ((TipoOperazione = "newfieldbook") And (PanelStampa.Visible = True)) Then
            Annulla = True
            Me.Hide()
        Else
            ' And binds tighter than Or, so this reads as "newfieldbook" Or ("" with the
            ' measurements grid visible).
            If (TipoOperazione = "newfieldbook") Or (TipoOperazione = "") And (DataGridViewMisure.Visible = True) Then
                If (MessageBox.Show(MsgLoader.GetMsg(40294), MsgLoader.GetMsg(458), _
             MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)) <> DialogResult.No Then
                    Annulla = True
                    Me.Hide()
                End If
            Else
                ' Closes only the innermost visible layer per click, in order: parameters panel,
                ' points grid, advanced panel, print panel. The form itself closes only when none
                ' of these is shown.
                If (PanelParametri.Visible = True) And (OperazioneMenu = "parametri") Then
                    PanelParametri.Visible = False
                Else
                    If (DataGridViewPunti.Visible = True) Then
                        DataGridViewPunti.Visible = False
                        ' Without a transfer to the field book, the menu state goes back to
                        ' "loadfile". With one, the menu item for the field book is shown again,
                        ' since ScriveInGrigliaPunti hid it.
                        If Not TrasferisceInLibretto Then
                            OperazioneMenu = "loadfile"
                        End If
                        If TrasferisceInLibretto = True Then LibrettoMisureToolStripMenuItem.Visible = True

                    Else
                        If (PanelAdvanced.Visible = True) Then
                            PanelAdvanced.Visible = False
                        Else
                            If (PanelStampa.Visible = True) Then
                                PanelStampa.Visible = False
                            Else
                                ' A loaded field book needs a Yes before the undo and service
                                ' files are deleted and the form is hidden.
                                If (NomeLibretto <> "") Then
                                    If (MessageBox.Show(MsgLoader.GetMsg(40194), _
                               MsgLoader.GetMsg(458), _
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question)) = DialogResult.Yes Then
                                        Annulla = True
                                        CancellaFileUndo()
                                        CancellaFilePuntitopoServizio()
                                        Me.Hide()
                                        Exit Sub
                                    End If
                                Else
                                    Annulla = True
                                    CancellaFileUndo()
                                    CancellaFilePuntitopoServizio()
                                    Me.Hide()
                                End If
                                ' Reached after a No answer and also after the unconfirmed close
                                ' just above, because only the confirmed branch exits early.
                                PanelStampa.Visible = False '''per evitare che chiusura di stampa chiuda poi intero form di gestione punti
                                PanelParametri.Visible = False
                                PanelAdvanced.Visible = False
                            End If

                        End If
                    End If

                End If
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Detects the encoding from the byte-order mark. CurrentEncoding is only updated after the
    ''' first Read. Without a mark, or for an empty file, it stays at the reader's UTF-8 default.
    ''' </summary>
    Private Function GetFileEncoding(ByVal filePath As String) As Encoding
        Using r As New System.IO.StreamReader(filePath, True)
            r.Read() ' <-- Important!!! At this point you can evaluate r.CurrentEncoding property.
            Return r.CurrentEncoding
        End Using
    End Function

    ''' <summary>
    ''' Converts, in place, an angle packed as degrees.minutesseconds into gon (multiplying degrees
    ''' by 10/9). For example, 45.1530 gives 45 degrees, 15 minutes and 30 seconds, which is
    ''' 45.258333 degrees and 50.287037 gon. The rounding to 8 decimals keeps floating residue out
    ''' of the minutes digits.
    ''' </summary>
    Sub TraAngCG(ByRef angolo As Double)
        Dim gradi, primi, secondi As Double
        gradi = Int(angolo)
        primi = Math.Round((angolo - gradi) * 100, 8)
        secondi = (primi - Int(primi)) * 100
        angolo = (gradi + (Int(primi) + secondi / 60) / 60) * 10 / 9
    End Sub

    ''' <summary>
    ''' Rebuilds CoordP in two passes. The first pass adds every named station whose AttivoStazione
    ''' is above -10, with IndP 0. The second pass adds, station by station, each named point with
    ''' AttivoPunto above -10 and a nonzero DTdiritta. All dx/dy/dz start at 0 and all Tipo at 0,
    ''' ready for MediaPunti.
    ''' </summary>
    Sub ConsegnaPuntiDaLibretto()
        ContaPunti = 0
        ' Empties the array so the ReDim Preserve growth below starts from nothing.
        Erase CoordP
        Dim NumStaz As Integer
        Try
            ' A FieldBook of Nothing throws on Length and is treated as zero stations.
            NumStaz = FieldBook.Length
        Catch ex As Exception
            NumStaz = 0
        End Try
        Dim Stz As Integer
        Dim Punti As Integer
        Stz = 0
        For i = 1 To NumStaz
            If (FieldBook(i - 1).NomeStazione <> "") And (FieldBook(i - 1).AttivoStazione > -10) Then

                ContaPunti += 1
                ' Stz counts only the stations that pass the filter, so IndS is the station's
                ' position among the kept stations.
                Stz += 1
                ReDim Preserve CoordP(ContaPunti - 1)
                CoordP(ContaPunti - 1).Nome = FieldBook(i - 1).NomeStazione
                CoordP(ContaPunti - 1).Cx = FieldBook(i - 1).CoordinateStazione.x
                CoordP(ContaPunti - 1).Cy = FieldBook(i - 1).CoordinateStazione.y
                CoordP(ContaPunti - 1).Cz = FieldBook(i - 1).CoordinateStazione.z
                CoordP(ContaPunti - 1).dx = 0
                CoordP(ContaPunti - 1).dy = 0
                CoordP(ContaPunti - 1).dz = 0
                CoordP(ContaPunti - 1).Info = FieldBook(i - 1).InfoStazione
                CoordP(ContaPunti - 1).IndS = Stz
                CoordP(ContaPunti - 1).IndP = 0
                CoordP(ContaPunti - 1).Tipo = 0
            End If
        Next

        ' Restarting the count makes each point's IndS match the IndS given to its station in the
        ' first pass.
        Stz = 0
        For i = 1 To NumStaz
            If (FieldBook(i - 1).NomeStazione <> "") And (FieldBook(i - 1).AttivoStazione > -10) Then

                Stz += 1
                Try
                    ' A station with no point array counts as zero points.
                    Punti = FieldBook(i - 1).NomePunto.Length
                Catch ex As Exception
                    Punti = 0
                End Try
                Dim tz As Integer
                tz = 0
                For j = 1 To Punti
                    If (FieldBook(i - 1).NomePunto(j - 1) <> "") And (FieldBook(i - 1).AttivoPunto(j - 1) > -10 And (FieldBook(i - 1).DTdiritta(j - 1) <> 0)) Then
                        ContaPunti += 1
                        ' tz restarts for each station, so IndP is the point's 1-based position
                        ' among that station's kept points.
                        tz += 1
                        ReDim Preserve CoordP(ContaPunti - 1)
                        CoordP(ContaPunti - 1).Nome = FieldBook(i - 1).NomePunto(j - 1)
                        CoordP(ContaPunti - 1).Cx = FieldBook(i - 1).CoordinatePunto(j - 1).x
                        CoordP(ContaPunti - 1).Cy = FieldBook(i - 1).CoordinatePunto(j - 1).y
                        CoordP(ContaPunti - 1).Cz = FieldBook(i - 1).CoordinatePunto(j - 1).z
                        CoordP(ContaPunti - 1).dx = 0
                        CoordP(ContaPunti - 1).dy = 0
                        CoordP(ContaPunti - 1).dz = 0
                        CoordP(ContaPunti - 1).Info = FieldBook(i - 1).InfoPunto(j - 1)
                        CoordP(ContaPunti - 1).IndS = Stz
                        CoordP(ContaPunti - 1).IndP = tz
                        CoordP(ContaPunti - 1).Tipo = 0
                    End If
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Only Tipo is reset. Coordinates that an earlier MediaPunti replaced with a mean keep that
    ''' value, so a rerun averages those values again.
    ''' </summary>
    Public Sub RicalcolaMediaPunti()
        For i = 1 To ContaPunti
            CoordP(i - 1).Tipo = 0
        Next
        MediaPunti()
        ScriveInGrigliaPunti()
    End Sub

    ''' <summary>
    ''' For each unprocessed named entry, gathers all later entries with exactly the same name and
    ''' averages their coordinates. Each member's signed residual from the mean goes to dx/dy/dz.
    ''' For example, Cx values 100.00, 100.02 and 100.04 give a mean of 100.02 and dx of -0.02, 0
    ''' and +0.02. With a TolleranzaEN of 0.03, all three get Cx 100.02 and the last two get Tipo
    ''' -10. With 0.01, all three get Tipo -1 and keep their own coordinates.
    ''' </summary>
    Public Sub MediaPunti()
        Dim CoordMx As Double
        Dim CoordMy As Double
        Dim CoordMz As Double
        Dim DXquad As Double
        Dim DYquad As Double
        Dim DZquad As Double
        Dim DXTquad As Double
        Dim DYTquad As Double
        Dim DZTquad As Double
        Dim Ripetizioni As Integer
        Try
            ' A CoordP of Nothing throws on Length and is handled as empty.
            ContaPunti = CoordP.Length
        Catch ex As Exception
            ContaPunti = 0
        End Try
        If ContaPunti = 0 Then Exit Sub

        For i = 1 To ContaPunti
            ' Entries already marked -1 or -10 by an earlier group are skipped here, so each group
            ' is handled once, from its first occurrence.
            If ((CoordP(i - 1).Tipo = 0) And (CoordP(i - 1).Nome <> "")) Then
                Ripetizioni = 1
                CoordMx = CoordP(i - 1).Cx : CoordMy = CoordP(i - 1).Cy : CoordMz = CoordP(i - 1).Cz
                For p = i + 1 To ContaPunti
                    If (CoordP(i - 1).Nome) = (CoordP(p - 1).Nome) Then
                        Ripetizioni += 1
                        CoordMx += CoordP(p - 1).Cx : CoordMy += CoordP(p - 1).Cy : CoordMz += CoordP(p - 1).Cz
                    End If
                Next
                ' A name seen only once is left untouched, with the residuals set earlier.
                If Ripetizioni > 1 Then

                    CoordMx = CoordMx / Ripetizioni
                    CoordMy = CoordMy / Ripetizioni
                    CoordMz = CoordMz / Ripetizioni
                    DXTquad = 0 : DYTquad = 0 : DZTquad = 0
                    Dim DTE As Boolean = False

                    For j = i To ContaPunti
                        If ((CoordP(i - 1).Nome) = (CoordP(j - 1).Nome)) Then
                            DXquad = Math.Abs(CoordP(j - 1).Cx - CoordMx) : DYquad = Math.Abs(CoordP(j - 1).Cy - CoordMy) : DZquad = Math.Abs(CoordP(j - 1).Cz - CoordMz)
                            ' Only the easting and northing residuals are tested against the
                            ' tolerance; height never marks a group out of tolerance.
                            If (DXquad > TolleranzaEN Or DYquad > TolleranzaEN) Then DTE = True
                            DXTquad += DXquad * DXquad : DYTquad += DYquad * DYquad : DZTquad += DZquad * DZquad
                        End If
                    Next
                    If (Ripetizioni = 2) Then
                        DXquad = Math.Sqrt(DXTquad / 2)
                        DYquad = Math.Sqrt(DYTquad / 2)
                        DZquad = Math.Sqrt(DZTquad / 2)
                    Else
                        DXquad = Math.Sqrt(DXTquad / (Ripetizioni - 1))
                        DYquad = Math.Sqrt(DYTquad / (Ripetizioni - 1))
                        DZquad = Math.Sqrt(DZTquad / (Ripetizioni - 1))
                    End If

                    ' The group member at index i keeps Tipo 0 when merged, so it is the one row
                    ' that stays visible for that name.
                    For j = i To ContaPunti
                        If ((CoordP(i - 1).Nome) = (CoordP(j - 1).Nome)) Then
                            CoordP(j - 1).dx = CoordP(j - 1).Cx - CoordMx : CoordP(j - 1).dy = CoordP(j - 1).Cy - CoordMy : CoordP(j - 1).dz = CoordP(j - 1).Cz - CoordMz
                            If DTE Then
                                CoordP(j - 1).Tipo = -1
                            Else
                                CoordP(j - 1).Cx = CoordMx : CoordP(j - 1).Cy = CoordMy : CoordP(j - 1).Cz = CoordMz
                                If j > i Then CoordP(j - 1).Tipo = -10
                            End If
                        End If
                    Next
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Shows the points grid in front of the other controls and lists every entry whose Tipo is
    ''' above -10, numbered consecutively. Out-of-tolerance entries get coloreErrori. If CoordP is
    ''' empty, the method returns before anything is shown or hidden.
    ''' </summary>
    Public Sub ScriveInGrigliaPunti()
        Dim NumStDaConsider As Integer
        Try
            ContaPunti = CoordP.Length
        Catch ex As Exception
            ContaPunti = 0
        End Try
        If ContaPunti = 0 Then Exit Sub
        DataGridViewPunti.Visible = True
        LibrettoMisureToolStripMenuItem.Visible = False
        cmb_stazioni.Visible = False
        lbl_listaStazioni.Visible = False
        btn_fuoriTolleranza.Visible = False
        DataGridViewPunti.BringToFront()
        ' The rows are rebuilt from scratch, so row numbers skip merged duplicates rather than
        ' following CoordP indexes.
        DataGridViewPunti.Rows.Clear()
        NumStDaConsider = 0
        Me.Cursor = Cursors.WaitCursor

        For i = 1 To ContaPunti
            If CoordP(i - 1).Tipo > -10 And CoordP(i - 1).Nome.Trim <> "" Then

                DataGridViewPunti.Rows.Add()
                NumStDaConsider += 1
                DataGridViewPunti.Rows(NumStDaConsider - 1).Cells(0).Value = NumStDaConsider.ToString
                DataGridViewPunti.Rows(NumStDaConsider - 1).Cells(1).Value = CoordP(i - 1).Nome
                DataGridViewPunti.Rows(NumStDaConsider - 1).Cells(2).Value = MyOutFormat(CoordP(i - 1).Cx, Dec_Coord, 0)
                DataGridViewPunti.Rows(NumStDaConsider - 1).Cells(3).Value = MyOutFormat(CoordP(i - 1).Cy, Dec_Coord, 0)
                DataGridViewPunti.Rows(NumStDaConsider - 1).Cells(4).Value = MyOutFormat(CoordP(i - 1).Cz, Dec_Quota, 0)
                DataGridViewPunti.Rows(NumStDaConsider - 1).Cells(5).Value = MyOutFormat(CoordP(i - 1).dx, Dec_Coord, 0)
                DataGridViewPunti.Rows(NumStDaConsider - 1).Cells(6).Value = MyOutFormat(CoordP(i - 1).dy, Dec_Coord, 0)
                DataGridViewPunti.Rows(NumStDaConsider - 1).Cells(7).Value = MyOutFormat(CoordP(i - 1).dz, Dec_Quota, 0)
                DataGridViewPunti.Rows(NumStDaConsider - 1).Cells(8).Value = CoordP(i - 1).Info
                If CoordP(i - 1).Tipo = 0 Then
                    DataGridViewPunti.Rows(NumStDaConsider - 1).DefaultCellStyle.BackColor = Color.White
                Else
                    DataGridViewPunti.Rows(NumStDaConsider - 1).DefaultCellStyle.BackColor = coloreErrori
                End If
            End If
        Next
        Me.Cursor = Cursors.Default
        ' Scrolls to the top only when at least one row was written, since the grid may be empty
        ' after filtering.
        If DataGridViewPunti.Rows.Count > 0 Then
            DataGridViewPunti.FirstDisplayedScrollingRowIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Fills the already existing 1-based row Righe of the measurements grid. Column 0 is not
    ''' written here. The parameters Bianco, Nomestazione, HStazione and Hprisma shadow the form
    ''' fields of the same names, so those fields are neither read nor changed.
    ''' </summary>
    Public Sub ScriveInGriglia(ByVal Righe As Integer, ByVal Bianco As Boolean, ByVal Nomestazione As String, ByVal HStazione As Double, _
                      ByVal Punto As String, ByVal Hprisma As Double, ByVal LOMedia As Double, ByVal LVMedia As Double, ByVal DTMedia As Double, ByVal Info As String)
        DataGridViewMisure.Rows(Righe - 1).Cells(1).Value = Nomestazione
        Dim Riga As String
        Riga = MyOutFormat(HStazione, Dec_HP, 0)
        DataGridViewMisure.Rows(Righe - 1).Cells(2).Value = Riga
        DataGridViewMisure.Rows(Righe - 1).Cells(3).Value = Punto
        Riga = MyOutFormat(Hprisma, Dec_HP, 0)
        DataGridViewMisure.Rows(Righe - 1).Cells(4).Value = Riga
        ' Any angle of -1 or below is written as "-", while 0 is a valid angle. For example, an
        ' LOMedia of -1 shows "-" and an LOMedia of 0 shows a formatted zero.
        If LOMedia > -1 Then
            If ComeRappresento = 0 Then
                Riga = MyOutFormat(LOMedia, Dec_LO, 0)
            Else
                ' In sexagesimal mode, Riga is handed to ConverteInSessagesimale with Dec_Sec
                ' decimals, and its content is then written to the cell.
                ConverteInSessagesimale(LOMedia, Dec_Sec, Riga)
            End If
        Else
            Riga = "-"
        End If
        DataGridViewMisure.Rows(Righe - 1).Cells(5).Value = Riga
        If LVMedia > -1 Then

            If ComeRappresento = 0 Then
                Riga = MyOutFormat(LVMedia, Dec_LV, 0)
            Else
                ConverteInSessagesimale(LVMedia, Dec_Sec, Riga)
            End If
        Else
            Riga = "-"
        End If

        DataGridViewMisure.Rows(Righe - 1).Cells(6).Value = Riga

        ' Unlike the angles, a distance must be strictly positive to be shown, so 0 also becomes
        ' "-".
        If DTMedia > 0 Then
            Riga = MyOutFormat(DTMedia, Dec_DT, 0)
        Else
            Riga = "-"
        End If
        DataGridViewMisure.Rows(Righe - 1).Cells(7).Value = Riga

        DataGridViewMisure.Rows(Righe - 1).Cells(8).Value = " " & Info

        ' Rows not marked Bianco are highlighted in yellow.
        If Bianco Then
            DataGridViewMisure.Rows(Righe - 1).DefaultCellStyle.BackColor = Color.White
        Else
            DataGridViewMisure.Rows(Righe - 1).DefaultCellStyle.BackColor = Color.Yellow
        End If

        ' Refreshed after every row write so it reflects the grid's current selection.
        selectedCellCount = DataGridViewMisure.GetCellCount(DataGridViewElementStates.Selected)


    End Sub

End Class
