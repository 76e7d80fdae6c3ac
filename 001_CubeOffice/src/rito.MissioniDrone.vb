' Handles the main form's ribbon buttons, drone-mission commands, print-preview text records, help
' and about dialogs, point-archive import and file previews. Most ribbon handlers pass a command
' string to InviaComando. The drone commands are state machines: each call receives one user input
' in StriCmd, and the shared fields VarCmdS, VarCmdOpDef, LocalVarInteger(0) and P1Click carry the
' step and the picked data into the next call. Commands that change the document write an undo
' record through ReindirFileUndo and MemUndo before the change. They then refresh the view with
' RigeneraGrafica or AggiornaAutoGestioneProgetto.
Imports CubeDoc
Imports CubeDoc.Types
Imports ThEditor
Imports ImgStore
Imports System.IO
Imports System.Drawing.Drawing2D
Imports CaratteristichePuntiGPS
Imports System.Text
Imports System.Drawing.Printing


Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography

Imports System.Collections.Concurrent

Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports ExifMetadata
Imports System.Security.Permissions
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Each ribbon handler from here on passes a command string to InviaComando with True as the
    ''' second argument. Most take the command text from MsgLoader.GetMsg, so the dispatched name
    ''' follows the loaded message table.
    ''' </summary>
    Private Sub RibbonButtonDTMGoogle_Click(sender As Object, e As EventArgs) Handles RibbonButtonDTMGoogle.Click
        InviaComando(MsgLoader.GetMsg(2504), True)
    End Sub
    Private Sub RibbonButtonPoliCurve_Click_1(sender As Object, e As EventArgs) Handles RibbonButtonPoliCurve.Click
        InviaComando(MsgLoader.GetMsg(1290), True)
    End Sub

    Private Sub RibbonButtonCurvePoli_Click_1(sender As Object, e As EventArgs) Handles RibbonButtonCurvePoli.Click
        InviaComando(MsgLoader.GetMsg(923), True)
    End Sub

    Private Sub RibbonButtonCurveSpline_Click(sender As Object, e As EventArgs) Handles RibbonButtonCurveSpline.Click
        InviaComando(MsgLoader.GetMsg(925), True)
    End Sub
    'OPEN
    Private Sub RibbonButtonRasOpen_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasOpen.Click
        InviaComando(MsgLoader.GetMsg(868), True)
    End Sub
    'SCAN
    Private Sub RibbonButtonRasScan_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasScan.Click
        InviaComando(MsgLoader.GetMsg(867), True)
    End Sub
    'EXPORT
    Private Sub RibbonButtonRasExport_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasExport.Click
        InviaComando(MsgLoader.GetMsg(872), True)
    End Sub
    'TAGLIA RASTER
    Private Sub RibbonButtonRasterCut_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasterCut.Click
        InviaComando(MsgLoader.GetMsg(876), True)
    End Sub
    'INCOLLA RASTER
    Private Sub RibbonButtonRasterPaste_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasterPaste.Click
        InviaComando(MsgLoader.GetMsg(880), True)
    End Sub
    'CANCELLA RASTER
    Private Sub RibbonButtonRasterCanc_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasterCanc.Click
        InviaComando(MsgLoader.GetMsg(884), True)
    End Sub
    'PROPRIETA' RASTER
    Private Sub RibbonButtonPropRaster_Click(sender As Object, e As EventArgs) Handles RibbonButtonPropRaster.Click
        InviaComando(MsgLoader.GetMsg(887), True)
    End Sub
    'MUOVI RASTER
    Private Sub RibbonButtonRasMove_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasMove.Click
        InviaComando(MsgLoader.GetMsg(890), True)
    End Sub
    'RUOTA RASTER
    Private Sub RibbonButtonRasRotate_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasRotate.Click
        InviaComando(MsgLoader.GetMsg(893), True)
    End Sub
    'RITAGLIA RASTER
    Private Sub RibbonButtonRasCrop_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasCrop.Click
        InviaComando(MsgLoader.GetMsg(900), True)
    End Sub
    'RIDIMENSIONA RASTER
    Private Sub RibbonButtonRasRidim_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasRidim.Click
        InviaComando(MsgLoader.GetMsg(904), True)
    End Sub
    'UNISCI RASTER
    Private Sub RibbonButtonUnisci_Click(sender As Object, e As EventArgs) Handles RibbonButtonUnisci.Click
        InviaComando(MsgLoader.GetMsg(907), True)
    End Sub

    Private Sub RibbonButtonRasterPP_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasterPP.Click
        InviaComando(MsgLoader.GetMsg(1272), True)
    End Sub

    Private Sub RibbonButtonRasterSP_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasterSP.Click
        InviaComando(MsgLoader.GetMsg(1274), True)
    End Sub

    Private Sub RibbonButtonRasCapVert_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasCapVert.Click
        InviaComando(MsgLoader.GetMsg(1278), True)
    End Sub

    Private Sub RibbonButtonRasVapOriz_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasVapOriz.Click
        InviaComando(MsgLoader.GetMsg(1276), True)
    End Sub

    'FACT SCALE
    Private Sub RibbonButtonFactScale_Click(sender As Object, e As EventArgs) Handles RibbonButtonFactScale.Click
        InviaComando(MsgLoader.GetMsg(912), True)
    End Sub
    'RASTER ALLINEA
    Private Sub RibbonButtonRasSelvabex_Click(sender As Object, e As EventArgs) Handles RibbonButtonRasSelvabex.Click
        InviaComando(MsgLoader.GetMsg(896), True)
    End Sub

    'pregeostart
    Private Sub RibbonButtonPregeoStart_Click(sender As Object, e As EventArgs) Handles RibbonButtonPregeoStart.Click
        ' This handler and several below pass fixed lowercase command keys, so they do not depend
        ' on the loaded message table.
        InviaComando("pregeostart", True)
    End Sub

    Private Sub RibbonButtonNormativa_Click(sender As Object, e As EventArgs) Handles RibbonButtonNormativa.Click
        ' Opens an external web page through the shell's default handler instead of dispatching an
        ' internal command.
        Process.Start("http://www.obsato.it")
    End Sub

    Private Sub RibbonButtonPregeoIN_Click(sender As Object, e As EventArgs) Handles RibbonButtonPregeoIN.Click
        InviaComando(MsgLoader.GetMsg(945), True)
    End Sub

    Private Sub RibbonButtonContOut_Click(sender As Object, e As EventArgs) Handles RibbonButtonContOut.Click
        InviaComando("prgcontout", True)
    End Sub

    Private Sub RibbonButtonVerifMis_Click(sender As Object, e As EventArgs) Handles RibbonButtonVerifMis.Click
        InviaComando("distpfmis", True)
    End Sub

    Private Sub RibbonButtonArchMis_Click(sender As Object, e As EventArgs) Handles RibbonButtonArchMis.Click
        InviaComando("archmisurate", True)
    End Sub

    Private Sub RibbonButtonMonogrPF_Click(sender As Object, e As EventArgs) Handles RibbonButtonMonogrPF.Click
        InviaComando("monografiapf", True)
    End Sub

    Private Sub RibbonButtonArchTAF_Click(sender As Object, e As EventArgs) Handles RibbonButtonArchTAF.Click
        InviaComando("archpunti", True)
    End Sub

    Private Sub RibbonButtonNuovoPV_Click(sender As Object, e As EventArgs) Handles RibbonButtonNuovoPV.Click
        InviaComando("pregeopv", True)
    End Sub

    Private Sub RibbonButtonNuovoPD_Click(sender As Object, e As EventArgs) Handles RibbonButtonNuovoPD.Click
        InviaComando("pregeopd", True)
    End Sub

    Private Sub RibbonButtonCancPVPD_Click(sender As Object, e As EventArgs) Handles RibbonButtonCancPVPD.Click
        InviaComando("cancpvpd", True)
    End Sub

    Private Sub RibbonButtonImpEDM_Click(sender As Object, e As EventArgs) Handles RibbonButtonImpEDM.Click
        InviaComando("empin", True)
    End Sub

    Private Sub RibbonButtonVerifTAF_Click(sender As Object, e As EventArgs) Handles RibbonButtonVerifTAF.Click
        InviaComando("distpftaf", True)
    End Sub

    Private Sub RibbonButtonGestLibP_Click(sender As Object, e As EventArgs) Handles RibbonButtonGestLibP.Click
        InviaComando("gestlibp", True)
    End Sub

    Private Sub RibbonButtonFirmaPDF_Click(sender As Object, e As EventArgs) Handles RibbonButtonFirmaPDF.Click
        InviaComando("firmapdf", True)
    End Sub

    Private Sub RibbonButtonSisterOut_Click(sender As Object, e As EventArgs) Handles RibbonButtonSisterOut.Click
        InviaComando("sisterout", True)
    End Sub

    ''' <summary>
    ''' Three-step command driven by VarCmdS. Step 1 picks a type-8 entity whose Flag is nonzero.
    ''' Step 2 reads a first point. Step 3 reads a second point and builds the flight mission from
    ''' both points and the picked entity, then returns to step 1 so another mission can be started.
    ''' </summary>
    Private Sub MissioneDrone(StriCmd As String,
                                  entGrafiche As CubeEntDisPianta)
        Dim Contr As co3d
        Dim KeyWW As Short
        Dim idEntComando As Integer
        Dim idEntPrimaria As Integer

        If (VarCmdS = 1) Then

            If (SelezionaSingolaEntCAD(entGrafiche, StriCmd, KeyWW, idEntComando, idEntPrimaria, Contr) = True) Then

                ' An index of 0 means nothing was picked, so VarCmdS stays at 1 and the next input
                ' is again treated as a selection.
                If (idEntComando > 0) Then

                    Dim Perimetro As Disegno = entGrafiche.EntDisPiantaByIndex(idEntComando)

                    ' Only Tipo 8 entities are accepted. This command rejects Flag 0, while the
                    ' polyline, simulation and photo-check commands below reject Flag 1 instead.
                    If (Perimetro.Tipo <> 8) Then

                        MessageBox.Show(MsgLoader.GetMsg(1677), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        Exit Sub

                    ElseIf (Perimetro.Flag = 0) Then

                        MessageBox.Show(MsgLoader.GetMsg(2017), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        Exit Sub

                    End If

                    ' The index must survive into step 3, which runs in a later call and reads it
                    ' back to build the mission and clear the selection.
                    LocalVarInteger(0) = idEntComando

                    Perimetro.Sel = True

                    Call EvidenziaSelezione()

                    LblIstruz.Text = MsgLoader.GetMsg(2018)

                    ' Advancing VarCmdS and clearing VarCmdOpDef makes the next input be read as a
                    ' coordinate rather than a selection.
                    VarCmdS = 2

                    VarCmdOpDef = ""

                End If

            End If

        ElseIf (VarCmdS = 2) Then

            Dim ConvMis As Double = 0
            Dim testo As String = ""

            ' If EstraiCoordinate cannot parse the input, VarCmdS stays at 2 and the user can
            ' simply enter the point again.
            If (EstraiCoordinate(StriCmd, Contr, KeyWW, ConvMis, testo) = True) Then
                ' P1Click is a field rather than a local because step 3 runs in a separate call
                ' and needs this first point.
                P1Click = Contr
                Call DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                LblIstruz.Text = MsgLoader.GetMsg(2019)
                VarCmdS = 3
                VarCmdOpDef = ""
            End If

        ElseIf (VarCmdS = 3) Then

            Dim ConvMis As Double = 0
            Dim testo As String = ""

            If (EstraiCoordinate(StriCmd, Contr, KeyWW, ConvMis, testo) = True) Then

                Dim MioDrone As New ClsDrone
                ' Only the x and y values of the two points are passed; the z values read from the
                ' input are not used.
                MioDrone.CreaMissioneVolo(P1Click.x, P1Click.y, Contr.x, Contr.y, LocalVarInteger(0))

                ' Clears the selection on the entity stored in step 1, then redraws so the
                ' highlight no longer shows.
                entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0)).Sel = False
                Call RigeneraGrafica(False)
                LblIstruz.Text = MsgLoader.GetMsg(2020)
                VarCmdS = 1
                VarCmdOpDef = ""
            End If

        End If

    End Sub
    ''' <summary>
    ''' Single-step variant that builds a mission along the picked entity itself. It accepts only a
    ''' Tipo 8 entity whose Flag is not 1, and it records undo data before ClsDrone changes the
    ''' drawing.
    ''' </summary>
    Private Sub MissioneDroneSuPolilinea(StriCmd As String,
                                  entGrafiche As CubeEntDisPianta)
        Dim Contr As co3d
        Dim KeyWW As Short
        Dim idEntComando As Integer
        Dim idEntPrimaria As Integer

        If (VarCmdS = 1) AndAlso (SelezionaSingolaEntCAD(entGrafiche, StriCmd, KeyWW, idEntComando, idEntPrimaria, Contr) = True) Then

            If (idEntComando > 0) Then

                Dim Perimetro As Disegno = entGrafiche.EntDisPiantaByIndex(idEntComando)

                If (Perimetro.Tipo <> 8) Then

                    MessageBox.Show(MsgLoader.GetMsg(1677), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Exit Sub

                ElseIf (Perimetro.Flag = 1) Then

                    MessageBox.Show(MsgLoader.GetMsg(1843), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Exit Sub

                End If

                Perimetro.Sel = True

                Call EvidenziaSelezione()

                ' Undo record layout: the Short code 210, then ThpFinCAD, then a 4-byte
                ' placeholder. MemorizzaDatiUndoCAD fills in the entity count, which is then
                ' written back at absolute offset 4. This relies on the code and ThpFinCAD
                ' together taking the first four bytes.
                Call ReindirFileUndo()
                ' SCRIVO SU FILE UNDO 
                MemUndo.Write(CType(210, Short))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, SeekOrigin.Current)
                Dim NumEntCanc As Integer = 0
                Call MemorizzaDatiUndoCAD(NumEntCanc, Perimetro, idEntComando)
                MemUndo.Seek(4, SeekOrigin.Begin)
                MemUndo.Write(NumEntCanc)
                ' MemUndo is closed here, so each undo record is opened by ReindirFileUndo and
                ' closed by the code that writes it.
                MemUndo.Close()

                Dim MioDrone As New ClsDrone
                ' The undo data is written before this call, so the state saved is the one before
                ' the mission was generated.
                MioDrone.MissioneSuPolilinea(idEntComando)

                entGrafiche.EntDisPiantaByIndex(idEntComando).Sel = False
                Call RigeneraGrafica(False)

            End If

        End If
    End Sub
    Private Sub ToolStripContainer1_ContentPanel_Load(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Checks the picked entity, then opens the flight-simulation dialog for it. The dialog is
    ''' aligned to the top-left corner of whichever CAD view is active.
    ''' </summary>
    Private Sub SimulaMissioneVolo(StriCmd As String,
                                  entGrafiche As CubeEntDisPianta)
        Dim Contr As co3d
        Dim KeyWW As Short
        Dim idEntComando As Integer
        Dim idEntPrimaria As Integer

        If (VarCmdS = 1) Then

            If (SelezionaSingolaEntCAD(entGrafiche, StriCmd, KeyWW, idEntComando, idEntPrimaria, Contr) = True) Then

                If (idEntComando > 0) Then

                    Dim Perimetro As Disegno = entGrafiche.EntDisPiantaByIndex(idEntComando)

                    If (Perimetro.Tipo <> 8) Then

                        MessageBox.Show(MsgLoader.GetMsg(1677), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        Exit Sub

                    ElseIf (Perimetro.Flag = 1) Then

                        MessageBox.Show(MsgLoader.GetMsg(1843), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        Exit Sub

                    ElseIf (Perimetro.Vertex(0).x = 0.0 Or Perimetro.Vertex(0).y = 0.0 Or Perimetro.Vertex(0).z = 0.0) Then

                        MessageBox.Show(MsgLoader.GetMsg(2021), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        Exit Sub

                    End If

                    ' These properties are set before ShowDialog so the dialog knows which entity
                    ' and which active booklet to work on.
                    frm_drone.idxP = idEntComando
                    frm_drone.idxL = IndexLibrettoAttivo

                    ' Only the plan and 3D views show the dialog. For any other ThpFinCAD value
                    ' the dialog is skipped, but Dispose below still runs.
                    If (ThpFinCAD = CAD_PIANTA) Then
                        ' PointToScreen(0,0) turns the picture box's top-left corner into screen
                        ' coordinates so the modal form opens over the view.
                        frm_drone.Location = Me.PicCADPianta.PointToScreen(New Point(0, 0))
                        frm_drone.ShowDialog(Me)
                    ElseIf (ThpFinCAD = CAD_3D) Then
                        frm_drone.Location = Me.PicCAD3D.PointToScreen(New Point(0, 0))
                        frm_drone.ShowDialog(Me)
                    End If

                    frm_drone.Dispose()

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Applies the same entity checks as the simulation command, then runs ClsDrone's photo check
    ''' for the active booklet and the picked entity.
    ''' </summary>
    Private Sub VerificaFotoMissioneDRone(StriCmd As String,
                                  entGrafiche As CubeEntDisPianta)

        Dim Contr As co3d
        Dim KeyWW As Short
        Dim idEntComando As Integer
        Dim idEntPrimaria As Integer

        If (VarCmdS = 1) Then

            If (SelezionaSingolaEntCAD(entGrafiche, StriCmd, KeyWW, idEntComando, idEntPrimaria, Contr) = True) Then

                If (idEntComando > 0) Then

                    Dim Perimetro As Disegno = entGrafiche.EntDisPiantaByIndex(idEntComando)

                    If (Perimetro.Tipo <> 8) Then

                        MessageBox.Show(MsgLoader.GetMsg(1677), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        Exit Sub

                    ElseIf (Perimetro.Flag = 1) Then

                        MessageBox.Show(MsgLoader.GetMsg(1843), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        Exit Sub

                    ElseIf (Perimetro.Vertex(0).x = 0.0 Or Perimetro.Vertex(0).y = 0.0 Or Perimetro.Vertex(0).z = 0.0) Then

                        MessageBox.Show(MsgLoader.GetMsg(2021), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        Exit Sub

                    End If

                    ' Message 2022 is shown while the check runs and is replaced by message 2023
                    ' when it finishes.
                    LblIstruz.Text = MsgLoader.GetMsg(2022)

                    Dim MioDrone As New ClsDrone
                    MioDrone.VerificaFotoMissione(IndexLibrettoAttivo, idEntComando)

                    ' After the check, the project tree, layer list and drawing are refreshed so
                    ' the interface matches the document.
                    Call AggiornaAutoGestioneProgetto()
                    Call PopolaListaLayer()
                    Call RigeneraGrafica(False)

                    LblIstruz.Text = MsgLoader.GetMsg(2023)
                    VarCmdS = 1

                End If

            End If

        End If
    End Sub
    'STAMPA ANTEPRIMA
    Private Sub FormattedText(ByVal MyStreamW As StreamWriter,
                              ByVal MyText As String,
                              ByVal MyFont As String,
                              ByVal DimFont As Short,
                              ByVal FontColor As String,
                              ByVal FontBackColor As String,
                              ByVal Bold As Short,
                              ByVal Italic As Short,
                              ByVal Underline As Short,
                              ByVal Selvabex As Short)

        ' Writes one ADDTEXT record of ten lines: keyword, text, font, size times 20, fore colour,
        ' back colour, bold, italic, underline and alignment. For example, DimFont 12 writes 240.
        MyStreamW.WriteLine("ADDTEXT")
        MyStreamW.WriteLine(MyText)
        MyStreamW.WriteLine(MyFont)
        MyStreamW.WriteLine((DimFont * 20).ToString.Trim) 'CONVERSIONE PER LA DIMENSIONE DEL FONT STAMPA
        MyStreamW.WriteLine(FontColor)
        MyStreamW.WriteLine(FontBackColor)
        MyStreamW.WriteLine(Bold.ToString.Trim)
        MyStreamW.WriteLine(Italic.ToString.Trim)
        MyStreamW.WriteLine(Underline.ToString.Trim)

        ' Only Selvabex values 0 to 3 write an alignment line. Any other value leaves the record one
        ' line short.
        Select Case Selvabex
            Case 0
                MyStreamW.WriteLine("dx")
            Case 1
                MyStreamW.WriteLine("sx")
            Case 2
                MyStreamW.WriteLine("ce")
            Case 3
                MyStreamW.WriteLine("gi")
        End Select

    End Sub
    'AGGIUNGI RIGA VUOTA
    Private Sub EmpityRow(ByVal MyStreamW As StreamWriter,
                ByVal DimRow As Short)

        ' Writes a record in the same ten-line layout as FormattedText, so the reader handles it
        ' the same way. The text is a single space, the font is Arial at height DimRow times 20,
        ' both colours are &HFFFFFFFF, no styling is set and the alignment is "sx".
        MyStreamW.WriteLine("ADDTEXT")
        MyStreamW.WriteLine(" ")
        MyStreamW.WriteLine("Arial")
        MyStreamW.WriteLine((DimRow * 20).ToString.Trim)
        MyStreamW.WriteLine("&HFFFFFFFF")
        MyStreamW.WriteLine("&HFFFFFFFF")
        MyStreamW.WriteLine("0")
        MyStreamW.WriteLine("0")
        MyStreamW.WriteLine("0")
        MyStreamW.WriteLine("sx")

    End Sub

    Private Sub InformazioniSu()

        ' Reuses the splash form as an about box. allowClose lets the user dismiss it, the version
        ' labels are shown, and TopMost is turned off so it behaves as a normal modal dialog.
        frm_splash.allowClose = True
        frm_splash.lbl_rev.Visible = True
        frm_splash.lbl_ver.Visible = True
        frm_splash.TopMost = False
        frm_splash.ShowDialog()

    End Sub

    Private Sub AvviaGuida()
        ' The result of checkLanguage picks the manual: 0 and 1 each map to a PDF in the data
        ' folder, and any other value does nothing. A missing file produces a warning instead of a
        ' failed Process.Start.
        Select Case checkLanguage()
            Case 0
                If File.Exists(GetDataFolder() & "Cube-link_Manuale_Utente.pdf") Then
                    Process.Start(GetDataFolder() & "Cube-link_Manuale_Utente.pdf")
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1337), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Case 1
                If File.Exists(GetDataFolder() & "Cube-link_User_Manual.pdf") Then
                    Process.Start(GetDataFolder() & "Cube-link_User_Manual.pdf")
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1337), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Opens the point-archive dialog and imports the points it exports into the active document's
    ''' topographic points. It first writes an undo record holding the point count before the
    ''' import.
    ''' </summary>
    Private Sub ArchivioPunti()

        Dim CurDoc As CubeDocument
        Dim NewCubePuntiTopo As CubePuntiTopo

        CurDoc = getActiveDocument()
        CurDoc.GetLayers()
        NewCubePuntiTopo = CurDoc.GetPuntiTopo()
        Dim frmarch As ArchPunti.frm_arch
        frmarch = New ArchPunti.frm_arch
        frmarch.ThpResDir = ThpResDir
        frmarch.ThpTempDir = ThpTempDir
        ' FileEsp starts empty, so the import below runs only if the dialog leaves it pointing to
        ' an existing file.
        frmarch.FileEsp = ""
        frmarch.Flag = 1
        frmarch.TabletMode = TabletMode
        frmarch.ShowDialog()

        'VERIFICO CHE CI SIA UN FILE DEFINITO DALL'UTENTE

        If (File.Exists(frmarch.FileEsp) = True) Then

            Dim Riga1 As String
            Dim strdelimitatori As String
            strdelimitatori = ChrW(1)
            Dim OutPointTopo As CubeDoc.CubePuntoTopo
            ' NumeroPunto holds the point count before the import, and that is the value the undo
            ' record (code 30, then ThpFinCAD, then the count) stores.
            Dim NumeroPunto As Integer = NewCubePuntiTopo.GetCount()
            'SCRIVO SU FILE UNDO
            ReindirFileUndo()
            MemUndo.Write(CType(30, Short))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Write(NumeroPunto)
            MemUndo.Close()

            Dim ContP As Integer
            ' The file is read with the system default ANSI encoding. estrai splits each line on
            ' ChrW(1) into StrEstr, and every line read adds one point.
            Dim MyStreamEvid As New StreamReader(frmarch.FileEsp, System.Text.Encoding.Default)
            Using MyStreamEvid
                ContP = 0
                While MyStreamEvid.EndOfStream = False
                    Riga1 = MyStreamEvid.ReadLine()
                    estrai(strdelimitatori, Riga1)

                    NumeroPunto = NumeroPunto + 1
                    ContP = ContP + 1

                    OutPointTopo = NewCubePuntiTopo.AddNewPoint

                    Call ValoriDefaultPuntiTopo(OutPointTopo)

                    '0=Nome punto [stringa, chiave del punto, non può essere ripetuta] 
                    '1=Coordinata X
                    '2=Coordnata Y
                    '3=Quota o coordinata Z [facoltativa]
                    '4=Descrizione codificata [facoltativa]

                    OutPointTopo.Nome = StrEstr(0)
                    OutPointTopo.Tipo = 1
                    ' Pos is assigned a new co3d for each component, keeping the other two from
                    ' the current value. Val reads the leading number with a dot decimal
                    ' regardless of culture, so "12.5abc" gives 12.5 and non-numeric text gives 0.
                    OutPointTopo.Pos = New CubeDoc.Types.co3d(Val(StrEstr(1)), OutPointTopo.Pos.y, OutPointTopo.Pos.z)
                    OutPointTopo.Pos = New CubeDoc.Types.co3d(OutPointTopo.Pos.x, Val(StrEstr(2)), OutPointTopo.Pos.z)
                    OutPointTopo.Pos = New CubeDoc.Types.co3d(OutPointTopo.Pos.x, OutPointTopo.Pos.y, Val(StrEstr(3)))
                    OutPointTopo.Descrizione = StrEstr(4)
                    ' Imported points are all given Tipo 1, code "NN", the active layer and
                    ' idLibretto 0, whatever the source file contains beyond the five fields.
                    OutPointTopo.Code = "NN"
                    OutPointTopo.Layer = LayerActive
                    OutPointTopo.idLibretto = 0

                End While

                MyStreamEvid.Close()
                ' The project tree is refreshed once after all lines are imported, not once per
                ' point.
                AggiornaAutoGestioneProgetto()

            End Using

            ' The exported file is deleted after import, so the dialog's output file is used only
            ' once.
            File.Delete(frmarch.FileEsp)

        End If

        frmarch.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the archive dialog to find NomeP and returns its coordinates in CoordP. The three
    ''' coordinates are reset to 0 first, and any nonzero value afterwards counts as a found point.
    ''' A point stored at exactly (0,0,0) therefore returns False and leaves CoordP unchanged.
    ''' </summary>
    Private Function CoordinateDaArchivioPunti(ByVal NomeP As String, ByRef CoordP As co3d, ByVal Flag As Short) As Boolean

        Dim frmarch As ArchPunti.frm_arch
        frmarch = New ArchPunti.frm_arch
        frmarch.ThpResDir = ThpResDir
        frmarch.ThpTempDir = ThpTempDir
        frmarch.FileEsp = ""
        frmarch.Flag = Flag
        frmarch.cpX = 0
        frmarch.cpY = 0
        frmarch.cpZ = 0
        frmarch.NomePuntoCerca = NomeP
        frmarch.ShowDialog()

        If (frmarch.cpX <> 0 Or frmarch.cpY <> 0 Or frmarch.cpZ <> 0) Then

            CoordP.x = frmarch.cpX
            CoordP.y = frmarch.cpY
            CoordP.z = frmarch.cpZ
            frmarch.Dispose()
            CoordinateDaArchivioPunti = True

        Else

            frmarch.Dispose()
            CoordinateDaArchivioPunti = False

        End If

    End Function

    ''TESTO

    Function CompactString(ByVal MyString As String, ByVal Width As Integer, ByVal Font As Font, ByVal FormatFlags As TextFormatFlags) As String
        ' The copy is needed because ModifyString makes TextRenderer write the shortened text into
        ' the string's own buffer; copying keeps the caller's string unchanged. With PathEllipsis,
        ' a long path is shortened in the middle with "..." to fit Width.
        Dim Scopy As String = String.Copy(MyString)

        TextRenderer.MeasureText(Scopy, Font, New Size(Width, 0), FormatFlags Or TextFormatFlags.ModifyString)

        Return Scopy
    End Function

    ''' <summary>
    ''' Shows a preview only when the file's first line is "[preview]" and the next line splits on
    ''' ChrW(1) into exactly two fields. The second field is turned into the bitmap by
    ''' CalcRaster.BitmapPreview. If the user clicks the preview, the file is opened as a recent
    ''' file.
    ''' </summary>
    Private Sub MostraAnteprima(ByVal FileTHP As String, ByVal TopMost As Boolean)

        If (System.IO.File.Exists(FileTHP) = True) Then

            Dim MyStreamEvid As New StreamReader(FileTHP, System.Text.Encoding.Default)
            Using MyStreamEvid

                Dim Buff As String
                Dim strdelimitatori As String
                Dim MyB As Bitmap = New Bitmap(10, 10)
                Dim MyCalcR As New CalcRaster

                Try
                    strdelimitatori = ChrW(1)

                    Buff = MyStreamEvid.ReadLine()
                    If (Buff = "[preview]") Then
                        Buff = MyStreamEvid.ReadLine()
                        If (estrai(strdelimitatori, Buff) = 2) Then
                            If (MyCalcR.BitmapPreview(MyB, StrEstr(1)) = True) Then
                                With frm_anteTHP
                                    .Sfondo = MyB
                                    .Width = MyB.Width + 2
                                    ' The form is sized to the bitmap plus both labels and a small
                                    ' margin. For example, a 200x150 bitmap with labels 20 and 18
                                    ' high gives a form 202 wide and 191 high.
                                    .Height = MyB.Height + .LblAnte.Height + .LblNomeFile.Height + 3
                                    .LblNomeFile.Text = CompactString(FileTHP, .LblNomeFile.Width - 10, .LblNomeFile.Font, TextFormatFlags.PathEllipsis)
                                    ' Places the form 15 pixels up and left of the cursor and
                                    ' raises it by the top label's height, so the image sits just
                                    ' under the pointer.
                                    .Location = New Point(Cursor.Position.X - 15, Cursor.Position.Y - 15 - .LblAnte.Height)
                                    .TopMost = TopMost

                                    .ShowDialog(Me)
                                    ' ClickForm is read before Dispose because the form is
                                    ' disposed on the next lines.
                                    Dim ClickForm As Boolean = frm_anteTHP.ClickForm
                                    .Sfondo.Dispose()
                                    .Dispose()

                                    If ClickForm = True Then
                                        ' The recent-files submenu and the orb dropdown are closed
                                        ' before opening the file, so the menus do not stay open
                                        ' over the loaded document.
                                        RibbonOrbMenuItemRecenti.CloseDropDown()
                                        Ribbon1.OrbDropDown.Close()
                                        Call ApriFileRecente(FileTHP)
                                    End If
                                End With
                            End If

                        End If
                    End If
                Catch EX As Exception
                    ' Any failure while reading or previewing is shown as a warning, and the
                    ' method then continues to release the bitmap.
                    MessageBox.Show(EX.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try

                MyCalcR = Nothing
                MyB.Dispose()
            End Using
        End If

    End Sub

End Class
