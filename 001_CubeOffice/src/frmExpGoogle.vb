''' <summary>
''' A dialog that collects the options for exporting to a Google .kmz file: the target path and the
''' GPS, photo, database and CAD checkboxes. The Load handler loads every caption from the message
''' table, and the Paint handler draws a white header band with the Google icon. On confirm, the
''' path must be non-empty. If CAD is ticked, the active document's reference system must end up
''' predefined: a custom system can be converted through a datum dialog, and a predefined one is
''' reloaded from the systems database. Confirm hides the form, while cancel sets Annulla and closes
''' it.
''' </summary>
Public Class frmExpGoogle

    ''' <summary>
    ''' Set True only by the cancel button; the confirm path hides the form and leaves this False.
    ''' </summary>
    Public Annulla As Boolean

    Private Sub frmExpGoogle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ApplicaMessaggi()

    End Sub
    Private Sub frmExpGoogle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        Dim w As New SolidBrush(Color.White)

        ' The band is 60 pixels high across the full client width, and the 47x53 icon at (10,4)
        ' fits inside it.
        e.Graphics.FillRectangle(w, 0, 0, Me.ClientRectangle.Width, 60)
        ' The instruction label gets the same white so it blends into the band.
        Me.lbl_istruz.BackColor = w.Color
        e.Graphics.DrawImage(My.Resources.Google48, 10, 4, 47, 53)
        ' A new brush is created on every paint, so it is disposed here.
        w.Dispose()

    End Sub
    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click

        'verifica
        If Me.txt_file.Text.Trim = "" Then
            ' An empty or whitespace-only path stops the click here, with the form still open.
            MessageBox.Show(MsgLoader.GetMsg(14310), MsgLoader.GetMsg(14311), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim cRefsys = var_global.getActiveDocument.GetRefSys
        Dim rsParams As CubeDoc.CubeRefSys.RefSysParams = cRefsys.GetRefSysParams(True)

        If CheckBoxCAD.Checked Then

            ' A custom system cannot be used for CAD, so the user is asked whether to convert it
            ' to a predefined one.
            If rsParams.refSysType = CubeDoc.CubeRefSys.RefSysTypeEnum.rstCustom Then

                If System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(15110), MsgLoader.GetMsg(14311), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Try
                        rsParams.refSysType = CubeDoc.CubeRefSys.RefSysTypeEnum.rstPredefined

                        rsParams.InitPredefinedParams()
                        ' The origin comes from the first coordinate of the first GPS point of the
                        ' first measurement book. If any of these is missing, the exception is
                        ' caught below and CAD is unticked.
                        Dim lat0 = var_global.LibrettiMisure(1).PuntiGPS(1).gpsCoordg(1).Lat
                        Dim lon0 = var_global.LibrettiMisure(1).PuntiGPS(1).gpsCoordg(1).Lon

                        'discrimina il sistema di riferimento base (Wgs84 o Cassini) se non ci riesce emette comunque un 
                        'messaggio e pone lo zero su e centrale
                        RefSystemDatum.Geodesia.VerificaSistemaRiferimento(rsParams.gps_predef, lat0, lon0)

                        ' apre form di selezione sistema  da disponibili  + database utente
                        Dim dlgParams As New RefSystemDatum.Frm_refDatum.RefDatumDlgParams With {.SistemaRiferimento = rsParams.gps_predef}
                        Dim frmDlgRefDatum As New RefSystemDatum.Frm_refDatum(dlgParams)
                        frmDlgRefDatum.ShowDialog()
                        ' Annulla is read before Close and Dispose. Cancelling the datum dialog
                        ' leaves the whole click without saving or hiding.
                        Dim bAnnulla As Boolean = frmDlgRefDatum.Annulla
                        frmDlgRefDatum.Close()
                        frmDlgRefDatum.Dispose()
                        If bAnnulla = True Then Exit Sub

                        ' The dialog writes its choice back into the same parameter object it was
                        ' given.
                        rsParams.gps_predef = dlgParams.SistemaRiferimento


                        ' The RL fields hold radian copies of the degree values in ProiezioneR,
                        ' e.g. a Lat0 of 45 becomes about 0.7854.
                        RefSystemDatum.Geodesia.ProiezioneRL.Lat0 = RefSystemDatum.Geodesia.ProiezioneR.Lat0 * Math.PI / 180
                        RefSystemDatum.Geodesia.ProiezioneRL.Long0 = RefSystemDatum.Geodesia.ProiezioneR.Long0 * Math.PI / 180
                        RefSystemDatum.Geodesia.ProiezioneRL.Psud = RefSystemDatum.Geodesia.ProiezioneR.Psud * Math.PI / 180
                        RefSystemDatum.Geodesia.ProiezioneRL.Pnord = RefSystemDatum.Geodesia.ProiezioneR.Pnord * Math.PI / 180
                        RefSystemDatum.Geodesia.ProiezioneRL.Az = RefSystemDatum.Geodesia.ProiezioneR.Az * Math.PI / 180
                        RefSystemDatum.Geodesia.ProiezioneRL.RectG = RefSystemDatum.Geodesia.ProiezioneR.RectG * Math.PI / 180

                        RefSystemDatum.Geodesia.SceltaProiezione(rsParams.gps_predef)
                        ' An empty country name turns CAD off, but the parameters are still
                        ' written back below.
                        If rsParams.gps_predef.NomePaese = "" Then
                            CheckBoxCAD.Checked = False
                        End If


                        ' Written back so the type check after this block sees the converted
                        ' system.
                        cRefsys.SetRefSysParams(rsParams)
                    Catch ex As Exception
                        CheckBoxCAD.Checked = False
                    End Try

                Else
                    ' Declining the conversion unticks CAD, and the check below then also shows
                    ' its warning.
                    CheckBoxCAD.Checked = False
                End If
            Else
                Dim path As String = var_globalGPS.GetDataFolder()
                ' No separator is inserted, so the database file name is appended to
                ' GetDataFolder's result exactly as returned.
                path = path & "ReferenceSystemsData.db3"
                Dim NomePaese As String = rsParams.gps_predef.NomePaese
                Dim Datum As String = rsParams.gps_predef.Datum
                Dim Proiezione As String = rsParams.gps_predef.Proiezione


                ' Reloads the stored system's definition by its country, datum and projection
                ' names.
                RefSystemDatum.Geodesia.LeggeDBSistemi(rsParams.gps_predef, path, NomePaese, Datum, Proiezione)
                RefSystemDatum.Geodesia.SceltaProiezione(rsParams.gps_predef)
            End If


            ' Any system still custom here, whether declined, failed or cancelled midway, triggers
            ' a warning and unticks CAD.
            If cRefsys.GetRefSysType() = CubeDoc.CubeRefSys.RefSysTypeEnum.rstCustom Then
                MessageBox.Show(MsgLoader.GetMsg(15111), MsgLoader.GetMsg(14311), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CheckBoxCAD.Checked = False
            End If


        End If

        ' Hiding instead of closing keeps the instance and its control values, with Annulla still
        ' False.
        Me.Hide()

    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click

        Me.Annulla = True
        Me.Close()
        Me.Dispose()

    End Sub
    Private Sub btnSelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelFile.Click

        Dim dlg As New SaveFileDialog

        ' Only .kmz is offered; the filter's description prefix comes from the message table.
        dlg.Filter = MsgLoader.GetMsg(818) & " Google (*.kmz)|*.kmz"
        dlg.FilterIndex = 1
        If dlg.ShowDialog = DialogResult.OK Then
            ' Only an OK result replaces the path, so cancelling keeps the earlier one.
            Me.txt_file.Text = dlg.FileName
        End If

        dlg.Dispose()
    End Sub
    ''' <summary>
    ''' All visible texts come from message ids 15101 to 15109, so this form's text changes belong
    ''' in the message table.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        lbl_istruz.Text = MsgLoader.GetMsg(15101)

        Label4.Text = MsgLoader.GetMsg(15102)
        btnAnnulla.Text = MsgLoader.GetMsg(15103)
        btnAvanti.Text = MsgLoader.GetMsg(15104)

        CheckBoxGPS.Text = MsgLoader.GetMsg(15105)
        CheckBoxFotografie.Text = MsgLoader.GetMsg(15106)
        CheckBoxDB.Text = MsgLoader.GetMsg(15107)
        CheckBoxCAD.Text = MsgLoader.GetMsg(15108)

        Me.Text = MsgLoader.GetMsg(15109)
    End Sub

End Class
