' Builds the main ribbon window's startup state. Before the designer controls exist, it picks a
' free numbered temp folder, sets the resource, photo, data and job folders, copies the user files
' listed in initfile.lst, selects the language, reads the per-application strings and restores
' display settings from My.Settings. After InitializeComponent it creates the plan-view drawing
' buffers, hosts the layer, colour, line and thickness combo boxes in tbLayer, moves TabTree into
' tbProject, writes a startup log and the undo index into the temp folder, and loads the symbols.
' The order is fixed: ThpResDir is set before VerificaFileUtente runs, and the document and global
' defaults exist before LayoutByVariabili reads them. A shared Application.Idle handler keeps
' window input in line with the last visible modal dialog and is unhooked when the form is
' disposed.
Imports CubeDoc

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Fifteen slots (0 to 14); the constructor clears 1 to 14 and does not touch slot 0.
    ''' </summary>
    Private Osnap(14) As Boolean
    ''' <summary>
    ''' Nine slots; VariabiliDefault sets slots 1 to 8 and leaves slot 0 at its default value.
    ''' </summary>
    Private PosFincSez(8) As Short
    Private LocalVarDouble(1) As Double
    Private LocalVarSingle(1) As Single
    Private LocalVarInteger(3) As Integer
    Private LocalVarString(2) As String
    Private timeToRedraw As Boolean = False
    Private blinkCount As Integer = 0

    ''' <summary>
    ''' Steps before InitializeComponent use only folders, settings and global state; designer
    ''' controls such as PicCADPianta, ListScale and TabTree are first used after that call.
    ''' </summary>
    Public Sub New()

        CubeDoc.ModuleAppID.appID = CubeDoc.ModuleAppID.appIDEnum.cubelink
        Dim FileSign As String


        ' appID is assigned on the line above, so the first branch runs; Case Else exits the
        ' application for any other value, so FileSign is never left unset further down.
        Select Case CubeDoc.ModuleAppID.appID
            Case CubeDoc.ModuleAppID.appIDEnum.cubelink
                FileSign = "cubelinktmp"
            Case CubeDoc.ModuleAppID.appIDEnum.Cubemanager
                FileSign = "cubemgrtmp"
            Case Else
                Application.Exit()
                Exit Sub
        End Select

        Dim cont As Int16 = 0
        ' Tries folder names with suffix 0, 1, 2 and so on, and stops at the first one that is
        ' missing or holds no files (GetFiles does not count subfolders). Example: if suffixes 0
        ' and 1 hold files and suffix 2 does not exist, ThpTempDir becomes the temp path plus
        ' FileSign plus "2".
        Do
            'crea le cartelle temporanee
            ThpTempDir = System.IO.Path.GetTempPath & FileSign & Convert.ToString(cont).Trim
            If Not System.IO.Directory.Exists(ThpTempDir) OrElse System.IO.Directory.GetFiles(ThpTempDir, "*.*").GetUpperBound(0) < 0 Then Exit Do
            cont += 1
        Loop
        ' CreateDirectory does nothing if the chosen folder already exists and is empty.
        System.IO.Directory.CreateDirectory(ThpTempDir)

        'Cancella le directory temporanee che presentino problemi, compreso thptemp9
        If cont > 10 Then
            'Problema nelle directory delle versioni precedenti, bisogna cancellarle
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath & FileSign & "0") Then System.IO.Directory.Delete(System.IO.Path.GetTempPath & FileSign & "0", True)
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath & FileSign & "1") Then System.IO.Directory.Delete(System.IO.Path.GetTempPath & FileSign & "1", True)
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath & FileSign & "2") Then System.IO.Directory.Delete(System.IO.Path.GetTempPath & FileSign & "2", True)
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath & FileSign & "3") Then System.IO.Directory.Delete(System.IO.Path.GetTempPath & FileSign & "3", True)
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath & FileSign & "4") Then System.IO.Directory.Delete(System.IO.Path.GetTempPath & FileSign & "4", True)
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath & FileSign & "5") Then System.IO.Directory.Delete(System.IO.Path.GetTempPath & FileSign & "5", True)
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath & FileSign & "6") Then System.IO.Directory.Delete(System.IO.Path.GetTempPath & FileSign & "6", True)
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath & FileSign & "7") Then System.IO.Directory.Delete(System.IO.Path.GetTempPath & FileSign & "7", True)
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath & FileSign & "8") Then System.IO.Directory.Delete(System.IO.Path.GetTempPath & FileSign & "8", True)
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath & FileSign & "9") Then System.IO.Directory.Delete(System.IO.Path.GetTempPath & FileSign & "9", True)
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath & FileSign & "10") Then System.IO.Directory.Delete(System.IO.Path.GetTempPath & FileSign & "10", True)
            ' After suffixes 0 to 10 are deleted, the suffix-0 folder is recreated empty and used,
            ' so a run that found eleven or more occupied folders falls back to suffix 0.
            ThpTempDir = System.IO.Path.GetTempPath & FileSign & "0"
            System.IO.Directory.CreateDirectory(ThpTempDir)
        End If

        ' ThpResDir must be set here because VerificaFileUtente creates this folder and copies
        ' files into it. The path has no trailing separator, so any relative entry appended to it
        ' needs to begin with one.
        ThpResDir = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Obsato\Cube-link"

        ' Folder names are appended straight to GetDataFolder() with no separator in between.
        CartellaFoto = GetDataFolder() & "Photos"
        CartellaDB = GetDataFolder() & "Data"

        If Not System.IO.Directory.Exists(CartellaFoto) Then
            System.IO.Directory.CreateDirectory(CartellaFoto)
        End If
        If Not System.IO.Directory.Exists(CartellaDB) Then
            System.IO.Directory.CreateDirectory(CartellaDB)
        End If

        CartellaLavoroAttuale = My.Settings.CartellaLavoroAttuale
        ' An empty saved setting falls back to a Jobs folder under the data folder. Any failure
        ' while creating that folder is swallowed, which leaves CartellaLavoroAttuale set even if
        ' the folder does not exist.
        If CartellaLavoroAttuale = "" Then
            CartellaLavoroAttuale = GetDataFolder() & "Jobs\"
            Try
                If Not System.IO.Directory.Exists(CartellaLavoroAttuale) Then
                    System.IO.Directory.CreateDirectory(CartellaLavoroAttuale)
                End If
            Catch ex As Exception

            End Try
        End If


        ' The language is selected before any GetMsg lookup below, including the product name, the
        ' registry key and the file-extension strings.
        SelectLanguage(checkLanguage)

        ' Same switch on appID as above. The product name, registry key and the three extensions
        ' come from different message numbers for each application, and the key is stored in both
        ' ChiaveRegistro and ChiaveRegistroN.
        Select Case CubeDoc.ModuleAppID.appID
            Case CubeDoc.ModuleAppID.appIDEnum.cubelink

                NomeProdotto = GetMsg(425)
                ChiaveRegistro = GetMsg(657)
                ChiaveRegistroN = GetMsg(657)
                fileExtens = GetMsg(1357)
                templateExtens = GetMsg(1358)
                backupExtens = GetMsg(1359)
            Case CubeDoc.ModuleAppID.appIDEnum.Cubemanager

                NomeProdotto = GetMsg(656)
                ChiaveRegistro = GetMsg(658)
                ChiaveRegistroN = GetMsg(658)
                fileExtens = GetMsg(2460)
                templateExtens = GetMsg(2461)
                backupExtens = GetMsg(2462)

            Case Else
                Application.Exit()
                Exit Sub
        End Select

        AggiornaModuli()


        ' The forced ribbon height is written to disk by the My.Settings.Save call after ThpCAD is
        ' created.
        My.Settings.RibbonHeight = 145

        fCAD = New ThpCAD

        My.Settings.Save()

        ' Order matters here: user files are copied first, VariabiliDiPartenza then creates the
        ' document and empty arrays, and VariabiliDefault sets the view, dimensioning and grid
        ' defaults that LayoutByVariabili reads later.
        VerificaFileUtente()
        VariabiliDiPartenza()
        VariabiliDefault()
        ImpostDis(1) = -1
        ImpostDis(2) = -1
        ImpostDis(3) = -1
        'Inizializzazione delle variabili dell'OSNAP
        SnapOggetto = True
        ' Visual Basic names are case-insensitive, so Cont is the same Int16 local used for the
        ' temp-folder probe. The loop clears indices 1 to 14 only.
        For Cont = 1 To Osnap.GetUpperBound(0)
            Osnap(Cont) = False
        Next

        My.Settings.Limiti3DCalc = False
        Teta = My.Settings.teta
        ' Settings that are zero or negative get fallbacks: Teta becomes 0.0001, dim_sa 7,
        ' DimSimbOsnap 14 and DimFontTB 9.75. DimFontTB then sets the font and width of the
        ' toolbar combo boxes below.
        If Teta <= 0 Then Teta = 0.0001
        dec_mis = My.Settings.dec_mis
        dec_coord = My.Settings.dec_coord
        dec_ang = My.Settings.dec_ang
        dec_scarti = My.Settings.dec_scarti
        dec_coordScreen = My.Settings.dec_coordScreen
        dec_quotaScreen = My.Settings.dec_quotaScreen
        dec_quota = My.Settings.dec_quota
        dec_angSessag = My.Settings.dec_angSessag
        dim_sa = My.Settings.dim_sa
        If dim_sa <= 0 Then dim_sa = 7
        DimSimbOsnap = My.Settings.dimSimbSnap
        If DimSimbOsnap <= 0 Then DimSimbOsnap = 14
        SfondoGrafica = My.Settings.SfondoGrafica
        FattZoom = My.Settings.FattZoom
        DimCursore = My.Settings.DimCursore
        InfoCursore = My.Settings.InfoCursore
        ZoomRasON = My.Settings.ZoomRasON
        Ras3D_ON = My.Settings.Ras3D_ON
        DimFontTB = My.Settings.DimFontTB
        If DimFontTB <= 0 Then DimFontTB = 9.75
        TabletMode = My.Settings.TabletMode
        FD_IntGPS = My.Settings.FD_IntGPS
        H_AntRic = My.Settings.H_AntRic

        'apertura dell'indice files per le operazioni di Undo
        MemUndo = New System.IO.BinaryWriter(System.IO.File.Open(ThpTempDir & "\thundo1.tmp", System.IO.FileMode.Create))
        'memorizza l'indice 0 del file fisico nella testa di lettura delle indicazioni sullo storico delle modifiche
        MemUndo.Write(Convert.ToInt16(0))
        ' FileMode.Create truncates any index left in a reused temp folder, so each start leaves a
        ' file that holds only a two-byte Int16 zero.
        MemUndo.Close()

        ' The colour table is loaded before InitializeComponent and before
        ' ColorTable(SfondoGrafica) is read for the backgrounds of both picture boxes.
        AppShared.GlobalColorTable.GlobalColorTable.LoadColorTableFromFile(SfondoGrafica)


        InitializeComponent()

        RibbonButtonVideo.Visible = False
        RibbonButtonVideo.SmallImage = Nothing

        ' Removes the page at index 1 of TabTree before the tree is moved into tbProject.
        TabTree.TabPages.RemoveAt(1)


        ' Entries are added in this order, so index 2, which is selected further down, is 1:200.
        ListScale.Items.Add("1:50")
        ListScale.Items.Add("1:100")
        ListScale.Items.Add("1:200")
        ListScale.Items.Add("1:400")
        ListScale.Items.Add("1:500")
        ListScale.Items.Add("1:1000")
        ListScale.Items.Add("1:1500")
        ListScale.Items.Add("1:2000")
        ListScale.Items.Add("1:2500")
        ListScale.Items.Add("1:3000")
        ListScale.Items.Add("1:5000")
        ListScale.Items.Add("1:10000")
        ListScale.Items.Add("1:15000")
        ListScale.Items.Add("1:20000")
        ListScale.Items.Add("1:25000")
        ListScale.Items.Add("1:50000")
        ListScale.Items.Add("1:100000")

        ' Carica il Cursore Standard
        PicCADPianta.Cursor = New Cursor(New System.IO.MemoryStream(My.Resources.sel_norm))

        'assegna il colore di fondo all'immagine
        PicCADPianta.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(SfondoGrafica)
        PicCAD3D.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(SfondoGrafica)

        'crea il buffer grafico per la visualizzazione in pianta
        Dim gPianta As Graphics = PicCADPianta.CreateGraphics
        ' Both bitmaps take the picture box's size at this point and use gPianta for resolution.
        ' gPianta is needed only to create them and is disposed once both exist.
        BufferBitmapPianta = New Bitmap(PicCADPianta.Size.Width, PicCADPianta.Size.Height, gPianta)
        BufferGraphicPianta = Graphics.FromImage(BufferBitmapPianta)
        SetGDIPerformance(BufferGraphicPianta, 0)

        'cancella il buffer grafico in pianta
        BufferGraphicPianta.Clear(PicCADPianta.BackColor)
        BufferBitmapTemp = New Bitmap(PicCADPianta.Size.Width, PicCADPianta.Size.Height, gPianta)
        gPianta.Dispose()
        If BufferBitmapPianta IsNot Nothing Then BufferGraphicPianta.DrawImage(BufferBitmapPianta, 0, 0)

        ' FattScreen takes the smaller of the two axis ratios, so the extent fits in both
        ' directions with a 10-pixel margin. VariabiliDefault sets spans of 20 on each axis; if
        ' FinX were 810 and FinY 610, the ratios would be 40 and 30, the first branch would run
        ' and FattScreen would be 30.
        If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
            FattScreen = (FinY - 10) / (MaxY - MinY)
        Else
            FattScreen = (FinX - 10) / (MaxX - MinX)
        End If

        'aggiunge il combo box per i layers
        ListLayer = New ComboBox
        ListLayer.Font = New System.Drawing.Font("Arial", DimFontTB, System.Drawing.FontStyle.Regular)
        ' Widths grow with the toolbar font and are converted to integer pixels. With DimFontTB at
        ' 9.75, the layer box gets 25 × 9.75 = 243.75, rounded to 244; the colour and thickness
        ' boxes get 126.75, rounded to 127; the line box gets 141.375, rounded to 141.
        ListLayer.Width = 25 * DimFontTB
        ListLayer.DropDownStyle = ComboBoxStyle.DropDownList
        ' The layer and colour boxes are owner-drawn, so their items appear only through the
        ' DrawItem handlers attached below; the line and thickness boxes use standard drawing.
        ListLayer.DrawMode = DrawMode.OwnerDrawVariable
        ListLayer.FlatStyle = FlatStyle.Popup
        ' Each combo box is wrapped in a ToolStripControlHost so it can sit in tbLayer, and they
        ' are added in the order layer, colour, line, thickness.
        tbLayer.Items.Add(New ToolStripControlHost(ListLayer))
        AddHandler ListLayer.SelectedIndexChanged, AddressOf ListLayer_SelectedIndexChanged
        AddHandler ListLayer.DrawItem, AddressOf ListLayer_DrawItem

        'aggiunge il combo box per i colori
        ListColor = New ComboBox
        ListColor.Font = New System.Drawing.Font("Arial", DimFontTB, System.Drawing.FontStyle.Regular)
        ListColor.Width = 13 * DimFontTB
        ListColor.DropDownStyle = ComboBoxStyle.DropDownList
        ListColor.DrawMode = DrawMode.OwnerDrawVariable
        ListColor.FlatStyle = FlatStyle.Popup
        tbLayer.Items.Add(New ToolStripControlHost(ListColor))
        AddHandler ListColor.SelectedIndexChanged, AddressOf ListColor_SelectedIndexChanged
        AddHandler ListColor.DrawItem, AddressOf ListColor_DrawItem

        'aggiunge il combo box per le linee
        ListLine = New ComboBox
        ListLine.Font = New System.Drawing.Font("Courier New", DimFontTB, System.Drawing.FontStyle.Regular)
        ListLine.Width = 14.5 * DimFontTB
        ListLine.DropDownStyle = ComboBoxStyle.DropDownList
        ListLine.FlatStyle = FlatStyle.Popup
        tbLayer.Items.Add(New ToolStripControlHost(ListLine))
        AddHandler ListLine.SelectedIndexChanged, AddressOf ListLine_SelectedIndexChanged

        'aggiunge il combo box per gli spessori
        ListSpess = New ComboBox
        ListSpess.Font = New System.Drawing.Font("Arial", DimFontTB, System.Drawing.FontStyle.Regular)
        ListSpess.Width = 13 * DimFontTB
        ListSpess.DropDownStyle = ComboBoxStyle.DropDownList
        ListSpess.FlatStyle = FlatStyle.Popup
        tbLayer.Items.Add(New ToolStripControlHost(ListSpess))
        AddHandler ListSpess.SelectedIndexChanged, AddressOf ListSpess_SelectedIndexChanged

        ' TabTree lascia il pannello della pianta e torna alla larghezza del designer (220): sotto Mono
        ' la scala del font lo allarga col pannello, e il Dock qui sotto lo riempirebbe; il pannello
        ' del progetto coprirebbe la pianta.
        ToolStripContainer1.ContentPanel.Controls.Remove(TabTree)
        TabTree.Width = 220
        ' Mono misura la riga comando vuota larga 0 (dal testo): resta larga come nel designer
        RigaComando.TextBox.MinimumSize = New Size(250, 0)
        tbProject.Items.Add(New ToolStripControlHost(TabTree))
        TabTree.Dock = DockStyle.Fill
        ' The four lists are filled after their SelectedIndexChanged handlers are attached, so any
        ' selection change made while filling reaches those handlers.
        PopolaListaLayer()
        PopolaListaLinee()
        PopolaListaColori()
        PopolaListaSpessori()
        ' NoRegenGr is set to True only while ListScale gets its first index and is cleared right
        ' after, so any code that reads it during that change sees it as True.
        NoRegenGr = True
        ListScale.SelectedIndex = 2
        NoRegenGr = False
        tbProject.Stretch = True
        TbBarraComando.Stretch = True
        TreeProject.ImageList = ImageList
        ThpFinCAD = CAD_PIANTA
        ' The plan container fills the form and is brought in front of the 3D container, which is
        ' undocked, so the plan view is what shows at startup.
        PicCADPiantaCont.Dock = DockStyle.Fill
        PicCAD3DCont.Dock = DockStyle.None
        PicCADPiantaCont.BringToFront()
        LayoutFin = 1
        Me.Text = GetMsg(430)
        ' This runs after VariabiliDefault and after SnapOggetto is set to True, so at startup
        ' only LblOsnap is highlighted; the ortho, polar, thickness and parametric labels keep
        ' normal colours.
        LayoutByVariabili()

        If My.Settings.IntelliList Then
            TimerIntelliList.Enabled = True
        Else
            TimerIntelliList.Enabled = False
        End If

        'scrive la quota in BarraStato
        LblElev.Text = GetMsg(236) & MyOutFormat(Elevazione, dec_coord, 0)

        'crea il file di log con l'apertura dell'applicazione e lo salva nella cartella temporanea
        Dim LogName As String = ThpTempDir & "\" & GetMsg(1400) & ".txt"
        ' The log is opened with Encoding.Default and with append off, so it replaces any log of
        ' the same name left in a reused temp folder.
        Dim wr As New System.IO.StreamWriter(LogName, False, System.Text.Encoding.Default)
        wr.WriteLine("*************************************")
        wr.WriteLine(NomeProdotto & " ver. " & getVersion())
        wr.WriteLine("Copyright(c) 2017 - Obsato srl")
        wr.WriteLine("*************************************")
        wr.WriteLine(GetMsg(456) & " " & Format(Now, "dd/MM/yyyy"))
        wr.WriteLine(GetMsg(457) & " " & Format(Now, "HH:mm:ss"))
        wr.Close()
        wr.Dispose()

        AggiornaAutoGestioneProgetto()

        'carica la struttura delle codifiche punti
        CaricaListeCodici()
        PicCADPianta.Focus()
        ' A MinAutosave of zero disables the timer. Any other value starts it with a fixed 60000
        ' ms (one minute) tick, so the setting's value is not used as the interval here.
        If My.Settings.MinAutosave = 0 Then
            TimerAutosave.Enabled = False
        Else
            TimerAutosave.Interval = 60000
            TimerAutosave.Enabled = True
        End If

        'carica il database dei simboli
        simb = New DrawSimbManager
        ' Symbols are loaded before the manager is handed to LocalizeSimb.
        simb.LoadSimboli()
        AppShared.LocalizeSimb.setSimbManager(simb)

        ' sotto Mono un dialogo chiuso con Me.Hide() lascia disabilitata la finestra sotto di sé:
        ' quando il programma è in attesa, RidaiInput ridà l'input alle finestre (finché rito c'è)
        AddHandler Application.Idle, AddressOf RidaiInput
        ' Application.Idle is a shared event that would keep calling RidaiInput on a disposed
        ' form, so the Disposed handler unhooks it.
        AddHandler Disposed, Sub() RemoveHandler Application.Idle, AddressOf RidaiInput

    End Sub

    ''' <summary>
    ''' Tra le finestre visibili, nell'ordine di apertura, quelle sotto l'ultimo dialogo modale restano
    ''' disabilitate; il dialogo e quelle aperte dopo prendono l'input (tutte, se nessun dialogo è aperto).
    ''' </summary>
    Private Sub RidaiInput(ByVal sender As Object, ByVal e As EventArgs)
        ' Example: with visible forms main, A (modal) and B, modale is 1, so main is disabled and
        ' A and B are enabled. With no modal form, FindLastIndex returns -1 and every form is
        ' enabled. Any exception is ignored, and the next idle pass computes the states again.
        Try
            Dim aperte As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
            Dim modale As Integer = aperte.FindLastIndex(Function(f) f.Modal)
            For i As Integer = 0 To aperte.Count - 1
                ' Enabled is written only when it differs from the target, because this runs on
                ' every idle pass.
                If aperte(i).Enabled <> (i >= modale) Then aperte(i).Enabled = i >= modale
            Next
        Catch
        End Try
    End Sub


    '************************ Procedura VERIFICA_USER_FILE **************************
    'Scopo: preparazione dei file Utente
    'Note: Legge il file initfile.lst nella cartella dati dell'Utente e crea
    '        le cartelle e copia i file in esso elencati nella ThpResDir.
    'Errori: solleva e gestisce eventuali errori di input / output

    Private Sub VerificaFileUtente()
        Dim sUsrAppDataDir As String ' Path della Direcory dove inserire i file associati all'Applicazione register
        Dim testo As String     ' Buffer di memorizzazione temporanea del testo letto da file

        sUsrAppDataDir = GetDataFolder()

        ' ThpResDir must exist before any 'D' or 'F' entry is applied to it.
        If Not System.IO.Directory.Exists(ThpResDir) Then System.IO.Directory.CreateDirectory(ThpResDir)

        ' Without initfile.lst the user gets a warning, and End then stops the whole process at
        ' once, not just this form.
        If System.IO.File.Exists(GetDataFolder() & "initfile.lst") Then
            Dim reader As New System.IO.StreamReader(GetDataFolder() & "initfile.lst", System.Text.Encoding.Default)
            Try
                ' estrai splits each line on ';' and the fields are read from StrEstr. Field 0 is
                ' the kind ('D' for a folder, 'F' for a file), field 1 is a relative path and
                ' field 2 is an optional 'fc' flag. Lines of any other kind are skipped.
                Do Until reader.EndOfStream = True
                    testo = reader.ReadLine
                    estrai(";", testo)
                    If StrEstr(0) = "D" Then
                        ' The folder path is appended to ThpResDir with no separator added, so an
                        ' entry like "\Sub" must carry its own leading separator.
                        If Not System.IO.Directory.Exists(ThpResDir & StrEstr(1)) Then System.IO.Directory.CreateDirectory(ThpResDir & StrEstr(1))
                    ElseIf StrEstr(0) = "F" Then
                        'controllo wildcards nel nome del file
                        If StrEstr(1).Contains("*") Then
                            ' A leading '/' or '\' is removed before the pattern goes to GetFiles,
                            ' which searches only the top level of sUsrAppDataDir.
                            If (StrEstr(1).StartsWith("/") Or StrEstr(1).StartsWith("\")) Then
                                StrEstr(1) = StrEstr(1).Substring(1)
                            End If
                            Dim mystring() As String = System.IO.Directory.GetFiles(sUsrAppDataDir, StrEstr(1))

                            For Each item As String In mystring
                                Dim fInfo As New System.IO.FileInfo(item)
                                ' Wildcard matches are copied flat into ThpResDir under their own
                                ' file names and always overwrite existing copies.
                                fInfo.CopyTo(ThpResDir & "\" & fInfo.Name, True)
                            Next
                        Else
                            ' A plain entry is copied only if the target is missing, or every time
                            ' when field 2 is "fc".
                            If Not System.IO.File.Exists(ThpResDir & StrEstr(1)) Or StrEstr(2) = "fc" Then
                                System.IO.File.Copy(sUsrAppDataDir & StrEstr(1), ThpResDir & StrEstr(1), True)
                            End If
                        End If
                    End If
                Loop
            Catch ex As Exception
                ' The first I/O error ends the loop at that entry and shows a message, so later
                ' lines are not processed; the reader is closed below in both cases.
                MessageBox.Show(GetMsg(454) & vbNewLine & ex.Message, GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            reader.Close()
            reader.Dispose()
        Else
            'il file di supporto delle directories deve per forza essere installato, senza di esso è inutie proseguire
            MessageBox.Show(GetMsg(459), GetMsg(460), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End
        End If

    End Sub

    '************************ Procedura VARIABILI_GLOBAL_SU_APERTURA_DOCUMENTO **************************
    'Scopo: definisce le variabili globali
    'Note:
    '       Le variabili sono GLOBAL e accessibili dovunque all'interno del programma,
    '       questa routine serve a definire le configurazioni di partenza.

    Private Sub VariabiliDefault()
        FattoMinMax = False
        ContaRiserva = 0

        ' The default extent is -10 to 10 on both axes. The section and parameter extents below
        ' copy these values, so they must stay after these assignments.
        MinX = -10
        MinY = -10
        MaxX = 10
        MaxY = 10

        MinX3D = -10
        MinY3D = -10
        MaxX3D = 10
        MaxY3D = 10

        MinXSez = MinX
        MinYSez = MinY
        MaxXSez = MaxX
        MaxYSez = MaxY

        RotazAssi = 0
        IconaAssi = True
        AngVert = 50
        AngOriz = 50
        DistPtoVis = Cam.MaxDist
        Elevazione = 0
        ' The polar tracking step is π/4, which is 45 degrees.
        PassoPuntPolare = Math.PI / 4
        PuntPolare = False
        Ortho = False

        'CONVERSIONE MIS/DISEGNO
        UniMisDist = 1.0#
        UniMisAngle = 0

        'VariabiliScalaPianta
        ScalaPianta = 100
        LayerMappa = 1
        'Variabili Disegno 3D
        NascondiFacce3D = False

        ' CharFact comes from the values just set: 100 × 1.0 = 100.
        CharFact = ScalaPianta * UniMisDist

        SpessoriVideo = False
        RasterBordo = True

        TriangleFill = True

        SistCat = False ' Nessun sistema di Coord. Catastali AGGIUNTO 17 Sett 2011

        Salvato = True
        FileThpAperto = ""
        AspettaStringa = False
        NoRegenGr = False
        DMOffSet1 = 1
        DMOffSet2 = 0.5
        DMTipoSimb = 1
        DMPrec = 2
        DMSopprimi = 0
        DMFont = "Tahoma"
        DMSimb = 0.4
        DMHText = 3.0
        DMPrefix = ""
        DMSuffix = ""
        DMPosQt = 0
        DMSimbQt = 2.0
        DMTpSimbQt = MarkerType.DocumentQuota
        ParamMaxX = MaxX
        ParamMaxY = MaxY
        ParamMinX = MinX
        ParamMinY = MinY
        Parametratura = 1
        ParamDmCroce = 6.0
        ParamDmFont = 6
        ParamLayer = 1
        ParamNomeFont = "Arial"
        ParamPassoX = 10.0
        ParamPassoY = 10.0
        ParamOnOff = False

        ModoQuota = 0

        IndexLibrettoAttivo = 0

        ElemVista = 0

        idSezAttiva = -1

        ' Slots 1 to 3 get the values 1, 2 and 3, and slots 4 to 8 are set to zero.
        PosFincSez(1) = 1
        PosFincSez(2) = 2
        PosFincSez(3) = 3
        PosFincSez(4) = 0
        PosFincSez(5) = 0
        PosFincSez(6) = 0
        PosFincSez(7) = 0
        PosFincSez(8) = 0

        PtModoRil = False
        PtDimEtic = 11

        ' If the panoramic-view form is already loaded, it is disposed before VistaPanoramica is
        ' reset.
        If FormCaricato("frm_vistapanor") Then
            frm_vistapanor.Dispose()
        End If
        VistaPanoramica = False
        schemaLibrettoOn = False
        ' LineeLibretto is reset to an empty array rather than Nothing, so code that loops over it
        ' sees zero lines.
        LineeLibretto = {}
        CubeOffice.variabiliSchemaLibretto.LoadFromSettings()

    End Sub


    '************************ Procedura VARIABILI_DI_PARTENZA **************************
    'Scopo: Definisce lo stato iniziale delle variabili Globali
    'Note:
    '       Le variabili sono GLOBAL e accessibili dovunque all'interno del programma,
    '       questa routine serve a definire le configurazioni di partenza.

    Private Sub VariabiliDiPartenza()
        'declae una struttura doccad
        'MyOpt non va piû utilizzata per rispetto deli standard CubeDoc, l'opzione da utilizzare deve seguire la convenzione di base.
        Dim myOpt As New CubeDoc.CubeDocument.CreateCubeDocumentOptions

        ' A new document with layer 0 is created and made active before GetLayers reads its
        ' layers.
        myOpt.createLayer0 = True
        CreateAndActivateDocument(myOpt)

        getActiveDocument.GetLayers()
        ' Each array is re-created with only slot 0, which drops any earlier content. The arrays
        ' inside LibrettiMisure(0) need their own ReDim after the outer one, because a new
        ' structure element leaves its array fields as Nothing.
        ReDim LibrettiMisure(0)
        ReDim LibrettiMisure(0).LibStaz(0)
        ReDim LibrettiMisure(0).LibSelvabex(0)
        ReDim LibrettiMisure(0).LibXYZ(0)
        ReDim LibrettiMisure(0).LibLivell(0)
        ReDim LibrettiMisure(0).LibGPS(0)
        ReDim LibrettiMisure(0).LibLatLong(0)
        ReDim LibrettiMisure(0).Inquadramenti(0)
        ReDim LibrettiMisure(0).Poligonali(0)
        ReDim LibrettiMisure(0).PuntiGPS(0)

        '---------GESTIONE GPS-----------------------
        ReDim GPSDataBase(0)
        ReDim GPSPhoto(0)
        ReDim RiseravaGeografiche(0)

        '-------------GESTIONE PROFILI E SEZIONI------------------
        ReDim DistProgSez(0)
        ReDim QtSez(0)
        ReDim NomiPSez(0)
        ReDim ZLivellette(0)
        ReDim idxLivellette(0)


        '**********************NUVOLE DI PUNTI
        ReDim Nuvole(0)
        '***********************DEM
        ReDim ThpDEM(0)

        ReDim MappaDTM(0)

        '**********************PIANI DI CALCOLO
        ReDim PianiProgetto(0)

        '**********************PROGETTI SEZIONI
        ReDim ProgettiSez(0)
        'gestione sezioni
        ReDim EntProgSez(0)

        LayerActive = 1

        'serve quando si è obbligati ad associare l'ultimo salvataggio a quello attuale
        ReDim Preserve ProgettiSez(1)
        ' Preserve keeps slot 0 and adds slot 1, which becomes the default point-section project
        ' with id 1; idProgSezAttivo points to it.
        ProgettiSez(1).Nome = GetMsg(461)
        ProgettiSez(1).Tipo = SezionePunti
        ProgettiSez(1).id = 1
        ProgettiSez(1).Aree = True
        ProgettiSez(1).DistParz = True
        ProgettiSez(1).DistProg = False
        ProgettiSez(1).QRosse = True
        ProgettiSez(1).QProgetto = False
        ProgettiSez(1).Pend = False
        ProgettiSez(1).Disliv = False
        idProgSezAttivo = 1

        ' The constructor calls VariabiliDefault right after this method, and it repeats these
        ' three steps.
        schemaLibrettoOn = False
        LineeLibretto = {}
        CubeOffice.variabiliSchemaLibretto.LoadFromSettings()

        GetLineCAD()

    End Sub

    'caricamento layout grafico
    Private Sub LayoutByVariabili()

        ' Each status label shows its flag as a dark background with light text when the flag is
        ' on, and normal control colours when it is off.
        If ParamOnOff Then
            lblOpParam.BackColor = SystemColors.ControlDarkDark
            lblOpParam.ForeColor = SystemColors.ControlLightLight
        Else
            lblOpParam.BackColor = SystemColors.Control
            lblOpParam.ForeColor = SystemColors.ControlText
        End If


        If Not Ortho Then
            LblOrto.BackColor = SystemColors.Control
            LblOrto.ForeColor = SystemColors.ControlText
        Else
            LblOrto.BackColor = SystemColors.ControlDarkDark
            LblOrto.ForeColor = SystemColors.ControlLightLight
        End If

        If Not SnapOggetto Then
            LblOsnap.BackColor = SystemColors.Control
            LblOsnap.ForeColor = SystemColors.ControlText
        Else
            LblOsnap.BackColor = SystemColors.ControlDarkDark
            LblOsnap.ForeColor = SystemColors.ControlLightLight
        End If

        If Not PuntPolare Then
            LblPolar.BackColor = SystemColors.Control
            LblPolar.ForeColor = SystemColors.ControlText
        Else
            LblPolar.BackColor = SystemColors.ControlDarkDark
            LblPolar.ForeColor = SystemColors.ControlLightLight
        End If

        If Not SpessoriVideo Then 'spessori monocromatici
            lblSpessVideo.BackColor = SystemColors.Control
            lblSpessVideo.ForeColor = SystemColors.ControlText
        Else
            lblSpessVideo.BackColor = SystemColors.ControlDarkDark
            lblSpessVideo.ForeColor = SystemColors.ControlLightLight
        End If

        'gestione conversione unità dimensionale
        If CInt(UniMisDist) = 1 Then
            ' CInt rounds UniMisDist before it is matched against 1, 100, 1000, 3 or 39; any other
            ' value leaves LblUniMis's text unchanged. With the default of 1.0, the text is
            ' GetMsg(235).
            LblUniMis.Text = GetMsg(235)
        ElseIf CInt(UniMisDist) = 100 Then
            LblUniMis.Text = GetMsg(426)
        ElseIf CInt(UniMisDist) = 1000 Then
            LblUniMis.Text = GetMsg(427)
        ElseIf CInt(UniMisDist) = 3 Then
            LblUniMis.Text = GetMsg(428)
        ElseIf CInt(UniMisDist) = 39 Then
            LblUniMis.Text = GetMsg(428)
        End If

        'scrive la quota in BarraStatro
        LblElev.Text = GetMsg(236) & MyOutFormat(Elevazione, dec_coord, 0)

    End Sub


End Class
