' Builds the measurement-booklet report and keeps track of the report files saved for this form.
' The table routine appends cell records to the shared writer myStream and advances the shared row
' counter RigheTab, so successive calls stack their rows one under another, and myStream must
' already be open when it runs. MostraReport opens either the raw temporary report or one picked
' from the saved list in an editor. It then records any non-temporary file the editor saved into
' ListaReport, ContaReport and AllReport, which are kept in step. PreparaStampaLibretto copies the
' header fields into the print panel and shows it.
Imports AppShared

Partial Public Class frm_leggeFileLibretto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every saved report name followed by "|", grown alongside ListaReport each time MostraReport
    ''' registers a file.
    ''' </summary>
    Public AllReport As String
    ''' <summary>
    ''' Saved report names relative to CartellaLavoroAttuale; entries 0 to ContaReport-1 are valid.
    ''' </summary>
    Public ListaReport() As String
    ''' <summary>
    ''' Number of entries in ListaReport; zero makes MostraReport show the raw temporary report
    ''' instead of a selection list.
    ''' </summary>
    Public ContaReport As Integer

    ''' <summary>
    ''' Header values copied into the print panel text boxes by PreparaStampaLibretto.
    ''' </summary>
    Private Località As String
    Private Operatore As String
    Private Descrizione As String
    Private Strumento As String
    Private SerialNumber As String
    Private Nota1 As String
    Private Nota2 As String
    Private Nota3 As String
    Private Nota4 As String
    Private Nota5 As String
    Private Nota6 As String
    Private Nota7 As String


    Friend WithEvents txt_nota7 As System.Windows.Forms.TextBox
    Friend WithEvents txt_nota6 As System.Windows.Forms.TextBox
    Friend WithEvents txt_nota5 As System.Windows.Forms.TextBox
    Friend WithEvents txt_nota4 As System.Windows.Forms.TextBox
    Friend WithEvents txt_nota3 As System.Windows.Forms.TextBox
    Friend WithEvents txt_nota2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_Nota1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_descrizione As System.Windows.Forms.TextBox
    Friend WithEvents txt_strumento As System.Windows.Forms.TextBox
    Friend WithEvents txt_operatore As System.Windows.Forms.TextBox
    Friend WithEvents txt_località As System.Windows.Forms.TextBox
    Friend WithEvents txt_dataStampa As System.Windows.Forms.TextBox
    Friend WithEvents txt_NomeLibretto As System.Windows.Forms.TextBox
    Friend WithEvents txt_serialnumber As System.Windows.Forms.TextBox

    'AGGIUNGE LE MISURE DIRITTE E ROVESCE
    Private Sub AggiungeTabellaMisureDiritteRovesce(ByVal LoDiritta As Double, ByVal LoRovescia As Double, ByVal LOmedia As Double, ByVal Tlo As Double, ByVal LvDiritta As Double, ByVal LvRovescia As Double, ByVal LVmedia As Double, ByVal Tlv As Double, ByVal DtDiritta As Double, ByVal DtRovescia As Double, ByVal DtMedia As Double, ByVal Tdt As Double)

        ' Each cell is written as four lines: the marker CELLTEXT, the row number, the column
        ' number (1 to 5) and the cell text.
        Dim Testo As String = ""

        ' First row: the station point in column 1 and a caption in column 2.
        RigheTab += 1


        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("1")
        myStream.WriteLine(PuntoLibretto)

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("2")
        myStream.WriteLine(MsgLoader.GetMsg(40082))

        ' Second row: column captions for columns 2 to 5, which the value rows below fill in the
        ' same order.
        RigheTab += 1
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("2")
        myStream.WriteLine(MsgLoader.GetMsg(40083))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("3")
        myStream.WriteLine(MsgLoader.GetMsg(40084))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("4")
        myStream.WriteLine(MsgLoader.GetMsg(40085))

        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("5")
        myStream.WriteLine(MsgLoader.GetMsg(40086))


        ' A value of -1 or less on either face skips the whole row, so a missing reading is passed
        ' in as -1.
        If LoDiritta > -1 And LoRovescia > -1 Then

            RigheTab += 1

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("1")
            myStream.WriteLine(MsgLoader.GetMsg(40080))

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("2")
            ' ComeRappresento 0 prints plain decimals with Dec_LO digits; any other value prints
            ' sexagesimal text with Dec_Sec digits. In that branch the cell gets whatever
            ' ConverteInSessagesimale leaves in Testo.
            If ComeRappresento = 0 Then
                Testo = MyOutFormat(LoDiritta, Dec_LO, 0)
            Else
                ConverteInSessagesimale(LoDiritta, Dec_Sec, Testo)
            End If

            myStream.WriteLine(Testo)

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("3")
            If ComeRappresento = 0 Then
                Testo = MyOutFormat(LoRovescia, Dec_LO, 0)
            Else
                ConverteInSessagesimale(LoRovescia, Dec_Sec, Testo)
            End If

            myStream.WriteLine(Testo)

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("4")

            If ComeRappresento = 0 Then
                Testo = MyOutFormat(LOmedia, Dec_LO, 0)
            Else
                ConverteInSessagesimale(LOmedia, Dec_Sec, Testo)
            End If

            myStream.WriteLine(Testo)

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("5")

            If ComeRappresento = 0 Then
                Testo = MyOutFormat(Tlo, Dec_LO, 0)
            Else
                ConverteInSessagesimale(Tlo, Dec_Sec, Testo)
            End If

            myStream.WriteLine(Testo)

        End If

        'scrive le LV
        If LvDiritta > -1 And LvRovescia > -1 Then

            RigheTab += 1
            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("1")
            myStream.WriteLine(MsgLoader.GetMsg(40081))

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("2")

            If ComeRappresento = 0 Then
                Testo = MyOutFormat(LvDiritta, Dec_LV, 0)
            Else
                ConverteInSessagesimale(LvDiritta, Dec_Sec, Testo)
            End If
            myStream.WriteLine(Testo)

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("3")

            If ComeRappresento = 0 Then
                Testo = MyOutFormat(LvRovescia, Dec_LV, 0)
            Else
                ConverteInSessagesimale(LvRovescia, Dec_Sec, Testo)
            End If
            myStream.WriteLine(Testo)

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("4")

            If ComeRappresento = 0 Then
                Testo = MyOutFormat(LVmedia, Dec_LV, 0)
            Else
                ConverteInSessagesimale(LVmedia, Dec_Sec, Testo)
            End If
            myStream.WriteLine(Testo)

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("5")

            If ComeRappresento = 0 Then
                Testo = MyOutFormat(Tlv, Dec_LV, 0)
            Else
                ConverteInSessagesimale(Tlv, Dec_Sec, Testo)
            End If
            myStream.WriteLine(Testo)

        End If

        ' Unlike the angle rows, the threshold here is 0, so a zero reading also skips the row.
        ' These values are always plain decimals with Dec_DT digits, whatever ComeRappresento
        ' says.
        If DtDiritta > 0 And DtRovescia > 0 Then

            'SCRIVE LE DT
            RigheTab += 1
            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("1")
            myStream.WriteLine(MsgLoader.GetMsg(40006))

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("2")
            myStream.WriteLine(MyOutFormat(DtDiritta, Dec_DT, 0))


            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("3")
            myStream.WriteLine(MyOutFormat(DtRovescia, Dec_DT, 0))

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("4")
            myStream.WriteLine(MyOutFormat(DtMedia, Dec_DT, 0))

            myStream.WriteLine("CELLTEXT")
            myStream.WriteLine(RigheTab.ToString)
            myStream.WriteLine("5")
            myStream.WriteLine(MyOutFormat(Tdt, Dec_DT, 0))

        End If

        ' Closes the block with an empty cell on a new row, which separates it from the next
        ' station's block.
        RigheTab += 1
        myStream.WriteLine("CELLTEXT")
        myStream.WriteLine(RigheTab.ToString)
        myStream.WriteLine("1")
        myStream.WriteLine("")


    End Sub

    Sub MostraReport(ByVal What As String)
        'se contaREport è 0 allora devo visualizzare il report in raw senza dover
        'permettere di cambiarlo
        Dim Path As String = ""

        Dim miaStampa As New ThEditor.ShowEditor
        Dim NewReport As String = ""

        ' The "raw" request, or an empty list, shows the temporary reportlib.prt in editor mode 2;
        ' a missing file shows a message and leaves nothing to register.
        If ContaReport = 0 Or What = "raw" Then
            NomeReport = ThpTempDir & "\reportlib.prt"
            If IO.File.Exists(NomeReport) Then
                miaStampa.VisualizzaEditor(NomeReport, 2, Nothing, 0, 0)
            Else
                MessageBox.Show(MsgLoader.GetMsg(40253), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
        Else
            Path = CartellaLavoroAttuale & ListaReport(0)

            ' The dialog gets the names both as list items and in reportList, sized to exactly
            ' ContaReport entries.
            Dim FormSelezionaReport As New frm_selezionaReport
            FormSelezionaReport.ListBoxReport.Items.Clear()
            ReDim FormSelezionaReport.reportList(ContaReport - 1)
            For ii As Integer = 1 To ContaReport
                FormSelezionaReport.ListBoxReport.Items.Add(ListaReport(ii - 1))
                FormSelezionaReport.reportList(ii - 1) = ListaReport(ii - 1)
            Next

            FormSelezionaReport.ShowDialog()

            ' On cancel nothing is opened, so the registration below is skipped. Otherwise the
            ' file is the working folder joined with the name typed or chosen in the dialog.
            If FormSelezionaReport.Annulla Then
                FormSelezionaReport.Close()
                FormSelezionaReport.Dispose()
                Exit Sub
            Else
                Path = CartellaLavoroAttuale & FormSelezionaReport.TextBoxSeleziona.Text
                FormSelezionaReport.Close()
                FormSelezionaReport.Dispose()
            End If

            ' Selected reports open in editor mode 6, unlike the raw view.
            miaStampa.VisualizzaEditor(Path, 6, Nothing, 0, 0)
        End If

        Try

            ' Nomereport holds the file the editor ended with; an empty value or a missing file
            ' registers nothing.
            Path = miaStampa.Nomereport
            miaStampa = Nothing

            If Path <> "" And IO.File.Exists(Path) Then

                ' A case-insensitive match on the system temp path marks the file as temporary, so
                ' it is not added to the list.
                If InStr(Path.ToLower, IO.Path.GetTempPath.ToLower) <> 0 Then
                    'il file è temporaneo
                    Path = ""
                End If

                If Path <> "" Then

                    ' The count is raised first, then the array grows with ReDim Preserve, and
                    ' only then is the new entry stored, so ListaReport(ContaReport - 1) always
                    ' exists. The stored name is lowercased with the working folder removed. For
                    ' example, with CartellaLavoroAttuale "C:\Lav\" the path "C:\Lav\Rep1.prt"
                    ' becomes "rep1.prt", and AllReport gains "rep1.prt|".
                    ContaReport += 1
                    ReDim Preserve ListaReport(ContaReport - 1)
                    ListaReport(ContaReport - 1) = Replace(Path.ToLower, CartellaLavoroAttuale.ToLower, "")
                    AllReport += ListaReport(ContaReport - 1) & "|"


                End If
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Fills the print panel and switches the form into print view.
    ''' </summary>
    Sub PreparaStampaLibretto()

        txt_NomeLibretto.Text = NomeLibretto
        ' The time stamp is day, month, year, hour and minute separated by spaces, without zero
        ' padding. For example, day 5, month 3, hour 9 and minute 7 give "5 3 <year> 9 7".
        txt_dataStampa.Text = Now.Day & " " & Now.Month & " " & Now.Year & " " & Now.Hour & " " & Now.Minute
        txt_località.Text = Località
        txt_operatore.Text = Operatore
        txt_strumento.Text = Strumento
        txt_serialnumber.Text = SerialNumber
        txt_descrizione.Text = Descrizione
        txt_Nota1.Text = Nota1
        txt_nota2.Text = Nota2
        txt_nota3.Text = Nota3
        txt_nota4.Text = Nota4
        txt_nota5.Text = Nota5
        txt_nota6.Text = Nota6
        txt_nota7.Text = Nota7

        ' BringToFront puts the panel above the other controls, and the tolerance button, station
        ' combo and its label are hidden while printing.
        PanelStampa.Visible = True
        PanelStampa.BringToFront()

        btn_fuoriTolleranza.Visible = False
        cmb_stazioni.Visible = False
        lbl_listaStazioni.Visible = False

    End Sub

End Class
