' Builds the orb's recent-files submenu from fifteen numbered settings, LavRec1 to LavRec15, and
' wires each entry to open or preview the file whose path that setting holds.
' CostruisciMenuRecenti empties the submenu and refills it in slot order, skipping any slot
' holding the "[vuoto]" marker. Each button gets one slot-specific click handler and one tooltip
' handler. Both handlers read their setting again when they fire rather than using the text stored
' on the button. So a menu built before the settings change will act on the new paths until it is
' rebuilt.
Option Strict Off
Option Explicit On
Imports System.IO.Path
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Xml.XPath
Imports System.Globalization.CultureInfo
Imports System.Math

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Menu recenti"
    ''' <summary>
    ''' Rebuilds the submenu from scratch, so it can be called again after the settings change
    ''' without leaving stale or duplicate buttons. The fifteen blocks below are identical apart
    ''' from the slot number, which is repeated in the label prefix, the tooltip title, the setting
    ''' read and the handlers attached. A change to one block must be copied to all of them.
    ''' </summary>
    Private Sub CostruisciMenuRecenti()
        ' Clearing first matters because every block below only adds; without it each rebuild
        ' would append a second copy of the list.
        RibbonOrbMenuItemRecenti.DropDownItems.Clear()
        Dim stringa As String
        ' The separator is always added first, even when every slot is empty, so the submenu shows
        ' at least this heading.
        Dim ToolStripSeparatorNuovo As New Windows.Forms.RibbonSeparator
        With ToolStripSeparatorNuovo
            ' The separator's caption comes from message 424 of MsgLoader rather than a literal,
            ' so it follows whatever text that loader returns.
            .Text = MsgLoader.GetMsg(424)
        End With
        RibbonOrbMenuItemRecenti.DropDownItems.Add(ToolStripSeparatorNuovo)
        ' Slot 1 is handled first, so buttons appear in slot order 1 to 15. A slot keeps its own
        ' number when earlier slots are skipped, so if only slots 2 and 5 are filled the labels
        ' read "2-..." and "5-...".
        stringa = My.Settings.LavRec1
        ' Only the exact string "[vuoto]" marks an unused slot. An empty string is not skipped and
        ' gives a button whose label is just "1-".
        If (stringa <> "[vuoto]") Then
            ' nuovo tipo di menu che associa ad ogni elemento una anteprima
            Dim miR1 As New Windows.Forms.RibbonButton
            ' Labels are capped at the last 50 characters of the path, keeping the tail end where
            ' the file name sits. A 70-character path gives Substring(20), dropping the first 20
            ' characters. A path of exactly 50 characters or fewer is shown whole after the "1-"
            ' prefix.
            If (stringa.Length > 50) Then
                miR1.Text = "1-" + stringa.Substring(stringa.Length - 50)
            Else
                miR1.Text = "1-" + stringa
            End If
            ' Every recent-file button uses the same small image; nothing here varies it by file
            ' type.
            miR1.SmallImage = My.Resources.cube_linksx
            ' The tooltip title combines message 1356 with the slot number, e.g. the message text
            ' followed by " 1". The full, untruncated path goes in the tooltip body on the next
            ' line, so long paths cut in the label stay readable there.
            miR1.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "1"
            miR1.ToolTip = stringa
            ' The handlers take no parameters. Visual Basic's relaxed delegate conversion lets
            ' such a Sub be attached to an event whose handler normally receives sender and
            ' arguments.
            AddHandler miR1.Click, AddressOf ToolStripMenuRecenti1_Click
            ' Hovering the button raises ToolTipPopUp, which is hooked to the matching popup
            ' handler so the preview for this slot's file is shown.
            AddHandler miR1.ToolTipPopUp, AddressOf ToolStripMenuRecenti1_popup
            ' Adding the button only after it is fully configured keeps a half-built entry from
            ' ever appearing in the submenu.
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR1)
        End If
        ' Slot 2 repeats the slot 1 logic exactly. Only the "2" in the label, tooltip title,
        ' setting name and handler names differs.
        stringa = My.Settings.LavRec2
        If (stringa <> "[vuoto]") Then
            Dim miR2 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR2.Text = "2-" + stringa.Substring(stringa.Length - 50)
            Else
                miR2.Text = "2-" + stringa
            End If
            miR2.SmallImage = My.Resources.cube_linksx
            miR2.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "2"
            miR2.ToolTip = stringa
            AddHandler miR2.Click, AddressOf ToolStripMenuRecenti2_Click
            AddHandler miR2.ToolTipPopUp, AddressOf ToolStripMenuRecenti2_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR2)
        End If
        stringa = My.Settings.LavRec3
        If (stringa <> "[vuoto]") Then
            Dim miR3 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR3.Text = "3-" + stringa.Substring(stringa.Length - 50)
            Else
                miR3.Text = "3-" + stringa
            End If
            miR3.SmallImage = My.Resources.cube_linksx
            miR3.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "3"
            miR3.ToolTip = stringa
            AddHandler miR3.Click, AddressOf ToolStripMenuRecenti3_Click
            AddHandler miR3.ToolTipPopUp, AddressOf ToolStripMenuRecenti3_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR3)
        End If
        stringa = My.Settings.LavRec4
        If (stringa <> "[vuoto]") Then
            Dim miR4 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR4.Text = "4-" + stringa.Substring(stringa.Length - 50)
            Else
                miR4.Text = "4-" + stringa
            End If
            miR4.SmallImage = My.Resources.cube_linksx
            miR4.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "4"
            miR4.ToolTip = stringa
            AddHandler miR4.Click, AddressOf ToolStripMenuRecenti4_Click
            AddHandler miR4.ToolTipPopUp, AddressOf ToolStripMenuRecenti4_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR4)
        End If
        stringa = My.Settings.LavRec5
        If (stringa <> "[vuoto]") Then
            Dim miR5 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR5.Text = "5-" + stringa.Substring(stringa.Length - 50)
            Else
                miR5.Text = "5-" + stringa
            End If
            miR5.SmallImage = My.Resources.cube_linksx
            miR5.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "5"
            miR5.ToolTip = stringa
            AddHandler miR5.Click, AddressOf ToolStripMenuRecenti5_Click
            AddHandler miR5.ToolTipPopUp, AddressOf ToolStripMenuRecenti5_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR5)
        End If
        ' Slots 6 to 15 follow the same pattern. A mismatch between a block's number and the
        ' handler it attaches would make that button act on a different slot's file.
        stringa = My.Settings.LavRec6
        If (stringa <> "[vuoto]") Then
            Dim miR6 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR6.Text = "6-" + stringa.Substring(stringa.Length - 50)
            Else
                miR6.Text = "6-" + stringa
            End If
            miR6.SmallImage = My.Resources.cube_linksx
            miR6.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "6"
            miR6.ToolTip = stringa
            AddHandler miR6.Click, AddressOf ToolStripMenuRecenti6_Click
            AddHandler miR6.ToolTipPopUp, AddressOf ToolStripMenuRecenti6_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR6)
        End If
        stringa = My.Settings.LavRec7
        If (stringa <> "[vuoto]") Then
            Dim miR7 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR7.Text = "7-" + stringa.Substring(stringa.Length - 50)
            Else
                miR7.Text = "7-" + stringa
            End If
            miR7.SmallImage = My.Resources.cube_linksx
            miR7.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "7"
            miR7.ToolTip = stringa
            AddHandler miR7.Click, AddressOf ToolStripMenuRecenti7_Click
            AddHandler miR7.ToolTipPopUp, AddressOf ToolStripMenuRecenti7_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR7)
        End If
        stringa = My.Settings.LavRec8
        If (stringa <> "[vuoto]") Then
            Dim miR8 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR8.Text = "8-" + stringa.Substring(stringa.Length - 50)
            Else
                miR8.Text = "8-" + stringa
            End If
            miR8.SmallImage = My.Resources.cube_linksx
            miR8.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "8"
            miR8.ToolTip = stringa
            AddHandler miR8.Click, AddressOf ToolStripMenuRecenti8_Click
            AddHandler miR8.ToolTipPopUp, AddressOf ToolStripMenuRecenti8_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR8)
        End If
        stringa = My.Settings.LavRec9
        If (stringa <> "[vuoto]") Then
            Dim miR9 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR9.Text = "9-" + stringa.Substring(stringa.Length - 50)
            Else
                miR9.Text = "9-" + stringa
            End If
            miR9.SmallImage = My.Resources.cube_linksx
            miR9.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "9"
            miR9.ToolTip = stringa
            AddHandler miR9.Click, AddressOf ToolStripMenuRecenti9_Click
            AddHandler miR9.ToolTipPopUp, AddressOf ToolStripMenuRecenti9_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR9)
        End If
        stringa = My.Settings.LavRec10
        If (stringa <> "[vuoto]") Then
            Dim miR10 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR10.Text = "10-" + stringa.Substring(stringa.Length - 50)
            Else
                miR10.Text = "10-" + stringa
            End If
            miR10.SmallImage = My.Resources.cube_linksx
            miR10.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "10"
            miR10.ToolTip = stringa
            AddHandler miR10.Click, AddressOf ToolStripMenuRecenti10_Click
            AddHandler miR10.ToolTipPopUp, AddressOf ToolStripMenuRecenti10_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR10)
        End If
        stringa = My.Settings.LavRec11
        If (stringa <> "[vuoto]") Then
            Dim miR11 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR11.Text = "11-" + stringa.Substring(stringa.Length - 50)
            Else
                miR11.Text = "11-" + stringa
            End If
            miR11.SmallImage = My.Resources.cube_linksx
            miR11.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "11"
            miR11.ToolTip = stringa
            AddHandler miR11.Click, AddressOf ToolStripMenuRecenti11_Click
            AddHandler miR11.ToolTipPopUp, AddressOf ToolStripMenuRecenti11_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR11)
        End If
        stringa = My.Settings.LavRec12
        If (stringa <> "[vuoto]") Then
            Dim miR12 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR12.Text = "12-" + stringa.Substring(stringa.Length - 50)
            Else
                miR12.Text = "12-" + stringa
            End If
            miR12.SmallImage = My.Resources.cube_linksx
            miR12.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "12"
            miR12.ToolTip = stringa
            AddHandler miR12.Click, AddressOf ToolStripMenuRecenti12_Click
            AddHandler miR12.ToolTipPopUp, AddressOf ToolStripMenuRecenti12_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR12)
        End If
        stringa = My.Settings.LavRec13
        If (stringa <> "[vuoto]") Then
            Dim miR13 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR13.Text = "13-" + stringa.Substring(stringa.Length - 50)
            Else
                miR13.Text = "13-" + stringa
            End If
            miR13.SmallImage = My.Resources.cube_linksx
            miR13.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "13"
            miR13.ToolTip = stringa
            AddHandler miR13.Click, AddressOf ToolStripMenuRecenti13_Click
            AddHandler miR13.ToolTipPopUp, AddressOf ToolStripMenuRecenti13_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR13)
        End If
        stringa = My.Settings.LavRec14
        If (stringa <> "[vuoto]") Then
            Dim miR14 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR14.Text = "14-" + stringa.Substring(stringa.Length - 50)
            Else
                miR14.Text = "14-" + stringa
            End If
            miR14.SmallImage = My.Resources.cube_linksx
            miR14.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "14"
            miR14.ToolTip = stringa
            AddHandler miR14.Click, AddressOf ToolStripMenuRecenti14_Click
            AddHandler miR14.ToolTipPopUp, AddressOf ToolStripMenuRecenti14_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR14)
        End If
        ' Slot 15 is the last one read, so at most fifteen file buttons plus the separator can
        ' appear.
        stringa = My.Settings.LavRec15
        If (stringa <> "[vuoto]") Then
            Dim miR15 As New Windows.Forms.RibbonButton
            If (stringa.Length > 50) Then
                miR15.Text = "15-" + stringa.Substring(stringa.Length - 50)
            Else
                miR15.Text = "15-" + stringa
            End If
            miR15.SmallImage = My.Resources.cube_linksx
            miR15.ToolTipTitle = MsgLoader.GetMsg(1356) + " " + "15"
            miR15.ToolTip = stringa
            AddHandler miR15.Click, AddressOf ToolStripMenuRecenti15_Click
            AddHandler miR15.ToolTipPopUp, AddressOf ToolStripMenuRecenti15_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(miR15)
        End If
    End Sub

    ''' <summary>
    ''' Popup handler for slot 1. It reads LavRec1 at hover time and passes it to MostraAnteprima
    ''' with True, the same flag every popup handler here uses.
    ''' </summary>
    Private Sub ToolStripMenuRecenti1_popup()
        Dim stringa As String = My.Settings.LavRec1
        ' The path goes through unchanged, including the "[vuoto]" marker if the setting was
        ' cleared after the menu was built.
        MostraAnteprima(stringa, True)
    End Sub
    ''' <summary>
    ''' Slot 2 popup. Each popup handler differs only in the setting it reads.
    ''' </summary>
    Private Sub ToolStripMenuRecenti2_popup()
        Dim stringa As String = My.Settings.LavRec2
        MostraAnteprima(stringa, True)
    End Sub
    Private Sub ToolStripMenuRecenti3_popup()
        Dim stringa As String = My.Settings.LavRec3
        MostraAnteprima(stringa, True)
    End Sub
    Private Sub ToolStripMenuRecenti4_popup()
        Dim stringa As String = My.Settings.LavRec4
        MostraAnteprima(stringa, True)
    End Sub
    Private Sub ToolStripMenuRecenti5_popup()
        Dim stringa As String = My.Settings.LavRec5
        MostraAnteprima(stringa, True)
    End Sub
    Private Sub ToolStripMenuRecenti6_popup()
        Dim stringa As String = My.Settings.LavRec6
        MostraAnteprima(stringa, True)
    End Sub
    Private Sub ToolStripMenuRecenti7_popup()
        Dim stringa As String = My.Settings.LavRec7
        MostraAnteprima(stringa, True)
    End Sub
    Private Sub ToolStripMenuRecenti8_popup()
        Dim stringa As String = My.Settings.LavRec8
        MostraAnteprima(stringa, True)
    End Sub
    Private Sub ToolStripMenuRecenti9_popup()
        Dim stringa As String = My.Settings.LavRec9
        MostraAnteprima(stringa, True)
    End Sub
    Private Sub ToolStripMenuRecenti10_popup()
        Dim stringa As String = My.Settings.LavRec10
        MostraAnteprima(stringa, True)
    End Sub
    Private Sub ToolStripMenuRecenti11_popup()
        Dim stringa As String = My.Settings.LavRec11
        MostraAnteprima(stringa, True)
    End Sub
    Private Sub ToolStripMenuRecenti12_popup()
        Dim stringa As String = My.Settings.LavRec12
        MostraAnteprima(stringa, True)
    End Sub
    Private Sub ToolStripMenuRecenti13_popup()
        Dim stringa As String = My.Settings.LavRec13
        MostraAnteprima(stringa, True)
    End Sub
    Private Sub ToolStripMenuRecenti14_popup()
        Dim stringa As String = My.Settings.LavRec14
        MostraAnteprima(stringa, True)
    End Sub
    ''' <summary>
    ''' Slot 15 popup, the last of the preview handlers wired by CostruisciMenuRecenti.
    ''' </summary>
    Private Sub ToolStripMenuRecenti15_popup()
        Dim stringa As String = My.Settings.LavRec15
        MostraAnteprima(stringa, True)
    End Sub

    ''' <summary>
    ''' Click handler for slot 1. It reads LavRec1 at click time, not the text captured when the
    ''' button was made. It only opens the file once unsaved work has been dealt with.
    ''' </summary>
    Private Sub ToolStripMenuRecenti1_Click()
        Dim stringa As String = My.Settings.LavRec1
        ' When Salvato is True, OrElse short-circuits and no dialog is shown. Otherwise a Yes/No
        ' box built from messages 499 and 500 is shown, and any answer other than No lets the file
        ' open. Choosing No leaves the current work untouched and does nothing.
        If (Salvato OrElse System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            ' ApriFileRecente receives the raw setting value; no check for "[vuoto]" or for the
            ' file's existence is made here.
            ApriFileRecente(stringa)
        End If
    End Sub
    ''' <summary>
    ''' Slot 2 click handler, identical to slot 1 except for the setting read.
    ''' </summary>
    Private Sub ToolStripMenuRecenti2_Click()
        Dim stringa As String = My.Settings.LavRec2
        If (Salvato OrElse System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            ApriFileRecente(stringa)
        End If
    End Sub
    Private Sub ToolStripMenuRecenti3_Click()
        Dim stringa As String = My.Settings.LavRec3
        If (Salvato OrElse System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            ApriFileRecente(stringa)
        End If
    End Sub
    Private Sub ToolStripMenuRecenti4_Click()
        Dim stringa As String = My.Settings.LavRec4
        If (Salvato OrElse System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            ApriFileRecente(stringa)
        End If
    End Sub
    Private Sub ToolStripMenuRecenti5_Click()
        Dim stringa As String = My.Settings.LavRec5
        If (Salvato OrElse System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            ApriFileRecente(stringa)
        End If
    End Sub
    Private Sub ToolStripMenuRecenti6_Click()
        Dim stringa As String = My.Settings.LavRec6
        If (Salvato OrElse System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            ApriFileRecente(stringa)
        End If
    End Sub
    ''' <summary>
    ''' Slot 7 click handler. The confirmation step and the call to ApriFileRecente are the same for
    ''' every slot shown.
    ''' </summary>
    Private Sub ToolStripMenuRecenti7_Click()
        Dim stringa As String = My.Settings.LavRec7
        If (Salvato OrElse System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            ApriFileRecente(stringa)
        End If
    End Sub
    Private Sub ToolStripMenuRecenti8_Click()
        Dim stringa As String = My.Settings.LavRec8
        If (Salvato OrElse System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            ApriFileRecente(stringa)
        End If
    End Sub
    Private Sub ToolStripMenuRecenti9_Click()
        Dim stringa As String = My.Settings.LavRec9
        If (Salvato OrElse System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            ApriFileRecente(stringa)
        End If
    End Sub
    Private Sub ToolStripMenuRecenti10_Click()
        Dim stringa As String = My.Settings.LavRec10
        If (Salvato OrElse System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            ApriFileRecente(stringa)
        End If
    End Sub
    Private Sub ToolStripMenuRecenti11_Click()
        Dim stringa As String = My.Settings.LavRec11
        If (Salvato OrElse System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            ApriFileRecente(stringa)
        End If
    End Sub
    ''' <summary>
    ''' Slot 12 click handler, following the same confirm-then-open sequence with LavRec12.
    ''' </summary>
    Private Sub ToolStripMenuRecenti12_Click()
        Dim stringa As String = My.Settings.LavRec12
        ' As in the other click handlers, the prompt appears only while Salvato is False. Only an
        ' explicit No cancels opening the file.
        If (Salvato OrElse System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No) Then
            ApriFileRecente(stringa)
        End If
    End Sub

#End Region


End Class
