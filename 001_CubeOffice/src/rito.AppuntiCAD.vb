' Implements four commands on the main form: copy and paste of drawing entities through the
' clipboard, a check used when a section project is pasted, import of a shape file, and export of
' selected topographic points to a delimited text file. Copying saves the selected entities to a
' temporary block file and puts a semicolon-separated descriptor on the clipboard. Pasting reads
' that descriptor back, writes an undo record and imports the block. The copy and export commands
' advance one step per call through the shared VarCmdS counter, and MsgLoader.GetMsg(601) is the
' command text that confirms a selection. After the document changes, the code calls
' RigeneraGrafica, PopolaListaLayer and AggiornaAutoGestioneProgetto to refresh the views.
Imports RefSystemDatum

Partial Public Class rito
	Inherits System.Windows.Forms.RibbonForm

#Region "Variables"
#End Region

#Region "Import/Export file"

    ''' <summary>
    ''' Pastes the block that CopiaAppuntiCAD described on the clipboard. It checks the descriptor
    ''' first, and any malformed or foreign text ends the command with the same warning (message
    ''' 1853). The import itself runs only when VarCmdS is 1 and StriCmd holds a coordinate, which
    ''' becomes the second point handed to ImportaBloccoTHP.
    ''' </summary>
    Private Sub IncollaAppuntiCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim actDoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim lstLayer As CubeDoc.CubeLayers = actDoc.GetLayers
        Dim GeoTopo As CubeDoc.CubePuntiTopo = actDoc.GetPuntiTopo
        Dim i As Integer, Stringa As String
        Dim tipotratto As Short
        Dim PuntoCoord As CubeDoc.Types.co3d
        Dim TipoInput As Short
        ' Non-text clipboard content, such as an image, is rejected before any parsing.
        If Not Clipboard.ContainsText() Then
            MessageBox.Show(MsgLoader.GetMsg(1853), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Stringa = Clipboard.GetText()

        ' The count returned by estrai for the semicolon separator must be at least 4. The fields
        ' read afterwards come from StrEstr, indexed from 0: the tag, the file path, then x, y and
        ' z.
        If estrai(";", Stringa) < 4 Then
            MessageBox.Show(MsgLoader.GetMsg(1853), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Only text that starts with the exact tag written by CopiaAppuntiCAD and names a file
        ' that passes FileReady is accepted. Any other clipboard text fails here.
        If StrEstr(0) <> "thpclipcad" Or Not FileReady(StrEstr(1)) Then
            MessageBox.Show(MsgLoader.GetMsg(1853), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        'punto di inser blocco
        P1Click.x = Val(StrEstr(2))
        ' Val always reads a period as the decimal mark, whatever the culture. CopiaAppuntiCAD
        ' writes the coordinates with commas turned into periods, so a value of 12,5 on an Italian
        ' system travels as "12.5" and comes back as 12.5.
        P1Click.y = Val(StrEstr(3))
        P1Click.z = Val(StrEstr(4))

        Dim NoFileLay As String = StrEstr(1)

        ' Answering Yes passes the value returned by fCAD.FreeBlock(ThpFinCAD, 1) to the import as
        ' tipotratto. Answering No passes 0.
        If MessageBox.Show(MsgLoader.GetMsg(1854), MsgLoader.GetMsg(878), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            tipotratto = fCAD.FreeBlock(ThpFinCAD, 1)
        Else
            tipotratto = 0
        End If

        Dim CPN As Boolean

        ' This method performs no step change itself. When VarCmdS is not 1, or StriCmd is not a
        ' coordinate, nothing is imported and no undo record is written.
        If VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, PuntoCoord, TipoInput, 0, "") Then
                ' The stored copy base point stays in P1Click, and the picked insertion point goes
                ' to P2Click. Both are handed to ImportaBloccoTHP.
                P2Click = PuntoCoord

                ' The undo record is written and closed before anything is imported. It holds the
                ' code 36, ThpFinCAD and three counts.
                ReindirFileUndo()
                MemUndo.Write(Convert.ToInt16(36))
                MemUndo.Write(ThpFinCAD)
                ' These counts of entities, topographic points and layers are taken before the
                ' import, so they describe the document as it was before the paste. Moving this
                ' block after ImportaBloccoTHP would record the counts after the new items were
                ' added.
                i = entGrafiche.GetCount
                MemUndo.Write(i)
                i = GeoTopo.GetCount
                MemUndo.Write(i)
                i = lstLayer.GetCount
                MemUndo.Write(i)
                MemUndo.Close()

                Dim DatIn As New InOutData
                ' CPN is declared without a value (False) and is passed in here. The warning below
                ' depends on whatever value it holds after this call.
                DatIn.ImportaBloccoTHP(NoFileLay, P1Click.x, P1Click.y, P1Click.z, P2Click.x, P2Click.y, P2Click.z, CPN, tipotratto)

                ' The graphics, the layer list and the project management view are refreshed after
                ' the import, because the import can add entities, topographic points and layers.
                RigeneraGrafica(False)
                PopolaListaLayer()
                AggiornaAutoGestioneProgetto()

                ' When CPN comes back True, the paste has still been completed and message 1852 is
                ' shown only as a warning.
                If CPN Then MessageBox.Show(MsgLoader.GetMsg(1852), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs as a three-step command driven by VarCmdS. Step 1 lets the user build a selection. Step
    ''' 2 runs only on the confirm text (message 601) and checks the selection. Step 3 takes the
    ''' base point, saves the block and writes the descriptor that IncollaAppuntiCAD parses.
    ''' </summary>
    Private Sub CopiaAppuntiCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim PuntoCoord As CubeDoc.Types.co3d
        Dim TipoInput As Short

        ' At step 1 every input goes to SelezioneGenerale. Any change to VarCmdS at this step is
        ' made there.
        If VarCmdS = 1 Then
            SelezioneGenerale(StriCmd)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If Not SelezioneAttiva(3) Then
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' With no active selection of kind 3, the command steps back to 1 so the user can
                ' select again.
                VarCmdS -= 1
            Else
                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(1855)
            End If

        ElseIf VarCmdS = 3 Then

            ' If StriCmd is not a valid coordinate, the method returns without any change and
            ' stays at step 3, waiting for a point.
            If EstraiCoordinate(StriCmd, PuntoCoord, TipoInput, 0, "") Then
                P1Click = PuntoCoord
                Dim GradiRot As Double
                Dim Stringa As String
                ' The block always goes to the same file in ThpTempDir, so each copy overwrites
                ' the previous one. A paste always reads whatever file path the clipboard
                ' descriptor names.
                Stringa = ThpTempDir & "\clipcad.tmp"
                Dim DatIn As New InOutData
                DatIn.SalvaBloccoTHP(VersioneFile, Stringa, P1Click.x, P1Click.y, P1Click.z)
                Clipboard.Clear()
                ' Builds the descriptor with fields tag, path, x, y and z. For example, a base
                ' point (10,25; 3; 0) gives "thpclipcad;<ThpTempDir>\clipcad.tmp;10.25;3;0", which
                ' passes the count and tag checks in IncollaAppuntiCAD.
                Clipboard.SetText("thpclipcad" & ";" & ThpTempDir & "\clipcad.tmp" _
                     & ";" & (P1Click.x).ToString.Replace(",", ".") _
                     & ";" & (P1Click.y).ToString.Replace(",", ".") _
                     & ";" & (P1Click.z).ToString.Replace(",", "."))
                LblIstruz.Text = MsgLoader.GetMsg(1133)
                ' After a copy the command returns to step 1 with 601 as the default operation,
                ' ready for a new selection.
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                RigeneraGrafica(False)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when three conditions hold. The project idPrg must exist in ProgettiSez. A
    ''' drawing entity of Tipo 11 must have Flag equal to idSez. No EntProgSez entry other than the
    ''' one at idx may have TipoProg 1 or 2, the active section idSezAttiva and the same idPrg.
    ''' Every loop starts at index 1, so index 0 is never examined.
    ''' </summary>
    Private Function ProgettoIncollatoSezOK(ByVal idPrg As Short, ByVal idSez As Short, ByVal idx As Integer) As Boolean

        Dim C As Integer
        Dim actDoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Disegno As CubeDoc.CubeEntDisPianta = actDoc.GetEntDisPianta

        ' A VB For loop that runs to the end leaves its counter one past the upper bound. For
        ' example, with an upper bound of 3 and no match, C ends at 4, and the test below returns
        ' False.
        For C = 1 To ProgettiSez.GetUpperBound(0)
            If ProgettiSez(C).id = idPrg Then Exit For
        Next
        ProgettoIncollatoSezOK = False
        If C > ProgettiSez.GetUpperBound(0) Then Exit Function
        Dim NumEnt = Disegno.GetCount
        ' The same completed-loop rule is used on the drawing. C greater than NumEnt means that no
        ' Tipo 11 entity carries the flag idSez.
        For C = 1 To NumEnt
            With Disegno.EntDisPiantaByIndex(C)
                If .Tipo = 11 Then
                    If .Flag = idSez Then Exit For
                End If
            End With
        Next
        If C > NumEnt Then Exit Function

        ' Compares each entry with idSezAttiva, not with the idSez parameter. The entry at
        ' position idx is skipped, so an entry does not count as a duplicate of itself.
        For C = 1 To EntProgSez.GetUpperBound(0)
            If EntProgSez(C).TipoProg = 1 Or EntProgSez(C).TipoProg = 2 Then
                If EntProgSez(C).idSez = idSezAttiva And EntProgSez(C).idPrg = idPrg Then
                    If Not C = idx Then
                        ProgettoIncollatoSezOK = False
                        Exit Function
                    End If
                End If
            End If
        Next

        ProgettoIncollatoSezOK = True

    End Function

#End Region

#Region "Import file SHAPE"

    ''' <summary>
    ''' The file choice and the reading are done by InOutData.ImportaFileShape. When it returns
    ''' False, nothing is refreshed and the command state is left as it is.
    ''' </summary>
    Private Sub ImportaFileShape()
        Dim DatIn As New InOutData
        If Not DatIn.ImportaFileShape() Then Return

        ' After a successful import, the graphics, the layer list and the project view are
        ' rebuilt, and the command state is reset.
        RigeneraGrafica(False)
        PopolaListaLayer()
        AggiornaAutoGestioneProgetto()
        ResettaComandi()

    End Sub

#End Region

#Region "Export File"

    ''' <summary>
    ''' Exports the selected topographic points to a text file. Step 1 selects points. Step 2, on
    ''' the confirm text, asks for options through OpzioniDiCalcolo and then for a target file. It
    ''' writes an optional header and one line per selected named point, using the columns ticked in
    ''' frm_OpCalc.CheckedListBoxSelezione, whose index sets each column's content.
    ''' </summary>
    Private Sub EsportaPuntiSuFileASCII(ByVal StriCmd As String)
        Dim actDoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim lstLayer As CubeDoc.CubeLayers = actDoc.GetLayers
        Dim GeoTopo As CubeDoc.CubePuntiTopo = actDoc.GetPuntiTopo
        Dim i As Integer, Estensione As String, stringa As String, stringa1 As String
        Dim txtSepasc As String, GenInt, PtValido As Boolean
        Dim idLib, idStaz, idPoint As Integer
        Dim latRad, lonRad As Double
        Dim PuntoTopo As CubeDoc.CubePuntoTopo
        ' At step 1, selection is handled by SelezionePuntiTopo, and execution then goes on to the
        ' reset at the end of the method.
        If VarCmdS = 1 Then
            SelezionePuntiTopo(StriCmd)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            ' Without an active selection of kind 2, the command steps back to 1 and exits at
            ' once, skipping the final reset.
            If Not SelezioneAttiva(2) Then
                MessageBox.Show(MsgLoader.GetMsg(1396), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS -= 1
                Exit Sub
            Else

                ' When the options are cancelled, execution skips the writing and goes to the
                ' final reset.
                If OpzioniDiCalcolo(7, MsgLoader.GetMsg(1432), MsgLoader.GetMsg(1433), 0, Nothing) Then

                    Using SaveFile As New SaveFileDialog()
                        With SaveFile
                            .FileName = ""
                            ' FilterIndex 0 is set, but the list of filters starts at 1. The
                            ' choices are txt, csv and all files.
                            .Filter = MsgLoader.GetMsg(1393) & " (*.txt)|*.txt|" + MsgLoader.GetMsg(794).ToLower + " csv (*.csv)|*.csv|" + MsgLoader.GetMsg(1394) & " (*.*)|*.*"
                            .FilterIndex = 0
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                ' The separator is a tab or any text typed by the user. The
                                ' trimming of the trailing separator below works for separators of
                                ' any length.
                                If frm_OpCalc.OpTabASCII.Checked Then txtSepasc = vbTab Else txtSepasc = frm_OpCalc.TxtSepASCII.Text
                                Try   ' Scrive i dati in forma a database
                                    ' Writes with Encoding.Default (the system ANSI code page) and
                                    ' overwrites the file because append is False. An exception
                                    ' raised from here on is shown by the Catch block and leaves
                                    ' the command to the final reset.
                                    Dim sw As New System.IO.StreamWriter(.FileName, False, System.Text.Encoding.Default)
                                    Using sw
                                        ' The header begins with the prefix and the suffix, like
                                        ' the data lines. Each checked item adds its list caption,
                                        ' except the items listed in the Select Case, which add
                                        ' several column titles.
                                        If frm_OpCalc.CheckBoxIntestazione.Checked Then
                                            stringa = frm_OpCalc.TxtPrefASCII.Text
                                            For i = 1 To frm_OpCalc.CheckedListBoxSelezione.Items.Count
                                                If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(i - 1) Then
                                                    ' These indexes match the data items that write more
                                                    ' than one column. Item 1 writes x and y, item 5
                                                    ' writes latitude and longitude, item 20 writes the
                                                    ' six matrix terms, and items 26 and 30 write three
                                                    ' coordinates each. This keeps the number of header
                                                    ' columns equal to the number of values those items
                                                    ' add.
                                                    Select Case (i - 1)
                                                        Case 1
                                                            stringa &= MsgLoader.GetMsg(10157) & txtSepasc & MsgLoader.GetMsg(10158) & txtSepasc
                                                        Case 5
                                                            stringa &= MsgLoader.GetMsg(10155) & txtSepasc & MsgLoader.GetMsg(10182) & txtSepasc
                                                        Case 20
                                                            stringa &= "xx" & txtSepasc & "xy" & txtSepasc _
                                                                    & "xz" & txtSepasc & "yy" & txtSepasc _
                                                                    & "yz" & txtSepasc & "zz" & txtSepasc
                                                        Case 26
                                                            stringa &= MsgLoader.GetMsg(10172) & txtSepasc & MsgLoader.GetMsg(10173) & txtSepasc _
                                                                    & MsgLoader.GetMsg(10174) & txtSepasc
                                                        Case 30
                                                            stringa &= MsgLoader.GetMsg(10176) & txtSepasc & MsgLoader.GetMsg(10177) & txtSepasc _
                                                                    & MsgLoader.GetMsg(10178) & txtSepasc
                                                        Case Else
                                                            stringa = stringa & frm_OpCalc.CheckedListBoxSelezione.Items.Item(i - 1) & txtSepasc
                                                    End Select
                                                End If
                                            Next
                                            ' Substring drops as many characters as the separator
                                            ' has, so separators of any length are removed.
                                            If stringa.EndsWith(txtSepasc) Then stringa = stringa.Substring(0, stringa.Length - txtSepasc.Length)
                                            stringa &= frm_OpCalc.TxtSuffASCII.Text
                                            sw.WriteLine(stringa)
                                        End If

                                        ' Points are visited in index order, and only selected
                                        ' ones with a non-empty name produce a line. Unnamed
                                        ' selected points are skipped and stay selected until the
                                        ' loop after the file is written.
                                        For i = 1 To GeoTopo.GetCount
                                            PuntoTopo = GeoTopo.PointByIndex(i)
                                            If PuntoTopo.Sel Then
                                                Estensione = PuntoTopo.Nome
                                                idLib = PuntoTopo.idLibretto
                                                idStaz = PuntoTopo.idStaz
                                                idPoint = PuntoTopo.idPoint
                                                If Estensione <> "" Then
                                                    stringa = frm_OpCalc.TxtPrefASCII.Text
                                                    If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(0) Then
                                                        stringa &= PuntoTopo.Nome & txtSepasc
                                                    End If

                                                    If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(1) Then
                                                        ' With the invert option, y is written before x, and
                                                        ' the fixed header for item 1 is not swapped to
                                                        ' match.
                                                        If frm_OpCalc.OpInvertiASCII.Checked Then
                                                            stringa &= MyOutFormat(PuntoTopo.Pos.y, dec_coord, 0) & txtSepasc & MyOutFormat(PuntoTopo.Pos.x, dec_coord, 0) & txtSepasc
                                                        Else
                                                            stringa &= MyOutFormat(PuntoTopo.Pos.x, dec_coord, 0) & txtSepasc & MyOutFormat(PuntoTopo.Pos.y, dec_coord, 0) & txtSepasc
                                                        End If
                                                    End If
                                                    If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(2) Then stringa &= MyOutFormat(PuntoTopo.Pos.z, dec_quota, 0) & txtSepasc
                                                    If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(3) Then stringa &= PuntoTopo.Descrizione & txtSepasc
                                                    If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(4) Then stringa &= PuntoTopo.Code & txtSepasc

                                                    PtValido = True
                                                    ' GPS columns are added only when the point has all
                                                    ' three references (booklet, station and point)
                                                    ' non-zero and its booklet's TipoTrasfGPS is not 1.
                                                    ' For other points these columns are not appended.
                                                    If idLib = 0 Or idStaz = 0 Or idPoint = 0 Then
                                                        PtValido = False
                                                    Else
                                                        'solo se è una libretto gps (trasf=0, puntirel=1, puntiass>=0
                                                        If LibrettiMisure(idLib).TipoTrasfGPS = 1 Then PtValido = False
                                                    End If

                                                    If PtValido Then

                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(5) Then

                                                            ' Item 5 writes either the strings returned by
                                                            ' Geodesia.EstraeStringheLatLong or the raw values
                                                            ' with twelve decimals, depending on
                                                            ' RadioButtonSessaG.
                                                            latRad = LibrettiMisure(idLib).PuntiGPS(idStaz).gpsCoordg(idPoint).Lat
                                                            lonRad = LibrettiMisure(idLib).PuntiGPS(idStaz).gpsCoordg(idPoint).Lon

                                                            If frm_OpCalc.RadioButtonSessaG.Checked Then

                                                                Dim Lat, Lon As String
                                                                Lat = "" : Lon = ""
                                                                Geodesia.EstraeStringheLatLong(latRad, Lat, lonRad, Lon)
                                                                stringa &= Lat & txtSepasc & Lon & txtSepasc
                                                            Else
                                                                stringa &= MyOutFormat(latRad, "0.000000000000", 0) & txtSepasc & MyOutFormat(lonRad, "0.000000000000", 0) & txtSepasc
                                                            End If
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(6) Then
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsCoordg(idPoint).Alt, dec_quota, 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(7) Then
                                                            ' Item 7 adds three values: the stored altitude, the
                                                            ' point's antenna height and the station's
                                                            ' gpsCenterPhaseZ. For example, 120.000 + 1.500 +
                                                            ' 0.080 gives 121.580.
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsCoordg(idPoint).Alt + LibrettiMisure(idLib).PuntiGPS(idStaz).gpsHantenna(idPoint) + LibrettiMisure(idLib).PuntiGPS(idStaz).gpsCenterPhaseZ, dec_quota, 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(8) Then
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsHantenna(idPoint), dec_quota, 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(9) Then
                                                            stringa &= LibrettiMisure(idLib).PuntiGPS(idStaz).gpsStatus(idPoint) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(10) Then
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsPdop(idPoint), "0.0", 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(11) Then
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsHdop(idPoint), "0.0", 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(12) Then
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsVdop(idPoint), "0.0", 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(13) Then
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsGdop(idPoint), "0.0", 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(14) Then
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsTdop(idPoint), "0.0", 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(15) Then
                                                            ' Items 15, 16 and 17 write the GpsErr components in
                                                            ' the order y, x, z.
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).GpsErr(idPoint).y, dec_coord, 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(16) Then
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).GpsErr(idPoint).x, dec_coord, 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(17) Then
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).GpsErr(idPoint).z, dec_coord, 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(18) Then
                                                            stringa &= LibrettiMisure(idLib).PuntiGPS(idStaz).gpsSat(idPoint).ToString & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(19) Then

                                                            stringa &= LibrettiMisure(idLib).PuntiGPS(idStaz).gpsEpoche(idPoint).ToString & txtSepasc

                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(20) Then

                                                            ' gpsMat is stored as comma-separated text.
                                                            ' Replacing every comma, starting at character 1
                                                            ' with no count limit, turns it into separate
                                                            ' columns. For example, "a,b,c" with a semicolon
                                                            ' separator becomes "a;b;c".
                                                            Dim Mat As String = Replace(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsMat(idPoint), ",", txtSepasc, 1, , CompareMethod.Binary)
                                                            stringa &= Mat & txtSepasc

                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(21) Then
                                                            stringa &= LibrettiMisure(idLib).PuntiGPS(idStaz).gpsStartWeek(idPoint).ToString & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(22) Then
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsStartSeconds(idPoint), "0.000", 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(23) Then
                                                            stringa &= LibrettiMisure(idLib).PuntiGPS(idStaz).gpsEndWeek(idPoint).ToString & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(24) Then
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsEndSeconds(idPoint), "0.000", 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(25) Then
                                                            stringa &= LibrettiMisure(idLib).PuntiGPS(idStaz).gpsLocalTime(idPoint) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(26) Then

                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsCoord_s(idPoint).x, dec_coord, 0) & txtSepasc _
                                                                    & MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsCoord_s(idPoint).y, dec_coord, 0) & txtSepasc _
                                                                    & MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsCoord_s(idPoint).z, dec_coord, 0) & txtSepasc

                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(27) Then
                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsCenterPhaseZ, dec_coord, 0) & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(28) Then
                                                            stringa &= LibrettiMisure(idLib).Titolo & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(29) Then
                                                            stringa &= LibrettiMisure(idLib).PuntiGPS(idStaz).gpsBase & txtSepasc
                                                        End If
                                                        If frm_OpCalc.CheckedListBoxSelezione.GetItemChecked(30) Then

                                                            stringa &= MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsBCoord.x, dec_coord, 0) & txtSepasc _
                                                                    & MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsBCoord.y, dec_coord, 0) & txtSepasc _
                                                                    & MyOutFormat(LibrettiMisure(idLib).PuntiGPS(idStaz).gpsBCoord.z, dec_coord, 0) & txtSepasc

                                                        End If

                                                    End If

                                                    ' This trim runs for every point, with or without
                                                    ' GPS data.
                                                    If stringa.EndsWith(txtSepasc) Then stringa = stringa.Substring(0, stringa.Length - txtSepasc.Length)

                                                    stringa &= frm_OpCalc.TxtSuffASCII.Text
                                                    ' Each written point is deselected as soon as its
                                                    ' line is built.
                                                    PuntoTopo.Sel = False

                                                    sw.WriteLine(stringa)
                                                End If

                                            End If
                                        Next
                                        ' The writer is closed before the confirmation message, so
                                        ' the file is complete when the user reads it. The options
                                        ' form is disposed here.
                                        sw.Close()
                                        frm_OpCalc.Dispose()
                                        MessageBox.Show(MsgLoader.GetMsg(1397) & " " & .FileName, MsgLoader.GetMsg(2459), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        LblIstruz.Text = MsgLoader.GetMsg(124)
                                        VarCmdP = ""

                                        ' Deselects every point, including selected points that
                                        ' were skipped for having no name.
                                        For i = 1 To GeoTopo.GetCount
                                            GeoTopo.PointByIndex(i).Sel = False
                                        Next
                                        RigeneraGrafica(False)
                                        ' A successful export leaves here and skips the final
                                        ' reset. VarCmdP was cleared instead, and the prompt set
                                        ' to message 124.
                                        Exit Sub
                                    End Using
                                Catch ex As Exception
                                    ' Any error while writing, such as a locked or read-only file,
                                    ' is only shown. The file may then be left partly written, and
                                    ' execution goes on to the final reset.
                                    MessageBox.Show(ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End Try
                            End If
                        End With
                    End Using
                End If
            End If
        End If
        ' Every path that does not exit early ends here. This covers step 1, a step-2 input other
        ' than the confirm text, a cancelled options form or file dialog, and a caught error. The
        ' command goes back to step 1 with 601 as the default operation.
        LblIstruz.Text = MsgLoader.GetMsg(1179)
        VarCmdS = 1 : VarCmdOpDef = MsgLoader.GetMsg(601)
        RigeneraGrafica(False)

    End Sub

#End Region

End Class
