' Groups the survey commands that deal with Pregeo and point archives: importing an EMP booklet
' file with a point-name prefix that avoids clashes, opening the monograph of a fiducial point
' (PF), checking the distance between two PFs against an archive of archived measurements or
' against archived TAF coordinates, viewing the firm's data file, and starting Pregeo. The two
' distance checks are driven one user pick at a time. Each call reads the step counter VarCmdS to
' know whether it is waiting for the first or the second PF. LocalVarInteger(0) and
' LocalVarInteger(1) hold the picked point indices between calls. LblIstruz and VarCmdOpDef carry
' the prompt shown to the user. These members work on the active document's topographic points,
' whose names have the form "PF<nn>/<sheet>/<comune>".
Imports ThEditor
Imports CubeDoc
Imports System.Windows
Imports ExifMetadata

Imports LibrettoMisure
Imports Pregeo1060
Imports CubeDoc.Types
Imports ArchPunti.GestArch
Imports ImgStore
Imports ActivationCube

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Variabili private e di classe"
#End Region

    ''' <summary>
    ''' Picks a one-letter prefix for imported points so they do not collide with points already in
    ''' the survey. A point counts as already imported when its name contains "%" after the first
    ''' character and starts with the current prefix. Example: with points "A%1" and "B%4" the scan
    ''' meets "A%1" and moves to "B", then restarts, meets "B%4" and moves to "C", and finds nothing
    ''' else, so it returns "C".
    ''' </summary>
    Private Function PrefissoPuntoEDM() As String

        Dim CDoc As CubeDoc.CubeDocument

        CDoc = getActiveDocument()

        ' The returned layer data is not used here; only the point archive read below matters.
        CDoc.GetLayers()

        ' Verifico se il rilievo ha punti già caricati da EDM
        ' Devo comporre il prefisso in modo da non duplicare punti già presenti

        Dim PT As CubeDoc.CubePuntiTopo

        PT = CDoc.GetPuntiTopo()

        Dim i As Integer
        Dim Pref As String

        Pref = "A"

' Every change of prefix jumps back here and rescans all points from the first, because a point
' earlier in the list may carry the new prefix.
congela:

        ' Point indices run from 1 to GetCount, so an empty archive skips the loop and returns
        ' "A".
        For i = 1 To PT.GetCount()
            ' Interrogo i punti presenti in archivio principale
            Dim ptt As CubeDoc.CubePuntoTopo
            ptt = PT.PointByIndex(i)

            ' IndexOf returns 0 when "%" is the first character, so such a name does not count as
            ' imported.
            If ptt.Nome.IndexOf("%") > 0 Then
                If ptt.Nome.StartsWith(Pref) Then
                    ' The letters advance A-B-C-D-E-F-G-H-I-L-M-N-P-Q-R-S-T-U-V-Z; J, K, O, W, X
                    ' and Y are never chosen by this chain.
                    If Pref = "A" Then
                        Pref = "B"
                        GoTo congela
                    ElseIf Pref = "B" Then
                        Pref = "C"
                        GoTo congela
                    ElseIf Pref = "C" Then
                        Pref = "D"
                        GoTo congela
                    ElseIf Pref = "D" Then
                        Pref = "E"
                        GoTo congela
                    ElseIf Pref = "E" Then
                        Pref = "F"
                        GoTo congela
                    ElseIf Pref = "F" Then
                        Pref = "G"
                        GoTo congela
                    ElseIf Pref = "G" Then
                        Pref = "H"
                        GoTo congela
                    ElseIf Pref = "H" Then
                        Pref = "I"
                        GoTo congela
                    ElseIf Pref = "I" Then
                        Pref = "L"
                        GoTo congela
                    ElseIf Pref = "L" Then
                        Pref = "M"
                        GoTo congela
                    ElseIf Pref = "M" Then
                        Pref = "N"
                        GoTo congela
                    ElseIf Pref = "N" Then
                        Pref = "P"
                        GoTo congela
                    ElseIf Pref = "P" Then
                        Pref = "Q"
                        GoTo congela
                    ElseIf Pref = "Q" Then
                        Pref = "R"
                        GoTo congela
                    ElseIf Pref = "R" Then
                        Pref = "S"
                        GoTo congela
                    ElseIf Pref = "S" Then
                        Pref = "T"
                        GoTo congela
                    ElseIf Pref = "T" Then
                        Pref = "U"
                        GoTo congela
                    ElseIf Pref = "U" Then
                        Pref = "V"
                        GoTo congela
                    ElseIf Pref = "V" Then
                        Pref = "Z"
                        GoTo congela
                    Else
                        ' Reached only when "Z" is already in use; the function then returns "J"
                        ' at once without checking whether "J" is taken.
                        PrefissoPuntoEDM = "J"
                        Exit Function
                    End If
                End If
            End If
        Next

        ' Reached after a full pass in which no point matched the current prefix.
        PrefissoPuntoEDM = Pref

    End Function

    ''' <summary>
    ''' Asks for an .emp file and imports it. The dialog is disposed on each exit path, including
    ''' cancel and a missing file. A prefix is computed only when one of the three layers checked
    ''' below already exists and the user answers Yes. In every other case the import runs with an
    ''' empty prefix.
    ''' </summary>
    Private Sub ImportaEMP()

        ' Procedura per l'apertura del file EMP in formato ASCII ed alla conversione delle informazioni in esso contenute

        Dim FEMP As System.Windows.Forms.OpenFileDialog

        FEMP = New System.Windows.Forms.OpenFileDialog
        FEMP.FileName = ""

        FEMP.Filter = MsgLoader.GetMsg(1938) + " (emp)|*.emp"

        If FEMP.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            FEMP.Dispose()
            Exit Sub
        End If

        Dim percorso As String

        percorso = FEMP.FileName

        If Not System.IO.File.Exists(percorso) Then
            FEMP.Dispose()
            Exit Sub
        End If

        ' LayerByName returning -1 means the layer is absent, so the question is asked as soon as
        ' any one of the three layers is present.
        If Not LayerByName(MsgLoader.GetMsg(1939), False) = -1 Or Not LayerByName(MsgLoader.GetMsg(1940), False) = -1 Or Not LayerByName(MsgLoader.GetMsg(1941), False) = -1 Then
            If MessageBox.Show(MsgLoader.GetMsg(1942), MsgLoader.GetMsg(1943), System.Windows.Forms.MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ' Arguments after the prefix ask for a full import: booklet id 0, post-processing
                ' on and Pregeo references kept.
                ImportaFileEMP(percorso, PrefissoPuntoEDM(), False, 0, False)
            Else
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ImportaFileEMP(percorso, "", False, 0, False)
            End If
        Else
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ImportaFileEMP(percorso, "", False, 0, False)
        End If

        ' The wait cursor set in each branch is restored here, after the import returns.
        System.Windows.Forms.Cursor.Current = Cursors.Default

        FEMP.Dispose()

    End Sub

    ''' <summary>
    ''' Delegates the parsing to InOutData.ImportaFileEMP, then refreshes the drawing. NoElab = True
    ''' skips recalculating contours, the Zoom All command and the project index update. The layer
    ''' list is refreshed whenever idLib is not -1.
    ''' </summary>
    Private Sub ImportaFileEMP(ByVal FileEMP As String, ByVal Pref As String, ByVal NoElab As Boolean, ByVal idLib As Short, ByVal NoRifPregeo As Boolean)

        Dim Liv As New InOutData

        Liv.ImportaFileEMP(FileEMP, Pref, idLib, NoRifPregeo)

        ' The test reads idLib after the import call, so a value of -1 at this point suppresses
        ' every refresh step below.
        If idLib <> -1 Then
            ' Libretto riconosciuto e importato correttamente
            If Not NoElab Then
                ' Ricalcolo tutti i contorni attivi
                ElaboraTuttiContorni()
                ' Invio il comando Zoom All
                InviaComando(MsgLoader.GetMsg(1088), True)
                ' Aggiorno l'indice e le eventuali tabelle
                AggiornaAutoGestioneProgetto()
            End If
            ' Aggiorno la lista dei grafici per far comparire gli oggetti
            PopolaListaLayer()
        End If

    End Sub

    ''' <summary>
    ''' Single-pick command. In step 1 the user picks a point, and when its name starts with "PF"
    ''' the web monograph for that name is requested through PregeoCls, using the resource folder
    ''' and the address kept in the application settings. Nothing happens unless VarCmdS is 1.
    ''' </summary>
    Private Sub MonografiePF(ByVal StriCmd As String)

        Dim CDoc As CubeDoc.CubeDocument
        CDoc = getActiveDocument()
        CDoc.GetLayers()

        Dim PTopo As CubePuntiTopo

        PTopo = CDoc.GetPuntiTopo()

        Dim Index As Integer
        Dim P0 As CubeDoc.Types.co3d
        Dim MouseButt As Short

        If VarCmdS = 1 Then

            If SelezionaSingoloPuntoTopo(StriCmd, P0, MouseButt, Index) Then
                ' An index of 0 or less means no point was hit; indices start at 1.
                If Index > 0 Then
                    Dim pt As CubeDoc.CubePuntoTopo
                    pt = PTopo.PointByIndex(Index)

                    If pt.Nome.StartsWith("PF") Then
                        Dim Pregeo As PregeoCls
                        Pregeo = New PregeoCls
                        Pregeo.ThoposDirRes = ThpResDir
                        Pregeo.MonografiaWEB(pt.Nome, My.Settings.StriPFWeb)
                    Else
                        MessageBox.Show("Selezionare un Punto Fiduciale", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the archived-measurements tool as a modal dialog; it receives the temporary and
    ''' resource folders and returns only when the user closes it.
    ''' </summary>
    Private Sub GestioneArchiviMisurate()
        ' Il comando avvia una serie di controlli presenti nei punti fiduciali di una istruzione geodetica

        Dim Pregeo As Pregeo1060.frmMisurateWeb
        Pregeo = New Pregeo1060.frmMisurateWeb
        Pregeo.ThoposTempDir = ThpTempDir
        Pregeo.ThoposResDir = ThpResDir
        Pregeo.ShowDialog()

    End Sub

    ''' <summary>
    ''' Two-pick command that compares the planar distance between two surveyed PFs with the
    ''' distances recorded in an archive file under ThpResDir\misurate. Each matching record goes
    ''' into the report listmis.prt, followed by the average of those records, and the report is
    ''' then shown in the editor. Step 1 stores the first index and moves VarCmdS to 2. Step 2
    ''' stores the second index, asks for the archive, writes the report and sets VarCmdS back to 1.
    ''' </summary>
    Private Sub ConfrontaDistPFMisurate(ByVal StriCmd As String)
        ' Comparo le misure rilevate con le misurate di archivio

        ' Elenco misurate ThpResDir + "\misurate"

        Dim CDoc As CubeDoc.CubeDocument
        CDoc = getActiveDocument()
        CDoc.GetLayers()

        Dim PT As CubePuntiTopo

        PT = CDoc.GetPuntiTopo()

        Dim Index As Integer
        Dim P0 As CubeDoc.Types.co3d
        Dim MouseButt As Short

        If VarCmdS = 1 Then

            If SelezionaSingoloPuntoTopo(StriCmd, P0, MouseButt, Index) Then
                If Index > 0 Then
                    Dim ptt As CubeDoc.CubePuntoTopo
                    ptt = PT.PointByIndex(Index)

                    ' Leaving without changing VarCmdS lets the user pick again for the same step.
                    If ptt.Nome.StartsWith("PF") = False Then
                        MessageBox.Show("Selezionare un punto fiduciale!", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' The first pick is kept in LocalVarInteger(0) because the point object is not
                    ' kept between calls; step 2 reads it back by index.
                    P1Click = ptt.Pos
                    LocalVarInteger(0) = Index
                    VarCmdS = 2

                    LblIstruz.Text = "Secondo PF ({tab}ella)"
                    VarCmdOpDef = MsgLoader.GetMsg(1070)

                End If
            End If

        ElseIf VarCmdS = 2 Then

            If SelezionaSingoloPuntoTopo(StriCmd, P0, MouseButt, Index) Then
                If Index > 0 Then
                    Dim ptt As CubeDoc.CubePuntoTopo
                    ptt = PT.PointByIndex(Index)

                    If ptt.Nome.StartsWith("PF") = False Then
                        MessageBox.Show("Selezionare un punto fiduciale!", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    LocalVarInteger(1) = Index

                    ' If the options dialog returns False nothing below runs and VarCmdS stays 2,
                    ' so the next pick is again treated as the second PF.
                    If OpzioniDiCalcolo(1, "Distanza PF con Misurate", "Seleziona l'archivio delle misurate", 0, Nothing) Then

                        Dim fileX As String

                        ' Exactly one archive must be selected; otherwise the command restarts
                        ' from the first PF.
                        If frm_OpCalc.ListDis.SelectedItems.Count = 1 Then
                            fileX = ThpResDir + "\misurate\" + frm_OpCalc.ListDis.SelectedItems(0).Text
                        Else
                            MessageBox.Show("Seleziona l'archivio delle misurate da utilizzare per il confronto", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            frm_OpCalc.Close()
                            frm_OpCalc.Dispose()
                            VarCmdS = 1

                            LblIstruz.Text = "Primo PF ({tab}ella)"
                            VarCmdOpDef = MsgLoader.GetMsg(1070)

                            Exit Sub
                        End If

                        Me.Cursor = Cursors.WaitCursor

                        frm_OpCalc.Close()
                        frm_OpCalc.Dispose()

                        Dim RF As System.IO.StreamReader
                        Dim WF As System.IO.StreamWriter

                        Dim Riga As String
                        Dim codicePF01 As String, codicePF02 As String, codice As String
                        Dim codiceLib As String, codicePF As String, ric As String, anno As String, app As String
                        Dim comune01 As String, comune02 As String

                        Dim DistMis As Single, DistMisR As Single, DistMisT As Double
                        Dim NumMisT As Short

                        ' The archive is read line by line with fixed column positions, and the
                        ' report is rewritten from scratch each run.
                        RF = New System.IO.StreamReader(fileX)

                        WF = New System.IO.StreamWriter(ThpTempDir + "\listmis.prt")

                        codicePF01 = ""
                        codicePF02 = ""

                        Dim pt1 As CubeDoc.CubePuntoTopo

                        pt1 = PT.PointByIndex(LocalVarInteger(0))

                        Riga = pt1.Nome

                        estrai("/", Riga)

                        codice = StrEstr(2)

                        Dim pt2 As CubeDoc.CubePuntoTopo

                        pt2 = PT.PointByIndex(LocalVarInteger(1))

                        Riga = pt2.Nome

                        estrai("/", Riga)

                        codice = StrEstr(2)

                        ' Only x and y enter the distance, so it is the horizontal distance; the
                        ' height difference is reported separately as z1 - z2.
                        DistMis = System.Math.Sqrt((pt1.Pos.x - pt2.Pos.x) ^ 2 + (pt1.Pos.y - pt2.Pos.y) ^ 2)

                        ' The report starts with a page size of 210 by 297 and four margin values,
                        ' written one per line, before the formatted text rows.
                        WF.WriteLine("PAGESIZE")
                        WF.WriteLine("210")
                        WF.WriteLine("297")

                        WF.WriteLine("PAGEMARGIN")
                        WF.WriteLine("15")
                        WF.WriteLine("15")
                        WF.WriteLine("10")
                        WF.WriteLine("15")

                        ' Scrittura monografia

                        FormattedText(WF, "DISTANZA TRA 2 PF RICAVATA DALLE MISURATE", "Verdana", 16, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 2)
                        EmpityRow(WF, 16)

                        FormattedText(WF, "Distanza tra " + pt1.Nome + " e " + pt2.Nome, "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                        FormattedText(WF, "Misurata nel rilievo attuale :", "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                        FormattedText(WF, "   Ridotta = " + MyOutFormat(DistMis, dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                        FormattedText(WF, "   Dislivello = " + MyOutFormat(pt1.Pos.z - pt2.Pos.z, dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                        EmpityRow(WF, 10)

                        NumMisT = 0
                        DistMisT = 0

                        ' Record layout, 1-based columns: comune A 1-5, year A 7-10, booklet digit
                        ' A 12, PF number A 14-17, comune B 19-23, year B 25-28, booklet digit B
                        ' 30, PF number B 32-35, year presented 37-40, protocol 41-50, distance
                        ' 51-64, sqm from 65 on.
                        While RF.EndOfStream = False
                            Riga = RF.ReadLine()

                            codice = Trim(Mid(Riga, 14, 4))
                            ric = Trim(Mid(Riga, 32, 4))

                            anno = Trim(Mid(Riga, 7, 4))
                            app = Trim(Mid(Riga, 25, 4))

                            codiceLib = Trim(Mid(Riga, 12, 1))
                            codicePF = Trim(Mid(Riga, 30, 1))

                            ' An empty booklet digit becomes "0", so it always adds exactly one
                            ' character to the rebuilt name.
                            If codiceLib = "" Then codiceLib = "0"
                            If codicePF = "" Then codicePF = "0"

                            comune01 = Trim(Mid(Riga, 1, 5))
                            comune02 = Trim(Mid(Riga, 19, 5))

                            ' The PF number is padded to two digits: "7" gives "PF07/" and "12"
                            ' gives "PF12/".
                            If Len(codice) = 1 Then
                                codicePF01 = "PF" + "0" + codice + "/"
                            End If
                            If Len(codice) = 2 Then
                                codicePF01 = "PF" + codice + "/"
                            End If

                            ' The year is padded to three characters and the booklet digit
                            ' appended. Example: "45" with digit "" gives "0450". A four-digit
                            ' value starting with 10, 11 or 12 becomes A, B or C plus its last two
                            ' digits: "1023" with digit "1" gives "A231".
                            If Len(anno) = 1 Then
                                anno = "00" + anno + codiceLib
                            ElseIf Len(anno) = 2 Then
                                anno = "0" + anno + codiceLib
                            ElseIf Len(anno) = 3 Then
                                anno = anno + codiceLib
                            ElseIf Len(anno) = 4 Then
                                'HO UN ID LIBR A DUE CIFRE
                                If Strings.Left(anno, 2) = "10" Then
                                    anno = "A" + Mid(anno, 3) + codiceLib

                                End If
                                If Strings.Left(anno, 2) = "11" Then
                                    anno = "B" + Mid(anno, 3) + codiceLib

                                End If
                                If Strings.Left(anno, 2) = "12" Then
                                    anno = "C" + Mid(anno, 3) + codiceLib

                                End If
                            End If

                            ' The finished name looks like "PF07/0450/A123", the same form as the
                            ' point names in the survey, so it can be compared with them directly.
                            codicePF01 += anno + "/" + comune01

                            If Len(ric) = 1 Then
                                codicePF02 = "PF" + "0" + ric + "/"
                            End If
                            If Len(ric) = 2 Then
                                codicePF02 = "PF" + ric + "/"
                            End If

                            If Len(app) = 1 Then
                                app = "00" + app + codicePF
                            ElseIf Len(app) = 2 Then
                                app = "0" + app + codicePF
                            ElseIf Len(app) = 3 Then
                                app = app + codicePF
                            ElseIf Len(app) = 4 Then
                                'HO UN ID LIBR A DUE CIFRE
                                If Strings.Left(app, 2) = "10" Then
                                    app = "A" + Mid(app, 3) + codicePF

                                End If
                                If Strings.Left(app, 2) = "11" Then
                                    app = "B" + Mid(app, 3) + codicePF

                                End If
                                If Strings.Left(app, 2) = "12" Then
                                    app = "C" + Mid(app, 3) + codicePF

                                End If
                            End If

                            codicePF02 += app + "/" + comune02

                            ' And binds tighter than Or here, so a record matches when its two PFs
                            ' equal the picked pair in either order.
                            If codicePF01 = pt1.Nome And codicePF02 = pt2.Nome Or codicePF01 = pt2.Nome And codicePF02 = pt1.Nome Then

                                NumMisT += 1
                                ' StrEstr is reused as scratch space for the fields of the
                                ' matching record; ReDim discards what estrai left in it.
                                ReDim StrEstr(4)
                                StrEstr(1) = Trim(Mid(Riga, 51, 14))
                                StrEstr(2) = Trim(Mid(Riga, 65))
                                StrEstr(3) = Trim(Mid(Riga, 37, 4))
                                StrEstr(4) = Trim(Mid(Riga, 41, 10))

                                ' Val reads the distance with a dot as decimal separator and gives
                                ' 0 for text it cannot parse.
                                DistMisR = Val(StrEstr(1))

                                DistMisT += DistMisR

                                FormattedText(WF, "Corrispondenza num. " + Trim(Str(NumMisT)), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                                FormattedText(WF, "   Libretto con protocollo " + StrEstr(4), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                                FormattedText(WF, "   Presentato nell'anno " + StrEstr(3), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                                FormattedText(WF, "   Distanza misurata " + StrEstr(1), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                                FormattedText(WF, "   Sqm = " + StrEstr(2), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)


                                ' The per-record difference is archive minus survey. Example:
                                ' archive 125.43 and survey 125.18 give 0.25, which is above 0.2
                                ' and adds the red warning line.
                                FormattedText(WF, "   Differenza = " + MyOutFormat(DistMisR - DistMis, dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                                If Math.Abs(DistMisR - DistMis) > 0.2 Then
                                    FormattedText(WF, "     ATTENZIONE: Differenza oltre i 20 cm", "Courier New", 10, "&HFF000000", "&HFFFF0000", 0, 0, 0, 1)
                                End If
                                FormattedText(WF, "=========================================", "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                            End If

                        End While

                        If NumMisT > 0 Then
                            ' The average is taken only when at least one record matched, which
                            ' avoids dividing by zero. Note that this final difference is survey
                            ' minus average, the opposite sign to the per-record rows. Example:
                            ' 100.10 and 100.30 average to 100.20, and a survey value of 100.05
                            ' gives -0.15.
                            DistMisT /= NumMisT
                            FormattedText(WF, "Media delle distanze trovate = " + MyOutFormat(DistMisT, dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                            FormattedText(WF, "Differenza tra misura rilevata e la media calcolata = " + MyOutFormat(DistMis - DistMisT, dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                            FormattedText(WF, "=========================================", "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                        Else
                            FormattedText(WF, "Nessuna corrispondenza trovata", "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                            FormattedText(WF, "=========================================", "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
                        End If

                        ' Both streams are closed before the editor opens the report, so the
                        ' editor reads the complete file.
                        WF.Close()
                        WF.Dispose()

                        RF.Close()
                        RF.Dispose()

                        Me.Cursor = Cursors.Default

                        Using FW As ThEditor.ShowEditor = New ThEditor.ShowEditor
                            FW.VisualizzaEditor(ThpTempDir + "\listmis.prt", 2, New System.Drawing.Point, 0, 0)
                        End Using

                        ' Returns the command to its first step so the next pick starts a new
                        ' comparison.
                        VarCmdS = 1

                        LblIstruz.Text = "Primo PF ({tab}ella)"
                        VarCmdOpDef = MsgLoader.GetMsg(1070)

                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Two-pick command that compares the surveyed horizontal distance and height difference of two
    ''' different PFs with those computed from archived TAF coordinates. The archive lookup uses
    ''' ArchPunti.GestArch with the resource folder. After a valid second pick the result or error
    ''' is shown, and VarCmdS is reset to 1 whatever the outcome.
    ''' </summary>
    Private Sub ConforntaDistPFTAF(ByVal StriCmd As String)

        Dim CDoc As CubeDoc.CubeDocument
        CDoc = getActiveDocument()
        CDoc.GetLayers()

        Dim PT As CubePuntiTopo

        PT = CDoc.GetPuntiTopo()

        Dim Index As Integer
        Dim P0 As CubeDoc.Types.co3d
        Dim MouseButt As Short

        If VarCmdS = 1 Then

            If SelezionaSingoloPuntoTopo(StriCmd, P0, MouseButt, Index) Then
                If Index > 0 Then
                    Dim ptt As CubeDoc.CubePuntoTopo
                    ptt = PT.PointByIndex(Index)

                    If ptt.Nome.StartsWith("PF") = False Then
                        MessageBox.Show("Selezionare un punto fiduciale!", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    P1Click = ptt.Pos
                    LocalVarInteger(0) = Index
                    VarCmdS = 2

                    LblIstruz.Text = "Secondo PF ({tab}ella)"
                    VarCmdOpDef = MsgLoader.GetMsg(1070)

                End If
            End If

        ElseIf VarCmdS = 2 Then

            If SelezionaSingoloPuntoTopo(StriCmd, P0, MouseButt, Index) Then
                If Index > 0 Then

                    Dim ptt As CubeDoc.CubePuntoTopo
                    ptt = PT.PointByIndex(Index)

                    If ptt.Nome.StartsWith("PF") = False Then
                        MessageBox.Show("Selezionare un punto fiduciale!", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' Picking the first point again is rejected and the command stays on step 2.
                    If LocalVarInteger(0) = Index Then
                        MessageBox.Show("Selezionare un punto diverso dal primo!", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    LocalVarInteger(1) = Index

                    Dim GestArch As ArchPunti.GestArch
                    GestArch = New ArchPunti.GestArch

                    Dim PuntiArchiv(1) As CubeDoc.Types.co3d

                    Dim Desc(1) As String

                    GestArch.ThpResDir = ThpResDir

                    Desc(0) = ""
                    Desc(1) = ""

                    Dim NomePF As String
                    Dim DistMis As Double, DistTale As Double

                    Dim pt1 As CubeDoc.CubePuntoTopo

                    pt1 = PT.PointByIndex(LocalVarInteger(0))

                    ' The text after the last "/" is used as the comune code for the lookup. With
                    ' no "/" LastIndexOf gives -1, so the whole name is used. The code is empty
                    ' only when the name ends with "/".
                    NomePF = pt1.Nome.Substring(pt1.Nome.LastIndexOf("/") + 1)

                    If NomePF <> "" Then
                        ' RicavaCoordPunto fills the x, y, z and description of the archived point
                        ' and returns False when it cannot find it. The second lookup runs only
                        ' after the first succeeds.
                        If GestArch.RicavaCoordPunto(pt1.Nome, NomePF, PuntiArchiv(0).x, PuntiArchiv(0).y, PuntiArchiv(0).z, Desc(0)) Then

                            NomePF = ptt.Nome.Substring(ptt.Nome.LastIndexOf("/") + 1)

                            If NomePF <> "" Then
                                If GestArch.RicavaCoordPunto(ptt.Nome, NomePF, PuntiArchiv(1).x, PuntiArchiv(1).y, PuntiArchiv(1).z, Desc(1)) Then

                                    ' Both distances use x and y only, so they compare horizontal
                                    ' distances.
                                    DistMis = System.Math.Sqrt((ptt.Pos.x - pt1.Pos.x) ^ 2 + (ptt.Pos.y - pt1.Pos.y) ^ 2)

                                    DistTale = System.Math.Sqrt((PuntiArchiv(0).x - PuntiArchiv(1).x) ^ 2 + (PuntiArchiv(0).y - PuntiArchiv(1).y) ^ 2)

                                    NomePF = "Distanza tra " + pt1.Nome + " e " + ptt.Nome
                                    NomePF += vbCrLf + "Distanza misurata = " + MyOutFormat(DistMis, dec_mis, 0)
                                    NomePF += vbCrLf + "Distanza ricavata da TAF = " + MyOutFormat(DistTale, dec_mis, 0)
                                    ' The difference here is survey minus archive. Example: 250.30
                                    ' surveyed against 250.12 from TAF gives 0.18.
                                    NomePF += vbCrLf + "Differenza = " + MyOutFormat(DistMis - DistTale, dec_mis, 0)

                                    NomePF += vbCrLf + "Dislivello misurato = " + MyOutFormat(pt1.Pos.z - ptt.Pos.z, dec_mis, 0)
                                    NomePF += vbCrLf + "Dislivello da TAF = " + MyOutFormat(PuntiArchiv(0).z - PuntiArchiv(1).z, dec_mis, 0)

                                    MessageBox.Show(NomePF, "Distanza tra PF con TAF", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    LblIstruz.Visible = False
                                    LblIstruz.Text = NomePF
                                Else
                                    MessageBox.Show("In archivio non trovo le coordinate del secondo PF", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End If
                            Else
                                MessageBox.Show("Nome del secondo PF non valido. Il nome deve essere comprensivo del codice Comune", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                        Else
                            MessageBox.Show("In archivio non trovo le coordinate del primo PF", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Else
                        MessageBox.Show("Nome del primo PF non valido. Il nome deve essere comprensivo del codice Comune", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                    ' Reached after every outcome of the second pick, so the prompt and step
                    ' counter are restored even after a failed lookup.
                    GestArch = Nothing

                    VarCmdS = 1
                    LblIstruz.Text = "Primo PF ({tab}ella)"
                    VarCmdOpDef = MsgLoader.GetMsg(1070)
                    LblIstruz.Visible = True

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens dittaedm.tdl from the temporary folder in the viewer, in mode 1, only when FileReady
    ''' accepts the file; otherwise nothing is shown.
    ''' </summary>
    Private Sub VisionaDittaEDM()

        ' Procedura che avvia il visualizzatore per il file TDL che contiene i dati della ditta

        If FileReady(ThpTempDir + "\dittaedm.tdl") Then
            Using FW As ThEditor.ShowEditor = New ThEditor.ShowEditor
                FW.VisualizzaEditor(ThpTempDir + "\dittaedm.tdl", 1, New System.Drawing.Point, 0, 0)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Starts Pregeo or brings it to the front. The install folder and variant come from the
    ''' registry through GetSetting, defaulting to "c:\pregeo" and "NAZ". Flag = 1 additionally
    ''' sends the keystrokes that open the booklet link in the national variant.
    ''' </summary>
    Private Sub AvviaPregeo(Optional ByVal Flag As Short = 0)

        ' Avvio del programma Pregeo per la predisposizione della pratica
        ' Ricevo il flag per determinare se la chiamata parte dal menu pregeo o dalla scheda di pregeo

        Dim PD As String
        PD = GetSetting(ChiaveRegistro, "pregeo", "dir", "c:\pregeo")
        Dim IDpregeo As Short

        Dim TipoPregeo As String

        TipoPregeo = GetSetting(ChiaveRegistro, "pregeo", "tipo", "NAZ")

        ' "RTAA" selects the other executable; "NAZ" and any unknown value fall back to the
        ' national one.
        Select Case TipoPregeo

            Case "NAZ"

                IDpregeo = 1

            Case "RTAA"

                IDpregeo = 2

            Case Else

                IDpregeo = 1

        End Select

        If IDpregeo = 1 Then
            PD += "\exe\pregeo.exe"
        ElseIf IDpregeo = 2 Then
            PD += "\Siag.PGEO.WinForms.exe"
        End If

        ' The full executable path is checked before launching, and the message shows it so the
        ' configured folder can be corrected.
        If Not FileReady(PD) Then
            MessageBox.Show("Pregeo non installato o non trovato nel percorso configurato. (" & PD & ")", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' AppActivate raises ArgumentException when no window titled "Pregeo" is found. Only in
        ' that case is a new process started. If Pregeo is already open it is just brought forward
        ' and no keystrokes are sent.
        Try
            ' Controllo se l'applicazione è già in esecuzione
            AppActivate("Pregeo")

        Catch excA As ArgumentException

            ' Nessuna applicazione trovata

            Try

                Dim myProcess As Process

                myProcess = New Process

                myProcess.StartInfo.FileName = PD
                ' Starting through the shell lets Windows resolve and launch the executable as if
                ' it had been opened from Explorer.
                myProcess.StartInfo.UseShellExecute = True
                myProcess.Start()

                ' The keystrokes go to whichever window has focus, so they rely on Pregeo being in
                ' front after the 500 ms wait. "%p" is Alt+P to open the file menu, and "%mr" is
                ' Alt+M followed by R.
                If IDpregeo = 1 Then

                    ' In attesa che il programma parta

                    Threading.Thread.Sleep(500)

                    ' Apro il menu pratica

                    SendKeys.Send("%p")

                    If Flag = 1 Then
                        Threading.Thread.Sleep(500)

                        ' Collego la maschera libretto
                        SendKeys.Send("%mr")
                    End If
                Else

                End If

                ' Dispose only releases this process object; the started Pregeo keeps running.
                myProcess.Dispose()

            Catch ex As Exception

                MessageBox.Show("Errore inaspettato nell'avvio di Pregeo" & vbCrLf & ex.Message, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        Catch ex As Exception
            ' Catches any failure of AppActivate other than the not-found case.
            MessageBox.Show("Errore inaspettato nell'avvio di Pregeo" & vbCrLf & ex.Message, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

End Class
