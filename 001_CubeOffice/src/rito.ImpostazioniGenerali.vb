' Lets the user review and change the application's general settings through a modal dialog, then
' applies the choices to the running form. One method copies the current global state and saved
' settings into the controls of frmImpostazioni, shows it, and either discards everything when the
' dialog signals cancel or reads every control back. The read-back fills the shared globals
' (var_global, unit and precision fields, snap flags) and mirrors many of them into My.Settings.
' It saves those settings and refreshes the drawing only at the end. The two halves must stay
' symmetric: each value shown is transformed one way on the way in and inverted on the way out.
Imports CubeDoc
Imports CubeDoc.Elementi
Imports CubeDoc.Types
Imports CubeDoc.CustomEnums
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Data.SqlClient
Imports CaratteristichePuntiGPS
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports CubeADriver
Imports AppShared
Imports AppShared.Extensions
Imports AppShared.XmlTypes
Imports System.Drawing.Text
Imports System.Threading
Imports Postprocessing.Types
Imports ArchPunti.Punto

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm


#Region "Impostazioni Generali"

    Private Sub ImpostazioniGenerali()
        ' The layer collection of the active document is only needed to turn the stored parameter
        ' layer index into a name for the dialog.
        Dim l_layers As CubeLayers = var_global.getActiveDocument().GetLayers()
        frmImpostazioni.DimFontTB.Text = var_global.MyOutFormat(My.Settings.DimFontTB, "0.00", 0)
        frmImpostazioni.DimFontGrid.Text = var_global.MyOutFormat(My.Settings.DimFontGrid, "0.00", 0)
        frmImpostazioni.OpTablet.Checked = TabletMode
        frmImpostazioni.DimFontModoRil.Text = PtDimEtic.ToString.Trim
        frmImpostazioni.lbl_colore.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(SfondoGrafica)
        frmImpostazioni.lbl_colore.Text = SfondoGrafica.ToString.Trim
        frmImpostazioni.ListDimCurs.SelectedIndex = DimCursore - 1
        frmImpostazioni.TxtRotazAssi.Text = var_global.MyOutFormat(-RadToUAng(RotazAssi), dec_ang, 0)
        frmImpostazioni.txtFattZoom.Text = var_global.MyOutFormat(FattZoom, "0", 0)
        frmImpostazioni.ListInfoDin.SelectedIndex = InfoCursore
        If TimerIntelliList.Enabled = True Then
            frmImpostazioni.opIntelliList.Checked = True
        Else
            frmImpostazioni.opIntelliList.Checked = False
        End If
        frmImpostazioni.opSpessVideo.Checked = SpessoriVideo
        frmImpostazioni.opIconaAssi.Checked = IconaAssi
        frmImpostazioni.opFaccia3D.Checked = TriangleFill
        frmImpostazioni.opBordoRaster.Checked = RasterBordo
        frmImpostazioni.OpZoomRasON.Checked = ZoomRasON
        frmImpostazioni.ListQualRaster.SelectedIndex = My.Settings.RasterQuality
        frmImpostazioni.OpRas3D.Checked = Ras3D_ON
        frmImpostazioni.opOrto.Checked = Ortho
        frmImpostazioni.opOsnap.Checked = SnapOggetto
        frmImpostazioni.opCurvePoli.Checked = CurvePoli
        frmImpostazioni.opOsnap1.Checked = Osnap(1)
        frmImpostazioni.opOsnap2.Checked = Osnap(2)
        frmImpostazioni.opOsnap3.Checked = Osnap(3)
        frmImpostazioni.opOsnap4.Checked = Osnap(4)
        frmImpostazioni.opOsnap5.Checked = Osnap(5)
        frmImpostazioni.opOsnap6.Checked = Osnap(6)
        frmImpostazioni.opOsnap7.Checked = Osnap(7)
        frmImpostazioni.opOsnap8.Checked = Osnap(8)
        frmImpostazioni.opOsnap9.Checked = Osnap(9)
        frmImpostazioni.opOsnap10.Checked = Osnap(10)
        frmImpostazioni.opOsnap11.Checked = Osnap(11)
        frmImpostazioni.opOsnap12.Checked = Osnap(12)
        frmImpostazioni.opOsnap13.Checked = Osnap(13)
        frmImpostazioni.opOsnap14.Checked = Osnap(14)
        frmImpostazioni.txtDimOsnap.Text = var_global.MyOutFormat(DimSimbOsnap, "0", 0)
        frmImpostazioni.txtDimSa.Text = var_global.MyOutFormat(dim_sa, "0", 0)
        frmImpostazioni.opPuntPolar.Checked = PuntPolare
        frmImpostazioni.txtPassoPuntPolar.Text = var_global.MyOutFormat(RadToUAng(PassoPuntPolare), dec_ang, 0)
        If CInt(UniMisDist) = 1 Then
            frmImpostazioni.ListUniMis.Text = MsgLoader.GetMsg(235)
        ElseIf CInt(UniMisDist) = 100 Then
            frmImpostazioni.ListUniMis.Text = MsgLoader.GetMsg(426)
        ElseIf CInt(UniMisDist) = 1000 Then
            frmImpostazioni.ListUniMis.Text = MsgLoader.GetMsg(427)
        ElseIf CInt(UniMisDist) = 3 Then
            frmImpostazioni.ListUniMis.Text = MsgLoader.GetMsg(428)
        ElseIf CInt(UniMisDist) = 39 Then
            frmImpostazioni.ListUniMis.Text = MsgLoader.GetMsg(429)
        End If
        frmImpostazioni.ListUniAng.SelectedIndex = UniMisAngle
        If var_global.SistCat = True Then
            frmImpostazioni.OpSistCatasto.Checked = True
        Else
            frmImpostazioni.opSistCart.Checked = True
        End If
        frmImpostazioni.TxtElevazione.Text = var_global.MyOutFormat(Elevazione, dec_coord, 0)
        frmImpostazioni.ListModoQuota.SelectedIndex = ModoQuota
        frmImpostazioni.ListPrecGen.Text = Teta.ToString.Trim.Replace(",", ".")
        frmImpostazioni.ListDecMis.Text = dec_mis
        frmImpostazioni.ListDecAng.Text = dec_ang
        frmImpostazioni.listDecAngSessag.Text = dec_angSessag

        frmImpostazioni.ListDecCoord.Text = dec_coord
        frmImpostazioni.ListDecCoordScreen.Text = dec_coordScreen
        frmImpostazioni.ListDecQuota.Text = dec_quota
        frmImpostazioni.ListDecQuotaScreen.Text = dec_quotaScreen
        frmImpostazioni.ListDecScarti.Text = dec_scarti

        If var_global.ParamOnOff = True Then
            frmImpostazioni.op_parametratura.Checked = True
        Else
            frmImpostazioni.op_parametratura.Checked = False
        End If
        Select Case var_global.Parametratura
            Case 1
                frmImpostazioni.op_param_tipo1.Checked = True
            Case 2
                frmImpostazioni.op_param_tipo2.Checked = True
            Case 3
                frmImpostazioni.op_param_tipo3.Checked = True
            Case 4
                frmImpostazioni.op_param_tipo4.Checked = True
            Case 5
                frmImpostazioni.op_param_tipo5.Checked = True
        End Select

        ' The NoThrow lookup lets a stale or out-of-range index show "?" instead of failing.
        Dim l_layer As CubeDoc.Types.Layer = l_layers.LayerByIndexNoThrow(var_global.ParamLayer)
        If IsNothing(l_layer) Then
            frmImpostazioni.lbl_layer_param.Text = "?"
        Else
            frmImpostazioni.lbl_layer_param.Text = l_layer.Nome
        End If

        frmImpostazioni.lbl_font_param.Text = var_global.ParamNomeFont
        frmImpostazioni.txt_dim_font_param.Text = var_global.ParamDmFont.ToString.Trim.Replace(",", ".")
        frmImpostazioni.txt_dim_croce_param.Text = var_global.ParamDmCroce.ToString.Trim.Replace(",", ".")
        frmImpostazioni.txt_passoX_param.Text = var_global.ParamPassoX.ToString.Trim.Replace(",", ".")
        frmImpostazioni.txt_passoY_param.Text = var_global.ParamPassoY.ToString.Trim.Replace(",", ".")
        frmImpostazioni.txt_minX_param.Text = var_global.ParamMinX.ToString.Trim.Replace(",", ".")
        frmImpostazioni.txt_maxX_param.Text = var_global.ParamMaxX.ToString.Trim.Replace(",", ".")
        frmImpostazioni.txt_minY_param.Text = var_global.ParamMinY.ToString.Trim.Replace(",", ".")
        frmImpostazioni.txt_maxY_param.Text = var_global.ParamMaxY.ToString.Trim.Replace(",", ".")

        ' An autosave interval of 0 minutes means autosave is off; the box is then prefilled with
        ' 10 so enabling it has a starting value.
        If My.Settings.MinAutosave > 0 Then
            frmImpostazioni.OpAutosave.Checked = True
            frmImpostazioni.TxtMinAutosave.Text = My.Settings.MinAutosave.ToString.Trim
        Else
            frmImpostazioni.OpAutosave.Checked = False
            frmImpostazioni.TxtMinAutosave.Text = "10"
        End If
        ' AUTOCAD ver

        frmImpostazioni.ListVerAutoCAD.SelectedIndex = My.Settings.AcadVer

        ' Execution blocks here until the dialog closes. When the global Annulla flag is true
        ' afterwards, nothing is read back, and the flag is reset so the next call starts clear.
        frmImpostazioni.ShowDialog()
        If var_global.Annulla = True Then
            var_global.Annulla = False
            frmImpostazioni.Close()
            frmImpostazioni.Dispose()
            Exit Sub
        End If

        ' Val returns 0 for text it cannot parse, so a blank box stores a font size of 0 rather
        ' than raising an error.
        My.Settings.DimFontTB = Val(frmImpostazioni.DimFontTB.Text)
        My.Settings.DimFontGrid = Val(frmImpostazioni.DimFontGrid.Text)
        TabletMode = frmImpostazioni.OpTablet.Checked
        My.Settings.TabletMode = TabletMode
        ' Unlike Val, CInt throws on non-numeric text. Because the globals are assigned one by
        ' one, an exception part-way leaves the earlier values applied and My.Settings unsaved.
        PtDimEtic = CShort(CInt(frmImpostazioni.DimFontModoRil.Text))
        Select Case frmImpostazioni.ListUniMis.SelectedIndex
            Case 0
                UniMisDist = 1
            Case 1
                UniMisDist = 100
            Case 2
                UniMisDist = 1000
            Case 3
                UniMisDist = 3.28084
            Case 4
                UniMisDist = 39.37008
        End Select
        UniMisAngle = frmImpostazioni.ListUniAng.SelectedIndex

        ' The colour label carries the chosen colour-table index as its text, not a colour name.
        SfondoGrafica = Convert.ToInt16(frmImpostazioni.lbl_colore.Text)

        ' Index 7 is remapped to 255 when table entry 7 is currently white and to 0 otherwise.
        If SfondoGrafica = 7 Then
            If AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7) = System.Drawing.Color.White Then
                var_global.SfondoGrafica = 255
            Else
                var_global.SfondoGrafica = 0
            End If
        End If

        ' Table entry 7 is then forced to white for a background index of 0 and to black for any
        ' other index.
        If SfondoGrafica = 0 Then
            AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7) = System.Drawing.Color.White
        Else
            AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7) = System.Drawing.Color.Black
        End If

        My.Settings.SfondoGrafica = SfondoGrafica
        ' Both drawing surfaces take the table colour of the final index, so this must follow the
        ' remapping above.
        PicCADPianta.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(SfondoGrafica)
        PicCAD3D.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(SfondoGrafica)
        DimCursore = frmImpostazioni.ListDimCurs.SelectedIndex + 1
        My.Settings.DimCursore = DimCursore
        InfoCursore = frmImpostazioni.ListInfoDin.SelectedIndex
        My.Settings.InfoCursore = InfoCursore
        RotazAssi = UAngToRad(Val(frmImpostazioni.TxtRotazAssi.Text)) * -1
        If frmImpostazioni.opIntelliList.Checked = True Then
            TimerIntelliList.Enabled = True
        Else
            TimerIntelliList.Enabled = False
        End If
        My.Settings.IntelliList = TimerIntelliList.Enabled
        FattZoom = Val(frmImpostazioni.txtFattZoom.Text)
        My.Settings.FattZoom = FattZoom
        SpessoriVideo = frmImpostazioni.opSpessVideo.Checked
        IconaAssi = frmImpostazioni.opIconaAssi.Checked
        TriangleFill = frmImpostazioni.opFaccia3D.Checked
        RasterBordo = frmImpostazioni.opBordoRaster.Checked
        ZoomRasON = frmImpostazioni.OpZoomRasON.Checked
        My.Settings.ZoomRasON = ZoomRasON

        My.Settings.RasterQuality = frmImpostazioni.ListQualRaster.SelectedIndex
        Ras3D_ON = frmImpostazioni.OpRas3D.Checked
        My.Settings.Ras3D_ON = Ras3D_ON
        Ortho = frmImpostazioni.opOrto.Checked
        SnapOggetto = frmImpostazioni.opOsnap.Checked
        CurvePoli = frmImpostazioni.opCurvePoli.Checked
        ' The Osnap array is used from index 1 to 14 here.
        Osnap(1) = frmImpostazioni.opOsnap1.Checked
        Osnap(2) = frmImpostazioni.opOsnap2.Checked
        Osnap(3) = frmImpostazioni.opOsnap3.Checked
        Osnap(4) = frmImpostazioni.opOsnap4.Checked
        Osnap(5) = frmImpostazioni.opOsnap5.Checked
        Osnap(6) = frmImpostazioni.opOsnap6.Checked
        Osnap(7) = frmImpostazioni.opOsnap7.Checked
        Osnap(8) = frmImpostazioni.opOsnap8.Checked
        Osnap(9) = frmImpostazioni.opOsnap9.Checked
        Osnap(10) = frmImpostazioni.opOsnap10.Checked
        Osnap(11) = frmImpostazioni.opOsnap11.Checked
        Osnap(12) = frmImpostazioni.opOsnap12.Checked
        Osnap(13) = frmImpostazioni.opOsnap13.Checked
        Osnap(14) = frmImpostazioni.opOsnap14.Checked
        ' Ribbon buttons mirror all 14 snap modes, while the OpOsnap items below mirror only modes
        ' 1 to 8.
        btnOsnap1.Checked = Osnap(1)
        BtnOsnap2.Checked = Osnap(2)
        BtnOsnap3.Checked = Osnap(3)
        BtnOsnap4.Checked = Osnap(4)
        BtnOsnap5.Checked = Osnap(5)
        BtnOsnap6.Checked = Osnap(6)
        BtnOsnap7.Checked = Osnap(7)
        BtnOsnap8.Checked = Osnap(8)
        BtnOsnap9.Checked = Osnap(9)
        BtnOsnap10.Checked = Osnap(10)
        BtnOsnap11.Checked = Osnap(11)
        BtnOsnap12.Checked = Osnap(12)
        BtnOsnap13.Checked = Osnap(13)
        BtnOsnap14.Checked = Osnap(14)
        OpOsnap1.Checked = Osnap(1)
        OpOsnap2.Checked = Osnap(2)
        OpOsnap3.Checked = Osnap(3)
        OpOsnap4.Checked = Osnap(4)
        OpOsnap5.Checked = Osnap(5)
        OpOsnap6.Checked = Osnap(6)
        OpOsnap7.Checked = Osnap(7)
        OpOsnap8.Checked = Osnap(8)
        ' Called after the flags and buttons are updated, so it sees the new Osnap state.
        AttivaDisattivaSnapOggetto()
        ' Convert.ToInt16 requires whole-number text, so "5.5" or an empty box throws instead of
        ' giving 0 as Val would.
        DimSimbOsnap = Convert.ToInt16(frmImpostazioni.txtDimOsnap.Text)
        My.Settings.dimSimbSnap = DimSimbOsnap
        dim_sa = Convert.ToInt16(frmImpostazioni.txtDimSa.Text)
        My.Settings.dim_sa = dim_sa
        ' Ortho, SnapOggetto, CurvePoli, the Osnap flags, PuntPolare, SpessoriVideo, IconaAssi,
        ' TriangleFill and RasterBordo are written to globals only; this method stores no setting
        ' for them.
        PuntPolare = frmImpostazioni.opPuntPolar.Checked
        PassoPuntPolare = UAngToRad(Val(frmImpostazioni.txtPassoPuntPolar.Text))
        If frmImpostazioni.opSistCart.Checked = True Then
            var_global.SistCat = False
        Else
            var_global.SistCat = True
        End If
        ' The comma swap lets "12,5" be read as 12.5; without it Val would stop at the comma and
        ' give 12.
        Elevazione = Val(frmImpostazioni.TxtElevazione.Text.Replace(",", "."))
        LblElev.Text = MsgLoader.GetMsg(236) + var_global.MyOutFormat(Elevazione, dec_coord, 0)
        ModoQuota = frmImpostazioni.ListModoQuota.SelectedIndex
        Teta = Val(frmImpostazioni.ListPrecGen.Text)
        My.Settings.teta = Teta
        ' Each decimal count is stored both in its global, which the output formatting uses, and
        ' in My.Settings so that it survives a restart.
        dec_mis = frmImpostazioni.ListDecMis.Text
        My.Settings.dec_mis = dec_mis
        dec_ang = frmImpostazioni.ListDecAng.Text
        My.Settings.dec_ang = dec_ang

        dec_coord = frmImpostazioni.ListDecCoord.Text
        My.Settings.dec_coord = dec_coord
        dec_coordScreen = frmImpostazioni.ListDecCoordScreen.Text
        My.Settings.dec_coordScreen = dec_coordScreen
        dec_quota = frmImpostazioni.ListDecQuota.Text
        My.Settings.dec_quota = dec_quota
        dec_quotaScreen = frmImpostazioni.ListDecQuotaScreen.Text
        My.Settings.dec_quotaScreen = dec_quotaScreen
        dec_angSessag = frmImpostazioni.listDecAngSessag.Text
        My.Settings.dec_angSessag = dec_angSessag
        dec_scarti = frmImpostazioni.ListDecScarti.Text
        My.Settings.dec_scarti = dec_scarti

        ' The parameter fields are read only while the option is on; switching it off keeps the
        ' previous values for the next time it is enabled.
        If frmImpostazioni.op_parametratura.Checked = True Then
            var_global.ParamOnOff = True
            If frmImpostazioni.op_param_tipo1.Checked Then
                var_global.Parametratura = 1
            ElseIf frmImpostazioni.op_param_tipo2.Checked Then
                var_global.Parametratura = 2
            ElseIf frmImpostazioni.op_param_tipo3.Checked Then
                var_global.Parametratura = 3
            ElseIf frmImpostazioni.op_param_tipo4.Checked Then
                var_global.Parametratura = 4
            ElseIf frmImpostazioni.op_param_tipo5.Checked Then
                var_global.Parametratura = 5
            End If

            ' The layer is resolved back from the name shown in the label, which reverses the
            ' index-to-name lookup done before the dialog opened.
            var_global.ParamLayer = var_globalGPS.LayerByName(frmImpostazioni.lbl_layer_param.Text, False)
            var_global.ParamDmFont = Val(frmImpostazioni.txt_dim_font_param.Text)
            var_global.ParamDmCroce = Val(frmImpostazioni.txt_dim_croce_param.Text)
            var_global.ParamNomeFont = frmImpostazioni.lbl_font_param.Text
            var_global.ParamPassoX = Val(frmImpostazioni.txt_passoX_param.Text)
            var_global.ParamPassoY = Val(frmImpostazioni.txt_passoY_param.Text)
            var_global.ParamMinX = Val(frmImpostazioni.txt_minX_param.Text)
            var_global.ParamMaxX = Val(frmImpostazioni.txt_maxX_param.Text)
            var_global.ParamMinY = Val(frmImpostazioni.txt_minY_param.Text)
            var_global.ParamMaxY = Val(frmImpostazioni.txt_maxY_param.Text)
        Else
            var_global.ParamOnOff = False
        End If

        ' The timer always ticks every minute (60000 ms); the number of minutes is kept only in
        ' My.Settings.MinAutosave, with 0 written when autosave is off.
        If frmImpostazioni.OpAutosave.Checked = True Then
            My.Settings.MinAutosave = Convert.ToInt16(frmImpostazioni.TxtMinAutosave.Text)
            TimerAutosave.Interval = 60000
            TimerAutosave.Enabled = True
        Else
            My.Settings.MinAutosave = 0
            TimerAutosave.Enabled = False
        End If
        ' AUTOCAD
        My.Settings.AcadVer = frmImpostazioni.ListVerAutoCAD.SelectedIndex
        ' A single Save persists every My.Settings value changed above, so a failure earlier in
        ' the method saves none of them.
        My.Settings.Save()
        ' The dialog is closed and disposed on both the cancel and the accept path.
        frmImpostazioni.Close()
        frmImpostazioni.Dispose()
        ' The layout is rebuilt first, then the character factor is recomputed with the possibly
        ' new unit: with ScalaPianta 2 and unit factor 100, CharFact becomes 200. The graphics are
        ' regenerated last so the redraw uses both.
        LayoutByVariabili()
        var_global.CharFact = ScalaPianta * var_global.UniMisDist
        RigeneraGrafica(False)
    End Sub

#End Region
#Region "Visualizzazione DimCursore"

#End Region
End Class
