' Exports the active document's topographic points to a survey-instrument text file, in the format
' chosen by TipoOperazione. On load, the form sets the save-dialog filter and asks for a
' destination path. LeggeTopoCreaFile then writes the selected points, sorted by name, to a
' temporary file, plus a temporary index file for the R1/R2/R2L Plus formats, and shows each
' written line in a preview list. Conferma copies the temporary files to the chosen path. Copia
' USB, for the Plus formats only, looks on another drive for the FILE, CODE, ROAD and SYS folders
' and copies the files into FILE. The preview list's visibility serves as the flag that a
' temporary file was produced.
Imports CubeDoc
Imports CubeDoc.Types

Friend Class Frm_EsportaCoordinateLibretto

    ''' <summary>
    ''' Format key tested by every Select Case in the form: expr1plus, expr2plus, expr2lplus,
    ''' expr2plusraw, expr2plusrw5, expr2wcsv, expgsi16 or expgsi8. Any other value writes only an
    ''' empty temporary file.
    ''' </summary>
    Public TipoOperazione As String
    ''' <summary>
    ''' When True, every named point is exported and listBook is ignored.
    ''' </summary>
    Public TuttiPuntiTopo As Boolean
    ''' <summary>
    ''' Book ids whose points are exported when TuttiPuntiTopo is False. Items are compared through
    ''' Val, so an empty list exports nothing.
    ''' </summary>
    Public listBook As New ArrayList
    ''' <summary>
    ''' Names of the selected points, filled in document order and then sorted in place, which fixes
    ''' the output order.
    ''' </summary>
    Private PBook() As String
    ''' <summary>
    ''' Parallel "name,index" entries that map a sorted name back to its position in the document's
    ''' point collection.
    ''' </summary>
    Private LibrettoAppartenenza() As String
    ''' <summary>
    ''' Save-dialog filter built on load. It stays empty for an unknown TipoOperazione.
    ''' </summary>
    Private FilterW As String

    ''' <summary>
    ''' Temporary export file under ThpTempDir. It is overwritten on each run and removed after a
    ''' successful Conferma.
    ''' </summary>
    Private FileProvvisorio As String
    ''' <summary>
    ''' Temporary index file, written only for the three Plus formats. It becomes the .inx beside
    ''' the exported .dat.
    ''' </summary>
    Private FileProvvisorioINX As String

    Private Sub Form_EsportaCoordinateLibretto_Load(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles MyBase.Load

        ApplicaMessaggi()

        ' The filter must be set before InserisceFileDaCreare opens the dialog, because the dialog
        ' reads FilterW.
        Select Case TipoOperazione
            Case "expr1plus", "expr2plus"
                FilterW = MsgLoader.GetMsg(818) & " R1/R2Plus (*.dat)|*.dat"
            Case "expr2lplus"
                FilterW = MsgLoader.GetMsg(818) & " R2LPlus (*.dat)|*.dat"
            Case "expr2plusraw"
                FilterW = MsgLoader.GetMsg(818) & " RAW (*.raw)|*.raw"
            Case "expr2plusrw5"
                FilterW = MsgLoader.GetMsg(818) & " RW5 (*.rw5)|*.rw5"
            Case "expr2wcsv"
                FilterW = MsgLoader.GetMsg(818) & " CSV (*.csv)|*.csv"
            Case "expgsi16"
                FilterW = MsgLoader.GetMsg(818) & " GSI 16 bit (*.gsi)|*.gsi"
            Case "expgsi8"
                FilterW = MsgLoader.GetMsg(818) & " GSI 8 bit (*.gsi)|*.gsi"
        End Select

        ' The preview list stays hidden until LeggeTopoCreaFile finishes writing. Both save
        ' buttons test this visibility before copying anything.
        lst_coordinate.Visible = False
        btnCopiaUSB.Visible = False

        ' If the dialog is cancelled or the JOB name is rejected, annulla is set and the form
        ' closes without writing any file.
        If Not InserisceFileDaCreare() Then
            annulla = True
            Me.Close()
        Else
            LeggeTopoCreaFile()
        End If
    End Sub

    Private Sub Form_EsportaCoordinateLibretto_Paint(ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        ' Paints a white 60-pixel header band with the logo, and gives the instruction label the
        ' same background.
        Dim mybrush As New SolidBrush(Color.White)
        e.Graphics.FillRectangle(mybrush, 0, 0, _
                    Me.ClientRectangle.Width, 60)
        lbl_istruz.BackColor = mybrush.Color

        e.Graphics.DrawImage(My.Resources.r2w, 10, 4, 47, 53)

        mybrush.Dispose()
        mybrush = Nothing
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                Handles btnAnnulla.Click

        annulla = True
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btnAvanti_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles btnAvanti.Click

        Dim FileDest As String

        ' Refuses to save until a preview exists and the temporary file is still on disk. For
        ' example, this blocks a JOB name with no number, where generation stopped early.
        If lst_coordinate.Visible = False Or _
           System.IO.File.Exists(FileProvvisorio) = False Then

            MessageBox.Show(MsgLoader.GetMsg(14310), _
                            MsgLoader.GetMsg(14311), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
            Exit Sub
        End If

        FileDest = txt_file.Text.Trim

        Try

            ' The destination is deleted first because File.Copy without overwrite throws when the
            ' target already exists.
            If System.IO.File.Exists(FileDest) Then
                System.IO.File.Delete(FileDest)
            End If
            System.IO.File.Copy(FileProvvisorio, FileDest)

            MessageBox.Show(MsgLoader.GetMsg(1397) & " " & FileDest, _
                                    "OK", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            System.IO.File.Delete(FileProvvisorio)

        Catch ex As Exception
            Exit Sub
        End Try

        Try
            'Copia i file di indice per la R1/2 Plus.
            Select Case TipoOperazione
                ' Only the Plus formats have an index file. Its name is the destination name with
                ' .dat replaced by .inx.
                Case "expr1plus", "expr2plus", "expr2lplus"

                    ' Replaces every ".dat" in any case, e.g. C:\Jobs\JOB3.DAT gives
                    ' C:\Jobs\JOB3.inx.
                    FileDest = Replace(FileDest, ".dat", ".inx", , , CompareMethod.Text)

                    If System.IO.File.Exists(FileDest) Then _
                         System.IO.File.Delete(FileDest)
                    System.IO.File.Copy(FileProvvisorioINX, FileDest)

                    System.IO.File.Delete(FileProvvisorio)

            End Select
        Catch ex As Exception
        End Try

        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btnSelFile_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles btnSelFile.Click
        InserisceFileDaCreare()
    End Sub

    ''' <summary>
    ''' Opens a save dialog and puts the chosen path in txt_file. Returns True only when a path was
    ''' accepted. For R1/R2Plus, the file name must be JOB followed by more text, and the dialog
    ''' proposes JOB1.
    ''' </summary>
    Public Function InserisceFileDaCreare() As Boolean

        Dim vero As Boolean = False

        txt_file.Text = ""
        Dim objFD As New SaveFileDialog
        objFD.Filter = FilterW
        objFD.FilterIndex = 1

        Select Case TipoOperazione
            Case "expr1plus", "expr2plus"
                'Applicazione dei nomi standard se estensione .DAT.
                objFD.FileName = "JOB1"
        End Select

        If objFD.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Select Case TipoOperazione
                Case "expr1plus", "expr2plus"
                    'Applicazione dei nomi standard se estensione .DAT.

                    ' Controlla se il file è conforme
                    ' alla nostra interpretazione.
                    Dim nome As String
                    ' Strips ".dat" and the folder part. For example, c:\x\job12.dat becomes
                    ' c:\x\job12, and the backward scan stops at the last backslash, leaving
                    ' job12.
                    nome = objFD.FileName.ToLower
                    nome = Replace(nome, ".dat", "")
                    For kk As Integer = Len(nome) To 1 Step -1
                        If Mid(nome, kk, 1) = "\" Or Mid(nome, kk, 1) = "/" Or _
                           Mid(txt_file.Text.Trim, kk, 1) = ":" Then
                            nome = Mid(nome, kk + 1)
                            Exit For
                        End If
                    Next kk
                    ' A bare "JOB" is rejected with message 40304. A name not starting with JOB is
                    ' rejected with message 40305. Either case returns False and leaves txt_file
                    ' empty.
                    If nome.ToUpper = "JOB" Then
                        MessageBox.Show(MsgLoader.GetMsg(40304), MsgLoader.GetMsg(458), _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Function
                    End If
                    Dim ErrJob As Boolean = False
                    If Mid(nome.ToUpper, 1, 3) = "JOB" Then
                        Try
                            Dim nint As Integer = Val(Mid(nome, 4))
                        Catch ex As Exception
                            ErrJob = True
                        End Try
                    Else
                        ErrJob = True
                    End If
                    If ErrJob Then
                        MessageBox.Show(MsgLoader.GetMsg(40305), MsgLoader.GetMsg(458), _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Function
                    End If
            End Select

            txt_file.Text = objFD.FileName
            vero = True
        End If

        objFD.Dispose()
        objFD = Nothing

        Return vero

    End Function

    ''' <summary>
    ''' Builds the temporary export file and the preview list from the document's points. Header
    ''' lines depend on cont=1, which marks the first exported point, so they appear only when at
    ''' least one point is selected. Both writers are created before any early exit, so each exit
    ''' path must close them.
    ''' </summary>
    Public Sub LeggeTopoCreaFile()

        Dim temp As String
        Dim strJob As Integer
        Dim pt As CubeDoc.CubePuntoTopo
        Dim punto_in_sequenza As Boolean
        Dim cont As Integer
        Dim k As Integer
        Dim kk As Integer
        Dim NomeFile As String


        ' With no destination there is no file name to derive the JOB number or header name from,
        ' so nothing is written.
        If txt_file.Text.Trim = "" Then
            MessageBox.Show(MsgLoader.GetMsg(14310), _
                            MsgLoader.GetMsg(14311), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim Concat As String
        Me.Cursor = Cursors.WaitCursor

        FileProvvisorio = ThpTempDir & "\provvisorio.txt"
        ' The False argument truncates any earlier temporary file instead of appending to it.
        Dim FileDestinazione As New System.IO.StreamWriter _
            (FileProvvisorio, False, System.Text.Encoding.Default)

        'Segnalazione libretto (R1/R2Plus)
        Dim nStrIndice As System.IO.StreamWriter = Nothing

        Select Case TipoOperazione
            Case "expr1plus", "expr2plus", "expr2lplus"

                FileProvvisorioINX = ThpTempDir & "\provvisorioINX.txt"

                ' object instantiation 
                nStrIndice = New System.IO.StreamWriter _
                    (FileProvvisorioINX, False, System.Text.Encoding.Default)
        End Select

        Dim lib_punti As CubePuntiTopo
        lib_punti = getActiveDocument.GetPuntiTopo

        cont = 0
        Concat = ""
        lst_coordinate.Items.Clear()

        '''''''''''''''''
        'Scorre il libretto e inserisce i punti che appartengono ad un determinato
        'libretto in un vettore di stringhe, dopo averli estratti in ordine alfabetico.
        '''''''''''''''''''''
        '''''''''''''''''''

        Dim IxLib As Integer = 0

        ' The collection is 1-based here. Points with an empty Nome are never exported, whatever
        ' the book filter says.
        For ixLt As Integer = 1 To lib_punti.GetCount
            pt = lib_punti.PointByIndex(ixLt)
            If pt.Nome <> "" Then

                punto_in_sequenza = True

                If Not TuttiPuntiTopo Then
                    punto_in_sequenza = False
                    Try
                        For i As Integer = 1 To listBook.Count
                            ' Keeps the point if its idLibretto equals the numeric value of any
                            ' listBook entry. The Try discards conversion errors, so a failure
                            ' leaves the point out.
                            If pt.idLibretto = Val(listBook(i - 1)) Then
                                punto_in_sequenza = True
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                End If
                If punto_in_sequenza = True Then

                    IxLib += 1

                    ' Both arrays grow by one together, so index i in PBook and
                    ' LibrettoAppartenenza refer to the same point before sorting.
                    ReDim Preserve LibrettoAppartenenza(IxLib - 1)
                    ReDim Preserve PBook(IxLib - 1)

                    PBook(IxLib - 1) = pt.Nome
                    LibrettoAppartenenza(IxLib - 1) = pt.Nome & "," & ixLt.ToString

                End If
            End If
        Next

        NomeFile = txt_file.Text.Trim
        ' Derives the bare file name by scanning backwards. For example, with C:\Jobs\JOB3.dat the
        ' dot gives C:\Jobs\JOB3, then the backslash at position 8 keeps JOB3. Positions stay
        ' valid because the dot follows the last separator.
        For kk = Len(txt_file.Text.Trim) To 1 Step -1
            If Mid(txt_file.Text.Trim, kk, 1) = "." Then _
                NomeFile = Mid(txt_file.Text.Trim, 1, kk - 1)
            If Mid(txt_file.Text.Trim, kk, 1) = "\" Or Mid(txt_file.Text.Trim, kk, 1) = "/" Or _
               Mid(txt_file.Text.Trim, kk, 1) = ":" Then
                NomeFile = Mid(NomeFile, kk + 1)
                Exit For
            End If
        Next kk

        strJob = 0
        Select Case TipoOperazione
            Case "expr1plus", "expr2plus"

                ' The job number is the value after "JOB". For example, JOB3 gives strJob 3, which
                ' is used in the header as 3 and as 2 for the job slot.
                If Mid(NomeFile.ToUpper, 1, 3) = "JOB" Then
                    Try
                        strJob = Val(Mid(NomeFile, 4))
                    Catch ex As Exception
                    End Try
                End If

                ' A JOB name with no leading number after "JOB" leaves strJob at 0 and stops here,
                ' closing the temporary files. No preview is shown, so Conferma refuses to save.
                If strJob = 0 Then
                    FileDestinazione.Close()
                    nStrIndice.Close()
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If

        End Select

        'Area di ordinamento dei punti
        If PBook IsNot Nothing Then System.Array.Sort(PBook, New confrontoNomi)

        For ixLb = 1 To IxLib '''''''''''''''''''''''''''

            temp = PBook(ixLb - 1)

            k = 0
            ' Linear search for the first entry whose name matches. With duplicate names, the
            ' first point with that name is written for each of them.
            For ixk = 1 To LibrettoAppartenenza.Count
                estrai(",", LibrettoAppartenenza(ixk - 1))
                If temp = StrEstr(0) Then
                    k = Val(StrEstr(1))
                    Exit For
                End If
            Next

            cont += 1

            ' k is the document index recovered from the "name,index" pair. Coordinates always
            ' come from the document, not from the sorted array.
            pt = lib_punti.PointByIndex(k)

            Select Case TipoOperazione
                Case "expr1plus", "expr2plus"

                    If cont = 1 Then

                        ' R1/R2Plus header. For example, JOB3 with 12 points gives " JOB3,  12,
                        ' 12, 2,1.000000,..." padded to 126 characters. The index file gets "  12,
                        ' 12, 2" padded to 18.
                        temp = " JOB" & strJob.ToString & "," & _
                               IxLib.ToString.PadLeft(4, " ") & "," & _
                               IxLib.ToString.PadLeft(4, " ") & "," & _
                               (strJob - 1).ToString.PadLeft(2, " ") & ",1.000000,1,1,1,1,1,  20,1013.0,"

                        lst_coordinate.Items.Add(temp)
                        temp = temp.PadRight(126, " ")
                        FileDestinazione.WriteLine(temp)

                        temp = IxLib.ToString.PadLeft(4, " ") & "," & _
                               IxLib.ToString.PadLeft(4, " ") & "," & _
                               (strJob - 1).ToString.PadLeft(2, " ")

                        temp = temp.PadRight(18, " ")
                        nStrIndice.WriteLine(temp)

                    End If

                    ' Each point record writes y, then x, then z, with the document's decimal
                    ' settings. Records are padded to 254 characters, and the index line is "A "
                    ' plus the name padded to 14.
                    temp = "A," & pt.Nome.PadRight(14, " ") & "," & _
                                  MyOutFormat(pt.Pos.y, dec_coord) & "," & _
                                  MyOutFormat(pt.Pos.x, dec_coord) & "," & _
                                  MyOutFormat(pt.Pos.z, dec_quota) & ","

                    lst_coordinate.Items.Add(temp)
                    temp = temp.PadRight(254, " ")
                    FileDestinazione.WriteLine(temp)

                    nStrIndice.WriteLine("A" & " " & pt.Nome.PadRight(14, " "))

                Case "expr2lplus"

                    If cont = 1 Then

                        ' R2LPlus header: the file name, three dash fields, the point count twice,
                        ' then the current time stamp. The index file gets the same line without
                        ' the trailing "0,0,".
                        temp = " " & NomeFile & ",------,------,------," & _
                                IxLib.ToString & "," & IxLib.ToString & ","

                        Dim AnnoStr2 As Integer = Year(Date.Now)
                        ' Keeps the year from its third digit on, so a four-digit year is written
                        ' as its last two digits.
                        If Len(AnnoStr2) > 2 Then AnnoStr2 = Mid(AnnoStr2, 3)
                        Dim MeseStr2 As Integer = Month(Date.Now)
                        Dim GiornoStr2 As Integer = DateAndTime.Day(Date.Now)
                        Dim OraStr2 As Integer = Hour(Date.Now)
                        Dim MinutiStr2 As Integer = Minute(Date.Now)
                        Dim SecondiStr2 As Integer = Int(Second(Date.Now))

                        temp = temp & AnnoStr2.ToString & "," & _
                                      MeseStr2.ToString & "," & _
                                      GiornoStr2.ToString & "," & _
                                      OraStr2.ToString & "," & _
                                      MinutiStr2.ToString & "," & _
                                      SecondiStr2.ToString & ","

                        Dim Amb As String = temp
                        temp = temp & "0,0,"

                        lst_coordinate.Items.Add(temp)

                        temp = temp.PadRight(126, " ")
                        FileDestinazione.WriteLine(temp)

                        Amb = Amb.PadRight(126, " ")
                        nStrIndice.WriteLine(Amb)
                    End If

                    ' Coordinates use four fixed decimals, y before x. The point's Descrizione is
                    ' appended when its Code is not blank; otherwise six dashes are written.
                    temp = "C," & pt.Nome & "," & _
                           MyOutFormat(pt.Pos.y, "0.0000") & "," & _
                           MyOutFormat(pt.Pos.x, "0.0000") & "," & _
                           MyOutFormat(pt.Pos.z, "0.0000") & ","

                    If pt.Code.Trim <> "" Then
                        temp = temp & pt.Descrizione & ","
                    Else
                        temp = temp & "------,"
                    End If

                    lst_coordinate.Items.Add(temp)
                    temp = temp.PadRight(126, " ")
                    FileDestinazione.WriteLine(temp)

                    temp = ("C " & pt.Nome).PadRight(18, " ")
                    nStrIndice.WriteLine(temp)

                Case "expr2plusraw", "expr2plusrw5"

                    If cont = 1 Then
                        ' RAW/RW5 header: a JB record with the file name, the date as
                        ' month-day-year, and the time. Lines are not padded, and no index file is
                        ' written.
                        temp = "JB,NM" & NomeFile & ","

                        Dim AnnoStr2 As Integer = Year(Date.Now)
                        Dim MeseStr2 As Integer = Month(Date.Now)
                        Dim GiornoStr2 As Integer = DateAndTime.Day(Date.Now)
                        Dim OraStr2 As Integer = Hour(Date.Now)
                        Dim MinutiStr2 As Integer = Minute(Date.Now)
                        Dim SecondiStr2 As Integer = Int(Second(Date.Now))

                        temp = temp & _
                               "DT" & MeseStr2.ToString & "-" & _
                                      GiornoStr2.ToString & "-" & _
                                      AnnoStr2.ToString & ",TM" & _
                                      OraStr2.ToString & ":" & _
                                      MinutiStr2.ToString & ":" & _
                                      SecondiStr2.ToString

                        lst_coordinate.Items.Add(temp)

                        FileDestinazione.WriteLine(temp)
                    End If

                    ' Point records label y as N, x as E and z as EL, and append the description
                    ' after "--".
                    temp = "SP,PN" & pt.Nome & ",N " & _
                           MyOutFormat(pt.Pos.y, "0.0000") & ",E " & _
                           MyOutFormat(pt.Pos.x, "0.0000") & ",EL" & _
                           MyOutFormat(pt.Pos.z, "0.0000") & ",--" & _
                           pt.Descrizione

                    lst_coordinate.Items.Add(temp)
                    FileDestinazione.WriteLine(temp)

                Case "expr2wcsv"

                    ' CSV record: name, y, x, z, each followed by a comma. When a Code exists, the
                    ' extra comma leaves an empty field before the description.
                    temp = pt.Nome & "," & _
                           MyOutFormat(pt.Pos.y, dec_coord) & "," & _
                           MyOutFormat(pt.Pos.x, dec_coord) & "," & _
                           MyOutFormat(pt.Pos.z, dec_coord) & ","
                    If pt.Code <> "" Then temp = temp & "," & pt.Descrizione
                    FileDestinazione.WriteLine(temp)
                    lst_coordinate.Items.Add(temp)

                Case "expgsi16", "expgsi8"
                    Dim nderiv As Integer

                    Select Case TipoOperazione
                        Case "expgsi16"
                            nderiv = 16
                            Concat = "*"
                        Case "expgsi8"
                            nderiv = 8
                            Concat = ""
                    End Select

                    ' GSI word 11 carries the 4-digit running number and the name, zero-padded to
                    ' 8 or 16 characters. The 16-bit form is prefixed with "*". For example, GSI
                    ' 8, point 5 named P7 gives "110005+000000P7 ".
                    temp = Concat & "11" & cont.ToString.PadLeft(4, "0") & "+" & pt.Nome.PadLeft(nderiv, "0") & " "
                    temp = temp & " 81..10"
                    If (pt.Pos.x) >= 0 Then
                        temp = temp & "+"
                    Else
                        temp = temp & "-"
                    End If
                    ' Coordinates are written in millimetres, rounded half up, with a separate
                    ' sign. For example, x = 12.3456 gives Int(12345.6+0.5) = 12346, written as
                    ' +00012346 in 8-bit form. Note that word 81 takes x and word 82 takes y.
                    temp = temp & Int(Math.Abs(pt.Pos.x) * 1000 + 0.5).ToString.PadLeft(nderiv, "0")
                    temp = temp & " 82..10"
                    If (pt.Pos.y) >= 0 Then
                        temp = temp & "+"
                    Else
                        temp = temp & "-"
                    End If
                    temp = temp & Int(Math.Abs(pt.Pos.y) * 1000 + 0.5).ToString.PadLeft(nderiv, "0")
                    temp = temp & " 83..10"
                    If (pt.Pos.z) >= 0 Then
                        temp = temp & "+"
                    Else
                        temp = temp & "-"
                    End If
                    temp = temp & Int(Math.Abs(pt.Pos.z) * 1000 + 0.5).ToString.PadLeft(nderiv, "0")

                    FileDestinazione.WriteLine(temp)
                    lst_coordinate.Items.Add(temp)
                    ' Resets the counter so the next point is numbered 1, keeping word 11's
                    ' running number within four digits.
                    If cont = 9999 Then cont = 0

            End Select

        Next 'ixLb '''''''''''''''''''''''''''
        ' The export file is closed before the preview is shown, so the save buttons find a
        ' complete file on disk.
        FileDestinazione.Close()
        FileDestinazione.Dispose()
        FileDestinazione = Nothing

        lst_coordinate.Visible = True

        ' The index writer exists only for these formats. Closing it here flushes the .inx
        ' content, and the USB button is offered only for them.
        Select Case TipoOperazione
            Case "expr1plus", "expr2plus", "expr2lplus"

                nStrIndice.Close()
                nStrIndice.Dispose()
                nStrIndice = Nothing

                btnCopiaUSB.Visible = True
        End Select

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Looks for a ready drive, other than the one holding the application, whose top-level folder
    ''' names contain FILE, CODE, ROAD and SYS. It returns that drive's FILE folder through
    ''' Cartella; for example, E:\ gives E:\FILE. Cartella is left unchanged when no drive matches.
    ''' </summary>
    Public Sub VediR2Plus(ByRef Cartella As String)

        ListBoxRiserva.Items.Clear()
        ListBoxRiserva.Items.AddRange(System.IO.Directory.GetLogicalDrives)

        Dim UnitaCorrente As String = Mid(Application.StartupPath, 1, 3)

        Dim cart(3) As Boolean

        For iUnita As Integer = 1 To ListBoxRiserva.Items.Count

            cart(0) = False
            cart(1) = False
            cart(2) = False
            cart(3) = False

            ' The application's drive is skipped. Its root is taken as the first three characters
            ' of the startup path, for example C:\.
            If ListBoxRiserva.Items(iUnita - 1) = UnitaCorrente Then Continue For

            Try

                Dim drinf As System.IO.DriveInfo = _
                    New System.IO.DriveInfo(ListBoxRiserva.Items(iUnita - 1))

                If drinf.IsReady Then
                    ' Changes the process's current directory to the drive being examined, as a
                    ' side effect of the scan.
                    ChDir(ListBoxRiserva.Items(iUnita - 1))

                    ListBoxCopia.Items.Clear()
                    ListBoxCopia.Items.AddRange(System.IO.Directory.GetDirectories(ListBoxRiserva.Items(iUnita - 1)))

                    For iCartella As Integer = 1 To ListBoxCopia.Items.Count
                        Dim stringa As String = ListBoxCopia.Items(iCartella - 1)
                        If InStr(stringa, "\FILE") Then cart(0) = True
                        If InStr(stringa, "\CODE") Then cart(1) = True
                        If InStr(stringa, "\ROAD") Then cart(2) = True
                        If InStr(stringa, "\SYS") Then cart(3) = True
                    Next iCartella

                    If cart(0) And cart(1) And cart(2) And cart(3) Then
                        Cartella = ListBoxRiserva.Items(iUnita - 1) & "FILE"
                        Exit For
                    End If

                End If
            Catch ex As Exception
            End Try

        Next iUnita

    End Sub

    ''' <summary>
    ''' Copies the temporary export file, and the index for the Plus formats, into cartella under
    ''' the chosen file name. The user must confirm before an existing file is replaced. The form
    ''' closes only if both copies succeed.
    ''' </summary>
    Public Sub CopiaVersoDispositivo(ByVal cartella As String)

        Dim FileBase As String = txt_file.Text.Trim

        ' Keeps only the name after the last separator. For example, C:\Jobs\JOB3.dat gives
        ' JOB3.dat, which is then combined with the device folder.
        For k5 As Integer = Len(txt_file.Text.Trim) To 1 Step -1
            If Mid(txt_file.Text.Trim, k5, 1) = "\" Or Mid(txt_file.Text.Trim, k5, 1) = "/" Or _
               Mid(txt_file.Text.Trim, k5, 1) = ":" Then
                FileBase = Mid(FileBase, k5 + 1)
                Exit For
            End If
        Next

        Dim FileDest As String = IO.Path.Combine(cartella, FileBase)

        Dim eseguito As Boolean = True

        Try

            If System.IO.File.Exists(FileDest) Then
                If MessageBox.Show(FileDest & MsgLoader.GetMsg(15416), _
                                   MsgLoader.GetMsg(458), _
                                   MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    ' Declining the overwrite leaves the form open with no copy made.
                    Exit Sub
                End If

                System.IO.File.Delete(FileDest)
            End If
            System.IO.File.Copy(FileProvvisorio, FileDest)
        Catch ex As Exception
            eseguito = False
        End Try

        Try
            'Copia i file di indice per la R1/2 Plus.
            Select Case TipoOperazione
                Case "expr1plus", "expr2plus", "expr2lplus"

                    ' Same .dat to .inx renaming as in Conferma, so the index lands beside the
                    ' data file on the device.
                    FileDest = Replace(FileDest, ".dat", ".inx", , , CompareMethod.Text)

                    If System.IO.File.Exists(FileDest) Then _
                          System.IO.File.Delete(FileDest)
                    System.IO.File.Copy(FileProvvisorioINX, FileDest)
            End Select
        Catch ex As Exception
            eseguito = False
        End Try

        ' The temporary files are not deleted here, so Conferma can still save to disk afterwards
        ' if the form stays open.
        If eseguito Then
            MessageBox.Show(MsgLoader.GetMsg(1397) & " " & FileDest, _
                            "OK", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            MessageBox.Show(MsgLoader.GetMsg(11123) & " " & FileDest, _
                            MsgLoader.GetMsg(458), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
            Exit Sub
        End If

        Me.Close()
        Me.Dispose()
        Exit Sub
    End Sub

    Private Sub btnCopiaUSB_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles btnCopiaUSB.Click

        ' Same precondition as Conferma: a preview must exist and the temporary file must still be
        ' present.
        If lst_coordinate.Visible = False Or _
           System.IO.File.Exists(FileProvvisorio) = False Then

            MessageBox.Show(MsgLoader.GetMsg(14310), _
                            MsgLoader.GetMsg(14311), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim FileDest As String = ""

        Select Case TipoOperazione
            Case "expr2lplus"

                ' VediR2Plus fills FileDest only when a suitable device is found. An empty result
                ' shows message 40225 instead of copying.
                VediR2Plus(FileDest)

                If FileDest <> "" Then

                    CopiaVersoDispositivo(FileDest)

                Else

                    MessageBox.Show(MsgLoader.GetMsg(40225), _
                                    MsgLoader.GetMsg(458), _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                End If

            Case "expr1plus", "expr2plus"

                VediR2Plus(FileDest)

                If FileDest <> "" Then

                    CopiaVersoDispositivo(FileDest)

                Else

                    MessageBox.Show(MsgLoader.GetMsg(40225), _
                                    MsgLoader.GetMsg(458), _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                End If

            ' No device copy is performed for the RAW, RW5 and CSV formats.
            Case "expr2plusraw", "expr2plusrW5"


            Case "expr2wcsv"


        End Select
    End Sub

    ''' <summary>
    ''' Loads localized captions by message number.
    ''' </summary>
    Private Sub ApplicaMessaggi()

        LabelFile.Text = MsgLoader.GetMsg(817) ' Nome e percorso del file da creare"
        lbl_istruz.Text = MsgLoader.GetMsg(2426) ' "Esportazione file coordinate"
        btnAnnulla.Text = MsgLoader.GetMsg(1324) ' Annulla"
        btnAvanti.Text = MsgLoader.GetMsg(2252) ' Conferma"
        btnCopiaUSB.Text = MsgLoader.GetMsg(2427) ' Copia USB"
        Me.Text = MsgLoader.GetMsg(2428) ' Esporta coordinate"
    End Sub

    ''' <summary>
    ''' Sort comparer for PBook. It wraps each name in PointStdName and delegates the ordering to
    ''' PointStdName.Compare.
    ''' </summary>
    Public Class confrontoNomi
        Implements System.Collections.IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

            Dim pt1 As PointStdName = New PointStdName(CStr(x))
            Dim pt2 As PointStdName = New PointStdName(CStr(y))

            Return pt1.Compare(pt2)

        End Function

    End Class

End Class
