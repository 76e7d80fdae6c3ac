' Handles the job-file commands of the main ribbon form: creating a job from blank or from a
' template, opening a job or a backup, saving, save-as and copies, and importing DXF/DWG, CXF and
' other formats, plus a command that sets polyline elevations. Most methods work on the form's
' shared global state, reset the command machinery and layer list, and finish with RigeneraGrafica
' and AggiornaAutoGestioneProgetto so the view and project follow the changed document. Reading
' and writing is passed to InOutData, which takes the form's drawing settings (DM fields,
' ScalaPianta, Elevazione and others) as arguments. Edits to the drawing first call
' ReindirFileUndo and then write an undo record to MemUndo: a Short operation code, the current
' view in ThpFinCAD, then counts.
Imports System.IO
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Multi-step command driven by VarCmdS. In step 1 it hands off to SelezionaSoloCAD to pick
    ''' type 8 entities. In step 2, the confirm string (message 601) prompts for an elevation and
    ''' moves to step 3. Step 3 parses the typed value and sets every vertex Z of the selected
    ''' polylines to it. After applying, the command rearms itself at step 1 with message 601 as the
    ''' default answer.
    ''' </summary>
    Private Sub PolilineeInQuota(StriCmd As String, entGrafiche As CubeEntDisPianta)
        Dim i, j As Integer

        If VarCmdS = 1 Then
            SelezionaSoloCAD(StriCmd, entGrafiche, 8)
            Exit Sub
        End If

        ' Only the confirm string advances to step 3; any other input at step 2 falls through to
        ' the step check below and returns with nothing changed.
        If VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            LblIstruz.Text = MsgLoader.GetMsg(1846)
            VarCmdS = 3
            VarCmdOpDef = ""
            Exit Sub
        End If

        If VarCmdS <> 3 Then Exit Sub
        Dim Qt As New co3d
        Dim TipoQuota As Short
        Dim QuotaZ As Double
        Dim VettoreRif As String = ""
        ' When the input cannot be parsed the method returns while VarCmdS is still 3, so the user
        ' can type the value again. Only QuotaZ is used below.
        If Not EstraiCoordinate(StriCmd, Qt, TipoQuota, QuotaZ, VettoreRif) Then Exit Sub

        ' Undo record layout: a Short operation code 3, the view ThpFinCAD, then a four-byte slot
        ' that the Seek leaves empty and that is filled with the entity count once the loop has
        ' run.
        ReindirFileUndo()
        MemUndo.Write(CType(3, Short))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Seek(4, SeekOrigin.Current)
        Dim Ninc As Integer = 0

        For i = 1 To entGrafiche.GetCount
            ' Se è una polilinea
            Dim entLista As Disegno = entGrafiche.EntDisPiantaByIndex(i)
            ' Only selected entities of type 8 change. Entity and vertex indexes are 1-based.
            ' Example: a selected polyline with vertices at Z 10, 12 and 9 and QuotaZ 15 ends with
            ' all three at 15.
            If entLista.Tipo = 8 And entLista.Sel Then
                ' Undo data is stored before the vertices are touched. Ninc is passed in, and its
                ' value after the loop is what gets written as the record count.
                MemorizzaDatiUndoCAD(Ninc, entLista, i)
                For j = 1 To entLista.Num
                    entLista.Vertex(j).z = QuotaZ
                Next

                ' Deselecting each processed polyline leaves the selection empty of them when the
                ' command rearms.
                entLista.Sel = False
            End If
        Next
        ' Seek back to absolute offset 4, the slot reserved after the header, and overwrite it
        ' with the final count. This lines up only while the header stays four bytes long.
        MemUndo.Seek(4, SeekOrigin.Begin)
        MemUndo.Write(Ninc)
        MemUndo.Close()
        RigeneraGrafica(False)
        AggiornaAutoGestioneProgetto()
        LblIstruz.Text = MsgLoader.GetMsg(1207)
        VarCmdS = 1
        VarCmdOpDef = MsgLoader.GetMsg(601)
    End Sub

#Region "Gestione File"
#Region "Nuovo lavoro"

    ''' <summary>
    ''' Creates a new job, either empty or from a template file the user picks, then resets every
    ''' per-job array and the default project before refreshing the interface. Cancelling the first
    ''' dialog does nothing. Cancelling the template picker closes frm_OpCalc and returns before any
    ''' document is created.
    ''' </summary>
    Private Sub NuovoLavoro()

        ' Chiedo se creare un nuovo lavoro da modello vuoto o da template
        Dim NewVuoto As Boolean = True
        Dim frmazione As New frm_NewJobOpts
        Dim d As DialogResult = frmazione.ShowDialog()
        If d = DialogResult.OK Then
            NewVuoto = frmazione.opNuovoVuoto.Checked
        End If
        frmazione.Close()
        frmazione.Dispose()

        If d = DialogResult.OK Then

            Dim FileModello As String = ""
            Dim opzioni As New CubeDocument.CreateCubeDocumentOptions

            If Not NewVuoto Then

                ' Se lavoro da template
                ' Apro template
                Dim OpenFileModello As New OpenFileDialog
                OpenFileModello.FileName = ""
                OpenFileModello.Filter = MsgLoader.GetMsg(592) & " (*." & templateExtens & ")|*." & templateExtens
                OpenFileModello.FilterIndex = 0
                ThpFinCAD = CAD_PIANTA
                If OpenFileModello.ShowDialog = DialogResult.OK Then
                    FileModello = OpenFileModello.FileName
                Else
                    frm_OpCalc.Close()
                    frm_OpCalc.Dispose()
                    OpenFileModello.Dispose()
                    Exit Sub
                End If
                OpenFileModello.Dispose()
            End If
            ' Creo documento
            opzioni.createLayer0 = NewVuoto
            createAndActivateDocument(opzioni)
            Dim doc As CubeDocument = getActiveDocument()

            Dim layers As CubeLayers = doc.GetLayers()
            doc.GetEntRaster()

            ' Creo vettore libretti
            LibrettiMisure = New LibrettoMisureTot(0) {}
            LibrettiMisure(0).LibStaz = New CubeDoc.Types.LibrettoTPS(0) {}
            LibrettiMisure(0).LibSelvabex = New CubeDoc.Types.LibrettoSelvabex(0) {}
            LibrettiMisure(0).LibXYZ = New CubeDoc.Types.LibrettoXYZ(0) {}
            LibrettiMisure(0).LibLivell = New CubeDoc.Types.LibrettoLivell(0) {}
            LibrettiMisure(0).LibGPS = New CubeDoc.Types.LibrettoGPS(0) {}
            LibrettiMisure(0).LibLatLong = New CubeDoc.Types.LibrettoLatLong(0) {}
            LibrettiMisure(0).Inquadramenti = New CubeDoc.Types.LibrettoInquadramenti(0) {}
            LibrettiMisure(0).Poligonali = New String(0) {}
            LibrettiMisure(0).PuntiGPS = New PuntoGPS(0) {}

            ' Creo vettore estremi sezioni
            ReDim DistProgSez(0)
            ReDim QtSez(0)
            ReDim NomiPSez(0)
            ReDim ZLivellette(0)
            ReDim idxLivellette(0)

            ' Creo vettore della nuvola di punti
            ReDim Nuvole(0)

            ' Creo vettore di matrici terreno
            ReDim ThpDEM(0)
            ReDim MappaDTM(0)


            ' Creo vettore dei piani di calcolo
            ReDim PianiProgetto(0)

            ' Creo vettore dei progetti
            ReDim ProgettiSez(0)
            ReDim EntProgSez(0)

            ' Reimposto le variabili di ambiente
            VariabiliDefault()
            GetLineCAD()

            ' These are assigned after VariabiliDefault and GetLineCAD, so the -1 values are the
            ' ones the following calls see.
            ImpostDis(1) = -1
            ImpostDis(2) = -1
            ImpostDis(3) = -1

            ' Both branches define the same default project, with id 1 at index 1, and make it
            ' active. In the template branch, ApriModelloLavoro runs only after that project
            ' exists.
            If NewVuoto Then

                LayerActive = 1

                ReDim ProgettiSez(1)
                ProgettiSez(1).Nome = MsgLoader.GetMsg(461)
                ProgettiSez(1).Tipo = 1
                ProgettiSez(1).id = 1
                ProgettiSez(1).Aree = True
                ProgettiSez(1).DistParz = True
                ProgettiSez(1).DistProg = False
                ProgettiSez(1).QRosse = True
                ProgettiSez(1).QProgetto = False
                ProgettiSez(1).Pend = False
                idProgSezAttivo = 1
            Else

                ' Imposto il progetto deviazioni di default con id=1
                ReDim ProgettiSez(1)
                ProgettiSez(1).Nome = MsgLoader.GetMsg(461)
                ProgettiSez(1).Tipo = 1
                ProgettiSez(1).id = 1
                ProgettiSez(1).Aree = True
                ProgettiSez(1).DistParz = True
                ProgettiSez(1).DistProg = False
                ProgettiSez(1).QRosse = True
                ProgettiSez(1).QProgetto = False
                ProgettiSez(1).Pend = False
                idProgSezAttivo = 1
                ApriModelloLavoro(FileModello)
            End If
            ' frm_OpCalc is closed on this path as well as on the cancelled-template path above.
            frm_OpCalc.Close()
            frm_OpCalc.Dispose()



            My.Settings.Limiti3DCalc = False


            ThpFinCAD = CAD_PIANTA
            CancellaFileTemp()

            PopolaListaLayer()
            ResettaComandi()

            LayoutByVariabili()
            AggiornaAutoGestioneProgetto()

            Me.Text = MsgLoader.GetMsg(430)

            GestioneViste(MsgLoader.GetMsg(1383))

            RigeneraGrafica(False)


        End If

    End Sub

#End Region

#Region "Apri lavoro"

    ''' <summary>
    ''' Opens a job file (filter 1) or a backup (filter 2) through InOutData and rebuilds the form
    ''' around it. The folder of the chosen file becomes the current job folder and is stored in the
    ''' settings. Only a successful read of a regular job binds the window to the file. A backup, or
    ''' a failed read, leaves the session without a bound file and with Salvato False.
    ''' </summary>
    Private Sub ApriLavoro()

        Dim OpenFileDialog1 As New OpenFileDialog
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = MsgLoader.GetMsg(593) & " (*." & fileExtens & ")|*." & fileExtens & "|" &
            MsgLoader.GetMsg(594) & " (*." & backupExtens & ")|*." & backupExtens
        ' With CubeManager, two more filters are offered. Only indexes 1 and 2 are read below, so
        ' any other choice leaves ok False.
        If isCubeManager() Then
            OpenFileDialog1.Filter = MsgLoader.GetMsg(593) & " (*." & fileExtens & ")|*." & fileExtens & "|" &
                MsgLoader.GetMsg(594) & " (*." & backupExtens & ")|*." & backupExtens & "|" &
                MsgLoader.GetMsg(2527) & " (*." & MsgLoader.GetMsg(1357) & ")|*." & MsgLoader.GetMsg(1357) & "|" &
                MsgLoader.GetMsg(2526) & " (*." & MsgLoader.GetMsg(1359) & ")|*." & MsgLoader.GetMsg(1359)
        End If
        OpenFileDialog1.FilterIndex = 0
        ThpFinCAD = CAD_PIANTA

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

            Cursor.Current = Cursors.WaitCursor

            Dim FileLavoro As String = OpenFileDialog1.FileName
            Dim FileAperto As String = OpenFileDialog1.SafeFileName
            ' Removing the safe file name from the full path leaves the folder with its trailing
            ' separator. For example, C:\Jobs\site1.ext with name site1.ext gives C:\Jobs\.
            CartellaLavoroAttuale = Replace(FileLavoro, FileAperto, "")
            My.Settings.CartellaLavoroAttuale = CartellaLavoroAttuale
            CancellaFileTemp()
            VariabiliDiPartenza()
            VariabiliDefault()

            Dim ok As Boolean

            Dim ioData As New InOutData

            If OpenFileDialog1.FilterIndex = 1 Then

                ok = ioData.ApriFileLavoro(FileLavoro, MinAutosave, VersioneFile, ScalaPianta, SpessoriVideo, DMOffSet1, DMOffSet2, DMTipoSimb,
                                           DMPrec, DMSopprimi, DMSimb, DMHText, DMPosQt,
                                           DMFont, DMPrefix, DMSuffix, DMTpSimbQt, DMSimbQt, Elevazione, ModoQuota, PosFincSez, PtModoRil, PtDimEtic)
                If ok Then
                    ' Copio il file in tbk
                    Dim FileBack As String = FileLavoro.Substring(0, FileLavoro.Length - 3) & "tbk"
                    System.IO.File.Copy(FileLavoro, FileBack, True)
                End If

            ElseIf OpenFileDialog1.FilterIndex = 2 Then

                ' A backup is read with the same reader as a job, but no further backup is copied
                ' from it.
                ok = ioData.ApriFileLavoro(FileLavoro, MinAutosave, VersioneFile, ScalaPianta, SpessoriVideo, DMOffSet1, DMOffSet2, DMTipoSimb,
                                           DMPrec, DMSopprimi, DMSimb, DMHText, DMPosQt, DMFont, DMPrefix, DMSuffix, DMTpSimbQt, DMSimbQt, Elevazione, ModoQuota,
                                           PosFincSez, PtModoRil, PtDimEtic)

            End If
            ioData = Nothing


            ' The interface is rebuilt whether or not the read succeeded.
            CostruisceLineeLibretto()
            GestioneViste(MsgLoader.GetMsg(1383))

            LayoutByVariabili()

            PopolaListaLayer()

            ResettaComandi()

            AggiornaAutoGestioneProgetto()

            RigeneraGrafica(False)


            ' A successful job open marks the work as saved, shows the path in the title and
            ' updates the recent list. The other cases clear FileThpAperto and recompute the scale
            ' box and CharFact from ScalaPianta.
            If ok Then
                If OpenFileDialog1.FilterIndex = 1 Then
                    FileThpAperto = FileLavoro
                    Salvato = True
                    Me.Text = NomeProdotto & " - [" & FileThpAperto & "]"
                    AggiornaLavoriRecenti()
                ElseIf OpenFileDialog1.FilterIndex = 2 Then
                    FileThpAperto = ""
                    Salvato = False
                    Me.Text = MsgLoader.GetMsg(430)
                    ListScale.Text = "1:" + ScalaPianta.ToString().Trim()
                    ' CharFact is the plan scale times the distance unit factor; for example,
                    ' scale 500 with UniMisDist 1 gives 500.
                    CharFact = ScalaPianta * UniMisDist
                End If
            Else
                FileThpAperto = ""
                Salvato = False
                Me.Text = MsgLoader.GetMsg(430)
                ListScale.Text = "1:" + ScalaPianta.ToString().Trim()
                CharFact = ScalaPianta * UniMisDist
            End If


            My.Settings.Limiti3DCalc = False

            ' The parametric label is drawn dark when ParamOnOff is set and in normal colours
            ' otherwise.
            If ParamOnOff Then
                lblOpParam.BackColor = SystemColors.ControlDarkDark
                lblOpParam.ForeColor = SystemColors.ControlLightLight
            Else
                lblOpParam.BackColor = SystemColors.Control
                lblOpParam.ForeColor = SystemColors.ControlText
            End If


            Cursor.Current = Cursors.Default

        End If
        OpenFileDialog1.Dispose()

        ' ricavo il sistema di riferimento
        Dim rsm As CubeRefSys = getActiveDocument().GetRefSys()
        Dim rsmParams As CubeRefSys.RefSysParams = rsm.GetRefSysParams(True)
        If rsmParams.refSysType <> CubeDoc.CubeRefSys.RefSysTypeEnum.SIST_GAUSS_BOAGA_ALL Then
            If rsmParams.gps_predef.Proiezione <> "" And rsmParams.gps_predef.Datum <> "" Then
                RefSystemDatum.Geodesia.LeggeDatumProiezioni(rsmParams.gps_predef.NomePaese, rsmParams.gps_predef.Proiezione, rsmParams.gps_predef.Datum, rsmParams.gps_predef)
                rsm.SetRefSysParams(rsmParams)
            End If
        End If


    End Sub

#End Region

#Region "Salva lavoro"

    ''' <summary>
    ''' Asks for a name and saves either the job (filter 1) or a template (filter 2), adding the
    ''' matching extension when it is missing. Returns True whenever the dialog was confirmed and
    ''' False on cancel.
    ''' </summary>
    Private Function SalvaLavoroConNome() As Boolean

        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.Filter = MsgLoader.GetMsg(593) & " (*." & fileExtens & ")|*." & fileExtens & "|" &
            MsgLoader.GetMsg(592) & " (*." & templateExtens & ")|*." & templateExtens
        SaveFileDialog1.FilterIndex = 0
        SaveFileDialog1.InitialDirectory = CartellaLavoroAttuale

        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then

            Dim FileSalvaNome As String = SaveFileDialog1.FileName

            ' The backward scan stops at the last backslash or colon, so D:\Jobs\a.ext gives
            ' D:\Jobs\ as the new current folder. A name with neither separator leaves the folder
            ' unchanged.
            For c = Len(FileSalvaNome) To 1 Step -1
                If Mid(FileSalvaNome, c, 1) = "\" Or Mid(FileSalvaNome, c, 1) = ":" Then
                    ' Copio la cartella dei lavori
                    CartellaLavoroAttuale = Mid(FileSalvaNome, 1, c)
                    My.Settings.CartellaLavoroAttuale = CartellaLavoroAttuale
                    Exit For
                End If
            Next

            Select Case SaveFileDialog1.FilterIndex
                Case 1
                    If Not FileSalvaNome.ToLower.EndsWith("." & fileExtens) Then FileSalvaNome &= "." & fileExtens
                    SalvaLavoro(FileSalvaNome, False)
                    ' Only a job save rebinds the open file, the title and the recent list; a
                    ' template save leaves them as they were.
                    FileThpAperto = FileSalvaNome
                    Me.Text = NomeProdotto & " - [" & FileThpAperto & "]"
                    AggiornaLavoriRecenti()
                Case 2
                    If Not FileSalvaNome.ToLower.EndsWith("." & templateExtens) Then FileSalvaNome &= "." & templateExtens
                    SalvaModelloLavoro(FileSalvaNome)
            End Select
            SaveFileDialog1.Dispose()
            Return True
        Else
            SaveFileDialog1.Dispose()
            Return False
        End If


    End Function

    ''' <summary>
    ''' Writes the job to another file without changing FileThpAperto, so the window stays bound to
    ''' the job already open.
    ''' </summary>
    Private Sub SalvaCopiaConNome()

        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.Filter = MsgLoader.GetMsg(593) & " (*." & fileExtens & ")|*." & fileExtens
        SaveFileDialog1.FilterIndex = 0

        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then


            Dim FileSalvaNome As String = SaveFileDialog1.FileName

            If Not FileSalvaNome.ToLower.EndsWith("." & fileExtens) Then FileSalvaNome &= "." & fileExtens

            ' The open path and the chosen name are compared as plain strings, and saving the copy
            ' over the open job is refused with a warning.
            If FileThpAperto = FileSalvaNome Then
                MessageBox.Show(MsgLoader.GetMsg(1361), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                SaveFileDialog1.Dispose()
                Exit Sub
            End If
            SalvaLavoro(FileSalvaNome, False)
        End If
        SaveFileDialog1.Dispose()

    End Sub

    ''' <summary>
    ''' Passes the display and dimension settings plus the 3D Z range to InOutData as a template.
    ''' Unlike a job save, no plan bitmap buffer or point options are passed.
    ''' </summary>
    Private Sub SalvaModelloLavoro(FileLavoro As String)

        Dim ioData As New InOutData
        ioData.SalvaModelloLavoro(FileLavoro, VersioneFile, ScalaPianta, SpessoriVideo, DMOffSet1, DMOffSet2, DMTipoSimb,
                                  DMPrec, DMSopprimi, DMSimb, DMHText, DMPosQt, DMFont, DMPrefix, DMSuffix,
                                  DMTpSimbQt, DMSimbQt, Elevazione, ModoQuota, PosFincSez, MaxZ_V3D, MinZ_V3D)

    End Sub

    ''' <summary>
    ''' Reads a template through InOutData with the same settings fields as arguments. NuovoLavoro
    ''' calls it after resetting the defaults and creating the default project.
    ''' </summary>
    Private Sub ApriModelloLavoro(FileModello As String)

        Dim ioData As New InOutData
        ioData.ApriModelloLavoro(FileModello, VersioneFile, ScalaPianta, SpessoriVideo, DMOffSet1, DMOffSet2, DMTipoSimb,
                                   DMPrec, DMSopprimi, DMSimb, DMHText, DMPosQt, DMFont, DMPrefix, DMSuffix, DMTpSimbQt, DMSimbQt, Elevazione, ModoQuota,
                                   PosFincSez)

    End Sub

    ''' <summary>
    ''' Saves the whole job with the wait cursor shown. Fast and the plan bitmap buffer are passed
    ''' straight to InOutData.
    ''' </summary>
    Private Sub SalvaLavoro(FileLavoro As String, Fast As Boolean, Optional tipo As Short = 1)

        Cursor.Current = Cursors.WaitCursor

        Dim ioData As New InOutData

        ioData.SalvaLavoro(FileLavoro, Fast, BufferBitmapPianta, VersioneFile, ScalaPianta, SpessoriVideo, DMOffSet1, DMOffSet2, DMTipoSimb,
                           DMPrec, DMSopprimi, DMSimb, DMHText, DMPosQt, DMFont, DMPrefix, DMSuffix, DMTpSimbQt, DMSimbQt, Elevazione, ModoQuota,
                           PosFincSez, PtModoRil, PtDimEtic, MaxZ_V3D, MinZ_V3D)

        Cursor.Current = Cursors.Default

    End Sub

#End Region

#Region "Importazioni"

    ''' <summary>
    ''' Imports a DXF, or a DWG converted to DXF first, into the active document when the plan or 3D
    ''' view is current. The undo record, with operation code 6, stores the plan-entity, point and
    ''' layer counts taken before the load. The temporary DWG and DXF copies in ThpTempDir are
    ''' removed afterwards.
    ''' </summary>
    Private Sub ImportaDXF()

        Dim doc As CubeDocument = getActiveDocument()

        Dim layers As CubeLayers = doc.GetLayers
        Dim puntiTopo As CubePuntiTopo = doc.GetPuntiTopo
        Dim entpianta As CubeEntDisPianta = doc.GetEntDisPianta()

        Dim OpenFileDialog1 As New OpenFileDialog
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = MsgLoader.GetMsg(1093) & "|*.dxf;*.dwg|" & MsgLoader.GetMsg(2457) & " (*.dxf)|*.dxf|" & MsgLoader.GetMsg(2458) & " (*.dwg)|*.dwg"
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

            Dim FileCAD As String = OpenFileDialog1.FileName
            If System.IO.File.Exists(FileCAD) Then

                Cursor.Current = Cursors.WaitCursor

                Try
                    ' A DWG is copied into the temp folder and converted to DXF R2000 by
                    ' a9convert.exe from the program folder. Both paths are wrapped in Chr(34)
                    ' quotes so that spaces survive, and the import then reads the converted file.
                    If FileCAD.ToLower.EndsWith("dwg") Then
                        If File.Exists(Application.StartupPath + "\a9convert.exe") Then
                            File.Copy(FileCAD, ThpTempDir + "\dwgtemp.dwg", True)
                            Dim startInfo As New ProcessStartInfo
                            startInfo.FileName = Application.StartupPath + "\a9convert.exe"
                            startInfo.Arguments = " " + Convert.ToChar(34) + ThpTempDir + "\dwgtemp.dwg" + Convert.ToChar(34) + " " +
                                Convert.ToChar(34) + ThpTempDir + "\dwgtemp.dxf" + Convert.ToChar(34) + " DXF R2000"
                            startInfo.WindowStyle = ProcessWindowStyle.Hidden
                            Using prc As Process = Process.Start(startInfo)
                            ' The method blocks until the converter exits. When no output file was
                            ' produced, it reports this and stops.
                            prc.WaitForExit()
                            If prc.HasExited Then
                                FileCAD = ThpTempDir + "\dwgtemp.dxf"
                                If Not File.Exists(FileCAD) Then
                                    MessageBox.Show(MsgLoader.GetMsg(20074), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                                    OpenFileDialog1.Dispose()
                                    Exit Sub
                                End If
                            End If
                            End Using
                        Else
                            MessageBox.Show(MsgLoader.GetMsg(20075), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                            OpenFileDialog1.Dispose()
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End If
                    End If
                Catch ex As Exception
                    ' Any error during the copy or the conversion shows the same message as a
                    ' missing output and stops the import.
                    MessageBox.Show(MsgLoader.GetMsg(20074), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    OpenFileDialog1.Dispose()
                    Exit Sub
                End Try

                OpenFileDialog1.Dispose()

                ResettaComandi()
                ResetSelezione()

                ' In views other than plan or 3D nothing is imported, even though the dialog has
                ' already been closed.
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    ReindirFileUndo()
                    ' Undo record: Short code 6, the view, then the entity, point and layer counts
                    ' read before the import.
                    MemUndo.Write(CType(6, Short))
                    MemUndo.Write(ThpFinCAD)

                    Dim i As Integer
                    i = entpianta.GetCount
                    MemUndo.Write(i)

                    i = puntiTopo.GetCount
                    MemUndo.Write(i)

                    i = layers.GetCount
                    MemUndo.Write(i)
                    MemUndo.Close()

                    Dim ioData As New InOutData
                    Try
                        ' A load error is reported and the progress bar is hidden, but the refresh
                        ' steps below still run.
                        ioData.LoadDXF(FileCAD, ScalaPianta)
                    Catch ex As Exception
                        MessageBox.Show(MsgLoader.GetMsg(1576), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ProgBar.Visible = False
                    End Try
                    ioData = Nothing

                    Cursor.Current = Cursors.WaitCursor

                    InviaComando(MsgLoader.GetMsg(1088), True)

                    PopolaListaLayer()
                    AggiornaAutoGestioneProgetto()

                    ' Both temp files are deleted on this path; they exist only when a DWG was
                    ' converted.
                    If System.IO.File.Exists(ThpTempDir + "\dwgtemp.dxf") Then System.IO.File.Delete(ThpTempDir + "\dwgtemp.dxf")
                    If System.IO.File.Exists(ThpTempDir + "\dwgtemp.dwg") Then System.IO.File.Delete(ThpTempDir + "\dwgtemp.dwg")

                    Cursor.Current = Cursors.Default
                End If
            End If
        Else
            OpenFileDialog1.Dispose()
            Cursor.Current = Cursors.Default
            Cursor.Show()
        End If

    End Sub

    ''' <summary>
    ''' CXF counterpart of the DXF import: same view check and refresh steps, undo operation code
    ''' 136 with the same three counts, and no conversion step.
    ''' </summary>
    Private Sub ImportaCXF()

        Dim doc As CubeDocument = getActiveDocument()

        Dim layers As CubeLayers = doc.GetLayers
        Dim puntiTopo As CubePuntiTopo = doc.GetPuntiTopo
        Dim entpianta As CubeEntDisPianta = doc.GetEntDisPianta()

        Dim OpenFileDialog1 As New OpenFileDialog
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = MsgLoader.GetMsg(1847) & " (*.cxf)|*.cxf"
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

            Dim FileCAD As String = OpenFileDialog1.FileName
            If System.IO.File.Exists(FileCAD) Then

                Cursor.Current = Cursors.WaitCursor

                OpenFileDialog1.Dispose()

                ResettaComandi()
                ResetSelezione()

                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    ReindirFileUndo()
                    MemUndo.Write(CType(136, Short))
                    MemUndo.Write(ThpFinCAD)

                    Dim i As Integer
                    i = entpianta.GetCount
                    MemUndo.Write(i)

                    i = puntiTopo.GetCount
                    MemUndo.Write(i)

                    i = layers.GetCount
                    MemUndo.Write(i)
                    MemUndo.Close()

                    Dim ioData As New InOutData
                    ioData.ImportaFileCXF(FileCAD)


                    Cursor.Current = Cursors.WaitCursor

                    InviaComando(MsgLoader.GetMsg(1088), True)

                    PopolaListaLayer()
                    AggiornaAutoGestioneProgetto()
                    Cursor.Current = Cursors.Default
                End If
            End If
        Else
            OpenFileDialog1.Dispose()
            Cursor.Current = Cursors.Default
            Cursor.Show()
        End If

    End Sub


    ''' <summary>
    ''' The drawing and project are refreshed only when the ASCII import reports success.
    ''' </summary>
    Private Sub ImportaFileASCII()
        Dim ioData As New InOutData
        If ioData.ImportaASCII_SuGrafica() Then
            RigeneraGrafica(False)
            AggiornaAutoGestioneProgetto()
        End If
    End Sub
    ''' <summary>
    ''' Shows the measurement-book check dialog, or a warning when there are no books. An upper
    ''' bound of 0, or an array that makes GetUpperBound throw, both count as none, matching the
    ''' single slot at index 0 that NuovoLavoro creates.
    ''' </summary>
    Public Sub ControllaLibrettiPresenti()

        Dim NrLibretti As Short
        Try
            NrLibretti = LibrettiMisure.GetUpperBound(0)
        Catch ex As Exception
            NrLibretti = 0
        End Try

        If NrLibretti = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(1614), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else

            Dim frmCtrLib As New frm_controlloLavori()
            frmCtrLib.ShowDialog()
            ' Annulla is the shared cancel flag, read after the dialog closes. Only when it is
            ' clear can the selected book be deleted through CancellaLavoro and the drawing
            ' refreshed.
            If Not Annulla Then
                If frmCtrLib.CancellaLibretto Then
                    Dim ioData As New InOutData
                    ioData.CancellaLavoro(frmCtrLib.LibrettoSelezionato, False)

                End If
                frmCtrLib.Close()
                frmCtrLib.Dispose()

                RigeneraGrafica(False)
                AggiornaAutoGestioneProgetto()
            Else
                frmCtrLib.Close()
                frmCtrLib.Dispose()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Opens the import utility for the item named in voce and clears CmdTrasp once the modal
    ''' dialog closes.
    ''' </summary>
    Public Sub CaricaUtilità(voce As String)
        Dim frmUti As New ArchPunti.frmImportUtility
        frmUti.CosaCopia = voce
        frmUti.ShowDialog()
        CmdTrasp = False
    End Sub

    ''' <summary>
    ''' The drawing, layer list and project are refreshed only when the RW5 import reports success;
    ''' the Geogis and CubeA imports below follow the same rule.
    ''' </summary>
    Public Sub ImportaFileRW5()
        Dim ioData As New InOutData
        If ioData.ImportaRW5() Then
            RigeneraGrafica(False)
            PopolaListaLayer()
            AggiornaAutoGestioneProgetto()
        End If
    End Sub

    Public Sub ImportaFileGeogis()
        Dim ioData As New InOutData
        If ioData.ImportaGeogis() = True Then
            RigeneraGrafica(False)
            PopolaListaLayer()
            AggiornaAutoGestioneProgetto()
        End If
    End Sub

    Public Sub ImportaFileCubeA()
        Dim ioData As New InOutData
        If ioData.ImportaCubeA() = True Then
            RigeneraGrafica(False)
            PopolaListaLayer()
            AggiornaAutoGestioneProgetto()
        End If
    End Sub

#End Region

#Region "Esportazioni"
    ''' <summary>
    ''' Writes a length-prefixed, NUL-terminated string: a NUL is appended, the character count
    ''' including it is written as a Short, then each character. Example: "AB" writes 3 as a
    ''' two-byte Short, then A, B and the NUL.
    ''' </summary>
    Public Sub ScriveStringaGeoGis(S0 As String, ByVal binary_w As BinaryWriter)
        S0 = S0 + Chr(0)
        Dim B0 As Char, N0 As Short
        N0 = Len(S0)
        binary_w.Write(N0)
        For t As Integer = 1 To N0
            B0 = CChar(Mid(S0, t, 1))
            ' BinaryWriter.Write(Char) encodes with the writer's encoding, so a non-ASCII
            ' character can take more than one byte while the prefix counts characters.
            binary_w.Write(B0)
        Next
    End Sub

    ''' <summary>
    ''' Hands the export kind in what to ExportGPS and runs the export.
    ''' </summary>
    Public Sub EsportaFileGPS(what As String)
        Dim esportazione As New ExportGPS() With {.what = what}
        esportazione.doExport()
    End Sub

#End Region
#End Region


End Class
