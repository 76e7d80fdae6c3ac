' Runs a point-properties dialog for a drawing document. The user edits a point's name, label
' text, font, symbol, colours, offsets, coordinates, codes and an attached image path. The
' constructor fills the symbol list through one DrawSimbManager and fills the code list from a
' resource file. Load then sets message-table captions, sizes the form around its cancel button
' and picks the coordinate captions. Numeric text boxes rewrite commas as dots as the user types,
' and both closing buttons hide the form; only cancel sets the shared var_global.Annulla flag.
' Clicking the survey-book label follows the selected point into var_global.LibrettiMisure, opens
' a GPS or survey-book properties dialog, and copies accepted edits into that shared book data and
' into this form.
Imports AppShared.GlobalColorTable
Imports CubeDoc
Imports AppShared
Partial Public Class frm_propPto

    ''' <summary>
    ''' A new ThpCAD instance does the layer picking. Its IndexLayerSel result is used as an index
    ''' into the active document's layers, and -1 leaves the label unchanged.
    ''' </summary>
    Private Sub btn_sel_layer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_layer.Click
        Dim mylayers As CubeLayers = getActiveDocument().GetLayers()
        Dim tmp As New ThpCAD
        Dim IndLay As Short

        IndLay = tmp.IndexLayerSel
        If IndLay <> -1 Then
            lbl_layer.Text = mylayers.LayerByIndex(IndLay).Nome
        End If

    End Sub

    ''' <summary>
    ''' Only the chosen font's name is kept. The label shows that name and is redrawn in that face
    ''' at a fixed 10 points, so the preview size stays the same whatever size was picked in the
    ''' dialog.
    ''' </summary>
    Private Sub btn_sel_font_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_font.Click
        Dim fontscelti As New FontDialog

        If fontscelti.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                lbl_font.Text = fontscelti.Font.Name
                ' CSng("10") turns the literal into 10.0. Building the Font can throw for some
                ' faces; the catch then shows a message-table warning, and lbl_font.Text may
                ' already hold the new name.
                lbl_font.Font = New Font(fontscelti.Font.Name, CSng("10"))
            Catch ex As Exception
                MessageBox.Show(MsgLoader.GetMsg(10306), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
        ' The dialog is created on each click, so it is disposed after both the OK and the cancel
        ' paths.
        fontscelti.Dispose()
    End Sub

    ''' <summary>
    ''' The picker's return value decides what happens. -10 leaves the label as it was, and -1
    ''' paints it white with a message-table caption. Any other value indexes
    ''' GlobalColorTable.ColorTable and is shown as its number: 7 gives the entry at index 7 as
    ''' background and the text "7".
    ''' </summary>
    Private Sub btn_sel_colore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_colore.Click
        'Selezione colore
        Dim frmColor As New frm_colori
        Dim ColIndex As Short
        ColIndex = frmColor.IndexColorSel(-1)
        If ColIndex <> -10 Then

            If ColIndex = -1 Then
                lbl_colore.BackColor = Drawing.Color.White
                lbl_colore.Text = MsgLoader.GetMsg(10327)
            Else
                lbl_colore.BackColor = GlobalColorTable.ColorTable(ColIndex)
                lbl_colore.Text = ColIndex.ToString.Trim
                frmColor.checkBackgroundColor(ColIndex, lbl_colore)
            End If
        End If
        frmColor = Nothing
    End Sub

    ''' <summary>
    ''' Follows the same flow as btn_sel_colore_Click but writes to lbl_colore_simb, so the point
    ''' colour and the symbol colour are chosen independently.
    ''' </summary>
    Private Sub btn_sel_colore_simb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_colore_simb.Click
        'Selezione colore
        Dim frmColor As New frm_colori
        Dim ColIndex As Short
        ColIndex = frmColor.IndexColorSel(-1)
        If ColIndex <> -10 Then
            If ColIndex = -1 Then
                lbl_colore_simb.BackColor = Drawing.Color.White
                lbl_colore_simb.Text = MsgLoader.GetMsg(10327)
            Else
                lbl_colore_simb.BackColor = GlobalColorTable.ColorTable(ColIndex)
                lbl_colore_simb.Text = ColIndex.ToString.Trim
                frmColor.checkBackgroundColor(ColIndex, lbl_colore_simb)
            End If
        End If
        frmColor = Nothing
    End Sub


    ''' <summary>
    ''' The order of steps matters here. ApplicaMessaggi sets every caption first, and the SistCat
    ''' branch at the end then overwrites the X/Y coordinate captions it wrote.
    ''' </summary>
    Private Sub frm_propPto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        'Carico messaggi
        ApplicaMessaggi()

        Dim deltaW As Short
        Dim deltaH As Short
        ' Outer size minus client size is the border and title bar. Adding it back keeps
        ' btn_annulla inside the client area with a 6-pixel right and 3-pixel bottom margin.
        ' Example: Width 316 with client width 300 gives deltaW 16, so btn_annulla at Left 220
        ' with Width 80 makes the form 220+80+16+6 = 322 wide.
        deltaW = Me.Width - Me.ClientRectangle.Width
        deltaH = Me.Height - Me.ClientRectangle.Height

        Me.Width = btn_annulla.Left + btn_annulla.Width + deltaW + 6
        Me.Height = btn_annulla.Top + btn_annulla.Height + deltaH + 3

        ' In tablet mode the dialog is pinned to the top edge of the screen, and its horizontal
        ' position is left as it was.
        If TabletMode Then
            Me.Top = 0
        End If


        ' Adds ten label-field choices from the message table in a fixed order; btn_ins_etichetta
        ' appends whichever one is selected.
        list_etichette.Items.Add(MsgLoader.GetMsg(10265))
        list_etichette.Items.Add(MsgLoader.GetMsg(10267))
        list_etichette.Items.Add(MsgLoader.GetMsg(10268))
        list_etichette.Items.Add(MsgLoader.GetMsg(10266))
        list_etichette.Items.Add(MsgLoader.GetMsg(30057))
        list_etichette.Items.Add(MsgLoader.GetMsg(30058))
        list_etichette.Items.Add(MsgLoader.GetMsg(30059))
        list_etichette.Items.Add(MsgLoader.GetMsg(10285))
        list_etichette.Items.Add(MsgLoader.GetMsg(10286))
        list_etichette.Items.Add(MsgLoader.GetMsg(10287))


        ' Selecting the first entry up front means list_etichette.Text already holds a value when
        ' btn_ins_etichetta is pressed.
        list_etichette.SelectedIndex = 0

        ' SistCat chooses between two caption pairs for X and Y (10281/10282 or 10283/10284). The
        ' Z caption keeps the text ApplicaMessaggi gave it.
        If SistCat Then
            lbl_coordx.Text = MsgLoader.GetMsg(10281)
            lbl_coordy.Text = MsgLoader.GetMsg(10282)

        Else
            lbl_coordx.Text = MsgLoader.GetMsg(10283)
            lbl_coordy.Text = MsgLoader.GetMsg(10284)
        End If

    End Sub

    ''' <summary>
    ''' Appends a line break and then the selected field. Starting from an empty box, the result is
    ''' CRLF followed by the item, so the text begins with a blank line.
    ''' </summary>
    Private Sub btn_ins_etichetta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ins_etichetta.Click
        txt_etichetta.Text = txt_etichetta.Text & vbCrLf & list_etichette.Text
    End Sub


    ''' <summary>
    ''' Cancel sets var_global.Annulla before hiding. Hiding rather than closing keeps the instance
    ''' and its control values alive for the code that showed it.
    ''' </summary>
    Private Sub btn_annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        var_global.Annulla = True
        Me.Hide()


    End Sub

    ''' <summary>
    ''' Confirm only hides the form. It never writes var_global.Annulla, so the flag keeps whatever
    ''' value it already had.
    ''' </summary>
    Private Sub btn_sel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Commas become dots as they are typed, so the box holds the dot-decimal form that Val reads.
    ''' Assigning Text raises TextChanged again, but that second pass finds no comma and stops. The
    ''' caret is moved to the end because assigning Text resets it. Example: typing "2," becomes
    ''' "2." with the caret after the dot.
    ''' </summary>
    Private Sub txt_dim_font_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_dim_font.TextChanged
        If txt_dim_font.Text.IndexOf(",") >= 0 Then
            txt_dim_font.Text = txt_dim_font.Text.Replace(",", ".")
            txt_dim_font.SelectionStart = txt_dim_font.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Applies the same comma-to-dot rewrite and caret placement as txt_dim_font_TextChanged, here
    ''' to the symbol size.
    ''' </summary>
    Private Sub txt_dim_simb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_dim_simb.TextChanged
        If txt_dim_simb.Text.IndexOf(",") >= 0 Then
            txt_dim_simb.Text = txt_dim_simb.Text.Replace(",", ".")
            txt_dim_simb.SelectionStart = txt_dim_simb.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Applies the same comma-to-dot rewrite to the symbol rotation box.
    ''' </summary>
    Private Sub txt_rotaz_simb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_rotaz_simb.TextChanged
        If txt_rotaz_simb.Text.IndexOf(",") >= 0 Then
            txt_rotaz_simb.Text = txt_rotaz_simb.Text.Replace(",", ".")
            txt_rotaz_simb.SelectionStart = txt_rotaz_simb.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Applies the same comma-to-dot rewrite to the X offset box.
    ''' </summary>
    Private Sub txt_offsetx_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_offsetx.TextChanged
        If txt_offsetx.Text.IndexOf(",") >= 0 Then
            txt_offsetx.Text = txt_offsetx.Text.Replace(",", ".")
            txt_offsetx.SelectionStart = txt_offsetx.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Applies the same comma-to-dot rewrite to the Y offset box.
    ''' </summary>
    Private Sub txt_offsety_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_offsety.TextChanged
        If txt_offsety.Text.IndexOf(",") >= 0 Then
            txt_offsety.Text = txt_offsety.Text.Replace(",", ".")
            txt_offsety.SelectionStart = txt_offsety.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' This handler is wired to txt_sqmx alone and applies the same comma-to-dot rewrite to it.
    ''' </summary>
    Private Sub txt_sqm_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_sqmx.TextChanged
        If txt_sqmx.Text.IndexOf(",") >= 0 Then
            txt_sqmx.Text = txt_sqmx.Text.Replace(",", ".")
            txt_sqmx.SelectionStart = txt_sqmx.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Applies the same comma-to-dot rewrite to the X coordinate; values copied in from the GPS
    ''' dialog are already dot-formatted, so this handler leaves them unchanged.
    ''' </summary>
    Private Sub txt_coord_x_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_coord_x.TextChanged
        If txt_coord_x.Text.IndexOf(",") >= 0 Then
            txt_coord_x.Text = txt_coord_x.Text.Replace(",", ".")
            txt_coord_x.SelectionStart = txt_coord_x.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Applies the same comma-to-dot rewrite to the Y coordinate.
    ''' </summary>
    Private Sub txt_coord_y_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_coord_y.TextChanged
        If txt_coord_y.Text.IndexOf(",") >= 0 Then
            txt_coord_y.Text = txt_coord_y.Text.Replace(",", ".")
            txt_coord_y.SelectionStart = txt_coord_y.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Applies the same comma-to-dot rewrite to the Z coordinate.
    ''' </summary>
    Private Sub txt_coord_z_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_coord_z.TextChanged
        If txt_coord_z.Text.IndexOf(",") >= 0 Then
            txt_coord_z.Text = txt_coord_z.Text.Replace(",", ".")
            txt_coord_z.SelectionStart = txt_coord_z.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' A single DrawSimbManager per form both fills ListSimboli in the constructor and paints its
    ''' items, so the item data and its drawing come from the same instance.
    ''' </summary>
    Private drawSimb As New DrawSimbManager

    ''' <summary>
    ''' Owner-draw handler that forwards all painting to drawSimb, passing the list, the sender and
    ''' the event arguments.
    ''' </summary>
    Private Sub ListSimboli_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListSimboli.DrawItem

        drawSimb.ListSimboli_DrawItem(ListSimboli, sender, e)

    End Sub

    ''' <summary>
    ''' InitializeComponent must run first, because ListSimboli and list_code are created there.
    ''' Both lists are filled once per instance, before Load runs.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        drawSimb.CaricaListaSimboli(ListSimboli)
        CaricaListaCodici()

    End Sub

    ''' <summary>
    ''' Fills list_code from a pipe-separated file in ThpResDir whose name contains the trimmed
    ''' active coding setting; setting 2 gives "thcodep2.dat". The file is read with the system's
    ''' default ANSI code page.
    ''' </summary>
    Private Sub CaricaListaCodici()

        'file codifica schede libero
        Dim nomefile As String
        Dim Cod As String
        Dim LineaDati As String
        Dim numCampi As Integer

        nomefile = ThpResDir & "\thcodep" & My.Settings.CodificaAttiva.ToString.Trim & ".dat"
        ' If the file is missing, the list is not cleared and keeps whatever items the designer
        ' gave it.
        If IO.File.Exists(nomefile) Then
            list_code.Items.Clear()
            Using fr As New IO.StreamReader(nomefile, System.Text.Encoding.Default)
                Do Until fr.EndOfStream

                    LineaDati = fr.ReadLine
                    ' The count returned by estrai must exceed 6, so lines with six or fewer
                    ' fields are skipped; the fields are then read from StrEstr.
                    numCampi = estrai("|", LineaDati)
                    If numCampi > 6 Then
                        Cod = StrEstr(1)
                        ' When the second field matches one of these fixed Italian names,
                        ' StrEstr(1) is overwritten with the matching message-table text.
                        Select Case Cod
                            Case "Stazione"
                                StrEstr(1) = MsgLoader.GetMsg(1557)
                            Case "Punto fiduciale"
                                StrEstr(1) = MsgLoader.GetMsg(1558)
                            Case "Spigolo fabbricato"
                                StrEstr(1) = MsgLoader.GetMsg(1559)
                            Case "Chiodo"
                                StrEstr(1) = MsgLoader.GetMsg(1560)
                            Case "Picchetto"
                                StrEstr(1) = MsgLoader.GetMsg(1561)
                            Case "Cippo"
                                StrEstr(1) = MsgLoader.GetMsg(1562)
                            Case "Dividente"
                                StrEstr(1) = MsgLoader.GetMsg(1563)

                        End Select

                        ' Only the first field is added, one item per qualifying line, with no
                        ' check for duplicates.
                        list_code.Items.Add(StrEstr(0))

                    End If

                Loop
                fr.Close()
            End Using
        End If

        ' Whenever rito.checkLanguage returns nonzero, the list is emptied, whatever the file
        ' supplied.
        If rito.checkLanguage <> 0 Then
            list_code.Items.Clear()
        End If

    End Sub

    ''' <summary>
    ''' The filter is a chain of caption|pattern pairs. The first pair is an all-images entry that
    ''' joins every extension with semicolons, followed by one entry per format. FilterTipo starts
    ''' as Nothing, which VB string concatenation treats as empty.
    ''' </summary>
    Private Sub btn_sel_risorsa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_risorsa.Click
        Dim ofd As New OpenFileDialog
        Dim FilterTipo As String

        ofd.FileName = ""
        FilterTipo += MsgLoader.GetMsg(1535) & "|*.bmp;*.gif;*.exif;*.jpg;*.png;*.tif;*.tiff|"
        FilterTipo += MsgLoader.GetMsg(1404) & " (*.bmp)|*.bmp|"
        FilterTipo += MsgLoader.GetMsg(1405) & " (*.gif)|*.gif|"
        FilterTipo += MsgLoader.GetMsg(1406) & " (*.exif)|*.exif|"
        FilterTipo += MsgLoader.GetMsg(1407) & " (*.jpg)|*.jpg|"
        FilterTipo += MsgLoader.GetMsg(1408) & " (*.png)|*.png|"
        FilterTipo += MsgLoader.GetMsg(1409) & " (*.tif)|*.tif"

        ofd.Filter = FilterTipo
        ofd.FilterIndex = 0
        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The full chosen path is stored in lbl_risorsa, and btnEditRisorsa later combines it
            ' with CartellaFoto.
            lbl_risorsa.Text = ofd.FileName
        End If

        ofd.Dispose()

    End Sub

    ''' <summary>
    ''' After a Yes, only the label is blanked; the image file on disk is left untouched.
    ''' </summary>
    Private Sub btnCancRisorsa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancRisorsa.Click
        If MessageBox.Show(MsgLoader.GetMsg(10304), MsgLoader.GetMsg(10305), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            'Elimino risorsa associata ad un punto
            lbl_risorsa.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' IO.Path.Combine returns its second argument unchanged when that argument is rooted. A full
    ''' path from btn_sel_risorsa therefore opens as it is, while a bare file name is looked up
    ''' under var_global.CartellaFoto. If the file is missing, nothing happens and no message is
    ''' shown.
    ''' </summary>
    Private Sub btnEditRisorsa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditRisorsa.Click
        If lbl_risorsa.Text <> "" Then
            If IO.File.Exists(IO.Path.Combine(var_global.CartellaFoto, lbl_risorsa.Text)) = True Then
                ' Process.Start on a document path opens the file with the program the shell
                ' associates with its extension.
                System.Diagnostics.Process.Start(IO.Path.Combine(var_global.CartellaFoto, lbl_risorsa.Text))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the detailed measurement dialog for the point shown in this form. It acts only when
    ''' both the point name and the survey-book label hold real values. The point is taken from
    ''' var_globalGPS.IdSelGlobal, not found by the typed name, and its idLibretto, idStaz and
    ''' idPoint then index the shared book data.
    ''' </summary>
    Private Sub lbl_libretto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_libretto.Click

        Dim cp As CubeDocument = getActiveDocument()
        Dim mylayers As CubeLayers = cp.GetLayers
        Dim mypunti As CubePuntiTopo = cp.GetPuntiTopo

        Dim nomePto As String = txt_nome_punto.Text.Trim


        ' An empty name, "---" or message 650 counts as no point, and the handler does nothing.
        If Not (nomePto = "" Or nomePto = "---" Or nomePto = MsgLoader.GetMsg(650)) Then

            Dim tmpTesto As String = lbl_libretto.Text.Trim


            ' For the book label, message 212 is treated as a placeholder as well.
            If Not (tmpTesto = "" Or tmpTesto = "---" Or tmpTesto = MsgLoader.GetMsg(650) Or tmpTesto = MsgLoader.GetMsg(212)) Then

                Me.Cursor = Cursors.WaitCursor

                ' IdSelGlobal indexes the document's topographic points. The cursor is reset right
                ' after this lookup, before any dialog opens.
                Dim pt As CubeDoc.CubePuntoTopo = mypunti.PointByIndex(var_globalGPS.IdSelGlobal)

                Dim idstaz As Integer = pt.idStaz
                Dim idpunto As Integer = pt.idPoint

                Me.Cursor = Cursors.Default
                ' TipoTrasfGPS 0 or 2 opens Frm_propGPS, 1 opens Frm_propPuntoLibretto, and any
                ' other value opens nothing.
                Select Case var_global.LibrettiMisure(pt.idLibretto).TipoTrasfGPS
                    Case 0, 2

                        Dim FrmProp As New Frm_propGPS

                        ' The GPS dialog gets a fixed size and two angle-format choices, with the
                        ' first format preselected.
                        FrmProp.Size = New System.Drawing.Size(506, 703)
                        FrmProp.lst_Angle.Items.Clear()
                        FrmProp.lst_Angle.Items.Add("gg*gg'ss.ssss""")
                        FrmProp.lst_Angle.Items.Add("gg.dddddddddddd")
                        FrmProp.lst_Angle.Text = FrmProp.lst_Angle.Items(0)

                        ' Every read and write below uses the same three indices: book
                        ' pt.idLibretto, station idstaz and point idpunto within that station's
                        ' GPS arrays.
                        FrmProp.txt_strumento.Text = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsStrumento

                        FrmProp.txt_nome_punto.Text = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsNomiP(idpunto)
                        FrmProp.txt_informazione.Text = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCodeP(idpunto)

                        Dim latitudine As Double = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoordg(idpunto).Lat
                        Dim longiutdine As Double = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoordg(idpunto).Lon

                        Dim StrLat As String = ""
                        Dim StrLon As String = ""

                        ' EstraeStringheLatLong fills StrLat and StrLon by reference from the
                        ' latitude and longitude in degrees.
                        RefSystemDatum.Geodesia.EstraeStringheLatLong(latitudine, StrLat, longiutdine, StrLon)
                        Dim altitudine As Double = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoordg(idpunto).Alt

                        FrmProp.txt_latitudine.Text = StrLat
                        FrmProp.txt_Longitudine.Text = StrLon
                        FrmProp.txt_Altitudine.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoordg(idpunto).Alt, dec_quota, 0)

                        FrmProp.txt_coord_x.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoord(idpunto).x, dec_coord, 0)
                        FrmProp.txt_coord_y.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoord(idpunto).y, dec_coord, 0)
                        FrmProp.txt_coord_z.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoord(idpunto).z, dec_quota, 0)
                        ' Both panels are placed in PanelCont at the same location (4,3). The
                        ' point type below decides which one is brought to the front.
                        FrmProp.PanelCont.Controls.Add(FrmProp.PanProp)
                        FrmProp.PanelCont.Controls.Add(FrmProp.PanProp1)

                        FrmProp.PanProp.Location = New System.Drawing.Point(4, 3)
                        FrmProp.PanProp1.Location = New System.Drawing.Point(4, 3)

                        FrmProp.LabelIdJ.Text = (idstaz).ToString
                        FrmProp.LabelIdK.Text = (idpunto).ToString

                        ' The point type decides which panel receives the shared fields. A
                        ' WinForms control has a single parent, so Controls.Add moves these text
                        ' boxes and labels onto PanProp or PanProp1.
                        Select Case var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsPointType(idpunto)
                            Case TipoMisura.PUNTO_GPS
                                Try
                                    FrmProp.PanProp.Controls.Add(FrmProp.txt_strumento)
                                    FrmProp.PanProp.Controls.Add(FrmProp.lbl_Strumento)

                                    FrmProp.PanProp.Controls.Add(FrmProp.txt_nome_punto)
                                    FrmProp.PanProp.Controls.Add(FrmProp.lbl_nome_pto)
                                    FrmProp.PanProp.Controls.Add(FrmProp.txt_informazione)
                                    FrmProp.PanProp.Controls.Add(FrmProp.pct_infoPunto)
                                    FrmProp.PanProp.Controls.Add(FrmProp.lbl_descrizione)

                                    FrmProp.PanProp.Controls.Add(FrmProp.txt_latitudine)
                                    FrmProp.PanProp.Controls.Add(FrmProp.lbl_latitudine)
                                    FrmProp.PanProp.Controls.Add(FrmProp.txt_Longitudine)
                                    FrmProp.PanProp.Controls.Add(FrmProp.lbl_longitudine)
                                    FrmProp.PanProp.Controls.Add(FrmProp.txt_Altitudine)
                                    FrmProp.PanProp.Controls.Add(FrmProp.lbl_Altitudine)

                                    FrmProp.PanProp.Controls.Add(FrmProp.lst_Angle)
                                    FrmProp.PanProp.Controls.Add(FrmProp.txt_coord_x)
                                    FrmProp.PanProp.Controls.Add(FrmProp.lbl_coordx)
                                    FrmProp.PanProp.Controls.Add(FrmProp.txt_coord_y)
                                    FrmProp.PanProp.Controls.Add(FrmProp.lbl_coordy)
                                    FrmProp.PanProp.Controls.Add(FrmProp.txt_coord_z)
                                    FrmProp.PanProp.Controls.Add(FrmProp.lbl_coordz)

                                    FrmProp.PanProp.Size = New System.Drawing.Size(456, 873)

                                    FrmProp.lst_tipoH.Items.Clear()
                                    FrmProp.lst_tipoH.Items.Add(MsgLoader.GetMsg(30060))

                                    ' Converts degrees to radians; for example, 45 × π/180 ≈
                                    ' 0.7854. The geocentric conversion takes radians together
                                    ' with the WGS semi-major axis and eccentricity held in
                                    ' var_globalGPS.
                                    Dim latr As Double = latitudine * Math.PI / 180
                                    Dim lonr As Double = longiutdine * Math.PI / 180

                                    Dim X As Double
                                    Dim Y As Double
                                    Dim Z As Double
                                    ' X, Y and Z receive the point's geocentric coordinates by
                                    ' reference. They are used only for the baseline length
                                    ' further down.
                                    RefSystemDatum.Geodesia.Da_Geografiche_a_Geocentriche(latr, lonr, altitudine, X, Y, Z, var_globalGPS.AsseMaggioreWGS, var_globalGPS.eWGS)


                                    ' The DOP values are shown with one decimal place.
                                    FrmProp.txt_Pdop.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsPdop(idpunto), "0.0", 0)
                                    FrmProp.txt_Hdop.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsHdop(idpunto), "0.0", 0)
                                    FrmProp.txt_Vdop.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsVdop(idpunto), "0.0", 0)

                                    Dim strTdop As String
                                    ' -9999 marks TDOP as not recorded, and it is shown as "---"
                                    ' instead of a number.
                                    If var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsTdop(idpunto) = -9999 Then
                                        strTdop = "---"
                                    Else
                                        strTdop = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsTdop(idpunto), "0.0", 0)
                                    End If

                                    FrmProp.txt_Tdop.Text = strTdop

                                    Dim strGdop As String
                                    ' GDOP uses the same -9999 marker and the same "---" display.
                                    If var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsGdop(idpunto) = -9999 Then
                                        strGdop = "---"
                                    Else
                                        strGdop = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsGdop(idpunto), "0.0", 0)
                                    End If

                                    FrmProp.txt_Gdop.Text = strGdop

                                    Dim ErrX As Double = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).GpsErr(idpunto).x
                                    Dim ErrY As Double = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).GpsErr(idpunto).y
                                    ' Horizontal RMS combines the X and Y errors. ErrX 0.006 and
                                    ' ErrY 0.008 give √(0.000036+0.000064) = 0.010. Vertical RMS
                                    ' is the Z error unchanged.
                                    FrmProp.txt_hrms.Text = MyOutFormat(Math.Sqrt(ErrX * ErrX + ErrY * ErrY), dec_scarti, 0)
                                    FrmProp.txt_vrms.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).GpsErr(idpunto).z, dec_scarti, 0)
                                    FrmProp.txt_Status.Text = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsStatus(idpunto)

                                    FrmProp.txt_AltezzaAntenna.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsHantenna(idpunto), dec_mis, 0)


                                    Dim strCovar As String
                                    ' Only the exact string of six "0.000000" terms joined by
                                    ' commas counts as an empty covariance and shows "---". Any
                                    ' other text, including zeros written in another format, is
                                    ' shown as it is.
                                    If var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsMat(idpunto) = "0.000000" & "," & _
                                                       "0.000000" & "," & _
                                                       "0.000000" & "," & _
                                                       "0.000000" & "," & _
                                                       "0.000000" & "," & _
                                                       "0.000000" Then
                                        strCovar = "---"
                                    Else
                                        strCovar = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsMat(idpunto)
                                    End If

                                    FrmProp.txt_covarianza.Text = strCovar

                                    FrmProp.txt_distanzafase.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCenterPhaseZ, dec_mis, 0)

                                    Dim strEpoche As String
                                    ' An epoch count of zero is displayed as 1.
                                    If var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsEpoche(idpunto) = 0 Then
                                        strEpoche = "1"
                                    Else
                                        strEpoche = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsEpoche(idpunto).ToString
                                    End If

                                    FrmProp.txt_epoche.Text = strEpoche


                                    Dim strLocTime As String
                                    ' An empty local time is shown as "---".
                                    If var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsLocalTime(idpunto) = "" Then
                                        strLocTime = "---"
                                    Else
                                        strLocTime = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsLocalTime(idpunto).ToString
                                    End If

                                    FrmProp.txt_LocalTime.Text = strLocTime

                                    FrmProp.txt_satelliti.Text = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsSat(idpunto).ToString

                                    Dim strSwTime As String
                                    ' The start week is shown only when it is positive; otherwise
                                    ' "---" is shown.
                                    If var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsStartWeek(idpunto) > 0 Then
                                        strSwTime = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsStartWeek(idpunto).ToString
                                    Else
                                        strSwTime = "---"
                                    End If
                                    FrmProp.txt_startweek.Text = strSwTime

                                    Dim strBaseStartSeconds As String
                                    ' Seconds show "---" only when they are zero or negative and
                                    ' the week is also missing. For example, week 0 with seconds
                                    ' 12.5 shows "---" and "12.500".
                                    If var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsStartSeconds(idpunto) <= 0 And strSwTime = "---" Then
                                        strBaseStartSeconds = "---"
                                    Else
                                        strBaseStartSeconds = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsStartSeconds(idpunto), "0.000", 0)
                                    End If

                                    FrmProp.txt_startseconds.Text = strBaseStartSeconds

                                    ' End week and end seconds follow the same rule, reusing
                                    ' strSwTime and strBaseStartSeconds for the end values.
                                    If var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsEndWeek(idpunto) > 0 Then
                                        strSwTime = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsEndWeek(idpunto).ToString
                                    Else
                                        strSwTime = "---"
                                    End If
                                    FrmProp.txt_endweek.Text = strSwTime

                                    If var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsEndSeconds(idpunto) <= 0 And strSwTime = "---" Then
                                        strBaseStartSeconds = "---"
                                    Else
                                        strBaseStartSeconds = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsEndSeconds(idpunto), "0.000", 0)
                                    End If
                                    FrmProp.txt_endsecpnds.Text = strBaseStartSeconds

                                    FrmProp.txt_DeltaEstBolla.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoord_s(idpunto).x, dec_coord, 0)
                                    FrmProp.txt_DeltaNordBolla.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoord_s(idpunto).y, dec_coord, 0)
                                    FrmProp.txt_DeltaQbolla.Text = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoord_s(idpunto).z, dec_quota, 0)

                                    ' The caption defaults to message 10307 and switches to 2214
                                    ' only when gpsScheda and gpsPhoto are both zero.
                                    Dim StrdBase As String = MsgLoader.GetMsg(10307)
                                    If var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsScheda(idpunto) = 0 And var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsPhoto(idpunto) = 0 Then
                                        StrdBase = MsgLoader.GetMsg(2214)
                                    End If

                                    Dim StrBasex As String
                                    Dim StrBasey As String
                                    Dim StrBasez As String
                                    Dim StrbDist As String

                                    ' A gpsBase of "NoBase" makes the base coordinates and the
                                    ' baseline length all show "---".
                                    If var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsBase = "NoBase" Then
                                        StrBasex = "---"
                                        StrBasey = "---"
                                        StrBasez = "---"
                                        StrbDist = "---"
                                        StrbDist = "---"
                                    Else
                                        StrBasex = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsBCoord.x, dec_coord, 0)
                                        StrBasey = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsBCoord.y, dec_coord, 0)
                                        StrBasez = MyOutFormat(var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsBCoord.z, dec_quota, 0)

                                        ' The baseline length is the straight-line distance from
                                        ' the geocentric X, Y, Z to gpsBCoord, taken component by
                                        ' component. Differences of 3, 4 and 12 give 13.
                                        Dim dx As Double = X - var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsBCoord.x
                                        Dim dy As Double = Y - var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsBCoord.y
                                        Dim dz As Double = Z - var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsBCoord.z
                                        StrbDist = MyOutFormat(Math.Sqrt(dx * dx + dy * dy + dz * dz), dec_mis, 0)
                                    End If

                                    FrmProp.txt_Base.Text = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsBase

                                    FrmProp.txt_gcx.Text = StrBasex
                                    FrmProp.txt_gcy.Text = StrBasey
                                    FrmProp.txt_gcz.Text = StrBasez
                                    FrmProp.txt_distanza.Text = StrbDist
                                    FrmProp.lbl_DataBasetx.Text = StrdBase

                                    ' PanProp is placed in front of PanProp1 so the GPS-point
                                    ' layout is the one visible.
                                    FrmProp.PanProp.BringToFront()


                                    ' The dialog is modal, and FrmProp.Annulla tells afterwards
                                    ' whether the user accepted.
                                    FrmProp.ShowDialog()

                                    If FrmProp.Annulla = False Then
                                        Try
                                            Dim nomePto1 As String = FrmProp.txt_nome_punto.Text.Trim
                                            Dim info As String = FrmProp.txt_informazione.Text.Trim


                                            ' Val reads only a dot as the decimal separator, so
                                            ' commas are replaced first. Text that Val cannot read
                                            ' yields 0.
                                            Dim strX As Double = Val(Replace(FrmProp.txt_coord_x.Text.Trim, ",", "."))
                                            Dim strY As Double = Val(Replace(FrmProp.txt_coord_y.Text.Trim, ",", "."))
                                            Dim strZ As Double = Val(Replace(FrmProp.txt_coord_z.Text.Trim, ",", "."))

                                            Dim Altezzaantenna As Double

                                            ' An empty antenna height counts as 0.
                                            If FrmProp.txt_AltezzaAntenna.Text.Trim = "" Then
                                                Altezzaantenna = 0
                                            Else
                                                Altezzaantenna = Val(Replace(FrmProp.txt_AltezzaAntenna.Text.Trim, ",", "."))
                                            End If

                                            Dim StrTime As String = FrmProp.txt_LocalTime.Text.Trim

                                            ' The height change must be computed before the stored
                                            ' height is overwritten on the next line. Old 2.000
                                            ' and new 1.800 give a delta of 0.200, so a typed Z of
                                            ' 100.000 is stored as 100.200.
                                            Dim deltaHantenna As Double = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsHantenna(idpunto) - Altezzaantenna

                                            var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsHantenna(idpunto) = Altezzaantenna

                                            strZ += deltaHantenna

                                            ' Accepted edits go both to this form's boxes and to
                                            ' the LibrettiMisure arrays, so the form and the book
                                            ' agree afterwards. An exception inside this block is
                                            ' caught and ignored, and any writes already made stay
                                            ' in place.
                                            txt_nome_punto.Text = nomePto1
                                            txt_coord_x.Text = MyOutFormat(strX, dec_coord, 0)
                                            txt_coord_y.Text = MyOutFormat(strY, dec_coord, 0)
                                            txt_coord_z.Text = MyOutFormat(strZ, dec_coord, 0)

                                            txt_informazione.Text = info

                                            var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsNomiP(idpunto) = nomePto1
                                            var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoord(idpunto).x = strX
                                            var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoord(idpunto).y = strY
                                            var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoord(idpunto).z = strZ

                                            var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCodeP(idpunto) = info

                                        Catch ex As Exception

                                        End Try

                                    End If

                                    ' FrmProp is closed and disposed whether or not the edits were
                                    ' accepted.
                                    FrmProp.Close()
                                    FrmProp.Dispose()

                                Catch ex As Exception

                                End Try
                            ' Database GPS points move the same shared fields onto PanProp1, and
                            ' PanProp is collapsed to zero size so it cannot cover them.
                            Case TipoMisura.PUNTO_DBASE_GPS


                                Try
                                    FrmProp.PanProp.Size = New System.Drawing.Size(0, 0)

                                    FrmProp.PanProp1.Controls.Add(FrmProp.txt_strumento)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.lbl_Strumento)

                                    FrmProp.PanProp1.Controls.Add(FrmProp.txt_nome_punto)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.lbl_nome_pto)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.txt_informazione)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.lbl_descrizione)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.pct_infoPunto)

                                    FrmProp.PanProp1.Controls.Add(FrmProp.txt_latitudine)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.lbl_latitudine)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.txt_Longitudine)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.lbl_longitudine)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.txt_Altitudine)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.lbl_Altitudine)

                                    FrmProp.PanProp1.Controls.Add(FrmProp.lst_Angle)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.txt_coord_x)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.lbl_coordx)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.txt_coord_y)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.lbl_coordy)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.txt_coord_z)
                                    FrmProp.PanProp1.Controls.Add(FrmProp.lbl_coordz)


                                    ' The angle and squadro fields are hidden for this point type.
                                    FrmProp.lbl_angolo.Visible = False
                                    FrmProp.txt_angolo.Visible = False

                                    FrmProp.lbl_squadro.Visible = False
                                    FrmProp.txt_squadro.Visible = False

                                    ' gpsMat is split on commas into var_global.StrEstr. Fields 1
                                    ' and 2 go to the pn boxes, and fields 4 and 6 go to the d
                                    ' boxes.
                                    Dim StrMat As String = var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsMat(idpunto)

                                    estrai(",", StrMat)
                                    FrmProp.txt_pn1.Text = var_global.StrEstr(1)
                                    FrmProp.txt_d1.Text = var_global.StrEstr(4)

                                    FrmProp.txt_Pn2.Text = var_global.StrEstr(2)
                                    FrmProp.txt_d2.Text = var_global.StrEstr(6)


                                    FrmProp.PanProp1.BringToFront()
                                    FrmProp.ShowDialog()


                                    ' Accepted edits are written back as in the GPS case, but
                                    ' without the antenna-height correction, so Z is stored
                                    ' exactly as typed.
                                    If FrmProp.Annulla = False Then
                                        Try
                                            Dim nomePto1 As String = FrmProp.txt_nome_punto.Text.Trim
                                            Dim info As String = FrmProp.txt_informazione.Text.Trim

                                            Dim strX As Double = Val(Replace(FrmProp.txt_coord_x.Text.Trim, ",", "."))
                                            Dim strY As Double = Val(Replace(FrmProp.txt_coord_y.Text.Trim, ",", "."))
                                            Dim strZ As Double = Val(Replace(FrmProp.txt_coord_z.Text.Trim, ",", "."))

                                            txt_nome_punto.Text = nomePto1
                                            txt_coord_x.Text = MyOutFormat(strX, dec_coord, 0)
                                            txt_coord_y.Text = MyOutFormat(strY, dec_coord, 0)
                                            txt_coord_z.Text = MyOutFormat(strZ, dec_coord, 0)
                                            txt_informazione.Text = info

                                            var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsNomiP(idpunto) = nomePto1
                                            var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoord(idpunto).x = strX
                                            var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoord(idpunto).y = strY
                                            var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCoord(idpunto).z = strZ

                                            var_global.LibrettiMisure(pt.idLibretto).PuntiGPS(idstaz).gpsCodeP(idpunto) = info

                                        Catch ex As Exception

                                        End Try

                                    End If

                                    ' FrmProp is closed and disposed on both the accept and the
                                    ' cancel paths.
                                    FrmProp.Close()
                                    FrmProp.Dispose()

                                Catch ex As Exception

                                End Try

                        End Select


                    ' Passes only the indices through Parametri (j is the station, k the point,
                    ' idlib the book). This form's text boxes are not refreshed after the dialog
                    ' closes.
                    Case 1
                        Dim Param As New Frm_propPuntoLibretto.Parametri
                        Param.j = idstaz
                        Param.k = idpunto
                        Param.idlib = pt.idLibretto
                        Dim Frm_P As New Frm_propPuntoLibretto(Param)
                        If idpunto = 0 Then
                            Frm_P.ShowDialog()
                            Frm_P.Close()
                            Frm_P.Dispose()
                        Else
                            Frm_P.ShowDialog()
                            Frm_P.Close()
                            Frm_P.Dispose()
                        End If


                End Select


                ' Resets the cursor again on every path that passed the two guards.
                Me.Cursor = Cursors.Default

            End If

        End If

    End Sub

    ''' <summary>
    ''' Clears all the label text built up with btn_ins_etichetta.
    ''' </summary>
    Private Sub PictureBoxCancellaLista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBoxCancellaLista.Click
        txt_etichetta.Text = ""
    End Sub

    ''' <summary>
    ''' Sets captions by numeric message id. The X/Y coordinate captions are written three times
    ''' here, and the last pair (10283/10284) stands until Load's SistCat branch sets them again.
    ''' </summary>
    Private Sub ApplicaMessaggi()

        Me.Text = MsgLoader.GetMsg(10251)
        Label2.Text = MsgLoader.GetMsg(10252)
        lbl_nome_pto.Text = MsgLoader.GetMsg(10254)
        lbl_tit_font.Text = MsgLoader.GetMsg(10255)
        lbl_dim_font.Text = MsgLoader.GetMsg(10256)
        Label1.Text = MsgLoader.GetMsg(10257)
        lbl_simbolo.Text = MsgLoader.GetMsg(10258)
        lbl_dim_simb.Text = MsgLoader.GetMsg(10259)
        lbl_color_simb_tit.Text = MsgLoader.GetMsg(10260)
        lbl_rotaz_simb.Text = MsgLoader.GetMsg(10261)
        lbl_descrizione.Text = MsgLoader.GetMsg(10262)
        lbl_code.Text = MsgLoader.GetMsg(10263)
        lbl_etichetta.Text = MsgLoader.GetMsg(10264)
        btn_ins_etichetta.Text = MsgLoader.GetMsg(10269)

        lbl_offsetx.Text = MsgLoader.GetMsg(10270)
        lbl_prefisso_qt.Text = MsgLoader.GetMsg(10271)

        lbl_risorsa_tit.Text = MsgLoader.GetMsg(10272)

        lbl_sqmx.Text = MsgLoader.GetMsg(10273)
        lbl_sqmY.Text = MsgLoader.GetMsg(10274)
        lbl_sqmZ.Text = MsgLoader.GetMsg(10275)

        lbl_coordx.Text = MsgLoader.GetMsg(10276)
        lbl_coordy.Text = MsgLoader.GetMsg(10277)
        lbl_coordz.Text = MsgLoader.GetMsg(10278)

        lbl_libretto_tit.Text = MsgLoader.GetMsg(10279)

        lbl_info.Text = MsgLoader.GetMsg(10280)

        btn_annulla.Text = MsgLoader.GetMsg(10169)
        btn_sel.Text = MsgLoader.GetMsg(10180)


        lbl_coordx.Text = MsgLoader.GetMsg(10281)
        lbl_coordy.Text = MsgLoader.GetMsg(10282)


        lbl_coordx.Text = MsgLoader.GetMsg(10283)
        lbl_coordy.Text = MsgLoader.GetMsg(10284)

    End Sub

    ''' <summary>
    ''' Opens the information picker preloaded with the current description. On cancel the text is
    ''' kept; otherwise it is replaced with InformazioneSelezionata. The picker is closed and
    ''' disposed on both paths.
    ''' </summary>
    Private Sub pct_infoPunto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pct_infoPunto.Click

        Dim infoPunto As New LibrettoMisure.frm_listaInformazioni
        infoPunto.txt_informazione.Text = txt_informazione.Text

        infoPunto.ShowDialog()

        If infoPunto.Annulla = True Then
            infoPunto.Close()
            infoPunto.Dispose()
        Else
            txt_informazione.Text = infoPunto.InformazioneSelezionata
            infoPunto.Close()
            infoPunto.Dispose()
        End If


    End Sub
End Class
