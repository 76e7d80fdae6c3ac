' Runs a dialog that collects the settings for a new point. The constructor fills the symbol list
' through a shared symbol draw manager and fills the code list from a pipe-separated resource
' file, and Load translates the captions and clears Annulla. The colour, layer, font and
' information pickers write their choices into labels and text boxes, and those controls hold the
' form's whole result. The confirm button checks that a name and every library label are set and
' that five numeric boxes parse, then only hides the form so the caller can read the fields;
' cancel sets Annulla and disposes the form.
Imports System.Runtime.InteropServices
Imports System.IO
Imports CubeDoc
Imports System.Text
Imports ThpCubeForm
Imports System.Drawing.Text
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports LibrettoMisure
Imports AppShared
Imports System.Math



Public Class frm_NuovoPunto
    'DICHIARAZIONE DEL GESTORE PER IL DISEN DEI SIMBOLI
    Private drawSimb As New DrawSimbManager


    Public Sub New()
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        'CARICAMENTO DEI SIMBOLI CON IL GESTORE
        drawSimb.CaricaListaSimboli(ListSimboli)

        ' The codes are loaded in the constructor, before Load runs, so list_code is filled once
        ' per instance and not again each time the form is shown.
        CaricaListaCodici()


    End Sub

   
    Private Sub frm_NuovoPunto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ApplicaMessaggi()


        ' Annulla becomes True only through the cancel button, so a caller that finds the form
        ' hidden after confirming sees False.
        Annulla = False


    End Sub

    Private Sub btn_annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        ' The flag is set before Close and Dispose so the caller can tell a cancel apart from a
        ' confirm; the instance cannot be shown again after Dispose.
        Annulla = True
        Me.Close()
        Me.Dispose()
    End Sub
#Region " CARICAMENTO LISTA CODICI "

    Private Sub CaricaListaCodici()

        ' The file name comes from the active coding setting, trimmed; for example, a setting of 2
        ' gives ThpResDir followed by \thcodep2.dat.
        Dim percorso As String = ThpResDir & "\thcodep" & My.Settings.CodificaAttiva.ToString.Trim & ".dat"
        Dim str As String

        ' When the file is missing the list is not cleared, so it keeps whatever it already held.
        If File.Exists(percorso) Then

            list_code.Items.Clear()

            Using stread As New StreamReader(percorso, System.Text.Encoding.Default)

                While Not stread.EndOfStream

                    str = stread.ReadLine

                    ' A line is used only when estrai with the pipe separator returns more than 6;
                    ' shorter lines are skipped without a message.
                    If estrai("|", str) > 6 Then

                        ' Known Italian descriptions in the second field are replaced with the
                        ' matching message-table text, and any other value stays as read.
                        Select Case StrEstr(1)
                            Case "Stazione" : StrEstr(1) = MsgLoader.GetMsg(1557)
                            Case "Punto fiduciale" : StrEstr(1) = MsgLoader.GetMsg(1558)
                            Case "Spigolo fabbricato" : StrEstr(1) = MsgLoader.GetMsg(1559)
                            Case "Chiodo" : StrEstr(1) = MsgLoader.GetMsg(1560)
                            Case "Picchetto" : StrEstr(1) = MsgLoader.GetMsg(1561)
                            Case "Cippo" : StrEstr(1) = MsgLoader.GetMsg(1562)
                            Case "Dividente" : StrEstr(1) = MsgLoader.GetMsg(1563)
                        End Select


                        ' Only the first field is added, so the list shows codes and not
                        ' descriptions.
                        list_code.Items.Add(StrEstr(0))
                    End If

                End While

                stread.Close()

            End Using

        End If

        ' When checkLanguage returns anything but 0, the list is emptied even after a successful
        ' load, so codes are offered only when it returns 0.
        If checkLanguage() <> 0 Then
            list_code.Items.Clear()
        End If


    End Sub

#End Region



#Region " APPLICAZIONE MESSAGGI "

    Private Sub ApplicaMessaggi()

        'TITOLO FINESTRA
        Me.Text = MsgLoader.GetMsg(10251)
        'TITOLI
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

        lbl_offsetx.Text = MsgLoader.GetMsg(10270)

        lbl_prefisso_qt.Text = MsgLoader.GetMsg(10271)


        'BOTTONI
        btn_annulla.Text = MsgLoader.GetMsg(10169)
        btn_sel.Text = MsgLoader.GetMsg(10180)


    End Sub


