' Dialog that shows and edits the properties of a GPS point. On load it fills every caption from
' MsgLoader. When the angle format list changes, it converts the latitude and longitude text
' between decimal degrees and degree-sign notation. It also opens sub-dialogs for database details
' and point information. Confirm and cancel only hide the form, so the caller reads Annulla and
' the text boxes after the dialog returns.
Imports LibrettoMisure

''' <summary>Form per il visualizzatore delle caratteristiche di un punto GPS</summary>
Public Class Frm_propGPS
    ''' <summary>
    ''' Passed to the Frm_PropDB constructor when the database label is clicked; as an Integer field
    ''' it starts at 0.
    ''' </summary>
    Dim idlibretto As Integer
    ''' <summary>
    ''' Set to True only by the cancel button; confirming leaves it unchanged, which is False on a
    ''' fresh instance.
    ''' </summary>
    Public Annulla As Boolean
    Private Sub btn_annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        Annulla = True
        ' Hiding instead of closing keeps the instance and its fields readable after ShowDialog
        ' returns.
        Me.Hide()
    End Sub

    Private Sub btn_sel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel.Click
        ' The name is checked before the coordinates; on either failure a warning is shown and the
        ' form stays open.
        If txt_nome_punto.Text.Trim = "" Then
            MessageBox.Show(MsgLoader.GetMsg(439), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' One blank value among the three coordinate boxes is enough to block confirmation.
        If txt_coord_x.Text.Trim = "" Or txt_coord_y.Text.Trim = "" Or txt_coord_z.Text.Trim = "" Then
            MessageBox.Show(MsgLoader.GetMsg(1399), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Me.Hide()
    End Sub
    Private Sub Frm_propGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplicaMessaggi()
        ' These hidden labels carry identifiers that are forwarded to Frm_PropDB.
        LabelIdJ.Visible = False
        LabelIdK.Visible = False
    End Sub
    Private Sub lst_Angle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_Angle.SelectedIndexChanged
        Dim coordLat As String
        Dim coordLon As String
        Dim coordLonD As Double
        Dim coordLatD As Double
        Dim Latitudined As Double
        Dim Longitudined As Double

        ' Any exception ends the handler with no message, and text boxes already rewritten keep
        ' their new values.
        Try
            ' First list item: decimal text becomes degree-sign strings via EstraeStringheLatLong,
            ' whose results are written back into both boxes. Only the latitude is tested for
            ' emptiness or an existing degree sign; the longitude is converted as it is. For
            ' example, "45,5" becomes 45.5 before the call.
            If lst_Angle.Text = lst_Angle.Items(0) Then
                coordLat = txt_latitudine.Text.Trim
                If coordLat = "" Then Exit Sub
                'se è presente il segno ° allora le coordinate sono già in gms
                If InStr(coordLat, "°") > 0 Then Exit Sub
                coordLon = txt_Longitudine.Text
                ' Val reads only the leading number, always with "." as decimal separator, hence
                ' the comma replacement; text with no number gives 0.
                coordLatD = Val(txt_latitudine.Text.Replace(",", "."))
                coordLonD = Val(txt_Longitudine.Text.Replace(",", "."))

                Call RefSystemDatum.Geodesia.EstraeStringheLatLong(coordLatD, coordLat, coordLonD, coordLon)
                txt_latitudine.Text = coordLat
                txt_Longitudine.Text = coordLon
            End If
            ' Second list item: the reverse conversion, done only when the latitude already
            ' contains a degree sign. Both results are printed with twelve decimals.
            If lst_Angle.Text = lst_Angle.Items(1) Then
                coordLat = txt_latitudine.Text.Trim
                If coordLat = "" Then Exit Sub 'Errore
                'se è presente il segno ° allora significa che ho le coordinate gms e quindi le converto in decimale
                If InStr(coordLat, "°") = 0 Then Exit Sub 'Errore
                coordLon = txt_Longitudine.Text
                Call RefSystemDatum.Geodesia.EstraeLatLonDec(coordLat, Latitudined, coordLon, Longitudined)
                txt_latitudine.Text = var_global.MyOutFormat(Latitudined, "0.000000000000", 0)
                txt_Longitudine.Text = var_global.MyOutFormat(Longitudined, "0.000000000000", 0)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub lbl_DataBasetx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_DataBasetx.Click
        ' Clicks are ignored while the label shows message 2214's text.
        If lbl_DataBasetx.Text = MsgLoader.GetMsg(2214) Then Exit Sub
        Dim info As Integer
        Try
            ' A Nothing array throws here and is treated as 0. The dialog opens only for an upper
            ' bound above 0, so a one-element array (upper bound 0) does not open it.
            info = var_globalGPS.GPSDataBase.GetUpperBound(0)
        Catch ex As Exception
            info = 0
        End Try
        If info > 0 Then
            Dim frm As New Frm_PropDB(idlibretto)
            frm.LabelIdj.Text = LabelIdJ.Text
            frm.LabelIdk.Text = LabelIdK.Text
            frm.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, hence the explicit
            ' Close and Dispose.
            frm.Close()
            frm.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Called from Load, so captions are in place before the form is first drawn.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        Me.Text = MsgLoader.GetMsg(10151) '"Proprietà punto GPS"
        lbl_Strumento.Text = MsgLoader.GetMsg(10152) '"Strumento"
        lbl_nome_pto.Text = MsgLoader.GetMsg(10153) '"Nome del punto"
        lbl_descrizione.Text = MsgLoader.GetMsg(10154) '"Informazione"
        lbl_latitudine.Text = MsgLoader.GetMsg(10155) '"Latitudine"
        lbl_Altitudine.Text = MsgLoader.GetMsg(10156) '"Altitudine"
        lbl_coordx.Text = MsgLoader.GetMsg(10157) '"Est"
        lbl_coordy.Text = MsgLoader.GetMsg(10158) '"Nord"
        lbl_coordz.Text = MsgLoader.GetMsg(10159) '"Quota"
        lbl_Hantenna.Text = MsgLoader.GetMsg(10160) '"Altezza palina"
        lvl_distanzafase.Text = MsgLoader.GetMsg(10161) '"Distanza di fase"
        lbl_status.Text = MsgLoader.GetMsg(10162) '"Stato"
        lbl_sat.Text = MsgLoader.GetMsg(10163) '"Satelliti visti"
        lbll_epoche.Text = MsgLoader.GetMsg(10164) '"Epoche"
        lbl_covarianza.Text = MsgLoader.GetMsg(10165) '"Covarianza"
        lbl_localtime.Text = MsgLoader.GetMsg(10166) '"Tempo locale"
        lbl_startweek.Text = MsgLoader.GetMsg(10167) '"Settimana partenza"
        lbl_startSeconds.Text = MsgLoader.GetMsg(10168) '"Secondi partenza"
        btn_annulla.Text = MsgLoader.GetMsg(10169) '"&Annulla"
        lbl_endweek.Text = MsgLoader.GetMsg(10170) '"Settimana arrivo"
        lbl_endseconds.Text = MsgLoader.GetMsg(10171) '"Secondi arrivo"
        lbl_spostaEst.Text = MsgLoader.GetMsg(10172) '"Delta Est bolla"
        lbl_DeltaNordBolla.Text = MsgLoader.GetMsg(10173) '"Delta Nord bolla"
        lbl_DeltaQbolla.Text = MsgLoader.GetMsg(10174) '"Delta Quota bolla"
        lbl_Base.Text = MsgLoader.GetMsg(10175) '"Nome Base"
        lbl_gcx.Text = MsgLoader.GetMsg(10176) '"Geocentrica X"
        lbl_gcy.Text = MsgLoader.GetMsg(10177) '"Geocentrica Y"
        lbl_Gcz.Text = MsgLoader.GetMsg(10178) '"Geocentrica Z"
        btn_sel.Text = MsgLoader.GetMsg(10180) '"&Conferma"
        lbl_distanza.Text = MsgLoader.GetMsg(10179) '"Distanza"
        lbl_DataBase.Text = MsgLoader.GetMsg(10181) '"Data Base"
        lbl_longitudine.Text = MsgLoader.GetMsg(10182) '"Longitudine"

        ' One message id is reused, with a numeric suffix telling the two labels apart.
        lbl_Pn1.Text = MsgLoader.GetMsg(10530) & " 1" '"Punto 1"
        lbl_Pn2.Text = MsgLoader.GetMsg(10530) & " 2" '"Punto 2"
        lbl_d1.Text = MsgLoader.GetMsg(335) & " 1"  '"Distanza 1"
        lbl_d2.Text = MsgLoader.GetMsg(335) & " 2"  '"Distanza 2"
        lbl_angolo.Text = MsgLoader.GetMsg(339) '"Angolo"
        lbl_squadro.Text = MsgLoader.GetMsg(1431) '"Squadro"

    End Sub
    Private Sub pct_infoPunto_Click(sender As Object, e As EventArgs) Handles pct_infoPunto.Click
        Dim FrInfoPt As New LibrettoMisure.frm_listaInformazioni
        FrInfoPt.txt_informazione.Text = txt_informazione.Text
        FrInfoPt.ShowDialog()
        ' After the modal dialog returns, the information text is replaced only when that dialog
        ' was not cancelled; it is disposed on both paths.
        If FrInfoPt.Annulla = True Then
            FrInfoPt.Close()
            FrInfoPt.Dispose()
            Exit Sub
        Else
            txt_informazione.Text = FrInfoPt.InformazioneSelezionata
            FrInfoPt.Close()
            FrInfoPt.Dispose()
        End If
    End Sub

End Class
