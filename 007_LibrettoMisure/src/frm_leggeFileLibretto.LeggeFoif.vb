' Reads a comma-separated field book, one record per line, and passes each parsed record to
' ComponeElementoLibretto. The first line is a header that gives the book name, the pressure and
' temperature units, the coordinate column order and default weather values. Each later line
' starts with a code (A, B, C, D, E, K or L), and that code decides which columns hold
' coordinates, station data, angles, distance or target height. Parsed values live in form fields
' and locals that carry over from line to line, so a record that leaves a value unset passes on
' the last one read. After the file is read, one of two paths runs: the measurement path averages,
' writes the station table and builds the report files, or the point path averages points and
' fills the point grid.
#Region "Imports"

Imports System.IO
Imports AppShared
Imports ThEditor
Imports ArchPunti
Imports CubeDoc
Imports System.Runtime.InteropServices
Imports System.Data.SQLite

#End Region

Partial Public Class frm_leggeFileLibretto
    Inherits System.Windows.Forms.Form

    Friend WithEvents ListBoxStazioniDaMediare As System.Windows.Forms.ListBox
    Friend WithEvents LabelMessaggio As System.Windows.Forms.Label
    Friend WithEvents rbt_Libretto As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Length of the longest station or target name seen in C, D and E records; this method only
    ''' raises it and never resets it.
    ''' </summary>
    Dim LtestoMax As Short
    Dim Noclick As Boolean
    Dim PuntoValido As Boolean

    ''' <summary>
    ''' True only when the measurement grid is used and reportlib_2.prt could be opened; every later
    ''' report step checks it before touching myStream.
    ''' </summary>
    Dim ScriveReport As Boolean
    'Questa variabile viene usata per aggiornare correttamente il puntamento delle stazione nella lettura delle misure
    'per settare correttamente la variabile stazione puntante 
    'nel caso siano ripetizioni di ripetizioni
    Dim EsistonoMedie As Boolean

    'Gestirà le anulla ed il redo
#Region "Label misure Undo"

    Dim ContaUndo As Integer
    Public ThpTempDir As String


#End Region
#Region "stream"

    ''' <summary>
    ''' Report writer: opened on reportlib_2.prt before reading, then after reading closed and
    ''' reopened on reportlib_1.prt for the header table.
    ''' </summary>
    Dim myStream As StreamWriter