#End Region

    'SCRITTURA DEL NUOVO PUNTO 
    Private Sub btn_sel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel.Click

        'CONTROLLI PRELIMINARI
        If txt_nome_punto.Text.Trim = "" Then
            ' A blank or all-space name stops the check here, before any other field is tested.
            MessageBox.Show(MsgLoader.GetMsg(1389), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If


        ' Every check below can clear this flag and none of them exits early, so one message
        ' covers any mix of failures.
        Dim statusControl As Boolean = True

        'CONTROLLI LIBRERIE
        If lbl_layer.Text.Trim = "" Or _
        lbl_font.Text.Trim = "" Or _
        lbl_colore.Text.Trim = "" Or _
        lbl_colore_simb.Text.Trim = "" Or _
        ListSimboli.Text.Trim = "" Then
            ' A blank layer, font, text colour, symbol colour or symbol selection counts as a
            ' failure.
            statusControl = False
        End If

        'CONTROLLO FONT
        Try
            ' The comma is turned into a dot because the invariant culture only reads a dot as the
            ' decimal separator. For example, "1,5" becomes 1.5, and text that is not a number fails.
            Dim dimeFont As Double = Double.Parse(txt_dim_font.Text.Trim.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            statusControl = False
        End Try

        'CONTROLLO ALTEZZA SIMBOLO
        Try
            ' The parsed values below are only used to test that the text is a number, with the
            ' same comma rule as the font size.
            Dim dimeSimbolo As Double = Double.Parse(txt_dim_simb.Text.Trim.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            statusControl = False
        End Try

        'ROTAZIONE SIMBOLO
        Try
            Dim rotsimb As Double = Double.Parse(txt_rotaz_simb.Text.Trim.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            statusControl = False
        End Try
        'OFFSET X
        Try
            Dim offsetx As Double = Double.Parse(txt_offsetx.Text.Trim.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            statusControl = False
        End Try
        'OFFSET Y
        Try
            Dim offsety As Double = Double.Parse(txt_offsety.Text.Trim.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            statusControl = False
        End Try

        If statusControl = False Then
            MessageBox.Show(MsgLoader.GetMsg(1390), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If


        ' The form is hidden rather than closed, so its controls stay alive for the caller to read
        ' and Annulla stays False.
        Me.Hide()
    End Sub
    'DISEGNO DEL SIMBOLO CON GESTORE
    Private Sub ListSimboli_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListSimboli.DrawItem
        drawSimb.ListSimboli_DrawItem(ListSimboli, sender, e)
    End Sub

    'COLORE DEL TESTO
    Private Sub btn_sel_colore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_colore.Click

        Dim cl As New frm_colori

        ' A result of -10 leaves the label unchanged, and -1 shows white with message 10327; any
        ' other index colours the label from GlobalColorTable and stores the index as its text,
        ' for example 12 becomes "12".
        Dim indexColor As Short = cl.IndexColorSel(CShort(-1))
        If indexColor <> -10 Then
            If indexColor = CShort(-1) Then
                lbl_colore.BackColor = Color.White
                lbl_colore.Text = MsgLoader.GetMsg(10327)
            Else
                lbl_colore.BackColor = GlobalColorTable.ColorTable(indexColor)
                lbl_colore.Text = indexColor.ToString.Trim
                cl.checkBackgroundColor(indexColor, lbl_colore)
            End If
        End If

        cl = Nothing

    End Sub

    'COLORE DEL SIMBOLO DA DISEGNARE
    Private Sub btn_sel_colore_simb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_colore_simb.Click

        Dim cl As New frm_colori

        ' This uses the same result rules as the text colour, but for the symbol colour label.
        Dim indexColor As Short = cl.IndexColorSel(CShort(-1))
        If indexColor <> -10 Then
            If indexColor = CShort(-1) Then
                lbl_colore_simb.BackColor = Color.White
                lbl_colore_simb.Text = MsgLoader.GetMsg(10327)
            Else
                lbl_colore_simb.BackColor = GlobalColorTable.ColorTable(indexColor)
                lbl_colore_simb.Text = indexColor.ToString.Trim
                cl.checkBackgroundColor(indexColor, lbl_colore_simb)
            End If
        End If

        cl = Nothing
    End Sub

    'LAYER GRAFICA 
    Private Sub btn_sel_layer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_layer.Click

        Dim thpLayers As CubeLayers = getActiveDocument.GetLayers
        Dim classCAD As New ThpCAD
        Dim index As Short = classCAD.IndexLayerSel

        ' A result of -1 leaves the layer label unchanged; otherwise the label takes the name of
        ' the active document's layer at that index.
        If index <> CShort(-1) Then lbl_layer.Text = thpLayers.LayerByIndex(index).Nome

    End Sub

    'FONT DEL TESTO
    Private Sub btn_sel_font_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_font.Click
        Dim fontDialog As New FontDialog
        If (fontDialog.ShowDialog() = DialogResult.OK) Then
            Try
                lbl_font.Text = fontDialog.Font.Name
                ' The label previews the chosen face at size 10, with the string converted to a
                ' number. If this throws, lbl_font.Text already holds the new name even though the
                ' message is shown.
                lbl_font.Font = New Font(fontDialog.Font.Name, "10")
            Catch ex As Exception
                MessageBox.Show(MsgLoader.GetMsg(10306), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
        fontDialog.Dispose()

    End Sub

    Private Sub pct_infoPunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pct_infoPunto.Click
        Dim frm As New frm_listaInformazioni
        ' The current text is passed in so the list form can start from it; a cancel keeps
        ' txt_informazione unchanged.
        frm.txt_informazione.Text = txt_informazione.Text
        frm.ShowDialog()
        If frm.Annulla = True Then
            frm.Close()
            frm.Dispose()
            Exit Sub
        End If
        txt_informazione.Text = frm.InformazioneSelezionata
        frm.Close()
        frm.Dispose()
    End Sub
End Class
