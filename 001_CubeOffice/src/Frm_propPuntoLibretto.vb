' Shows and edits the properties of either a station or a single measured point of a field book
' held in the shared LibrettiMisure collection, chosen through the Parametri given to the
' constructor. Load picks one of two panels by whether k is zero, resizes and recentres the
' dialog, and fills the text boxes from the field book using the shared decimal settings.
' Confirming validates the texts and writes them straight back into the same field book entry, and
' flags the book for reprocessing when a stored value really changed. The two picture-box handlers
' open a picker dialog that supplies the information text.
Imports LibrettoMisure

Imports AppShared.NumParser

Public Class Frm_propPuntoLibretto
    ''' <summary>
    ''' Indices into the shared data: idlib selects the book in LibrettiMisure, j the FieldBook
    ''' entry, and k the point within it, where 0 means the station itself rather than a point.
    ''' </summary>
    Public Class Parametri
        Public j As Integer
        Public k As Integer
        Public idlib As Integer
    End Class
    ''' <summary>
    ''' Set once in the constructor before InitializeComponent; every handler reads it, so the
    ''' caller must supply it and its indices must be valid for the loaded book.
    ''' </summary>
    Dim param As Parametri
    Public Annulla As Boolean
    Public Sub New(ByVal p As Parametri)
        param = p
        InitializeComponent()
    End Sub

    Private Sub btn_annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        ' Closes the modal dialog without touching the field book.
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Frm_propPuntoLibretto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ApplicaMessaggi()
        ' k = 0 selects the station panel; any other value shows point number k of the same
        ' FieldBook entry.
        If param.k = 0 Then
            'propriatà della stazione
            Me.Size = New Size(Me.Size.Width + 50, Me.Size.Height)
            Me.PanelCont.Location = New System.Drawing.Point(0, 0)
            Me.PanelCont.Visible = True
            Me.PanProp1.Visible = False
            ' The buttons sit 15 pixels below the panel, aligned to its right edge: with a
            ' 500-pixel-wide panel, Cancel lands at x 380 and the confirm button at x 255, 125
            ' pixels to its left.
            Me.btn_annulla.Location = New System.Drawing.Point(Me.PanelCont.Size.Width - 120, Me.PanelCont.Size.Height + 15)
            Me.btn_sel.Location = New System.Drawing.Point(Me.PanelCont.Size.Width - 245, Me.PanelCont.Size.Height + 15)
            Me.CenterToScreen()
            'stampo le proprietà della stazione
            Me.txt_nomStazione.Text = LibrettiMisure(param.idlib).FieldBook(param.j).NomeStazione
            ' Heights and distances use dec_mis decimals and coordinates dec_coordScreen; this
            ' same formatted text is what btn_sel_Click later compares against to tell whether the
            ' height was edited.
            Me.txt_hStazione.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).HsStazione, dec_mis, 0)
            Me.txt_infostazione.Text = LibrettiMisure(param.idlib).FieldBook(param.j).InfoStazione
            Me.txt_codicestaz.Text = LibrettiMisure(param.idlib).FieldBook(param.j).CodiceStazione
            Me.txt_coordXstaz.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).CoordinateStazione.x, dec_coordScreen, 0)
            Me.txt_coordYstaz.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).CoordinateStazione.y, dec_coordScreen, 0)
            Me.txt_coordZstaz.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).CoordinateStazione.z, dec_coordScreen, 0)
            ' Only types 0, 1 and 2 have a label; any other value leaves the text box as the
            ' designer set it.
            Select Case LibrettiMisure(param.idlib).FieldBook(param.j).TipoStazione
                Case 0
                    Me.txt_tipoStaz.Text = MsgLoader.GetMsg(10191)
                Case 1
                    Me.txt_tipoStaz.Text = MsgLoader.GetMsg(10192)
                Case 2
                    Me.txt_tipoStaz.Text = MsgLoader.GetMsg(10193)
            End Select
        Else

            'proprietà del punto
            Me.PanProp1.Location = New System.Drawing.Point(0, 0)
            Me.PanProp1.Visible = True
            Me.PanelCont.Visible = False
            ' Unlike the station layout, the buttons keep their designer X positions and only move
            ' vertically to 15 pixels below the point panel.
            Me.btn_annulla.Location = New System.Drawing.Point(Me.btn_annulla.Location.X, Me.PanProp1.Size.Height + 15)
            Me.btn_sel.Location = New System.Drawing.Point(Me.btn_sel.Location.X, Me.PanProp1.Size.Height + 15)
            Me.CenterToScreen()
            'stampo le proprietà del punto
            Me.txt_nomePunto.Text = LibrettiMisure(param.idlib).FieldBook(param.j).NomePunto(param.k)
            Me.txt_altezzaStrumento.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).HpPunto(param.k), dec_mis, 0)
            Me.txt_infoPunto.Text = LibrettiMisure(param.idlib).FieldBook(param.j).InfoPunto(param.k)
            Me.txt_codicePunto.Text = LibrettiMisure(param.idlib).FieldBook(param.j).CodicePunto(param.k)
            ' ComeRappresento 0 shows the mean angles as decimals with dec_ang digits; otherwise
            ' they go through ConverteInSessagesimale with dec_angSessag, which receives the text
            ' box's Text as its third argument to fill.
            If ComeRappresento = 0 Then
                Me.txt_LOmedia.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).LOmedia(param.k), dec_ang, 0)
                Me.txt_LVmedia.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).LVmedia(param.k), dec_ang, 0)
            Else
                Call ConverteInSessagesimale(LibrettiMisure(param.idlib).FieldBook(param.j).LOmedia(param.k), dec_angSessag, Me.txt_LOmedia.Text)
                Call ConverteInSessagesimale(LibrettiMisure(param.idlib).FieldBook(param.j).LVmedia(param.k), dec_angSessag, Me.txt_LVmedia.Text)
            End If

            Me.txt_Dtmedia.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).DTmedia(param.k), dec_mis, 0)
            Me.txt_coordx.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).CoordinatePunto(param.k).x, dec_coordScreen, 0)
            Me.txt_coordY.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).CoordinatePunto(param.k).y, dec_coordScreen, 0)
            Me.txt_coordZ.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).CoordinatePunto(param.k).z, dec_coordScreen, 0)
            Me.txt_temp.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).Temperatura(param.k), dec_mis, 0)
            Me.txt_press.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).Pressione(param.k), dec_mis, 0)
            Me.txt_eccTras.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).ECCtrasversale(param.k), dec_mis, 0)
            Me.txt_eccOrizz.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).ECCorizzontale(param.k), dec_mis, 0)
            Me.txt_costPrism.Text = MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).CostantePrisma(param.k), dec_mis, 0)
            Select Case LibrettiMisure(param.idlib).FieldBook(param.j).TipoPunto(param.k)
                Case 0
                    Me.txt_PTtipo.Text = MsgLoader.GetMsg(10194)
                Case 1
                    Me.txt_PTtipo.Text = MsgLoader.GetMsg(10195)
                Case 2
                    Me.txt_PTtipo.Text = MsgLoader.GetMsg(10196)
            End Select
            ' The point panel also shows the name of the station the point belongs to.
            Me.txt_nomStaz.Text = LibrettiMisure(param.idlib).FieldBook(param.j).NomeStazione
        End If

    End Sub
    ''' <summary>
    ''' Loads every caption from MsgLoader by message number for both panels, whichever one Load
    ''' shows; several numbers (10154, 10184, 10186 to 10189) are shared by labels on both panels.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        'Sezione stazione:
        Me.lbl_NomeStazione.Text = MsgLoader.GetMsg(10184) 'Nome stazione
        Me.lbl_HStazione.Text = MsgLoader.GetMsg(10185) 'Altezza strumento
        Me.lbl_info.Text = MsgLoader.GetMsg(10154) 'Informazione
        Me.lbl_codice.Text = MsgLoader.GetMsg(10186) 'Codice
        Me.lbl_Ycoord.Text = MsgLoader.GetMsg(10187) 'Coordinata Y
        Me.lbl_Xcoord.Text = MsgLoader.GetMsg(10188) 'Coordinata X
        Me.lbl_Zcoord.Text = MsgLoader.GetMsg(10189) 'Coordinata Z
        Me.lvl_tipoStazione.Text = MsgLoader.GetMsg(10190) 'Tipo stazione

        'Titolo form:
        Me.Text = MsgLoader.GetMsg(10183) 'Proprietà Punto

        'pulsanti:
        Me.btn_annulla.Text = MsgLoader.GetMsg(10169)
        Me.btn_sel.Text = MsgLoader.GetMsg(10180)

        'nome punto
        Me.lbl_nomePunto.Text = MsgLoader.GetMsg(10153) 'Nome punto
        Me.lbl_altezzaStrumento.Text = MsgLoader.GetMsg(10160) 'Altezza strumento
        Me.lbl_infoPunto.Text = MsgLoader.GetMsg(10154) 'Informazione
        Me.lbl_codicePunto.Text = MsgLoader.GetMsg(10186) 'Codice
        Me.lbl_LOmedia.Text = MsgLoader.GetMsg(10197) 'Lettura orizzontale media
        Me.lbl_LVmedia.Text = MsgLoader.GetMsg(10198) 'Lettura verticale media
        Me.lbl_DTmedia.Text = MsgLoader.GetMsg(10199) 'Distanza media
        Me.lbl_coordPTX.Text = MsgLoader.GetMsg(10188) 'Coordinata X
        Me.lbl_coordPTY.Text = MsgLoader.GetMsg(10187) 'Coordinata Y
        Me.lbl_coordPTZ.Text = MsgLoader.GetMsg(10189) 'Coordinata Z
        Me.lbl_Temp.Text = MsgLoader.GetMsg(10200) 'Temperatura
        Me.lbl_Pressione.Text = MsgLoader.GetMsg(10201) 'Pressione
        Me.lbl_EccTrasv.Text = MsgLoader.GetMsg(10202) 'Ecc.Trasv.
        Me.lbl_EccOrizz.Text = MsgLoader.GetMsg(10203) 'Ecc.Orizz.
        Me.lbl_costPrisma.Text = MsgLoader.GetMsg(10204) 'costante prisma
        Me.lbl_TipoPunto.Text = MsgLoader.GetMsg(10205) 'Tipo punto
        Me.lbl_nomStaz.Text = MsgLoader.GetMsg(10184) 'nome stazione
    End Sub

    ''' <summary>
    ''' Both branches write each checked value into the field book as soon as it passes its check.
    ''' If a later check exits, the earlier writes stay; ch is applied only when the station
    ''' height is refused.
    ''' </summary>
    Private Sub btn_sel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel.Click
        ' ch records whether any stored value actually changed and decides at the end whether the
        ' book is flagged for reprocessing; a confirmed rename sets it before the later fields are
        ' checked.
        Dim ch As Boolean = False
        If param.k = 0 Then
            'sto modificando la stazione
            '1) Verifico il nome della stazione
            Dim nomestaz As String
            nomestaz = Me.txt_nomStazione.Text.Trim()
            ' Leaving here, as at every other Exit Sub, keeps DialogResult unset, so the dialog
            ' stays open for correction.
            If nomestaz = "" Then
                MessageBox.Show(MsgLoader.GetMsg(2044), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) 'Il nome della stazione è obbligatorio!
                Exit Sub
            End If
            ' The rename question is asked only when the trimmed name differs from the stored one.
            If LibrettiMisure(param.idlib).FieldBook(param.j).NomeStazione <> nomestaz Then

                'chiedo se rinominare anche i punti legati alla stazione
                Dim DR As DialogResult
                DR = MessageBox.Show(String.Format(MsgLoader.GetMsg(2359), LibrettiMisure(param.idlib).FieldBook(param.j).NomeStazione, nomestaz), MsgLoader.GetMsg(164), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information) 'L'utente ha scelto il nome %2% per la stazione %1%.| Desidera rinominare anche i punti rilevati con la stazione in questione?
                ' Cancel abandons the confirmation before any write; Yes and No both count as a
                ' change.
                If DR = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub '2361
                Else
                    ch = True
                    If DR = Windows.Forms.DialogResult.Yes Then
                        'rinomino la stazione e relativi punti
                        rinominaPunti(param.idlib, LibrettiMisure(param.idlib).FieldBook(param.j).NomeStazione, nomestaz)
                    End If
                    If DR = Windows.Forms.DialogResult.No Then
                        'rinomino solo la stazione
                        LibrettiMisure(param.idlib).FieldBook(param.j).NomeStazione = nomestaz
                    End If
                End If
            End If

            '2) Verifico la H della stazione
            Dim hstaz As String
            hstaz = Me.txt_hStazione.Text.Trim()
            ' Str2Double returns the fallback -9999 when the text cannot be read, so that value
            ' works as the failure marker; a height typed as exactly -9999 is refused the same
            ' way.
            hstaz = Localized.Str2Double(Me.txt_hStazione.Text, -9999)
            If hstaz = -9999 Then
                MessageBox.Show(MsgLoader.GetMsg(2357), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) 'Il formato inserito non è valido!
                ' The rename chosen above has already been written, so the book is flagged for
                ' reprocessing even though the dialog stays open.
                If ch Then LibrettiMisure(param.idlib).daRielaborare = True
                Exit Sub
            End If
            ' The stored height is replaced only when the box text differs from what Load
            ' displayed, so an untouched field never overwrites the stored value with its rounded
            ' display; inside, ch is set only if the parsed number itself differs.
            If Me.txt_hStazione.Text <> MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).HsStazione, dec_mis, 0) Then
                If hstaz <> LibrettiMisure(param.idlib).FieldBook(param.j).HsStazione _
                Then ch = True
                LibrettiMisure(param.idlib).FieldBook(param.j).HsStazione = hstaz
            End If

            '3) Verifico l'informazione della stazione
            Dim infostaz As String
            infostaz = Me.txt_infostazione.Text.Trim()
            ' Info and code are always written back; ch changes only when the trimmed text differs
            ' from the stored one.
            If infostaz <> LibrettiMisure(param.idlib).FieldBook(param.j).InfoStazione _
            Then ch = True
            LibrettiMisure(param.idlib).FieldBook(param.j).InfoStazione = infostaz

            '4) Verifico il codice della stazione
            Dim codicestaz As String
            codicestaz = Me.txt_codicestaz.Text.Trim()
            If codicestaz <> LibrettiMisure(param.idlib).FieldBook(param.j).CodiceStazione _
            Then ch = True
            LibrettiMisure(param.idlib).FieldBook(param.j).CodiceStazione = codicestaz
        Else
            'sto modificando il punto della stazione j
            Dim nompto As String
            '1) Verifico il nome del punto
            nompto = Me.txt_nomePunto.Text.Trim()
            If nompto = "" Then
                MessageBox.Show(MsgLoader.GetMsg(2365), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) 'Il nome del punto è obbligatorio!
                Exit Sub
            End If
            If nompto <> LibrettiMisure(param.idlib).FieldBook(param.j).NomePunto(param.k) Then ch = True
            ' rinominaPunti runs with the stored point name and the new one on every confirmation,
            ' also when the two are equal.
            rinominaPunti(param.idlib, LibrettiMisure(param.idlib).FieldBook(param.j).NomePunto(param.k), nompto)

            '2) Verifico la H dello strumento
            Dim hstrum As String
            hstrum = Me.txt_altezzaStrumento.Text.Trim()
            hstrum = Localized.Str2Double(Me.txt_altezzaStrumento.Text, -9999)
            ' Unlike the station branch, a refused height here does not flag the book, even if ch
            ' was already set by a new point name.
            If hstrum = -9999 Then
                MessageBox.Show(MsgLoader.GetMsg(2357), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning) 'Il formato inserito non è valido!
                Exit Sub
            End If
            ' Same rule as the station height: an unedited field keeps the stored value untouched.
            If Me.txt_altezzaStrumento.Text <> MyOutFormat(LibrettiMisure(param.idlib).FieldBook(param.j).HpPunto(param.k), dec_mis, 0) Then
                If hstrum <> LibrettiMisure(param.idlib).FieldBook(param.j).HpPunto(param.k) _
                Then ch = True
                LibrettiMisure(param.idlib).FieldBook(param.j).HpPunto(param.k) = hstrum
            End If

            '3) Verifico l'informazione del punto
            Dim infopto As String
            infopto = Me.txt_infoPunto.Text.Trim()
            If infopto <> LibrettiMisure(param.idlib).FieldBook(param.j).InfoPunto(param.k) _
            Then ch = True
            LibrettiMisure(param.idlib).FieldBook(param.j).InfoPunto(param.k) = infopto

            '4) verifico il codice
            Dim codpto As String
            ' The code is compared and stored as typed, without trimming.
            codpto = Me.txt_codicePunto.Text
            If codpto <> LibrettiMisure(param.idlib).FieldBook(param.j).CodicePunto(param.k) _
            Then ch = True
            LibrettiMisure(param.idlib).FieldBook(param.j).CodicePunto(param.k) = codpto
        End If

        ' Set before the notice so the dialog closes as soon as this handler returns, after the
        ' user acknowledges the reprocessing message.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        If ch = True Then
            LibrettiMisure(param.idlib).daRielaborare = True
            MessageBox.Show(MsgLoader.GetMsg(2358), MsgLoader.GetMsg(164), MessageBoxButtons.OK, MessageBoxIcon.Information) 'Il libretto è cambiato: rielaborarlo
        End If

    End Sub

    Private Sub pct_infoStazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pct_infoStazione.Click

        ' Opens the information picker prefilled with the current text; only when it was not
        ' cancelled is its InformazioneSelezionata copied back, and the picker is closed and
        ' disposed on both paths.
        Dim scelta_Info As New frm_listaInformazioni
        scelta_Info.txt_informazione.Text = Me.txt_infostazione.Text
        scelta_Info.ShowDialog()
        If scelta_Info.Annulla = True Then
            scelta_Info.Close()
            scelta_Info.Dispose()
            Exit Sub
        End If
        Me.txt_infostazione.Text = scelta_Info.InformazioneSelezionata
        scelta_Info.Close()
        scelta_Info.Dispose()
    End Sub

    Private Sub pct_infopunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pct_infopunto.Click

        ' Same picker flow as the station info, applied to the point's information box.
        Dim scelta_Info As New frm_listaInformazioni
        scelta_Info.txt_informazione.Text = Me.txt_infoPunto.Text
        scelta_Info.ShowDialog()
        If scelta_Info.Annulla = True Then
            scelta_Info.Close()
            scelta_Info.Dispose()
            Exit Sub
        End If
        Me.txt_infoPunto.Text = scelta_Info.InformazioneSelezionata
        scelta_Info.Close()
        scelta_Info.Dispose()
    End Sub
End Class