#End Region

    Dim RigheTab As Integer

    Dim ContaPuntiCoord As Integer
    ''' <summary>
    ''' Reset to 0 before reading; after the file is read, averaging, the station table and the
    ''' point table run only when it is above zero.
    ''' </summary>
    Dim ContaStazioni As Integer
    Dim PuntoLibretto As String

    Dim ContaRigheG As Integer

    ''' <summary>
    ''' Station values taken from the latest C record, which is the only record that sets them here.
    ''' </summary>
    Dim Hstaz As Double
    Dim EstStaz As Double
    Dim NordStaz As Double
    Dim QuotaStaz As Double
    ''' <summary>
    ''' Temperatura and Pressione start at 20 and 760, are replaced by header fields 10 and 11, and
    ''' are then replaced again by each C record after unit conversion.
    ''' </summary>
    Dim Temperatura As Single
    Dim Pressione As Single
    ''' <summary>
    ''' Each angle and distance has a matching media copy, and this reader sets it to the same value
    ''' as the single reading.
    ''' </summary>
    Dim LetturaOrizzontale As Double
    Dim LetturaOmedia As Double
    Dim LetturaVerticale As Double
    Dim LetturaVmedia As Double
    Dim DistanzaInclinata As Double
    Dim DistanzaMedia As Double
    Dim SchedaPunto As Short
    Dim PhotoPunto As Short
    Dim TipoPunto As Short

    Dim contaFt As Integer


#Region "Leggi Foif"
    ''' <summary>
    ''' Opens the file named in txt_file, resets counters and reading state, parses the header and
    ''' then every line, and ends by building either the measurement tables and report or the point
    ''' grid. Parse errors inside a record are swallowed field by field, so a malformed line yields
    ''' default or previous values instead of stopping the read.
    ''' </summary>
    Public Sub leggeLibrettoFoif()
        Dim NordPunto As Double
        Dim EstPunto As Double
        Dim QuotaPunto As Double
        Dim Posizione As Integer
        ' Header column order flag; it stays 0 when the header cannot be read, which sends A, B, L
        ' and K records down the Else branch with north in column 2.
        Dim Coord As Short


        TipoLibretto = 3
        SistemaDiRiferimento = 1
        
        ' The reader is opened before the wait cursor is set and outside any Try, so a missing or
        ' unreadable file raises out of this method with the cursor unchanged.
        Dim fIn As New System.IO.StreamReader(Me.txt_file.Text, GetFileEncoding(Me.txt_file.Text))

        Dim plus As String
        Me.Cursor = Cursors.WaitCursor

        NomeLibretto = txt_file.Text
        Dim i As Integer
        ' Keeps only the text after the last backslash, slash or colon; for example, "C:\dati\lib.txt"
        ' becomes "lib.txt".
        For i = Len(NomeLibretto) To 1 Step -1
            If Mid$(NomeLibretto, i, 1) = "\" Or Mid$(NomeLibretto, i, 1) = "/" Or Mid$(NomeLibretto, i, 1) = ":" Then
                NomeLibretto = Mid$(NomeLibretto, i + 1)
                Exit For
            End If
        Next

        ' Per-book state is cleared so that values from a previously read file do not carry into
        ' the first records.
        ContaRigheG = 0
        AttivoStazione = 0
        AttivoPunto = 0
        SchedaPunto = 0
        PhotoPunto = 0
        TipoPunto = 0
        AttivoPunto = 0
        CodiceStazione = ""
        CodicePunto = ""

        ' Defaults used when the header has no readable weather fields.
        Temperatura = 20
        Pressione = 760
        If TrasferisceInLibretto = True Then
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

        Try
            If ScriveReport = True Then

                ' The report body goes to reportlib_2.prt in ThpTempDir. If it cannot be created,
                ' report writing is switched off.
                myStream = New StreamWriter(ThpTempDir & "\reportlib_2.prt")
            End If

        Catch myException As Exception
            ScriveReport = False


        End Try
        RigheTab = 3
        ContaStazioni = 0
        ' The radio button choice is saved to user settings and decides which finishing path runs
        ' after the file is read.
        TrasferisceInLibretto = Me.rbt_Libretto.Checked
        My.Settings.TrasferisceInLibretto = TrasferisceInLibretto
        My.Settings.Save()
        EsistonoMedie = False
        ContaUndo = 0

        Me.cmb_stazioni.Items.Clear()
        contaFt = 0
        Me.ListBoxStazioniDaMediare.Items.Clear()
        Dim line1 As String
        Try
            ' Header line: field 0 is the book name, and fields 7 to 11 carry units, column order
            ' and the default temperature and pressure; a missing field ends header parsing
            ' silently and leaves the remaining values at their defaults.
            line1 = fIn.ReadLine
            estrai(",", line1)
            NomeLibretto = StrEstr(0).Trim
            Dim Inizializzato As Short = CShort(Val(StrEstr(5)))
            Dim DaID As Short = CShort(Val(StrEstr(6)))
            UnitàPressione = CType(Val(StrEstr(7)), Short) '1 = mmHg 2 = hPa 3 = Inch 4 = Torr 5 = Kpa
            UnitàTemperatura = CType(Val(StrEstr(8)), Short) '1 = °C 2 = °F 3 = °K
            Coord = CType(Val(StrEstr(9)), Short) '1 = y x 2 = x y 
            ' Commas become points because Val only accepts a point as decimal separator; for
            ' example "12,5" gives 12.5 instead of 12.
            Temperatura = Val(StrEstr(10).Replace(",", "."))
            Pressione = Val(StrEstr(11).Replace(",", "."))

        Catch myException As Exception

        End Try



        Try
            ' An exception that escapes a record handler ends the loop silently, and the lines
            ' after it are not read.
            While Not fIn.EndOfStream

                line1 = fIn.ReadLine

                estrai(",", line1)

                ' Blank lines are skipped after estrai has run and never reach
                ' ComponeElementoLibretto.
                If line1.Trim <> "" Then
                    Dim figura As Boolean = False
                    Dim Dataok As Boolean = False
                    ' Reset on every line so that a record which fails to parse is not marked
                    ' valid by the line before it; figura and Dataok are fresh locals for the same
                    ' reason.
                    PuntoValido = False
                    Select Case StrEstr(0)
                        ' A record: point name, coordinates and elevation; Coord = 1 puts east in
                        ' column 2 and north in column 3.
                        Case "A"
                            Try
                                PuntoLibretto = StrEstr(1).Trim
                                If Coord = 1 Then
                                    EstPunto = Val(StrEstr(2).Replace(",", "."))
                                    NordPunto = Val(StrEstr(3).Replace(",", "."))
                                Else
                                    NordPunto = Val(StrEstr(2).Replace(",", "."))
                                    EstPunto = Val(StrEstr(3).Replace(",", "."))
                                End If
                                QuotaPunto = Val(StrEstr(4).Replace(",", "."))
                                Try
                                    plus = StrEstr(5).Trim
                                Catch ex As Exception

                                End Try

                                PuntoValido = True

                            Catch ex As Exception


                            End Try

                        ' B record: same layout as A, plus the target height in column 5; Hprisma
                        ' falls back to 0 when that column is missing.
                        Case "B"
                            Try
                                PuntoLibretto = StrEstr(1).Trim
                                If Coord = 1 Then
                                    EstPunto = Val(StrEstr(2).Replace(",", "."))
                                    NordPunto = Val(StrEstr(3).Replace(",", "."))
                                Else
                                    NordPunto = Val(StrEstr(2).Replace(",", "."))
                                    EstPunto = Val(StrEstr(3).Replace(",", "."))
                                End If
                                QuotaPunto = Val(StrEstr(4).Replace(",", "."))
                                Try
                                    Hprisma = Val(StrEstr(5).Replace(",", "."))
                                Catch ex As Exception
                                    Hprisma = 0
                                End Try
                                Try
                                    plus = StrEstr(6).Trim
                                Catch ex As Exception

                                End Try
                                PuntoValido = True
                            Catch ex As Exception

                            End Try
                        ' C record: station setup with name, coordinates, elevation, instrument
                        ' height in column 5 and info. It is the only record that sets figura, and
                        ' it also sets Dataok and PuntoValido.
                        Case "C"
                            Try
                                PuntoLibretto = StrEstr(1).Trim


                                If Len(PuntoLibretto) > LtestoMax Then LtestoMax = Len(PuntoLibretto)
                                ' For stations, Coord = 1 reads north from column 2 and east from
                                ' column 3.
                                If Coord = 1 Then
                                    NordStaz = Val(StrEstr(2).Replace(",", "."))
                                    EstStaz = Val(StrEstr(3).Replace(",", "."))
                                Else
                                    EstStaz = Val(StrEstr(2).Replace(",", "."))
                                    NordStaz = Val(StrEstr(3).Replace(",", "."))
                                End If
                                QuotaStaz = Val(StrEstr(4).Replace(",", "."))
                                Hstaz = Val(StrEstr(5).Replace(",", "."))
                                Info = StrEstr(6).Trim
                                TempoMisura = StrEstr(8.ToString) + " " + StrEstr(9).ToString
                                Try
                                    ' The stored value is ten times the temperature; for example,
                                    ' 215 becomes 21.5. The conversion below is applied only when the
                                    ' header unit is 2 (°F).
                                    Temperatura = Val(StrEstr(12).Replace(",", ".")) / 10
                                    'Nei Foif il valore va diviso per 10
                                    If UnitàTemperatura = 2 Then
                                        Temperatura = (Temperatura - 32) * 5 / 9

                                    End If
                                Catch ex As Exception

                                End Try

                                Try
                                    ' Pressure is stored times ten and then scaled to the unit
                                    ' chosen in the header. For example, 10132 becomes 1013.2; it
                                    ' is kept as is for unit 2 and multiplied to 759.9 for units 1
                                    ' and 4.
                                    Pressione = Val(StrEstr(13).Replace(",", ".")) / 10
                                    Select Case UnitàPressione
                                        Case 1

                                            Pressione *= 0.75 'mmHg
                                        Case 3


                                            Pressione *= 25.423728813559322


                                        Case 4

                                            Pressione *= 0.75 'Torr

                                        Case 5

                                            Pressione *= 51.724137931034484 ' Kpa
                                    End Select


                                Catch ex As Exception

                                End Try

                                figura = True
                                Dataok = True
                                PuntoValido = True

                            Catch ex As Exception
                            End Try
                        ' D record: angles only, with horizontal and vertical readings, target
                        ' height and info; both distances are set to 0 and PuntoValido stays
                        ' False.
                        Case "D"

                            Try
                                PuntoLibretto = StrEstr(1).Trim
                                If Len(PuntoLibretto) > LtestoMax Then LtestoMax = Len(PuntoLibretto)

                                'Nei Foif le misure sono in gon

                                Try
                                    Hprisma = Val(StrEstr(4).Replace(",", "."))
                                Catch ex As Exception

                                End Try

                                Try
                                    'Nei Foif le misure sono in gon
                                    LetturaOrizzontale = (Val(StrEstr(2).Replace(",", ".")) / 7200 * 100 / 90) 'gio 7-lug-2011
                                    LetturaOmedia = LetturaOrizzontale
                                Catch ex As Exception
                                End Try

                                Try
                                    LetturaVerticale = (Val(StrEstr(3).Replace(",", ".")) / 7200 * 100 / 90)      'gio 7-lug-2011
                                    LetturaVmedia = LetturaVerticale
                                Catch ex As Exception

                                End Try
                                Try
                                    Info = StrEstr(5).Trim
                                Catch ex As Exception

                                End Try
                                DistanzaInclinata = 0
                                DistanzaMedia = 0
                                Dataok = True

                            Catch ex As Exception

                            End Try

                        ' E record: full observation, with horizontal and vertical angles in
                        ' columns 2 and 3, target height in column 4 and slope distance in column
                        ' 6.
                        Case "E"

                            Try
                                PuntoLibretto = StrEstr(1).Trim
                                If Len(PuntoLibretto) > LtestoMax Then LtestoMax = Len(PuntoLibretto)


                                Try
                                    ' Unlike B, L and K, a missing height column here leaves
                                    ' Hprisma at its previous value.
                                    Hprisma = Val(StrEstr(4).Replace(",", "."))
                                Catch ex As Exception

                                End Try

                                'Nei Foif le misure sono in gon

                                DistanzaInclinata = 0
                                DistanzaMedia = 0
                                Try
                                    DistanzaInclinata = Val(StrEstr(6).Replace(",", "."))
                                    DistanzaMedia = DistanzaInclinata
                                Catch ex As Exception

                                End Try


                                ' -1 marks an angle that could not be read. It survives only when
                                ' the column is missing, since Val returns 0 on bad text instead
                                ' of failing.
                                LetturaOrizzontale = (-1)
                                LetturaOmedia = LetturaOrizzontale
                                Try
                                    'Nei Foif le misure sono in gon

                                    LetturaOrizzontale = (Val(StrEstr(2).Replace(",", ".")) / 7200 * 100 / 90) 'gio 7-lug-2011
                                    LetturaOmedia = LetturaOrizzontale
                                Catch ex As Exception
                                End Try

                                LetturaVerticale = (-1)
                                LetturaVmedia = LetturaVerticale
                                Try
                                    LetturaVerticale = (Val(StrEstr(3).Replace(",", ".")) / 7200 * 100 / 90)      'gio 7-lug-2011
                                    LetturaVmedia = LetturaVerticale
                                Catch ex As Exception

                                End Try
                                Try
                                    plus = StrEstr(5).Trim
                                Catch ex As Exception

                                End Try

                                Dataok = True
                                PuntoValido = True


                            Catch ex As Exception

                            End Try
                        ' L and K records share one layout: coordinates as in A, horizontal
                        ' reading in column 5, target height in column 6, no distance, and a
                        ' vertical reading fixed at -1.
                        Case "L", "K"
                            Try
                                PuntoLibretto = StrEstr(1).Trim
                                If Coord = 1 Then
                                    EstPunto = Val(StrEstr(2).Replace(",", "."))
                                    NordPunto = Val(StrEstr(3).Replace(",", "."))
                                Else
                                    NordPunto = Val(StrEstr(2).Replace(",", "."))
                                    EstPunto = Val(StrEstr(3).Replace(",", "."))
                                End If
                                QuotaPunto = Val(StrEstr(4).Replace(",", "."))
                                Try
                                    Hprisma = Val(StrEstr(6).Replace(",", "."))
                                Catch ex As Exception
                                    Hprisma = 0
                                End Try
                                'Nei Foif le misure sono in gon


                                DistanzaInclinata = 0
                                DistanzaMedia = 0

                                LetturaOrizzontale = (-1)
                                LetturaOmedia = LetturaOrizzontale

                                Try
                                    LetturaOrizzontale = (Val(StrEstr(5).Replace(",", ".")) / 7200 * 100 / 90) 'gio 7-lug-2011
                                    LetturaOmedia = LetturaOrizzontale
                                Catch ex As Exception
                                End Try


                                LetturaVerticale = (-1)
                                LetturaVmedia = LetturaVerticale
                                PuntoValido = True

                            Catch ex As Exception

                            End Try
                    End Select

                    ' Called for every non-blank line, including unrecognised codes. Those arrive
                    ' with Dataok and figura False, and with the coordinate locals still holding
                    ' the last A, B, L or K values (0 before any).
                    ComponeElementoLibretto(Dataok, figura, NordPunto, EstPunto, QuotaPunto, Posizione, NomeStazione)

                End If
            End While
         
        Catch ex As Exception

        End Try
        ' Reached once the loop ends or fails, because the loop's exceptions are caught just
        ' above.
        fIn.Close()
        fIn.Dispose()

        If TrasferisceInLibretto = True Then
            Try
                ' With no stations read, no averaging or tables are produced, but the header
                ' report and messages still run.
                If ContaStazioni > 0 Then
                    ComponeMediaMisure(ContaStazioni, ContaPunti)
                    ScriveTabellaStazione(True, Bianco, ContaStazioni, ContaPunti, Posizione)
                    If ScriveReport = True Then
                        AggiungeTabellaPunti(ContaStazioni, ContaPunti)
                    End If
                End If ' fine if se contastazioni > 0
                If ScriveReport = True Then
                    Try
                        'scrittura testata
                        myStream.Close()
                        myStream.Dispose()
                        myStream = New StreamWriter(ThpTempDir & "\reportlib_1.prt")

                        TestaTabella()

                        myStream.Close()
                        myStream.Dispose()
                        FormaFileTabella()
                    Catch myException As Exception


                    End Try
                End If
                Me.Cursor = Cursors.Default
                LabelMessaggio.Visible = False
                ' Setting the first displayed row on an empty grid would throw, so the row count
                ' is checked first.
                If DataGridViewMisure.Rows.Count > 0 Then DataGridViewMisure.FirstDisplayedScrollingRowIndex = 0

                MessaggiReport()
            Catch myException As Exception
                ' Any failure in averaging or table writing closes the report file if it is open,
                ' restores the cursor and shows the error text.
                If myStream IsNot Nothing Then myStream.Close()
                Me.Cursor = Cursors.Default
                MessageBox.Show(myException.Message)
            End Try
        Else
            Try
                ' In point mode the grid is filled after MediaPunti; errors here are swallowed so
                ' the cursor is still restored.
                MediaPunti()
                ScriveInGrigliaPunti()
            Catch myException As Exception

            End Try
            Me.Cursor = Cursors.Default
        End If
        ' Cleared only after the chosen finishing path has run.
        Noclick = False

    End Sub

#End Region

End Class
