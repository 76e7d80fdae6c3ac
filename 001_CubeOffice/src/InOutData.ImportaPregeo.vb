' Converts a pipe-delimited DAT survey file into four temporary text files under
' var_global.ThpTempDir: a tagged THR file, the map extract, the technical report text and the
' census data. ImportaPregeoDAT reads the input once, line by line. A state variable decides which
' writer gets each line, and section header lines switch that state. Records are split through
' estrai into the shared StrEstr array, which is read right after each call, so the two must stay
' paired. Outline records are collected in memory and written at the end of the THR file.
' ColTlContorniVecchi is a separate lookup from two code strings to a number.
Partial Public Class InOutData

    ''' <summary>
    ''' Maps a Col code and a Tl code to a value from 1 to 11. For Col "1"/"2", "3" and "4" the base
    ''' is 1, 2 or 3, and each Tl step adds 3: Col "3" with Tl "2" gives 2 + 3×2 = 8. Tl "0" or
    ''' another number gives the base. Tl is a String tested against the numeric Case values 1 and
    ''' 2, so VB converts it to a number for those two tests, and "1" and "1.0" both match.
    ''' </summary>
    Private Function ColTlContorniVecchi(ByVal Col As String, ByVal Tl As String) As Int16
        Select Case Col
            Case "1", "2"
                Select Case Tl
                    Case "0"
                        ColTlContorniVecchi = 1
                    Case 1
                        ColTlContorniVecchi = 4
                    Case 2
                        ColTlContorniVecchi = 7
                    Case Else
                        ColTlContorniVecchi = 1
                End Select
            Case "3"
                Select Case Tl
                    Case "0"
                        ColTlContorniVecchi = 2
                    Case 1
                        ColTlContorniVecchi = 5
                    Case 2
                        ColTlContorniVecchi = 8
                    Case Else
                        ColTlContorniVecchi = 2
                End Select
            Case "4"
                Select Case Tl
                    Case "0"
                        ColTlContorniVecchi = 3
                    Case 1
                        ColTlContorniVecchi = 6
                    Case 2
                        ColTlContorniVecchi = 9
                    Case Else
                        ColTlContorniVecchi = 3
                End Select
            ' Col "5" and "6" ignore Tl. An unknown Col falls back to 1, the same result as Col
            ' "1" with Tl "0".
            Case "5"
                ColTlContorniVecchi = 10
            Case "6"
                ColTlContorniVecchi = 11
            Case Else
                ColTlContorniVecchi = 1
        End Select
    End Function

    ''' <summary>
    ''' FileDAT is the only input. The four path arguments are overwritten below, so whatever the
    ''' caller passes in is discarded. SiEDM, SiRel and SiCens are only ever set to True, so they
    ''' show that a section was found only if the caller starts them at False.
    ''' </summary>
    Public Sub ImportaPregeoDAT(ByVal FileDAT As String, ByRef FileTHR As String, ByRef FileEDM As String, ByRef SiEDM As Boolean, ByRef FileREL As String, ByRef SiRel As Boolean, ByRef FileCENS As String, ByRef SiCens As Boolean)
        Dim [Lib] As String
        Dim Key1 As String = ""
        Dim Key2 As String
        Dim param1 As Single
        Dim param2 As String
        Dim Newparam1 As String = ""
        Dim Newparam2 As String = ""
        Dim paramtot As String
        Dim Np As Int16
        Dim Nstrinc As Int16
        Dim StrLibPrec As String
        Dim Bx As Double, By As Double, Bz As Double
        Dim FileIn As New System.IO.StreamReader(FileDAT, System.Text.Encoding.Default)
        ' stato selects the destination: 1 sends records to THR, 2 sends map-extract lines to EDM,
        ' 3 sends report text to REL, 4 sends census data to CENS, and 0 discards the line. It
        ' starts at 1 and no line sets it back to 1, so these records are parsed only before the
        ' first section header or result line.
        Dim stato As Int16 = 1
        ' Records whether a title block has been written, so a station record with no record 0
        ' before it writes a default title, and does so only once.
        Dim ApertoLibretto As Boolean = False
        Dim i As Int16
        Dim j As Int16
        ' Slot 0 stays an empty placeholder. New outlines are appended from slot 1 and the final
        ' loop writes from slot 1. A continuation line met before any outline is added to slot 0
        ' and so is never written.
        Dim StrContorno() As String = {""}
        Dim Tp As String
        Dim Ct As String
        Dim StrContIN As String = ""
        Dim TestoCont As String = ""

        FileTHR = var_global.ThpTempDir + "\thrdadat.tmp"
        FileEDM = var_global.ThpTempDir + "\edmdadat.tmp"
        FileREL = var_global.ThpTempDir + "\reldadat.tmp"
        FileCENS = var_global.ThpTempDir + "\censdat.tmp"

        ' False means overwrite: temporary files from a previous run are replaced, not extended.
        Dim FileOutTHR As New System.IO.StreamWriter(FileTHR, False, System.Text.Encoding.Default)
        Dim FileOutEDM As New System.IO.StreamWriter(FileEDM, False, System.Text.Encoding.Default)
        Dim FileOutREL As New System.IO.StreamWriter(FileREL, False, System.Text.Encoding.Default)
        Dim FileOutCENS As New System.IO.StreamWriter(FileCENS, False, System.Text.Encoding.Default)
        Try
        Do While Not FileIn.EndOfStream
            [Lib] = FileIn.ReadLine
            ' Blank lines and lines without a "|" are skipped, so every line processed below has
            ' at least one field delimiter.
            If Not ([Lib].Trim = "" Or [Lib].IndexOf("|") = -1) Then
                Select Case [Lib]
                    ' Header lines must match exactly, spaces included. They only switch the state
                    ' and set the matching flag. The header line itself goes to no file, because
                    ' Case Else is not reached for it.
                    Case "6|ESTRATTO DI MAPPA|"
                        stato = 2
                        'riscrivo i campi  del LOG per l'estratto di mappa
                        SiEDM = True
                    Case "6|                     ***** Relazione  Tecnica *****                    |"
                        stato = 3
                        'riscrivo i campi  del LOG per la relazione tecnica
                        SiRel = True
                    Case "6|Dati per aggiornare il D.B. Censuario dell'Ufficio Tecnico Erariale|"
                        stato = 4
                        SiCens = True
                    Case Else
                        ' End markers set stato to 0, so the lines that follow are dropped until
                        ' another header appears.
                        If [Lib] = "6|ESTRATTO DI MAPPA AGGIORNATO|" Then
                            stato = 0
                        End If
                        If [Lib] = "6|                     *****   Fine   Relazione *****                    |" Then
                            stato = 0
                        End If
                        ' A line starting with "8|PF" is handled here whatever the state, and it
                        ' then ends the current section. Six fields give a planimetric result
                        ' written as fields 1, 3, 2, 5, with 2 and 3 swapped. Five fields give a
                        ' height result taken from fields 1, 2 and 4.
                        If [Lib].StartsWith("8|PF") Then
                            ' Nstrinc is estrai's return less one. All code below treats it as the
                            ' number of usable entries in StrEstr.
                            Nstrinc = estrai("|", [Lib]) - 1
                            If Nstrinc = 6 Then
                                'Final result code punto a xy
                                FileOutTHR.WriteLine("#ptorxy#")
                                FileOutTHR.WriteLine(StrEstr(1) & "|" & StrEstr(3) & "|" & StrEstr(2) & "|" & StrEstr(5) & "|")
                            End If
                            If Nstrinc = 5 Then
                                'Final result code punto a z
                                FileOutTHR.WriteLine("#ptorz#")
                                FileOutTHR.WriteLine(StrEstr(1) & "|" & StrEstr(2) & "|" & StrEstr(4) & "|")
                            End If
                            stato = 0
                        End If
                        ' With stato 0 nothing is written, so end markers and result lines stop
                        ' here.
                        Select Case stato
                            Case 1
                                Nstrinc = estrai("|", [Lib]) - 1
                                ' Record 0 opens the THR output with a title built from fields 2
                                ' and 1, plus fixed values for the #loc#, #tipo#, #angoli# and
                                ' #note# tags.
                                If StrEstr(0) = "0" Then
                                    'RecLibretto
                                    FileOutTHR.WriteLine("#titolo#")
                                    FileOutTHR.WriteLine("Libretto n° " & StrEstr(2) & " del " & StrEstr(1))
                                    FileOutTHR.WriteLine("#loc#")
                                    FileOutTHR.WriteLine("Località sconosciuta")
                                    FileOutTHR.WriteLine("#tipo#")
                                    FileOutTHR.WriteLine("IZ")
                                    FileOutTHR.WriteLine("#angoli#")
                                    FileOutTHR.WriteLine("CENT")
                                    FileOutTHR.WriteLine("#note#")
                                    FileOutTHR.WriteLine("Importazione file DAT Pregeo")
                                    ApertoLibretto = True
                                ElseIf StrEstr(0) = "1" Then
                                    'RecUtilizzatore
                                    If Not ApertoLibretto Then
                                        ' Same block as record 0 but with a generic title. It is
                                        ' used only when no record 0 came first.
                                        FileOutTHR.WriteLine("#titolo#")
                                        FileOutTHR.WriteLine("Libretto Pregeo")
                                        FileOutTHR.WriteLine("#loc#")
                                        FileOutTHR.WriteLine("Località sconosciuta")
                                        FileOutTHR.WriteLine("#tipo#")
                                        FileOutTHR.WriteLine("IZ")
                                        FileOutTHR.WriteLine("#angoli#")
                                        FileOutTHR.WriteLine("CENT")
                                        FileOutTHR.WriteLine("#note#")
                                        FileOutTHR.WriteLine("Importazione file DAT Pregeo")
                                        ApertoLibretto = True
                                    End If
                                    ' If StringaConLettere rejects the last field, that field is
                                    ' taken as data rather than a note. "nn" is appended as a
                                    ' placeholder note and the count grows by one. For example, a
                                    ' rejected height in a three-field record raises the count to
                                    ' four, so the height branch below is taken.
                                    If StringaConLettere(StrEstr(Nstrinc - 1)) = False Then
                                        Nstrinc += 1
                                        ReDim Preserve StrEstr(Nstrinc - 1)
                                        StrEstr(Nstrinc - 1) = "nn"
                                    End If
                                    ' Spaces in the station name become underscores, and the name
                                    ' is upper-cased when written.
                                    StrEstr(1) = StrEstr(1).Replace(" ", "_")
                                    ' A comma in field 2 marks a GPS baseline, and the record is
                                    ' forced to five fields. ReDim Preserve leaves new slots as
                                    ' Nothing, which VB's = treats as equal to "", so a missing
                                    ' note in field 4 also becomes "nn".
                                    If StrEstr(2).IndexOf(",") >= 0 Then
                                        Nstrinc = 5
                                        ReDim Preserve StrEstr(Nstrinc - 1)
                                        If StrEstr(4) = "" Then
                                            StrEstr(4) = "nn"
                                        End If
                                    End If
                                    ' Three fields give a station with height 0.00, four use field
                                    ' 2 as the height, and five write a GPS station. Any other
                                    ' count writes nothing for this record.
                                    If Nstrinc = 3 Then
                                        FileOutTHR.WriteLine("#stazione#")
                                        FileOutTHR.WriteLine(StrEstr(1).ToUpper)
                                        FileOutTHR.WriteLine("0.00")
                                        FileOutTHR.WriteLine("Stazione")
                                    ElseIf Nstrinc = 4 Then
                                        FileOutTHR.WriteLine("#stazione#")
                                        FileOutTHR.WriteLine(StrEstr(1).ToUpper)
                                        FileOutTHR.WriteLine(StrEstr(2))
                                        FileOutTHR.WriteLine("Stazione")
                                    ElseIf Nstrinc = 5 Then
                                        FileOutTHR.WriteLine("#stazione_gps#")
                                        FileOutTHR.WriteLine(StrEstr(1).ToUpper)
                                        ' The baseline components are written with dots as decimal
                                        ' separators, whatever the current culture. Field 3
                                        ' follows unchanged, then the note, fixed RTK, L2, PDOP
                                        ' and 3 values, and the current date and time written
                                        ' twice.
                                        EstraiBaseline(StrEstr(2), Bx, By, Bz)
                                        FileOutTHR.WriteLine(Bx.ToString.Replace(",", ".").Trim)
                                        FileOutTHR.WriteLine(By.ToString.Replace(",", ".").Trim)
                                        FileOutTHR.WriteLine(Bz.ToString.Replace(",", ".").Trim)
                                        '-----------------
                                        FileOutTHR.WriteLine(StrEstr(3))
                                        If StrEstr(4).Trim = "" Then
                                            StrEstr(4) = "stazione_gps"
                                        End If
                                        FileOutTHR.WriteLine(StrEstr(4))
                                        FileOutTHR.WriteLine("RTK")
                                        FileOutTHR.WriteLine("L2")
                                        FileOutTHR.WriteLine("PDOP")
                                        FileOutTHR.WriteLine("3")
                                        FileOutTHR.WriteLine(Format(Now(), "dd/MM/yyyy"))
                                        FileOutTHR.WriteLine(Format(Now(), "HH") & ":" & Format(Now(), "mm"))
                                        FileOutTHR.WriteLine(Format(Now(), "dd/MM/yyyy"))
                                        FileOutTHR.WriteLine(Format(Now(), "HH") & ":" & Format(Now(), "mm"))
                                    End If
                                ElseIf StrEstr(0) = "2" Then
                                    'punto
                                    StrEstr(1) = StrEstr(1).ToUpper
                                    ' Point records use the same "nn" padding. A comma in both
                                    ' field 2 and field 3 marks a GPS point, which is forced to
                                    ' seven fields with field 6 defaulting to "nn".
                                    If StringaConLettere(StrEstr(Nstrinc - 1)) = False Then
                                        Nstrinc += 1
                                        ReDim Preserve StrEstr(Nstrinc - 1)
                                        StrEstr(Nstrinc - 1) = "nn"
                                    End If
                                    If StrEstr(2).IndexOf(",") >= 0 And StrEstr(3).IndexOf(",") >= 0 Then
                                        Nstrinc = 7
                                        ReDim Preserve StrEstr(Nstrinc - 1)
                                        If StrEstr(6) = "" Then
                                            StrEstr(6) = "nn"
                                        End If
                                    End If

                                    ' Five fields give: name, field 2, a fixed 100.000, field 3, a
                                    ' fixed 0.00, the note, and NN. Six fields keep fields 2 to 4
                                    ' and insert 0.00 before the note.
                                    If Nstrinc = 5 Then
                                        [Lib] = StrEstr(1) & "|" & StrEstr(2) & "|" & "100.000|" & StrEstr(3) & "|" & "0.00|" & StrEstr(4) & "|" & "NN|"
                                        FileOutTHR.WriteLine([Lib])
                                    ElseIf Nstrinc = 6 Then
                                        [Lib] = StrEstr(1) & "|" & StrEstr(2) & "|" & StrEstr(3) & "|" & StrEstr(4) & "|" & "0.00|" & StrEstr(5) & "|" & "NN|"
                                        FileOutTHR.WriteLine([Lib])
                                    ElseIf Nstrinc = 7 Then 'Stazione GPS
                                        ' For a GPS point, field 4 carries a PDOP or GDOP value.
                                        ' The label and "=" are stripped, and the number goes into
                                        ' the ninth slot for PDOP or the tenth for GDOP. Baseline
                                        ' components use dots, and field 3 moves to just after NN.
                                        If StrEstr(2).IndexOf(",") >= 0 And StrEstr(3).IndexOf(",") >= 0 Then
                                            EstraiBaseline(StrEstr(2), Bx, By, Bz)
                                            If StrEstr(4).IndexOf("PDOP") >= 0 Then
                                                StrEstr(4) = StrEstr(4).Replace("=", "").Replace("PDOP", "")
                                                [Lib] = StrEstr(1) & "|" & Bx.ToString.Replace(",", ".").Trim & "|" & By.ToString.Replace(",", ".").Trim & "|" & Bz.ToString.Replace(",", ".").Trim & "|" & StrEstr(5) & "|" & StrEstr(6) & "|" & "NN|" & StrEstr(3) & "|" & StrEstr(4) & "||"
                                            End If
                                            If StrEstr(4).IndexOf("GDOP") >= 0 Then
                                                StrEstr(4) = StrEstr(4).Replace("=", "").Replace("GDOP", "")
                                                [Lib] = StrEstr(1) & "|" & Bx.ToString.Replace(",", ".").Trim & "|" & By.ToString.Replace(",", ".").Trim & "|" & Bz.ToString.Replace(",", ".").Trim & "|" & StrEstr(5) & "|" & StrEstr(6) & "|" & "NN|" & StrEstr(3) & "||" & StrEstr(4) & "|"
                                            End If
                                            FileOutTHR.WriteLine([Lib])
                                        Else
                                            ' Seven fields without commas are copied in order,
                                            ' with NN appended.
                                            [Lib] = StrEstr(1) & "|" & StrEstr(2) & "|" & StrEstr(3) & "|" & StrEstr(4) & "|" & StrEstr(5) & "|" & StrEstr(6) & "|" & "NN|"
                                            FileOutTHR.WriteLine([Lib])
                                        End If
                                    End If
                                End If
                                ' Records 4 and 5 come with or without a trailing note. A note
                                ' adds one field, so each layout is tested here with a count one
                                ' higher than in the Else branch, which writes "nn" where the note
                                ' would be.
                                If StringaConLettere(StrEstr(Nstrinc - 1)) Then
                                    If StrEstr(0) = "4" And Nstrinc = 5 Then
                                        'Punto vincolato a xyz
                                        FileOutTHR.WriteLine("#allineamento#")
                                        [Lib] = "selvabex" & "|" & StrEstr(1).ToUpper & "|" & StrEstr(2).ToUpper & "|" & StrEstr(3).ToUpper & "|"
                                        FileOutTHR.WriteLine([Lib])
                                        FileOutTHR.WriteLine(StrEstr(4))
                                    End If
                                    If StrEstr(0) = "4" And Nstrinc = 4 Then
                                        ' A record 4 holding only a name and one value stores them
                                        ' as the start point for later levelling lines. Val reads
                                        ' the number, and ToString later restores a dot separator.
                                        Key1 = StrEstr(1).ToUpper
                                        param1 = Val(StrEstr(2))
                                    End If
                                    If StrEstr(0) = "4" And Nstrinc = 6 Then
                                        ' Output order is field 1, field 4, field 2, field 3, then
                                        ' the note.
                                        [Lib] = StrEstr(1).ToUpper & "|" & StrEstr(4) & "|" & StrEstr(2).ToUpper & "|" & StrEstr(3) & "|" & StrEstr(5) & "|"
                                        FileOutTHR.WriteLine("#livello#")
                                        FileOutTHR.WriteLine([Lib])
                                    End If
                                    If StrEstr(0) = "5" And Nstrinc = 4 Then
                                        ' Key1 is never cleared, so each later record 5 of this
                                        ' shape pairs with the most recently stored start. Until
                                        ' one is stored, such records are dropped.
                                        If Key1 <> "" Then
                                            [Lib] = Key1 & "|" & param1.ToString.Replace(",", ".").Trim & "|" & StrEstr(1).ToUpper & "|" & StrEstr(2) & "|" & StrEstr(3) & "|"
                                            FileOutTHR.WriteLine("#livello#")
                                            FileOutTHR.WriteLine([Lib])
                                        End If
                                    End If
                                    If StrEstr(0) = "5" And Nstrinc = 5 Then
                                        StrEstr(1) = StrEstr(1).ToUpper
                                        'punto a xy
                                        [Lib] = StrEstr(1) & "|" & StrEstr(2) & "|" & StrEstr(3) & "|" & StrEstr(4) & "|" & "NN|"
                                        FileOutTHR.WriteLine([Lib])
                                    End If
                                Else
                                    If StrEstr(0) = "4" And Nstrinc = 4 Then
                                        'Punto vincolato a xyz
                                        FileOutTHR.WriteLine("#allineamento#")
                                        [Lib] = "selvabex" & "|" & StrEstr(1).ToUpper & "|" & StrEstr(2).ToUpper & "|" & StrEstr(3).ToUpper & "|"
                                        FileOutTHR.WriteLine([Lib])
                                        FileOutTHR.WriteLine("nn")
                                    End If
                                    If StrEstr(0) = "4" And Nstrinc = 3 Then
                                        Key1 = StrEstr(1).ToUpper
                                        param1 = Val(StrEstr(2))
                                    End If
                                    If StrEstr(0) = "4" And Nstrinc = 5 Then
                                        [Lib] = StrEstr(1).ToUpper & "|" & StrEstr(4) & "|" & StrEstr(2).ToUpper & "|" & StrEstr(3) & "|" & "nn|"
                                        FileOutTHR.WriteLine("#livello#")
                                        FileOutTHR.WriteLine([Lib])
                                    End If
                                    If StrEstr(0) = "5" And Nstrinc = 3 Then
                                        If Key1 <> "" Then
                                            [Lib] = Key1 & "|" & param1.ToString.Replace(",", ".").Trim & "|" & StrEstr(1).ToUpper & "|" & StrEstr(2) & "|" & "nn|"
                                            FileOutTHR.WriteLine("#livello#")
                                            FileOutTHR.WriteLine([Lib])
                                        End If
                                    End If
                                    If StrEstr(0) = "5" And Nstrinc = 4 Then
                                        StrEstr(1) = StrEstr(1).ToUpper
                                        [Lib] = StrEstr(1) & "|" & StrEstr(2) & "|" & StrEstr(3) & "|" & "nn|" & "NN|"
                                        FileOutTHR.WriteLine([Lib])
                                    End If
                                End If
                                ' Record 6 sets the name used for every following outline until
                                ' the next record 6. If the name is blank, "Contorno" is used
                                ' instead.
                                If StrEstr(0) = "6" Then
                                    'riscrivo i campi  del LOG
                                    TestoCont = StrEstr(1)
                                End If
                                ' precedere da qui con l'importazione dei contorni 
                                If StrEstr(0) = "7" Then
                                    ' The last field must be a two-letter code. Otherwise "NC|" is
                                    ' appended, and N and C then decode below as type 2 and code
                                    ' 0.
                                    If Not StringaConLettere(StrEstr(Nstrinc - 1)) Or StrEstr(Nstrinc - 1) = "" Or StrEstr(Nstrinc - 1).Length <> 2 Then
                                        [Lib] = [Lib] + "NC|"
                                    End If
                                    ' The code letters are the two characters just before the
                                    ' final "|".
                                    Dim StrTpCt As String = Right([Lib], 3)
                                    Tp = Left(StrTpCt, 1)
                                    Ct = Mid(StrTpCt, 2, 1)
                                    ' Np is how many characters, besides fields 0 and 1, are cut
                                    ' from the line length when extracting the point list. A value
                                    ' of 5 removes the two delimiters after fields 0 and 1 plus
                                    ' the trailing code and its "|". A value of 2 keeps the code
                                    ' in the list. For "7|1|A|B|C|NT|" the start is 1+1+3 = 5 and
                                    ' the length is 13-(1+1+5) = 6, giving "A|B|C|".
                                    Np = 5
                                    ' An unrecognised letter in either position sets Np to 2, so
                                    ' the code letters stay in the point list.
                                    If Tp <> "N" And Tp <> "R" And Tp <> "V" And Tp <> "P" Then
                                        Tp = "1"
                                        Np = 2
                                    End If
                                    ' Newparam1 and Newparam2 are set only for recognised letters,
                                    ' so otherwise they keep the values from an earlier record 7.
                                    ' They are used only when a continuation line is appended.
                                    If Tp = "N" Then
                                        Tp = "2"
                                        Newparam1 = "N"
                                    End If
                                    If Tp = "R" Then
                                        Tp = "3"
                                        Newparam1 = "R"
                                    End If
                                    If Tp = "V" Then
                                        Tp = "4"
                                        Newparam1 = "V"
                                    End If
                                    If Tp = "P" Then
                                        Tp = "5"
                                        Newparam1 = "P"
                                    End If
                                    If Ct <> "C" And Ct <> "T" And Ct <> "P" And Ct <> "D" And Ct <> "V" Then
                                        Ct = "0"
                                        Np = 2
                                    End If
                                    If Ct = "C" Then
                                        Ct = "0"
                                        Newparam2 = "C"
                                    End If
                                    If Ct = "T" Then
                                        Ct = "1"
                                        Newparam2 = "T"
                                    End If
                                    If Ct = "P" Then
                                        Ct = "2"
                                        Newparam2 = "P"
                                    End If
                                    If Ct = "D" Then
                                        Ct = "3"
                                        Newparam2 = "D"
                                    End If
                                    If Ct = "V" Then
                                        Ct = "4"
                                        Newparam2 = "V"
                                    End If
                                    ' The outline text is name|type|code|points, with the points
                                    ' upper-cased. With no record 6, the example above gives
                                    ' "Contorno|2|1|A|B|C|".
                                    If Tp <> "5" Then
                                        If TestoCont.Trim = "" Then TestoCont = "Contorno"
                                        StrContIN = TestoCont & "|" & Tp & "|" & Ct & "|" & UCase(Mid([Lib], Len(StrEstr(0)) + Len(StrEstr(1)) + 3, Len([Lib]) - (Len(StrEstr(0)) + Len(StrEstr(1)) + Np)))
                                    Else
                                        ' Type P with code D or V becomes a single-point entry
                                        ' named for its role, with field 3 as the point. For any
                                        ' other code, StrContIN keeps its previous value.
                                        If Ct = "3" Then
                                            StrContIN = "Punto Direzione|1|0|" & StrEstr(3) & "|"
                                        ElseIf Ct = "4" Then
                                            StrContIN = "Punto Vertice|1|0|" & StrEstr(3) & "|"
                                        End If
                                    End If
                                    ' A positive field 1 starts a new outline; zero or a
                                    ' non-number continues the last one. Continuing the example
                                    ' with "7|0|D|E|NT|" gives "Contorno|2|1|A|B|C|NT|D|E|".
                                    If Val(StrEstr(1)) > 0 Then
                                        ReDim Preserve StrContorno(StrContorno.GetUpperBound(0) + 1)
                                        StrContorno(StrContorno.GetUpperBound(0)) = StrContIN
                                    Else
                                        ' Drops the prefix "TestoCont|Tp|Ct|", which is everything
                                        ' up to the third "|". Only the point list is left,
                                        ' and it is appended to the last outline after the
                                        ' previous code letters.
                                        StrContIN = StrContIN.Substring(StrContIN.IndexOf("|", StrContIN.IndexOf("|", StrContIN.IndexOf("|") + 1) + 1) + 1)
                                        StrContorno(StrContorno.GetUpperBound(0)) += Newparam1 & Newparam2 & "|" & StrContIN
                                    End If
                                End If
                                ' For a traverse, the line from field 2 onward is upper-cased and
                                ' written. It is tagged #C| when the last field repeats field 2
                                ' and #V| otherwise, so "3|1|A|B|C|A|" becomes "#C|A|B|C|A|".
                                If StrEstr(0) = "3" Then
                                    'poligonale
                                    FileOutTHR.WriteLine("#poligonale#")
                                    If "|" & StrEstr(2) & "|" = Right([Lib], Len(StrEstr(2)) + 2) Then
                                        [Lib] = "#C|" & UCase(Right([Lib], Len([Lib]) - Len(StrEstr(0)) - Len(StrEstr(1)) - 2))
                                    Else
                                        [Lib] = "#V|" & UCase(Right([Lib], Len([Lib]) - Len(StrEstr(0)) - Len(StrEstr(1)) - 2))
                                    End If
                                    FileOutTHR.WriteLine([Lib])
                                End If
                            Case 2
                                ' Map-extract lines are copied unchanged, and census lines are
                                ' copied unchanged too.
                                FileOutEDM.WriteLine([Lib])
                            Case 3
                                ' Only field 1 of each report line is kept.
                                Nstrinc = estrai("|", [Lib]) - 1
                                FileOutREL.WriteLine(StrEstr(1))
                            Case 4
                                FileOutCENS.WriteLine([Lib])
                        End Select
                End Select
            End If
        Loop
        ' The reader is closed before the outlines are written. The second Dispose call in Finally
        ' then has no effect.
        FileIn.Close()
        FileIn.Dispose()
        ' Outlines are written last because continuation lines can extend any of them until the
        ' input ends. Slot 0 is skipped.
        For i = 1 To StrContorno.GetUpperBound(0)
            FileOutTHR.WriteLine("#contorno#")
            FileOutTHR.WriteLine(StrContorno(i))
        Next
        StrContorno = Nothing
        Finally
        ' There is no Catch, so an exception propagates after the writers are closed. The
        ' temporary files are then left partly written, with no outline section.
        FileIn.Dispose()
        FileOutTHR.Close()
        FileOutTHR.Dispose()
        FileOutEDM.Close()
        FileOutEDM.Dispose()
        FileOutREL.Close()
        FileOutREL.Dispose()
        FileOutCENS.Close()
        FileOutCENS.Dispose()
        End Try
    End Sub

End Class
