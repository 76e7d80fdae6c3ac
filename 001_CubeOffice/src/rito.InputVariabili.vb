' Applies values typed on the command line to program settings, and resets the command line to its
' idle state. InputVariabili runs with VarCmdP already holding "var" plus a localized setting
' name. It parses StriCmd, checks the range, and writes shared globals or My.Settings. It may also
' recolor a status label and call RigeneraGrafica. When it finishes it copies the prompt and
' command fields back from their Mem copies, so those copies must be filled before the variable
' prompt starts. ResettaComandi clears both the live and the Mem command fields, disposes helper
' forms that are loaded, drops the coordinate buffers and hides the option buttons.
Imports AppShared.ModuloRendering
Imports RefSystemDatum
Imports AppShared
Imports CubeOffice.Constants
Imports CubeOffice.var_global
Imports System
Imports System.Windows.Forms
Imports System.Math
Imports System.Drawing
Imports ThreadRuntime

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region " CODICE - Riga comando - InputVariabili "
    ''' <summary>
    ''' Each Case compares VarCmdP with "var" joined to a string from MsgLoader, so the keys depend
    ''' on the loaded language. Most numeric cases swap a comma for a dot before calling Val,
    ''' because Val reads only a dot as the decimal point and stops at the first character it cannot
    ''' read. So "2,5" becomes 2.5, "12abc" becomes 12, and text with no leading number becomes 0. A
    ''' rejected value shows a MessageBox and leaves the setting as it was.
    ''' </summary>
    Private Sub InputVariabili(ByVal StriCmd As String)
        Dim ValVar As Double
        ' If VarCmdP matches no Case, nothing is set and execution goes straight to the restore
        ' after End Select.
        Select Case VarCmdP
            Case "var" & MsgLoader.GetMsg(1448) '"Ortho"
                ' Ortho matches the literal texts "On", "on" and "off". Any other text leaves it
                ' unchanged.
                If StriCmd = "On" OrElse StriCmd = "on" Then 'Inizializzo variabile ortho
                    Ortho = True
                    ' A dark background with light text marks the mode as active on its status
                    ' label; the off branch puts back the inactive colors. The same pair of colors
                    ' is used for Osnap, Spess.Video and PolarTrac.
                    LblOrto.BackColor = SystemColors.ControlDarkDark
                    LblOrto.ForeColor = SystemColors.ControlLightLight
                ElseIf StriCmd = "off" Then
                    Ortho = False
                    LblOrto.BackColor = SystemColors.GradientInactiveCaption
                    LblOrto.ForeColor = SystemColors.ControlText
                End If
            Case "var" & MsgLoader.GetMsg(1443) '"AngAssi"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Accepts 0 up to but not including 400. The stored rotation is the converted
                ' angle negated, so entering 100 stores minus UAngToRad(100).
                If ValVar < 0 Or ValVar >= 400 Then 'Check The Value
                    MessageBox.Show(MsgLoader.GetMsg(2370), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) 'Attenzione
                Else
                    RotazAssi = UAngToRad(ValVar) * -1
                End If
            Case "var" & MsgLoader.GetMsg(2371) '"IconaAssi"
                If StriCmd = MsgLoader.GetMsg(1618) Then ' Icone
                    IconaAssi = True
                    'AGGIORNA GRAFICA
                    RigeneraGrafica(False)
                    ' Exit Sub returns before the restore at the end of the method, so in this
                    ' branch and the other branches that use it, the prompt and the VarCmd fields
                    ' keep their current values.
                    Exit Sub
                ElseIf StriCmd = MsgLoader.GetMsg(1619) Then ' Linee
                    IconaAssi = False
                    'AGGIORNA GRAFICA
                    RigeneraGrafica(False)
                    Exit Sub
                End If
            Case "var" & MsgLoader.GetMsg(1444) '"Dimens.Cursore"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Accepts 1 to 100 inclusive. CShort rounds halves to even, so 2.5 is stored as 2
                ' and 3.5 as 4.
                If ValVar < 1 Or ValVar > 100 Then 'Check The Value
                    MessageBox.Show(MsgLoader.GetMsg(2372), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                Else 'Se valido lo imposto
                    DimCursore = CShort(ValVar)
                End If
            Case "var" & MsgLoader.GetMsg(1446) '"ColoreSfondo"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Entry 7 of the color table is set for contrast with the background: background 0
                ' makes entry 7 white, and any other background makes it black. Entering 7
                ' therefore turns entry 7 black before it is read, and both views get a black
                ' background.
                If ValVar >= 0 And ValVar <= 255 Then
                    SfondoGrafica = CShort(ValVar)
                    If SfondoGrafica = 0 Then
                        GlobalColorTable.GlobalColorTable.ColorTable(7) = Color.White
                    Else
                        GlobalColorTable.GlobalColorTable.ColorTable(7) = Color.Black
                    End If
                    ' Both views read the table only after entry 7 has been updated, so a
                    ' background of 7 already sees the new color.
                    PicCADPianta.BackColor = GlobalColorTable.GlobalColorTable.ColorTable(SfondoGrafica)
                    PicCAD3D.BackColor = GlobalColorTable.GlobalColorTable.ColorTable(SfondoGrafica)
                    RigeneraGrafica(False)
                End If

            Case "var" & MsgLoader.GetMsg(2373) '"RiempimentoTriangoli"
                If StriCmd = "off" Then
                    TriangleFill = False
                    RigeneraGrafica(False)
                    Exit Sub
                ElseIf StriCmd = "on" Then
                    TriangleFill = True
                    RigeneraGrafica(False)
                    Exit Sub
                End If
            Case "var" & MsgLoader.GetMsg(1447) '"StileCursore"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Only the whole numbers 0 to 7 pass. A fractional value such as 2.5 equals none
                ' of them and is rejected.
                If ValVar <> 0 And ValVar <> 1 And ValVar <> 2 And ValVar <> 3 And ValVar <> 4 And ValVar <> 5 And _
                   ValVar <> 6 And ValVar <> 7 Then
                    MessageBox.Show(MsgLoader.GetMsg(2374), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                Else 'Se valido lo imposto
                    InfoCursore = CShort(ValVar)
                End If
            Case "var" & MsgLoader.GetMsg(1517) '"Osnap"
                If StriCmd = "off" Then
                    SnapOggetto = False
                    LblOsnap.BackColor = SystemColors.GradientInactiveCaption
                    LblOsnap.ForeColor = SystemColors.ControlText
                    Exit Sub
                ElseIf StriCmd = "on" Then
                    SnapOggetto = True
                    LblOsnap.BackColor = SystemColors.ControlDarkDark
                    LblOsnap.ForeColor = SystemColors.ControlLightLight
                    Exit Sub
                End If
            Case "var" & MsgLoader.GetMsg(1445) '"ScalaSimboli"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Zero and negative scales are rejected. Unreadable text also lands here, because
                ' Val returns 0 for it.
                If ValVar <= 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(2375), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                Else 'Se valido lo imposto
                    ScalaPianta = ValVar
                    ' CharFact follows the new scale multiplied by the distance unit factor. The
                    ' list text shows the scale as a ratio, so 500 is shown as "1:500".
                    CharFact = ScalaPianta * var_global.UniMisDist
                    ListScale.Text = "1:" & ScalaPianta.ToString.Trim
                End If
            Case "var" & MsgLoader.GetMsg(2376) '"%Zoom"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Accepts values above 0 up to 10000, a range that fits the Short it is stored in.
                If ValVar <= 0 Or ValVar > 10000 Then
                    MessageBox.Show(MsgLoader.GetMsg(2377), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                Else 'Se valido lo imposto
                    FattZoom = CShort(ValVar)
                End If
            Case "var" & MsgLoader.GetMsg(1441) '"Spess.Video"
                If StriCmd = "off" Then
                    SpessoriVideo = False
                    lblSpessVideo.BackColor = SystemColors.GradientInactiveCaption
                    lblSpessVideo.ForeColor = SystemColors.ControlText
                    'AGGIORNA GRAFICA
                    RigeneraGrafica(False)
                ElseIf StriCmd = "on" Then
                    SpessoriVideo = True
                    lblSpessVideo.BackColor = SystemColors.ControlDarkDark
                    lblSpessVideo.ForeColor = SystemColors.ControlLightLight
                    'AGGIORNA GRAFICA
                    RigeneraGrafica(False)
                End If
            Case "var" & MsgLoader.GetMsg(2378) '"BorderRulers"
                If StriCmd = "off" Then
                    RasterBordo = False
                    'AGGIORNA GRAFICA
                    RigeneraGrafica(False)
                ElseIf StriCmd = "on" Then
                    RasterBordo = True
                    'AGGIORNA GRAFICA
                    RigeneraGrafica(False)
                End If
            Case "var" & MsgLoader.GetMsg(1442) 'SIMB OSNAP - DimSimbOsnap 
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Accepts values above 0 up to 1000 inclusive. The value is stored as a Double
                ' without rounding.
                If ValVar <= 0 Or ValVar > 1000 Then
                    MessageBox.Show(MsgLoader.GetMsg(2379), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) 'Attenzione
                Else
                    DimSimbOsnap = ValVar
                End If
            Case "var" & MsgLoader.GetMsg(2380) '"SistCat"
                If StriCmd = "off" Then
                    SistCat = False
                    RigeneraGrafica(False)
                ElseIf StriCmd = "on" Then
                    SistCat = True
                    RigeneraGrafica(False)
                End If
            Case "var" & MsgLoader.GetMsg(1518) '"Elevazione"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' There is no range check here, so unreadable text sets the elevation to 0. The
                ' label combines message 236 with the value formatted through MyOutFormat using
                ' dec_coord.
                Elevazione = ValVar
                LblElev.Text = MsgLoader.GetMsg(236) & MyOutFormat(Elevazione, dec_coord, 0)
            Case "var" & MsgLoader.GetMsg(2381) '"ModoQuota"
                ' The five localized words map in order to the modes 0 through 4. Any other text
                ' leaves ModoQuota unchanged.
                If StriCmd = MsgLoader.GetMsg(1622) Then
                    ModoQuota = 0
                ElseIf StriCmd = MsgLoader.GetMsg(1623) Then
                    ModoQuota = 1
                ElseIf StriCmd = MsgLoader.GetMsg(1624) Then
                    ModoQuota = 2
                ElseIf StriCmd = MsgLoader.GetMsg(1625) Then
                    ModoQuota = 3
                ElseIf StriCmd = MsgLoader.GetMsg(1626) Then
                    ModoQuota = 4
                End If
            Case "var" & MsgLoader.GetMsg(2382) '"PolarTrac"
                If StriCmd = "on" Then
                    PuntPolare = True
                    LblPolar.BackColor = SystemColors.ControlDarkDark
                    LblPolar.ForeColor = SystemColors.ControlLightLight
                ElseIf StriCmd = "off" Then
                    PuntPolare = False
                    LblPolar.BackColor = SystemColors.GradientInactiveCaption
                    LblPolar.ForeColor = SystemColors.ControlText
                End If
            Case "var" & MsgLoader.GetMsg(2383) '"AnglIncr"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' The step has no range check and is narrowed to Single. Setting a step also
                ' switches polar tracking on and recolors its label, just as the "on" branch of
                ' PolarTrac does.
                PassoPuntPolare = CSng(UAngToRad(ValVar))
                PuntPolare = True
                LblPolar.BackColor = SystemColors.ControlDarkDark
                LblPolar.ForeColor = SystemColors.ControlLightLight
            Case "var" & MsgLoader.GetMsg(1420) '"ModoTablet"
                If StriCmd = "off" Then
                    TabletMode = False
                    My.Settings.TabletMode = False

                ElseIf StriCmd = "on" Then
                    TabletMode = True
                    My.Settings.TabletMode = True
                End If
                ' Save runs even when the text is neither "on" nor "off"; the unchanged setting is
                ' then written again. The GEOREF case below works the same way.
                My.Settings.Save()
            Case "var" & MsgLoader.GetMsg(2384) '"Pt.PerDimEtich"
                ' Unlike the other numeric cases, this one parses with Convert.ToInt16. Text that
                ' is not a whole number is read as 0 and rejected by the range check.
                Try
                    ValVar = Convert.ToInt16(StriCmd.Replace(",", "."))
                Catch ex As FormatException
                    ValVar = 0
                End Try
                If ValVar < 2 Or ValVar > 60 Then
                    MessageBox.Show(MsgLoader.GetMsg(1627), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) 'Attenzione
                Else
                    PtDimEtic = CShort(ValVar)
                    RigeneraGrafica(False)
                End If
            Case "var" & MsgLoader.GetMsg(2385) '"GEOREF RAPIDO
                If StriCmd = "off" Then
                    My.Settings.GeorefFast = False
                ElseIf StriCmd = "on" Then
                    My.Settings.GeorefFast = True
                End If
                My.Settings.Save()
            Case "var" & MsgLoader.GetMsg(2386) '"Passo RasterX"
                ' This case and the next two call Val on the raw text without swapping the comma,
                ' so "1,5" reads as 1. On a rejected value they exit before the final restore.
                If Val(StriCmd) < 0 Or Val(StriCmd) > 1000 Then
                    MessageBox.Show(MsgLoader.GetMsg(1628), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) 'Attenzione
                    Exit Sub
                Else
                    My.Settings.FtAll = CShort(Val(StriCmd))
                    My.Settings.Save()
                End If
            Case "var" & MsgLoader.GetMsg(2387) '"Opacità immagini"
                If Val(StriCmd) < 0 Or Val(StriCmd) > 100 Then
                    MessageBox.Show(MsgLoader.GetMsg(1629), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) 'Attenzione
                    Exit Sub
                Else
                    ' The accepted percentage is stored as a Single in the FtPassoX setting and
                    ' saved at once.
                    My.Settings.FtPassoX = CSng(Val(StriCmd))
                    My.Settings.Save()
                End If
            Case "var" & MsgLoader.GetMsg(2388) '"Altezza Ribbon"
                If Val(StriCmd) < 120 Or Val(StriCmd) > 250 Then
                    MessageBox.Show(MsgLoader.GetMsg(1630), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) 'Attenzione
                    Exit Sub
                Else
                    My.Settings.RibbonHeight = CShort(Val(StriCmd))
                    My.Settings.Save()
                    ' The ribbon takes the new height right after it is saved, so the change shows
                    ' without a restart.
                    Ribbon1.Height = My.Settings.RibbonHeight
                End If
            Case "var" & MsgLoader.GetMsg(2389) '"OffSet Linea 1"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Both line offsets are taken without validation, so unreadable text sets them to
                ' 0.
                DMOffSet1 = ValVar
            Case "var" & MsgLoader.GetMsg(2390) '"OffSet Linea 2"
                ValVar = Val(StriCmd.Replace(",", "."))
                DMOffSet2 = ValVar
            Case "var" & MsgLoader.GetMsg(2391) '"Dim.Simbolo"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Zero is allowed for the symbol size; only negative values are rejected. The same
                ' rule applies to text height and repeated-term symbol size.
                If ValVar >= 0 Then
                    DMSimb = ValVar
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1631), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                End If
            Case "var" & MsgLoader.GetMsg(2392) '"Font Testo"
                ' Blank or all-space input keeps the current font. Otherwise the trimmed text is
                ' stored as given.
                If StriCmd.Trim <> "" Then DMFont = StriCmd.Trim
            Case "var" & MsgLoader.GetMsg(2393) '"Soppressione Iniziale"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Only the whole numbers 0 to 3 pass, and the error message lists them by
                ' appending them to message 1632.
                If ValVar <> 0 And ValVar <> 1 And ValVar <> 2 And ValVar <> 3 Then
                    MessageBox.Show(MsgLoader.GetMsg(1632) & " 0, 1, 2, 3", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                Else 'Se valido lo imposto
                    DMSopprimi = CShort(ValVar)
                End If

            Case "var" & MsgLoader.GetMsg(2394) '"Tipo Simbolo"
                ValVar = Val(StriCmd.Replace(",", "."))
                If ValVar <> 0 And ValVar <> 1 And ValVar <> 2 And ValVar <> 3 Then
                    MessageBox.Show(MsgLoader.GetMsg(1632) & " 0, 1, 2, 3", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                Else 'Se valido lo imposto
                    DMTipoSimb = CShort(ValVar)
                End If
            Case "var" & MsgLoader.GetMsg(2395) '"Altezza Testo"
                ValVar = Val(StriCmd.Replace(",", "."))
                If ValVar >= 0 Then
                    DMHText = ValVar
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1631), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                End If
            Case "var" & MsgLoader.GetMsg(2396) '"Precisione"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Precision accepts the whole numbers 0 through 8.
                If ValVar <> 0 And ValVar <> 1 And ValVar <> 2 And ValVar <> 3 And ValVar <> 4 And ValVar <> 5 And _
                   ValVar <> 6 And ValVar <> 7 And ValVar <> 8 Then
                    MessageBox.Show(MsgLoader.GetMsg(1632) & " 0, 1, 2, 3, 4, 5, 6, 7, 8", MsgLoader.GetMsg(458), MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation) 'Errore
                Else 'Se valido lo imposto
                    DMPrec = CShort(ValVar)
                End If
            Case "var" & MsgLoader.GetMsg(2397) '"Posiz.Qt.Interno"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Only the whole numbers 0 to 2 pass for the inside dimension position.
                If ValVar <> 0 And ValVar <> 1 And ValVar <> 2 Then
                    MessageBox.Show(MsgLoader.GetMsg(1632) & " 0, 1, 2", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                Else 'Se valido lo imposto
                    DMPosQt = CShort(ValVar)
                End If
            Case "var" & MsgLoader.GetMsg(2398) '"Prefisso"
                DMPrefix = StriCmd.Trim
                ' Trimmed text equal to localized message 1617 clears the prefix to an empty
                ' string. The suffix case below applies the same rule.
                If DMPrefix = MsgLoader.GetMsg(1617) Then
                    DMPrefix = "" '"Nessuno")
                End If
            Case "var" & MsgLoader.GetMsg(2399) '"Suffisso"
                DMSuffix = StriCmd.Trim
                If DMSuffix = MsgLoader.GetMsg(1617) Then
                    DMSuffix = ""
                End If
            Case "var" & MsgLoader.GetMsg(2400) '"Tipo Simbolo Come Termine Ripetuto"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' This symbol type accepts 1 to 4, unlike the 0 to 3 range of the plain symbol
                ' type.
                If ValVar <> 1 And ValVar <> 2 And ValVar <> 3 And ValVar <> 4 Then
                    MessageBox.Show(MsgLoader.GetMsg(1632) & " 1, 2, 3, 4", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                Else
                    DMTpSimbQt = CShort(ValVar)
                End If
            Case "var" & MsgLoader.GetMsg(2401) '"Dimensione Simbolo Termine Ripetuto"
                ValVar = Val(StriCmd.Replace(",", "."))
                If ValVar >= 0 Then
                    DMSimbQt = ValVar
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1631), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                End If
                ' Impostazioni vista 3D
            Case "var" & MsgLoader.GetMsg(2402) '"MinX Box 3D"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' The minimum must stay strictly below the current maximum, and the maximum
                ' strictly above the current minimum. To move a box from 0..10 to 20..30, set MaxX
                ' to 30 first; setting MinX to 20 first is rejected because 20 is not below 10.
                ' The Y cases follow the same rule.
                If ValVar < ParamMaxX Then
                    ParamMinX = ValVar
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1631), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                End If

            Case "var" & MsgLoader.GetMsg(2403) '"MaxX Box 3D"
                ValVar = Val(StriCmd.Replace(",", "."))
                If ValVar > ParamMinX Then
                    ParamMaxX = ValVar
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1631), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                End If

            Case "var" & MsgLoader.GetMsg(2404) '"MinY Box 3D"
                ValVar = Val(StriCmd.Replace(",", "."))
                If ValVar < ParamMaxY Then
                    ParamMinY = ValVar
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1631), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                End If

            Case "var" & MsgLoader.GetMsg(2405) '"MaxY Box 3D"
                ValVar = Val(StriCmd.Replace(",", "."))
                If ValVar > ParamMinY Then
                    ParamMaxY = ValVar
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1631), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                End If

            Case "var" & MsgLoader.GetMsg(2406) '"ModoParamTerr"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Only the whole numbers 0 to 5 are accepted as the terrain mode.
                If ValVar = 0 Or ValVar = 1 Or ValVar = 2 Or ValVar = 3 Or ValVar = 4 Or ValVar = 5 Then
                    Parametratura = CShort(ValVar)
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1631), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                End If

            Case "var" & MsgLoader.GetMsg(2407) '"PassoXPiano3D"
                ValVar = Val(StriCmd.Replace(",", "."))
                ' Each step must be strictly positive. Zero and unreadable text are rejected.
                If ValVar > 0 Then
                    ParamPassoX = ValVar
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1631), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                End If

            Case "var" & MsgLoader.GetMsg(2408) '"PassoYPiano3D"
                ValVar = Val(StriCmd.Replace(",", "."))
                If ValVar > 0 Then
                    ParamPassoY = ValVar
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1631), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                End If

            Case "var" & MsgLoader.GetMsg(2409) '"DimFontPunti"
                ValVar = Val(StriCmd.Replace(",", "."))
                If ValVar > 0 Then
                    ' The conversion to Int16 rounds to the nearest whole number, with halves
                    ' going to even.
                    ParamDmFont = CType(ValVar, Int16)
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1631), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                End If

            Case "var" & MsgLoader.GetMsg(2410) '"DimCrocePunti"
                ValVar = Val(StriCmd.Replace(",", "."))
                If ValVar > 0 Then
                    ParamDmCroce = CType(ValVar, Single)
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1631), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore
                End If

        End Select
        ' The prompt text and command fields are put back from their Mem copies, and CmdTrasp is
        ' cleared. The branches that exit early skip this step.
        LblIstruz.Text = IstruzMem
        VarCmdP = VarCmdPMem
        VarCmdS = VarCmdSMem
        VarCmdOpDef = VarCmdOpDefMem
        CmdTrasp = False
    End Sub
#End Region

#Region " CODICE - Riga comando - ResettaComandi "

    ''' <summary>
    ''' Returns the command line to its idle state. It clears the current command and its Mem
    ''' copies, so a later restore in InputVariabili would bring back only empty values. It also
    ''' shows the idle prompt from message 124 and empties the typed text.
    ''' </summary>
    Private Sub ResettaComandi()
        VarCmdP = ""
        VarCmdS = 0
        VarCmdOpDef = ""
        LblIstruz.Text = MsgLoader.GetMsg(124)
        RigaComando.Text = ""
        VarCmdPMem = ""
        VarCmdSMem = 0
        IstruzMem = ""
        ' CType(0, String) yields "0", so after a reset VarCmdOpDefMem holds "0" while VarCmdOpDef
        ' holds an empty string.
        VarCmdOpDefMem = CType(0, String)
        CmdTrasp = False
        ' Grip type, remembered selection id, string wait and dynamic pan are all cleared, so no
        ' drag or pending text input carries over into the next command.
        TipoGrips = 0
        MemIdSel = 0
        AspettaStringa = False
        PanDin = False

        ' Each helper form is disposed only when FormCaricato reports it as loaded.
        If FormCaricato("frm_stampa") Then frm_stampa.Dispose()
        If FormCaricato("frm_prop") Then frm_prop.Dispose()
        If FormCaricato("frm_propPto") Then frm_propPto.Dispose()
        If FormCaricato("frm_PropCont") Then frm_PropCont.Dispose()
        If FormCaricato("frm_OpCalc") Then frm_OpCalc.Dispose()

        ' The counters are zeroed together with the coordinate and vertex arrays set to Nothing.
        ' Code that fills these arrays has to create them again before use.
        NumVC = 0
        NZTri = 0
        CoordAssX = Nothing
        CoordAssY = Nothing
        CoordAssZ = Nothing
        CoordRelX = Nothing
        CoordRelY = Nothing
        CoordRelZ = Nothing
        VettPuntiCont = Nothing
        VettCoord = Nothing
        VettColTl = Nothing

        ' Hiding the option buttons comes last, after all command state has been cleared.
        NascondiPulsantiOpzione()

    End Sub

#End Region

End Class
