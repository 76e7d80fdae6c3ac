' Sets up the field-book form: the Load handler copies persisted user settings into shared
' variables and into the parameter, formatting, layer and colour controls, then configures the
' form for the operation named in TipoOperazione. Each setting read from My.Settings falls back to
' a fixed default when it is empty or zero. The values then go both into shared variables such as
' Dec_LO, TolleranzaLO and LayerPuntiDet and into the matching controls. Noclick stays True while
' the controls are filled and is reset to False before the operation branch. The final Select Case
' may load a field book straight away, through ChiamaLibretto or LeggeLibretto, or prepare the
' panels for manual entry.
Imports CubeDoc
Imports AppShared
Imports RefSystem
Imports RefCalcNet
Imports DatiTecnici
Imports UtilitàGrafiche
Imports Elettromisure
Imports USBConnection
Imports TByteDllNet


Partial Public Class frm_leggeFileLibretto
    Inherits System.Windows.Forms.Form

    Public LavoroDaCancellare As Integer = 0

    ''' <summary>
    ''' The document is stored in mDoc before InitializeComponent runs, so mDoc is already set while
    ''' the designer creates the controls.
    ''' </summary>
    Public Sub New(ByRef doc As CubeDocument)

        Me.mDoc = doc

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public NumTab As Integer = 1
    Public Info As String = ""
    Public CodiceStazione As String = ""
    Public CodicePunto As String = ""
    Public TempoMisura As String = ""

    ''' <summary>
    ''' These start-of-detail values stay at zero unless a caller assigns them; nothing in the Load
    ''' handler reads or changes them.
    ''' </summary>
    Public StartDetailStation As Integer = 0
    Public StartDetailPoint As Integer = 0
    Public StartDetailAzimut As Double = 0.0
    Public StartDetailType As Integer = 0

    Private Sub frm_leggeFileLibretto_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Resets FieldBook to a single element, dropping any entries left from a previous use of
        ' the shared array.
        ReDim FieldBook(0)

        ' With isCubeLink true, the traverse, miscellaneous-calculation and network-calculation
        ' menu items are disabled before anything else is set up.
        If isCubeLink() Then
            PoligonaleToolStripMenuItem.Enabled = False
            CalcoliVariToolStripMenuItem.Enabled = False
            CalcolaReteToolStripMenuItem.Enabled = False
        End If
        ' Held True for the whole setup and set back to False only after the colour labels are
        ' filled.
        Noclick = True

        ApplicaMessaggi()

        Me.Text = " "

        ' The header panel is hidden and parked just under the menu area; only the newfieldbook
        ' branch makes it visible.
        PanelTesta.Location = New Point(0, 63)
        PanelTesta.Visible = False
        LibrettoMisureToolStripMenuItem.Visible = True
        btn_fuoriTolleranza.Visible = False
        cmb_stazioni.Items.Clear()

        PanelMisureFuoriTolleranza.Visible = False
        PanelMisureFuoriTolleranza.Location = New Point(211, 79)
        ListBoxStazioniDaMediare.Items.Clear()

        ListBoxLayer.Visible = False
        ListBoxStazioniDaMediare.Visible = False
        ListBoxRiserva.Visible = False
        ListBoxCopia.Visible = False
        LabelMessaggio.Visible = False
        PanelStampa.Visible = False
        DataGridViewMisure.Visible = False
        Dim TempWidth As Integer
        ' The measure grid, point grid and the parameter, advanced and print panels all share the
        ' location (2, 107), so they overlap and only one is meant to be visible at a time.
        DataGridViewMisure.Location = New Point(2, 107)
        DataGridViewPunti.Visible = False
        DataGridViewPunti.Location = New Point(2, 107)
        cmb_stazioni.Visible = False
        lbl_listaStazioni.Visible = False

        Dim L_Panel As Integer
        Dim H_Panel As Integer
        L_Panel = Me.Width
        H_Panel = Me.Height

        ' TempWidth is overwritten three times, so only PanelStampa's width reaches the PosPanel
        ' calculation below.
        TempWidth = PanelParametri.Width
        PanelParametri.Location = New Point(2, 107)
        TempWidth = PanelAdvanced.Width
        PanelAdvanced.Location = New Point(2, 107)

        TempWidth = PanelStampa.Width
        PanelStampa.Location = New Point(2, 107)

        PanelAdvanced.Visible = False


        ' Horizontal offset that centres the print panel in the form; for a 900-wide form and a
        ' 401-wide panel, (900 - 401) / 2 = 249.5, which CInt rounds to the even 250.
        PosPanel = CInt((L_Panel - TempWidth) / 2)

        ' ''Simboli noti
        LocalizeSimb.getSimbManager().CaricaListaSimboli(listSimbNoti)
        ' All three symbol lists are filled from the same symbol manager, so a symbol index means
        ' the same symbol in each of them.
        LocalizeSimb.getSimbManager().CaricaListaSimboli(listSimbStazionni)
        LocalizeSimb.getSimbManager().CaricaListaSimboli(listSimbDett)

        ' Each decimal-format list gets the same nine patterns, from "0" to "0.00000000", so an
        ' item's index equals its number of decimal places.
        ListDecLO.Items.Clear()
        ListDecLO.Items.Add("0")
        ListDecLO.Items.Add("0.0")
        ListDecLO.Items.Add("0.00")
        ListDecLO.Items.Add("0.000")
        ListDecLO.Items.Add("0.0000")
        ListDecLO.Items.Add("0.00000")
        ListDecLO.Items.Add("0.000000")
        ListDecLO.Items.Add("0.0000000")
        ListDecLO.Items.Add("0.00000000")
        ListDecLV.Items.Clear()
        ListDecLV.Items.Add("0")
        ListDecLV.Items.Add("0.0")
        ListDecLV.Items.Add("0.00")
        ListDecLV.Items.Add("0.000")
        ListDecLV.Items.Add("0.0000")
        ListDecLV.Items.Add("0.00000")
        ListDecLV.Items.Add("0.000000")
        ListDecLV.Items.Add("0.0000000")
        ListDecLV.Items.Add("0.00000000")
        ListDecDT.Items.Clear()
        ListDecDT.Items.Add("0")
        ListDecDT.Items.Add("0.0")
        ListDecDT.Items.Add("0.00")
        ListDecDT.Items.Add("0.000")
        ListDecDT.Items.Add("0.0000")
        ListDecDT.Items.Add("0.00000")
        ListDecDT.Items.Add("0.000000")
        ListDecDT.Items.Add("0.0000000")
        ListDecDT.Items.Add("0.00000000")
        ListDecECC.Items.Clear()
        ListDecECC.Items.Add("0")
        ListDecECC.Items.Add("0.0")
        ListDecECC.Items.Add("0.00")
        ListDecECC.Items.Add("0.000")
        ListDecECC.Items.Add("0.0000")
        ListDecECC.Items.Add("0.00000")
        ListDecECC.Items.Add("0.000000")
        ListDecECC.Items.Add("0.0000000")
        ListDecECC.Items.Add("0.00000000")
        ListDecTP.Items.Clear()
        ListDecTP.Items.Add("0")
        ListDecTP.Items.Add("0.0")
        ListDecTP.Items.Add("0.00")
        ListDecTP.Items.Add("0.000")
        ListDecTP.Items.Add("0.0000")
        ListDecTP.Items.Add("0.00000")
        ListDecTP.Items.Add("0.000000")
        ListDecTP.Items.Add("0.0000000")
        ListDecTP.Items.Add("0.00000000")
        ListDecHP.Items.Clear()
        ListDecHP.Items.Add("0")
        ListDecHP.Items.Add("0.0")
        ListDecHP.Items.Add("0.00")
        ListDecHP.Items.Add("0.000")
        ListDecHP.Items.Add("0.0000")
        ListDecHP.Items.Add("0.00000")
        ListDecHP.Items.Add("0.000000")
        ListDecHP.Items.Add("0.0000000")
        ListDecHP.Items.Add("0.00000000")
        ListDecCoord.Items.Clear()
        ListDecCoord.Items.Add("0")
        ListDecCoord.Items.Add("0.0")
        ListDecCoord.Items.Add("0.00")
        ListDecCoord.Items.Add("0.000")
        ListDecCoord.Items.Add("0.0000")
        ListDecCoord.Items.Add("0.00000")
        ListDecCoord.Items.Add("0.000000")
        ListDecCoord.Items.Add("0.0000000")
        ListDecCoord.Items.Add("0.00000000")
        ListDecQuota.Items.Clear()
        ListDecQuota.Items.Add("0")
        ListDecQuota.Items.Add("0.0")
        ListDecQuota.Items.Add("0.00")
        ListDecQuota.Items.Add("0.000")
        ListDecQuota.Items.Add("0.0000")
        ListDecQuota.Items.Add("0.00000")
        ListDecQuota.Items.Add("0.000000")
        ListDecQuota.Items.Add("0.0000000")
        ListDecQuota.Items.Add("0.00000000")
        ListDecSecondi.Items.Clear()
        ListDecSecondi.Items.Add("0")
        ListDecSecondi.Items.Add("0.0")
        ListDecSecondi.Items.Add("0.00")
        ListDecSecondi.Items.Add("0.000")
        ListDecSecondi.Items.Add("0.0000")
        ListDecSecondi.Items.Add("0.00000")
        ListDecSecondi.Items.Add("0.000000")
        ListDecSecondi.Items.Add("0.0000000")
        ListDecSecondi.Items.Add("0.00000000")


        ' Each format pattern falls back to a default only when the stored setting is an empty
        ' string; any other stored text is used as it is.
        Dec_LO = My.Settings.Dec_LO
        If Dec_LO = "" Then Dec_LO = "0.00000"
        Dec_LV = My.Settings.Dec_LV
        If Dec_LV = "" Then Dec_LV = "0.00000"
        Dec_DT = My.Settings.Dec_DT
        If Dec_DT = "" Then Dec_DT = "0.000"
        Dec_ECC = My.Settings.Dec_Ecc
        If Dec_ECC = "" Then Dec_ECC = "0.000"
        Dec_TP = My.Settings.Dec_TP
        If Dec_TP = "" Then Dec_TP = "0.0"
        Dec_Coord = My.Settings.Dec_Coord
        If Dec_Coord = "" Then Dec_Coord = "0.000"
        Dec_Quota = My.Settings.Dec_Quota
        If Dec_Quota = "" Then Dec_Quota = "0.000"
        Dec_HP = My.Settings.Dec_HP
        If Dec_HP = "" Then Dec_HP = "0.000"
        Dec_Sec = My.Settings.Dec_Sec
        If Dec_Sec = "" Then Dec_Sec = "0.00"

        listRappresentazioneAngolare.Items.Clear()
        ' Item 0 is grads and item 1 is degrees-minutes-seconds; later code compares the current
        ' setting against these two items.
        listRappresentazioneAngolare.Items.Add("Grads (g)")
        listRappresentazioneAngolare.Items.Add("GG° MM' SS.SSSS""")

        RappresentazioneAngolare = My.Settings.RappresentazioneAngolare
        If RappresentazioneAngolare = "" Then RappresentazioneAngolare = listRappresentazioneAngolare.Items(0)
        listRappresentazioneAngolare.Text = RappresentazioneAngolare
        RappresentazioneAngolarePrecedente = RappresentazioneAngolare

        Dim msgUnit As String = ""

        ' Any value other than item 0 is treated as degrees-minutes-seconds, which sets
        ' ComeRappresento to 1 and gives the tolerance labels a seconds unit.
        If RappresentazioneAngolare = listRappresentazioneAngolare.Items(0) Then
            msgUnit = "(g)"
            ComeRappresento = 0
        Else
            msgUnit = "("")"
            ComeRappresento = 1
        End If

        lblTollLO.Text = MsgLoader.GetMsg(40068) + " " + msgUnit
        lblTollLV.Text = MsgLoader.GetMsg(40069) + " " + msgUnit

        NomeEllissoide = My.Settings.NomeEllissoide
        If NomeEllissoide = "" Then NomeEllissoide = "WGS 84"

        ' Ellipsoids are read before the local sphere is calculated, and the combo box text and
        ' the RaggioSferaLocale text box are filled only after both calls.
        Leggeellissoidi()
        CalcolaSferaLocale()

        ComboBoxEllissoidi.Text = NomeEllissoide

        TextBoxSferaLocale.Text = MyOutFormat(RaggioSferaLocale, "0.000", 0)

        LatitudineApprossimata = My.Settings.LatitudineApprossimata
        ' A stored latitude of exactly zero is taken as unset and becomes 45, so a zero latitude
        ' cannot be kept between sessions.
        If LatitudineApprossimata = 0 Then LatitudineApprossimata = 45
        TextBoxLatitudine.Text = MyOutFormat(LatitudineApprossimata, "0.00000000", 0)

        NumeroSimboloNoto = My.Settings.NomeSimboloNoto
        NumeroSimboloStaz = My.Settings.NomeSimboloStaz
        NumeroSimboloDet = My.Settings.NomeSimboloDet

        ' Zero is taken as unset for each symbol index. The indices must be lower than the number
        ' of symbols loaded above, or setting SelectedIndex throws.
        If NumeroSimboloNoto = 0 Then NumeroSimboloNoto = 3
        If NumeroSimboloStaz = 0 Then NumeroSimboloStaz = 2
        If NumeroSimboloDet = 0 Then NumeroSimboloDet = 1

        listSimbNoti.SelectedIndex = NumeroSimboloNoto
        listSimbStazionni.SelectedIndex = NumeroSimboloStaz
        listSimbDett.SelectedIndex = NumeroSimboloDet

        ' Assigning Text selects the matching pattern in each list, using the values already
        ' resolved with their defaults.
        ListDecLO.Text = Dec_LO
        ListDecLV.Text = Dec_LV
        ListDecDT.Text = Dec_DT
        ListDecHP.Text = Dec_HP
        ListDecECC.Text = Dec_ECC
        ListDecTP.Text = Dec_TP
        ListDecCoord.Text = Dec_Coord
        ListDecQuota.Text = Dec_Quota
        ListDecSecondi.Text = Dec_Sec

        ConsideraTempPress = My.Settings.ConsideraTempPress

        DistanzaSferica = My.Settings.DistanzaSferica
        DislivelloSferico = My.Settings.DislivelloSferico
        ConsideraRifrazione = My.Settings.ConsideraRifrazione
        RifrazioneAtmosferica = My.Settings.RifrazioneAtmosferica

        CheckBoxTemperaturaPressione.Checked = ConsideraTempPress
        CheckBoxSfericitàDistanze.Checked = DistanzaSferica
        CheckBoxSfericitàDislivelli.Checked = DislivelloSferico
        CheckBoxRifrazione.Checked = ConsideraRifrazione

        ' The refraction coefficient is read again so that a stored zero becomes 0.14 before it is
        ' shown in the text box.
        RifrazioneAtmosferica = My.Settings.RifrazioneAtmosferica
        If RifrazioneAtmosferica = 0 Then RifrazioneAtmosferica = 0.14
        TextBoxRifrazione.Text = MyOutFormat(RifrazioneAtmosferica, "0.00", 0)

        DistanzaLivelloMare = My.Settings.DistanzaLivelloMare

        TextBoxQuotaMedia.Enabled = True

        ' The sea-level and mean-height choice applies only when spherical distances are on. When
        ' they are off, both radio buttons and the mean-height box are disabled and the radio
        ' buttons keep their designer state.
        If DistanzaSferica Then
            If DistanzaLivelloMare Then
                RadioButtonLivelloMare.Checked = True
                RadioButtonQuotaMedia.Checked = False

            Else
                RadioButtonLivelloMare.Checked = False
                RadioButtonQuotaMedia.Checked = True
            End If
        Else
            RadioButtonLivelloMare.Enabled = False
            RadioButtonQuotaMedia.Enabled = False
            TextBoxQuotaMedia.Enabled = False

        End If

        ' The mean working height is displayed with the height format pattern, whatever state the
        ' radio buttons were left in.
        TextBoxQuotaMedia.Text = MyOutFormat(QuotaMediaLavoro, Dec_Quota, 0)

        TolleranzaLO = My.Settings.TolleranzaLO
        TolleranzaLV = My.Settings.TolleranzaLV
        TolleranzaDT = My.Settings.TolleranzaDT
        TolleranzaEN = My.Settings.TolleranzaEN
        TolleranzaQt = My.Settings.TolleranzaQt

        ' The stored angular tolerances stay in grads, and only these display copies are
        ' converted.
        Dim TempTuleranzaLO As Double = TolleranzaLO
        Dim TempTuleranzaLV As Double = TolleranzaLV
        Dim TempDec_LO As String = Dec_LO
        Dim TempDec_LV As String = Dec_LV

        ' In degrees-minutes-seconds mode a tolerance in grads is shown in seconds of arc: 0.001 g
        ' × 90 / 100 = 0.0009°, × 3600 = 3.24". Both values then use the seconds format pattern.
        If RappresentazioneAngolare = (listRappresentazioneAngolare.Items(1)) Then
            TempTuleranzaLO = TolleranzaLO * 90 / 100 * 3600
            TempTuleranzaLV = TolleranzaLV * 90 / 100 * 3600

            TempDec_LO = Dec_Sec
            TempDec_LV = Dec_Sec

        End If

        TextBoxTolleranzaLO.Text = MyOutFormat(TempTuleranzaLO, TempDec_LO, 0)
        TextBoxTolleranzaLV.Text = MyOutFormat(TempTuleranzaLV, TempDec_LV, 0)
        TextBoxTolleranzaDT.Text = MyOutFormat(TolleranzaDT, Dec_DT, 0)
        TextBoxTollCoordinate.Text = MyOutFormat(TolleranzaEN, Dec_Coord, 0)
        TextBoxTollQuota.Text = MyOutFormat(TolleranzaQt, Dec_Quota, 0)

        NomeFonteTXT = My.Settings.NomeFonteTXT
        If NomeFonteTXT = "" Then NomeFonteTXT = "Arial"

        DimSimboliTopo = My.Settings.DimSimboliTopo
        If DimSimboliTopo <= 0 Then DimSimboliTopo = 2
        DimTestiFonte = My.Settings.DimTestiFonte
        If DimTestiFonte <= 0 Then DimTestiFonte = 4

        lbl_font.Text = NomeFonteTXT
        txtDimSimbolo.Text = MyOutFormat(DimSimboliTopo, "0.00", 0)
        txtDimFont.Text = MyOutFormat(DimTestiFonte, "0.00", 0)


        lstLayerDett.Items.Clear()
        lstLayerStaz.Items.Clear()
        lstLayerNoti.Items.Clear()

        LayerPuntiNoti = My.Settings.LayerPuntiNoti
        LayerPuntiStazione = My.Settings.LayerPuntiStazione
        LayerPuntiDet = My.Settings.LayerPuntiDet


        If LayerPuntiDet = "" Then LayerPuntiDet = "Point"
        If LayerPuntiNoti = "" Then LayerPuntiNoti = "RefPoint"
        If LayerPuntiStazione = "" Then LayerPuntiStazione = "Station"

        Dim ok_PD As Boolean = False
        Dim ok_PS As Boolean = False
        Dim ok_PN As Boolean = False
        Dim i As Integer
        Dim ItemDest As Types.ListBoxItemWithID

        ' ListBoxLayer is walked with a 1-based counter and i - 1 as the index. Every layer name
        ' is copied into the three layer lists, and a case-insensitive comparison marks whether
        ' each configured layer already exists.
        For i = 1 To ListBoxLayer.Items.Count

            ItemDest = ListBoxLayer.Items(i - 1)
            lstLayerDett.Items.Add(ItemDest.text)
            lstLayerNoti.Items.Add(ItemDest.text)
            lstLayerStaz.Items.Add(ItemDest.text)

            If String.Compare(ItemDest.text, LayerPuntiDet, True) = 0 Then ok_PD = True
            If String.Compare(ItemDest.text, LayerPuntiStazione, True) = 0 Then ok_PS = True
            If String.Compare(ItemDest.text, LayerPuntiNoti, True) = 0 Then ok_PN = True
        Next i

        ' A configured layer that is not found is added with ID -1 to ListBoxLayer and to all
        ' three lists, so each list can then select it by text.
        If Not ok_PD Then
            ListBoxLayer.Items.Add(New Types.ListBoxItemWithID(LayerPuntiDet, -1))
            lstLayerDett.Items.Add(LayerPuntiDet)
            lstLayerStaz.Items.Add(LayerPuntiDet)
            lstLayerNoti.Items.Add(LayerPuntiDet)
        End If
        If Not ok_PS Then
            ListBoxLayer.Items.Add(New Types.ListBoxItemWithID(LayerPuntiStazione, -1))
            lstLayerDett.Items.Add(LayerPuntiStazione)
            lstLayerStaz.Items.Add(LayerPuntiStazione)
            lstLayerNoti.Items.Add(LayerPuntiStazione)
        End If
        If Not ok_PN Then
            ListBoxLayer.Items.Add(New Types.ListBoxItemWithID(LayerPuntiNoti, -1))
            lstLayerDett.Items.Add(LayerPuntiNoti)
            lstLayerStaz.Items.Add(LayerPuntiNoti)
            lstLayerNoti.Items.Add(LayerPuntiNoti)
        End If

        ' Setting Text selects the entries, which are sure to exist thanks to the additions above.
        lstLayerDett.Text = LayerPuntiDet
        lstLayerNoti.Text = LayerPuntiNoti
        lstLayerStaz.Text = LayerPuntiStazione

        ' Point colours of zero or less default to colour index 7. The text colour has no default,
        ' so its stored value is used as it is, even zero.
        colorePuntiNoti = My.Settings.colorePuntiNoti
        If colorePuntiNoti <= 0 Then colorePuntiNoti = 7
        colorePuntiStazione = My.Settings.colorePuntiStazione
        If colorePuntiStazione <= 0 Then colorePuntiStazione = 7
        colorePuntiDet = My.Settings.colorePuntiDet
        If colorePuntiDet <= 0 Then colorePuntiDet = 7
        coloreTestiFonte = My.Settings.coloreTestiFonte

        ' Text colour codes 7, 256, 257, 258 and 0 get a foreground from ColorTable(255) and every
        ' other code from ColorTable(7). The label's background is always the selected colour
        ' itself.
        If coloreTestiFonte = 7 Or coloreTestiFonte = 256 Or coloreTestiFonte = 257 Or coloreTestiFonte = 0 Or coloreTestiFonte = 258 Then
            lbl_colore_txt.ForeColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(255)
        Else
            lbl_colore_txt.ForeColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
        End If

        lbl_colore_puntinoti.Text = colorePuntiNoti.ToString()
        lbl_colore_puntinoti.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(colorePuntiNoti)
        lbl_colore_puntistazione.Text = colorePuntiStazione.ToString()
        lbl_colore_puntistazione.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(colorePuntiStazione)
        lbl_colore_puntidettaglio.Text = colorePuntiDet.ToString()
        lbl_colore_puntidettaglio.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(colorePuntiDet)
        lbl_colore_txt.Text = coloreTestiFonte.ToString()
        lbl_colore_txt.BackColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(coloreTestiFonte)

        Noclick = False

        ' The open, new and from-field-book operations force the transfer into the field book,
        ' overriding the stored choice, and the radio buttons follow the result.
        TrasferisceInLibretto = My.Settings.TrasferisceInLibretto

        If TipoOperazione = "openfieldbook" Or TipoOperazione = "newfieldbook" Or TipoOperazione = "fromfieldbook" Then TrasferisceInLibretto = True

        If (TrasferisceInLibretto) Then
            rbt_Libretto.Checked = True

        Else
            rbt_Punti.Checked = True

        End If
        ' The USB button starts visible and the field-book menu hidden, and the branches below
        ' change this for the field-book operations.
        btnUSB.Visible = True
        LibrettoMisureToolStripMenuItem.Visible = False

        ' A TipoOperazione that matches no case leaves the form in the default state set above.
        Select Case TipoOperazione
            Case "loadfieldbook"
                btnUSB.Visible = False
            Case "r1plus"
                OperazioneMenu = "loadfile"
                Strumento = "R1plus"
            Case "r2/r2splus"
                OperazioneMenu = "loadfile"
                Strumento = "R2Plus"
            Case "r2lplus"
                OperazioneMenu = "loadfile"
                Strumento = "R2Lplus"
            ' These three operations set the menu action but not Strumento, so Strumento keeps
            ' whatever value it had before.
            Case "r2wfg", "r2wsc", "r2wam"
                OperazioneMenu = "loadfile"
            Case "openfieldbook"
                btnUSB.Visible = False
                ' ChiamaLibretto runs before the menu item is shown, so the field-book menu
                ' appears only after the book has been loaded.
                ChiamaLibretto()
                LibrettoMisureToolStripMenuItem.Visible = True
            Case "newfieldbook"
                ' Manual entry shows the header panel but keeps it disabled, shows the measure
                ' grid, and puts the print panel on top of the grid at the same location.
                PanelTesta.Visible = True
                PanelTesta.Enabled = False
                btnUSB.Visible = False
                cmb_stazioni.Visible = False
                lbl_listaStazioni.Visible = False
                PanelParametri.Visible = False
                PanelAdvanced.Visible = False
                DataGridViewMisure.Visible = True
                lbl_istruz.Text = MsgLoader.GetMsg(40281)
                ' The print date is built as space-separated day, month, year, hour and minute,
                ' with no zero padding.
                txt_dataStampa.Text = Now.Day & " " & Now.Month & " " & Now.Year & " " & Now.Hour & " " & Now.Minute
                PanelStampa.Visible = True
                PanelStampa.BringToFront()
                PanelStampa.Location = New Point(DataGridViewMisure.Location.X, DataGridViewMisure.Location.Y)
                ' After a new field book is set up, InserimentoManuale is True.
                InserimentoManuale = True
            Case "fromfieldbook"
                btnUSB.Visible = False
                ' The book is read from FieldBook.mis in ThpTempDir, and that path is kept in
                ' FileLibretto as the current field-book file.
                FileLibretto = ThpTempDir & "\FieldBook.mis"
                LeggeLibretto(FileLibretto)
                LibrettoMisureToolStripMenuItem.Visible = True
        End Select


    End Sub

End Class
