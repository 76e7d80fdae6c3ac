' Drives the main ribbon form's startup activation check, language switching and many ribbon
' buttons. Most click handlers only forward a command string to InviaComando, usually a localized
' text from GetMsg, so two buttons with the same message run the same command. On the first
' Activated or Shown event the form dismisses the splash screen and enables a timer that runs the
' activation check once. That check may show a link activation dialog and then an optional update
' check. A language change reloads messages and labels, then saves the choice to an ini file,
' which Italiano_Altro reads back to show or hide language-specific ribbon items. Other handlers
' edit the active document's reference system, build local point lists from field books, and use
' timers to throttle redraws and blink a warning.
Option Explicit On

Imports System.Math
Imports System.IO
Imports System.Data.OleDb
Imports CubeDoc.Types
Imports System.Text
Imports ActivationCube


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm


    Private Structure Contour
        Dim Coord As co3d
        Dim ind_1 As Integer
        Dim ind_2 As Integer
    End Structure

    ''' <summary>
    ''' Refreshes the texts that do not come from the form designer after the message table has
    ''' changed. The language buttons call it right after ApplicaMessaggi, so GetMsg already returns
    ''' the new language here.
    ''' </summary>
    Public Sub ApplicaCambioLingua()
        Dim LL As CubeDoc.CubeLayers = var_global.getActiveDocument.GetLayers()
        ProgettiSez(1).Nome = GetMsg(461)

        ' Only the five values 1, 100, 1000, 3 and 39 have a matching message. Any other distance
        ' unit leaves the label text as it was. The same mapping is repeated just below for the
        ' settings form's list.
        If CInt(var_global.UniMisDist) = 1 Then LblUniMis.Text = GetMsg(235)
        If CInt(var_global.UniMisDist) = 100 Then LblUniMis.Text = GetMsg(426)
        If CInt(var_global.UniMisDist) = 1000 Then LblUniMis.Text = GetMsg(427)
        If CInt(var_global.UniMisDist) = 3 Then LblUniMis.Text = GetMsg(428)
        If CInt(var_global.UniMisDist) = 39 Then LblUniMis.Text = GetMsg(429)

        If CInt(var_global.UniMisDist) = 1 Then My.Forms.frmImpostazioni.ListUniMis.Text = GetMsg(235)
        If CInt(var_global.UniMisDist) = 100 Then My.Forms.frmImpostazioni.ListUniMis.Text = GetMsg(426)
        If CInt(var_global.UniMisDist) = 1000 Then My.Forms.frmImpostazioni.ListUniMis.Text = GetMsg(427)
        If CInt(var_global.UniMisDist) = 3 Then My.Forms.frmImpostazioni.ListUniMis.Text = GetMsg(428)
        If CInt(var_global.UniMisDist) = 39 Then My.Forms.frmImpostazioni.ListUniMis.Text = GetMsg(429)

        ' Items are appended, not replaced, so each call adds one more entry to both lists.
        ListColor.Items.Add(GetMsg(567))
        ' The thickness entry is built from the active layer, found through LayerActive. Its
        ' stored value is divided by 10 before formatting with the pattern 0.00, so a stored 35
        ' becomes 3.5.
        ListSpess.Items.Add(GetMsg(567) & ": " & var_global.MyOutFormat(LL.LayerByIndex(CInt(var_global.LayerActive)).spessore / 10, "0.00", 0))

        frm_propPto.lbl_colore_simb.Text = GetMsg(567)
        frm_propPto.lbl_colore.Text = GetMsg(567)

    End Sub

    Private Sub RibbonButtonCubeA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCubeA.Click
        InviaComando(GetMsg(1078), True)
    End Sub

    Private Sub Timeraativazione_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeraAttivazione.Tick
        ' The timer is disabled before anything else so this handler runs only once. Without it, a
        ' later tick could start a second check while the modal activation dialog below is still
        ' pumping messages.
        TimeraAttivazione.Enabled = False

        Dim Deporg_Locale As String = var_globalGPS.GetDataFolder()
        ' The file lives in the data folder, and a 32-bit process looks for the name with the 32
        ' suffix. So a 64-bit process reads WCubeNumeri.cub and a 32-bit one reads
        ' WCubeNumeri32.cub.
        Dim Cubetxt As String = Deporg_Locale + "WCubeNumeri" + IIf(System.Environment.Is64BitProcess, "", "32") + ".cub"

        Dim AttivazioneRichiesta As Boolean = False

        If File.Exists(Cubetxt) Then
            Dim sw_rd As StreamReader = New StreamReader(Cubetxt, System.Text.Encoding.Default)
            ' Only the first line of the file is compared. A file that exists but is empty yields
            ' Nothing, which does not match a non-empty Risposta, so activation is required.
            Dim Numero As String = sw_rd.ReadLine
            sw_rd.Close()
            sw_rd.Dispose()
            Dim Domanda As String = ""
            Dim Risposta As String = ""
            globalVariables.ComponeDomanda(Domanda, Risposta)
            ' An empty Domanda after ComponeDomanda closes and disposes the whole main form. In
            ' that case the update check below is never reached.
            If Domanda = "" Then
                'Attivazione non necessaria
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If
            If Risposta = Numero Then
                'Attivazione non richiesta
                AttivazioneRichiesta = False
            Else
                'Attivazione richiesta
                AttivazioneRichiesta = True
            End If
        Else
            ' A missing number file is treated the same as a number that does not match.
            AttivazioneRichiesta = True
        End If


        'porta in primo piano
        SetForegroundWindow(Me.Handle)

        Dim vv As Boolean = CubeDoc.ModuleAppID.isCubeLink()

        ' The link activation dialog appears only when activation is required and isCubeLink
        ' reports true. With activation required but isCubeLink false, startup continues without
        ' the dialog.
        If AttivazioneRichiesta = True AndAlso vv Then
            Dim FR As FrmAttivazioneLink = New FrmAttivazioneLink
            FR.ShowDialog()
            ' Cancelling the activation dialog closes the main form, which ends the session before
            ' any update check.
            If FR.Annulla = True Then
                TimeraAttivazione.Dispose()
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If
        End If

        ' This is the automatic update check, run only when the AggWebAuto setting is on. The menu
        ' item further down calls the same updater with False.
        If My.Settings.AggWebAuto = True Then ProgramUpdater.CheckForUpdates(True)

        TimeraAttivazione.Dispose()
    End Sub

    Private Sub RibbonButtonImportaCubeA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImportaCubeA.Click
        InviaComando(GetMsg(1078), True)
    End Sub

    Private Sub RibbonButtonImportaRW5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImportaRW5.Click
        InviaComando(GetMsg(1081), True)
    End Sub

    Private Sub RibbonButtonRW5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRW5.Click
        InviaComando(GetMsg(1081), True)
    End Sub

    Private Sub RibbonButtonGeoGis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonGeoGis.Click
        InviaComando(GetMsg(1082), True)
    End Sub

    Private Sub RibbonButtonImportaGeoGis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImportaGeoGis.Click
        InviaComando(GetMsg(1082), True)
    End Sub

    Private Sub RibbonButtonInglese_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonInglese.Click
        Me.Cursor = Cursors.WaitCursor
        ' The steps run in a fixed order. Messages must be reloaded before ApplicaCambioLingua
        ' reads them, and writeOnFileLang must run before Italiano_Altro, because Italiano_Altro
        ' gets the language from the ini file through checkLanguage rather than from
        ' SelectLanguage.
        SelectLanguage(1)
        ApplicaMessaggi()
        ApplicaCambioLingua()
        writeOnFileLang(1)
        Italiano_Altro()
        Me.Cursor = Cursors.Default

        aggiornaModuli()
        MessageBox.Show(GetMsg(2027))  'restart the program to activate the new language'

    End Sub

    Private Sub RibbonButtonItaliano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonItaliano.Click
        Me.Cursor = Cursors.WaitCursor
        ' Same sequence as the English button, with language code 0. Code 0 is the only value for
        ' which Italiano_Altro shows its extra ribbon items.
        SelectLanguage(0)
        ApplicaMessaggi()
        ApplicaCambioLingua()
        writeOnFileLang(0)
        Italiano_Altro()
        Me.Cursor = Cursors.Default

        aggiornaModuli()
        MessageBox.Show(GetMsg(2027))  'restart the program to activate the new language'
    End Sub

    Private Sub RibbonButtonExpCube_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpCube.Click
        InviaComando(GetMsg(2024), True)
    End Sub

    Private Sub RibbonButtonExpRW5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpRW5.Click
        InviaComando(GetMsg(2025), False)
    End Sub

    Private Sub RibbonButtonExpGeoGis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpGeoGis.Click
        InviaComando(GetMsg(2026), False)
    End Sub

    Private Sub TimerGraphicsRedraw_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerGraphicsRedraw.Tick
        ' The flag is set elsewhere, so several redraw requests made between two ticks lead to a
        ' single RigeneraGrafica call. Clearing the flag before the redraw keeps any request
        ' raised during the redraw for the next tick.
        If timeToRedraw Then
            timeToRedraw = False
            RigeneraGrafica(True)
        End If
    End Sub

    Private Sub Ribbon1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ribbon1.Click

    End Sub

    Private Sub RibbonButtonExpPregeo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpPregeo.Click
        InviaComando("PregeoExp", False)
    End Sub

    Private Sub RibbonButtonExpGoogle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpGoogle.Click
        InviaComando(GetMsg(2028), False)
    End Sub

    Private Sub rito_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HandleCreated
        ' Snap mode 2 is forced on at every handle creation, while OpOsnap1 simply mirrors
        ' whatever Osnap(1) already holds. Both toolbar buttons are checked either way, and
        ' AttivaDisattivaSnapOggetto then applies the resulting snap state.
        Osnap(2) = True
        BtnOsnap2.CheckState = CheckState.Checked
        btnOsnap1.CheckState = CheckState.Checked
        OpOsnap2.Checked = Osnap(2)
        OpOsnap1.Checked = Osnap(1)
        AttivaDisattivaSnapOggetto()
    End Sub

    ''' <summary>
    ''' A single flag enables or disables a fixed set of ribbon buttons, panels and toolbar buttons
    ''' together. The last two buttons are hidden whatever value is passed.
    ''' </summary>
    Public Sub FunzioniLink(ByVal vv As Boolean)
        BtnArchPunti.Enabled = vv
        RibbonOrbMenuItemImpostaStili.Enabled = vv
        RibbonButtonEditTipoLinea.Enabled = vv
        RibbonButtonEditSimbPto.Enabled = vv
        RibbonButtonStileStampa.Enabled = vv
        RibbonButtonStileQuote.Enabled = vv
        RibbonButtonEditCampit.Enabled = vv
        RibbonButtonImpEMP.Enabled = vv
        RibbonButtonImpGIS.Enabled = vv
        RibbonButtonImpCXF.Enabled = vv
        RibbonButtonExpBMP.Enabled = vv
        RibbonButtonToAutoCAD.Enabled = vv
        RibbonButtonDataBase.Enabled = vv
        RibbonButtonDisFaccia.Enabled = vv
        RibbonButtonDisCampit.Enabled = vv
        RibbonButtonDisBarb.Enabled = vv
        RibbonButtonDisTXTdin.Enabled = vv
        RibbonButtonCreaSerie.Enabled = vv
        RibbonButtonImpBlocco.Enabled = vv
        RibbonButtonCADspecchio.Enabled = vv
        RibbonButtonCADscala.Enabled = vv
        RibbonButtonCADallinea.Enabled = vv
        RibbonButtonRaccVPoli.Enabled = vv
        RibbonButtonUniLinee.Enabled = vv
        RibbonButtonPerimetra.Enabled = vv
        RibbonButtonPoliVinc.Enabled = vv
        RibbonButtonOrtoPoli.Enabled = vv
        RibbonButtonMisVol.Enabled = vv
        RibbonButtonPropQuotatura.Enabled = vv
        RibbonButtonQTOrizz.Enabled = vv
        RibbonButtonQTVert.Enabled = vv
        RibbonButtonQtSelvabex.Enabled = vv
        RibbonButtonQtCurve.Enabled = vv
        RibbonButtonQtAltimetrie.Enabled = vv
        RibbonButtonQtAgg.Enabled = vv
        RibbonButtonCogoPti.Enabled = vv
        RibbonButtonEditSimb.Enabled = vv
        RibbonButtonCogoPti.Enabled = vv
        RibbonButtonAssocia.Enabled = vv
        RibbonButtonrototrasla2d3d.Enabled = vv
        RibbonButtonConversione.Enabled = vv
        RibbonPanelContPregeo.Enabled = vv
        RibbonPanelContEDM.Enabled = vv
        RibbonPanelContDTM.Enabled = vv
        RibbonPanelModifCont.Enabled = vv
        RibbonPanelDTMElab.Enabled = vv
        RibbonPanelCurveLiv.Enabled = vv
        RibbonButtonRasOpen.Enabled = vv
        RibbonButtonRasScan.Enabled = vv
        RibbonButtonRasExport.Enabled = vv
        RibbonButtonRasterCut.Enabled = vv
        RibbonButtonRasterPaste.Enabled = vv
        RibbonPanelModifRaster.Enabled = vv
        RibbonPanelPregeoProg.Enabled = vv
        RibbonPanelPregeoLib.Enabled = vv
        RibbonPanelPV_PD.Enabled = vv
        RibbonPanelTafMis.Enabled = vv
        RibbonPanelEDM.Enabled = vv
        RibbonButtonCreaBlocco.Enabled = vv
        RibbonButtonCopiaDB.Enabled = vv
        RibbonButtonAccorpaLibretti.Enabled = vv
        BtnOsnap12.Enabled = vv
        BtnOsnap13.Enabled = vv
        BtnOsnap14.Enabled = vv
        btnBarbetta.Enabled = vv
        btnFaccia3D.Enabled = vv
        btnCampitura.Enabled = vv
        BtnTestoDin.Enabled = vv
        ToolStripButtonMisVol.Enabled = vv
        btnSpecchio.Enabled = vv
        btnScala.Enabled = vv
        btnAllinea.Enabled = vv
        RibbonButtonLivellazioneTrigonometrica.Enabled = vv
        RibbonButtonLivellazioneGeometrica.Enabled = vv
        RibbonButtonContAutomatico.Enabled = vv
        RibbonButtonPostprocessing.Enabled = vv
        RibbonButtonSistemaRiferimento.Visible = False
        RibbonButtonSchemaLibretto.Visible = False
    End Sub

    Public Sub Italiano_Altro()
        ' The value comes from the ini file, not from the language currently loaded in memory. Any
        ' value other than 0, including the default 1 returned when the key is absent, takes the
        ' Else branch.
        Dim lang As Integer = checkLanguage()
        If lang = 0 Then
            'italian
            'funzioni per relazioni pregeo'
            RibbonButtonPregeoIN.Visible = True
            RibbonButtonImpPregeo.Visible = True
            RibbonButtonExpPregeo.Visible = True
            ' The small images are assigned when the buttons are shown and cleared to Nothing when
            ' they are hidden.
            RibbonButtonImpPregeo.SmallImage = My.Resources.Pregeo16
            RibbonButtonExpPregeo.SmallImage = My.Resources.Pregeo16
            RibbonButtonImpPregeo1.Visible = True
            RibbonTabPregeo.Visible = True
            RibbonPanelContPregeo.Visible = True
            'funzioni Pregeo (fine)'
            RibbonButtonCopiaGrigliatiIGM.Visible = True

        Else
            'altro da italiano
            'funzioni per relazioni pregeo'
            RibbonButtonPregeoIN.Visible = False
            RibbonButtonImpPregeo.Visible = False
            RibbonButtonExpPregeo.Visible = False
            RibbonButtonImpPregeo1.Visible = False
            RibbonButtonImpPregeo.SmallImage = Nothing
            RibbonButtonExpPregeo.SmallImage = Nothing
            RibbonTabPregeo.Visible = False
            RibbonPanelContPregeo.Visible = False
            'funzioni Pregeo (fine)'
            RibbonButtonCopiaGrigliatiIGM.Visible = False

        End If
    End Sub

    Private Sub RibbonButtonExpShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpShape.Click
        InviaComando(GetMsg(2029), False)
    End Sub

    Private Sub rito_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.Shown
        ' Activated fires every time the window regains focus. The flag makes this startup
        ' sequence run only the first time.
        ' Shown starts it too: with no window manager (Xvfb) Mono raises no Activated.
        If AttivazioneForm = True Then Exit Sub
        AttivazioneForm = True
        ' SplashScreen.Invoke runs Dispose on the thread that owns the splash screen. In the
        ' Visual Basic application framework the splash screen runs on its own thread, so it
        ' cannot be disposed directly from this one.
        If My.Application.SplashScreen IsNot Nothing Then My.Application.SplashScreen.Invoke(New DisposeDelegate(AddressOf My.Application.SplashScreen.Dispose))
        Me.Show()
        Me.BringToFront()
        ' The activation check is deferred to TimeraAttivazione, so it only starts once the main
        ' window has been shown and brought to front.
        TimeraAttivazione.Enabled = True
    End Sub

    ''' <summary>
    ''' This parameterless delegate wraps the splash screen's Dispose method so it can be passed to
    ''' Invoke.
    ''' </summary>
    Private Delegate Sub DisposeDelegate()

    Private Sub rito_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
    End Sub

    Private Sub RibbonButtonCaricaLibretto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCaricaLibretto.Click
        InviaComando(GetMsg(2030), True)
    End Sub

    Private Sub RibbonButtonR2Plus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonR2Plus.Click
        InviaComando("r2/r2splus", True)
    End Sub

    Private Sub RibbonButtonR2L_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonR2L.Click
        InviaComando("r2lplus", True)
    End Sub

    Private Sub TimerFieldBooktoRelaborate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerFieldBooktoRelaborate.Tick
        ' blinkCount cycles through 0 to 9. While field books need reprocessing, the label is
        ' visible for counts 0 to 6 and hidden for 7 to 9, so it shows for seven ticks out of ten.
        blinkCount = (blinkCount + 1) Mod 10

        If verificaLibrettiDaRielaborare() = True Then
            WarningLabel.Visible = blinkCount < 7

        Else
            ' Once nothing is left to reprocess, the label is hidden at once, whatever the blink
            ' phase.
            WarningLabel.Visible = False
        End If
    End Sub

    Private Sub WarningLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarningLabel.Click
        InviaComando(GetMsg(2032), True)
    End Sub

    Private Sub RibbonButtonR1Plus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonR1Plus.Click
        InviaComando("r1plus", True)
    End Sub

    Private Sub RibbonButtonChiamaLibretto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonChiamaLibretto.Click
        InviaComando(GetMsg(2031), True)
    End Sub

    Private Sub RibbonButtonVedilibretto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonVedilibretto.Click
        InviaComando(GetMsg(2032), True)
    End Sub

    Private Sub RibbonOrbMenuCheckUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuCheckUpdates.Click
        ProgramUpdater.CheckForUpdates(False)
    End Sub

    Public Shared Function checkLanguage() As Integer
        Dim startPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        ' The ini path is built from the common application data folder. The key joins the
        ' updater's prefix with the major version, so each major version keeps its own language
        ' entry in the Languages section.
        Dim fullFileName As String = startPath & "\ObsatoSrl\Obsato.ini"
        Dim iniKey As String = ProgramUpdater.obsatoSrlIniKeyPrefix() & ProgramUpdater.appVersionMajor
        Dim lang As Integer
        'retrieve entry from file'
        lang = IniFileReadStrValue(fullFileName, "Languages", iniKey, "1")
        Return lang
    End Function

    Public Shared Sub writeOnFileLang(lang As Integer)
        Dim startPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Dim fullFileName As String = startPath & "\ObsatoSrl\Obsato.ini"
        Dim iniKey As String = ProgramUpdater.obsatoSrlIniKeyPrefix() & ProgramUpdater.appVersionMajor
        'write string on file'
        IniFileWriteStrValue(fullFileName, "Languages", iniKey, lang.ToString(), False)

    End Sub

    Private Sub RibbonButtonPregeoElaborato_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPregeoElaborato.Click
        InviaComando(GetMsg(945), True)
    End Sub

    Private Sub RibbonButtonFileDat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonFileDat.Click
        InviaComando(GetMsg(2033), True)
    End Sub

    Private Sub RibbonButtonLibrettoElaborato_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLibrettoElaborato.Click
        InviaComando(GetMsg(945), True)
    End Sub

    Private Sub RibbonButtontaslapuntitopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtontaslapuntitopo.Click
        InviaComando(GetMsg(2499), True)
    End Sub

    Private Sub PicCAD3D_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCAD3D.MouseDoubleClick
        ' Only a middle-button double-click on the drawing area sends a command. Double-clicks
        ' with other buttons do nothing here.
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            InviaComando(GetMsg(1088), True)  'blocco'
        End If

    End Sub

    Private Sub RibbonButtonFileDat_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonFileDat_1.Click
        InviaComando(GetMsg(2033), True)
    End Sub

    Private Sub RibbonButtonCopiaImmagine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCopiaImmagine.Click
        InviaComando(GetMsg(2034), True)
    End Sub

    Private Sub RibbonButtonCopiaDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCopiaDB.Click
        InviaComando(GetMsg(2035), True)
    End Sub

    Private Sub RibbonButtonON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonON.Click
        ' Both the ON and OFF buttons only flip schemaLibrettoOn and redraw with False. The
        ' field-book lines themselves are not rebuilt here.
        schemaLibrettoOn = True
        RigeneraGrafica(False)
    End Sub

    Private Sub RibbonButtonOFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonOFF.Click
        schemaLibrettoOn = False
        RigeneraGrafica(False)
    End Sub

    Private Sub RibbonOpzioni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOpzioni.Click
        Dim f As New LibrettoMisure.frm_SchemaLibretto(variabiliSchemaLibretto)
        ' The settings object is passed to the dialog. Only on OK are the values stored in the
        ' settings, the field-book lines rebuilt from them, and the drawing redrawn. In every case
        ' the dialog is disposed.
        If f.ShowDialog() = DialogResult.OK Then
            variabiliSchemaLibretto.storeInSettings()
            CostruisceLineeLibretto()
            RigeneraGrafica(False)
        End If
        f.Dispose()
    End Sub
    Private Sub RibbonButtonPredefinito_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPredefinito.Click
        Dim activeDoc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim CubeP As CubeDoc.CubePuntiTopo = activeDoc.GetPuntiTopo
        Dim refSysPa As CubeDoc.CubeRefSys.RefSysParams
        refSysPa = activeDoc.GetRefSys.GetRefSysParams
        ' When a predefined reference system is already set, the user is warned first, and Cancel
        ' leaves the document untouched.
        If refSysPa.refSysType = CubeDoc.CubeRefSys.RefSysTypeEnum.rstPredefined Then
            If MessageBox.Show(GetMsg(2525), GetMsg(458), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then Exit Sub
        End If

        ' A predefined system is turned into a custom one and its parameters are reset with
        ' InitPredefinedParams before the datum dialog opens. The dialog then starts from those
        ' reset values rather than the old predefined ones.
        If refSysPa.refSysType = CubeDoc.CubeRefSys.RefSysTypeEnum.rstPredefined Then
            refSysPa.refSysType = CubeDoc.CubeRefSys.RefSysTypeEnum.rstCustom
            refSysPa.InitPredefinedParams()
        End If
        Dim param As New RefSystemDatum.Frm_refDatum.RefDatumDlgParams()
        param.SistemaRiferimento = refSysPa.gps_predef
        Dim f As New RefSystemDatum.Frm_refDatum(param)
        ' The chosen datum is read back from param after the dialog closes. Cancelling disposes
        ' the dialog and returns before any change is written to the document.
        f.ShowDialog()
        If f.Annulla = True Then
            f.Dispose()
            Exit Sub
        End If
        refSysPa.gps_predef = param.SistemaRiferimento
        ' The parameters are written back to the document explicitly with SetRefSysParams. The
        ' coordinate transformation only runs after this, so it works with the new system.
        activeDoc.GetRefSys.SetRefSysParams(refSysPa)

        ' TrasformaCoordinate receives the upper bound of the LibrettiMisure array.
        Dim vv As Integer = LibrettiMisure.GetUpperBound(0)
        ' An exception from TrasformaCoordinate is caught and shown to the user. The reference system set
        ' above stays in the document.
        Try
            TrasformaCoordinate(vv)
        Catch ex As Exception
            vv = 0
            MessageBox.Show(ex.Message, GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        f.Dispose()
    End Sub

    Private Sub RibbonButtonSistemaLocale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSistemaLocale.Click

        Dim activeDoc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim CubeP As CubeDoc.CubePuntiTopo = activeDoc.GetPuntiTopo
        Dim CubeRefSys As CubeDoc.CubeRefSys = activeDoc.GetRefSys
        ' Here the warning comes when the current system is not predefined, the reverse of the
        ' check in RibbonButtonPredefinito.
        If CubeRefSys.GetRefSysParams().refSysType <> CubeDoc.CubeRefSys.RefSysTypeEnum.rstPredefined Then
            If MessageBox.Show(GetMsg(2524), GetMsg(458), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then Exit Sub
        End If
        Dim pointlocaLs As CubeDoc.GeoPlusLocalsPtList = New CubeDoc.GeoPlusLocalsPtList
        ' Point indexes run from 1 to GetCount inclusive. Each topographic point becomes one entry
        ' whose local position is its current position. Its geographic coordinates start as NaN.
        For i = 1 To CubeP.GetCount
            Dim pt As CubeDoc.CubePuntoTopo = CubeP.PointByIndex(i)
            Dim locp As CubeDoc.GeoPlusLocalsPtList.GeoPlusLocalsPtRec = pointlocaLs.AddNewPtAndGetRefToIt
            locp.name = pt.Nome
            locp.geo.SetAllNaNs()
            locp.loc = pt.Pos
            ' Geographic coordinates are copied only for points linked to a field book whose GPS
            ' transformation type is 0 or 2. They come from that book's GPS data at station
            ' idStaz, point idPoint. Every other point keeps NaN geographic values.
            If pt.checkFieldbookLinks = True Then
                Dim tipotrasf As Short = LibrettiMisure(pt.idLibretto).TipoTrasfGPS
                If tipotrasf = 0 OrElse tipotrasf = 2 Then locp.geo = LibrettiMisure(pt.idLibretto).PuntiGPS(pt.idStaz).gpsCoordg(pt.idPoint)
            End If
        Next

        ' The local system dialog receives the document and the finished list, and it is disposed
        ' after it closes.
        Dim f = New ArchPunti.frm_Locale(True, activeDoc, pointlocaLs)
        f.ShowDialog()
        f.Dispose()
    End Sub


    Private Sub RibbonOrbGestioneLavoro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbGestioneLavoro.Click
        InviaComando(GetMsg(2036), False)
    End Sub

    Private Sub RibbonOrbMenuAttivazione_Click(sender As System.Object, e As System.EventArgs) Handles RibbonOrbMenuAttivazione.Click
        MessageBox.Show(GetMsg(1378), GetMsg(1379), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub RibbonButtonR2W_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonR2W.Click

    End Sub

    Private Sub RibbonButtonCopiaGrigliatiIGM_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonCopiaGrigliatiIGM.Click
        InviaComando("gridigm", True)
    End Sub

    '*import Field Genius*
    Private Sub RibbonButtonFieldGenius_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonFieldGenius.Click
        InviaComando("r2wfg", True)
    End Sub

    Private Sub RibbonButtonSurvCE_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonSurvCE.Click
        InviaComando("r2wsc", True)
    End Sub

    Private Sub RibbonButtonAntasMobile_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonAntasMobile.Click
        InviaComando("r2wam", True)
    End Sub

    Private Sub RibbonButtonNuovoLibretto_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonNuovoLibretto.Click
        InviaComando(GetMsg(2498), True)
    End Sub

    Private Sub RibbonButtonER1plus_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonER1plus.Click
        InviaComando("expr1plus", True)
    End Sub

    Private Sub RibbonButtonER2Plus_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonER2Plus.Click
        InviaComando("expr2plus", True)
    End Sub

    Private Sub RibbonButtonER2LPlus_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonER2LPlus.Click
        InviaComando("expr2lplus", True)
    End Sub

    Private Sub RibbonButtonE_RAW_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonE_RAW.Click
        InviaComando("expr2plusraw", True)
    End Sub

    Private Sub RibbonButtonE_RW5_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonE_RW5.Click
        InviaComando("expr2plusrw5", True)
    End Sub

    Private Sub RibbonButtonEAntas_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonEAntas.Click
        InviaComando("expr2wcsv", True)
    End Sub

    Private Sub RibbonButtonEGSI16_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonEGSI16.Click
        InviaComando("expgsi16", True)
    End Sub

    Private Sub RibbonButtonEGSI8_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonEGSI8.Click
        InviaComando("expgsi8", True)
    End Sub

    Private Sub RibbonButtonContAutomatico_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonContAutomatico.Click
        InviaComando(GetMsg(2520), True)
    End Sub

    Private Sub RibbonButtonPostprocessing_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonPostprocessing.Click
        InviaComando(GetMsg(2519), True)
    End Sub

    Public Shared Function fromCubeAtoPCcolor(ByVal colorPc As Short) As Short
        ' Maps the value without any lookup table. 256 becomes -1, 7 becomes 0, any other value
        ' below 0 or above 255 becomes 1, and the rest pass through unchanged, so 300 gives 1 and
        ' 42 stays 42.
        If colorPc = 256 Then
            colorPc = -1
        ElseIf colorPc = 7 Then
            colorPc = 0
        ElseIf colorPc < 0 Or colorPc > 255 Then
            colorPc = 1
        End If
        Return colorPc
    End Function

End Class
