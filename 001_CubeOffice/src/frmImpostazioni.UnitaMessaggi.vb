' Handles events of a settings dialog and fills its captions. When the angle-unit list changes,
' the polar tracking step and axis rotation boxes are read with Val, rescaled from the unit
' recorded in UniAngMostrata to the new unit, and written back through MyOutFormat. That field is
' the only state carried between calls, so each conversion depends on the previous selection. Two
' radio options both reload a version list, a button puts a chosen executable's path into a text
' box, and the angular representation pick is saved to My.Settings as soon as it changes.
' ApplicaMessaggi sets every caption from a numbered message fetched through MsgLoader.GetMsg.
Imports CubeOffice
Namespace Global.CubeOffice
Partial Public Class frmImpostazioni
    Inherits System.Windows.Forms.Form

    ' Unit the two boxes are shown in: -1 until the caller's first pick, which is UniMisAngle, the
    ' unit it filled them in. UniMisAngle itself changes only on confirm.
    Private UniAngMostrata As Short = -1

    ''' <summary>
    ''' Rescales the polar tracking step and the axis rotation from the unit in UniAngMostrata into
    ''' the unit just picked. Index 0 is 200 per half turn (gon), 1 is degrees and 2 is radians. The
    ''' handler then stores the picked index in UniAngMostrata.
    ''' </summary>
    Private Sub ListUniAng_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListUniAng.SelectedIndexChanged
        ' Scratch value reused for both boxes in every branch. Val reads only a leading number
        ' with a period as the decimal separator, so empty text gives 0 and "12,5" gives 12.
        Dim valore As Double
        ' If the new index equals UniAngMostrata, or nothing is selected (-1), no branch matches and
        ' both boxes keep their text.
        Select Case Me.ListUniAng.SelectedIndex
            Case 0
                ' Degrees to gon is a factor of 200/180, so 90 becomes 100 and 180 becomes 200.
                If UniAngMostrata = 1 Then                         ' gradi
                    valore = Val(txtPassoPuntPolar.Text)
                    valore = valore * 200 / 180
                    ' The formatted text is what the next unit change reads back. Whatever
                    ' precision MyOutFormat keeps with dec_ang is all that later conversions see,
                    ' so rounding can build up over repeated switches.
                    txtPassoPuntPolar.Text = MyOutFormat(valore, dec_ang, 0)
                    valore = Val(TxtRotazAssi.Text)
                    valore = valore * 200 / 180
                    TxtRotazAssi.Text = MyOutFormat(valore, dec_ang, 0)
                ElseIf UniAngMostrata = 2 Then
                    valore = Val(txtPassoPuntPolar.Text)
                    ' Radians to gon is a factor of 200/π, so 1.5708 becomes about 100.
                    valore = valore * 200 / Math.PI
                    txtPassoPuntPolar.Text = MyOutFormat(valore, dec_ang, 0)
                    valore = Val(TxtRotazAssi.Text)
                    valore = valore * 200 / Math.PI
                    TxtRotazAssi.Text = MyOutFormat(valore, dec_ang, 0)
                End If
                ' Set even when UniAngMostrata was -1. The first pick therefore only records the
                ' unit the boxes were filled in and converts nothing.
                UniAngMostrata = 0
            Case 1
                If UniAngMostrata = 0 Then
                    valore = Val(txtPassoPuntPolar.Text)
                    ' Gon to degrees is 180/200, so 100 becomes 90.
                    valore = valore * 180 / 200
                    txtPassoPuntPolar.Text = MyOutFormat(valore, dec_ang, 0)
                    valore = Val(TxtRotazAssi.Text)
                    valore = valore * 180 / 200
                    TxtRotazAssi.Text = MyOutFormat(valore, dec_ang, 0)
                ElseIf UniAngMostrata = 2 Then
                    valore = Val(txtPassoPuntPolar.Text)
                    ' Radians to degrees is 180/π, so π/2 becomes 90.
                    valore = valore * 180 / Math.PI
                    txtPassoPuntPolar.Text = MyOutFormat(valore, dec_ang, 0)
                    valore = Val(TxtRotazAssi.Text)
                    valore = valore * 180 / Math.PI
                    TxtRotazAssi.Text = MyOutFormat(valore, dec_ang, 0)
                End If
                UniAngMostrata = 1
            Case 2                                                 'Radianti
                If UniAngMostrata = 0 Then
                    valore = Val(txtPassoPuntPolar.Text)
                    ' Gon to radians is π/200, so 100 becomes π/2, about 1.5708.
                    valore = valore * Math.PI / 200
                    txtPassoPuntPolar.Text = MyOutFormat(valore, dec_ang, 0)
                    valore = Val(TxtRotazAssi.Text)
                    valore = valore * Math.PI / 200
                    TxtRotazAssi.Text = MyOutFormat(valore, dec_ang, 0)
                ElseIf UniAngMostrata = 1 Then                      'Gradi
                    valore = Val(txtPassoPuntPolar.Text)
                    ' Degrees to radians is π/180, so 180 becomes π.
                    valore = valore * Math.PI / 180
                    txtPassoPuntPolar.Text = MyOutFormat(valore, dec_ang, 0)
                    valore = Val(TxtRotazAssi.Text)
                    valore = valore * Math.PI / 180
                    TxtRotazAssi.Text = MyOutFormat(valore, dec_ang, 0)
                End If
                ' Recorded last so the next change converts from radians.
                UniAngMostrata = 2
        End Select
    End Sub

    ''' <summary>
    ''' CheckedChanged is raised when a radio button is unchecked as well as checked. Switching
    ''' between these two options can therefore call CaricaVersioniPregeo once for each button whose
    ''' state changed.
    ''' </summary>
    Private Sub OpPregeoNaz_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpPregeoNaz.CheckedChanged
        CaricaVersioniPregeo()
    End Sub

    ''' <summary>
    ''' Runs the same reload as the other option, so either change rebuilds the list in the same
    ''' way.
    ''' </summary>
    Private Sub OpPregeoRTAA_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpPregeoRTAA.CheckedChanged
        CaricaVersioniPregeo()

    End Sub

    ''' <summary>
    ''' Lets the user browse for an executable and puts its full path into TxtFirma.
    ''' </summary>
    Private Sub BtnSelFirma_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSelFirma.Click
        Dim findFirma As New OpenFileDialog()
        ' Only *.exe files are offered, and FilterIndex 1 selects that single filter.
        findFirma.Filter = "File eseguibile (*.exe)|*.exe"
        findFirma.FilterIndex = 1

        ' If the dialog is cancelled or closed, TxtFirma keeps its current text.
        If findFirma.ShowDialog = Windows.Forms.DialogResult.OK Then
            TxtFirma.Text = findFirma.FileName
        End If
    End Sub

    ''' <summary>
    ''' Assigns each caption from a numeric message id, grouped by tab. Ids run consecutively from
    ''' 11601 to 11700, then 11740 to 11744 for the last labels. Changing a control's text here
    ''' means changing its id or the message behind it.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        '****************MessagTab1*************************
        Me.TabGenerale.Text = MsgLoader.GetMsg(11601)
        Me.Label60.Text = MsgLoader.GetMsg(11602)
        Me.Label57.Text = MsgLoader.GetMsg(11603)
        Me.OpTablet.Text = MsgLoader.GetMsg(11604)
        Me.Label56.Text = MsgLoader.GetMsg(11605)
        Me.Label55.Text = MsgLoader.GetMsg(11606)
        Me.Label54.Text = MsgLoader.GetMsg(11607)
        Me.Label53.Text = MsgLoader.GetMsg(11608)
        Me.OpAutosave.Text = MsgLoader.GetMsg(11609)
        Me.OpAggAuto.Text = MsgLoader.GetMsg(11610)
        Me.Label11.Text = MsgLoader.GetMsg(11611)

        '****************MessagTab2*************************
        Me.TabAspetto.Text = MsgLoader.GetMsg(11612)
        Me.Label58.Text = MsgLoader.GetMsg(11613)
        Me.OpRas3D.Text = MsgLoader.GetMsg(11614)
        Me.OpZoomRasON.Text = MsgLoader.GetMsg(11615)
        Me.opCurvePoli.Text = MsgLoader.GetMsg(11616)
        Me.opBordoRaster.Text = MsgLoader.GetMsg(11617)
        Me.opFaccia3D.Text = MsgLoader.GetMsg(11618)
        Me.opIconaAssi.Text = MsgLoader.GetMsg(11619)
        Me.opSpessVideo.Text = MsgLoader.GetMsg(11620)
        Me.opIntelliList.Text = MsgLoader.GetMsg(11621)
        Me.Label7.Text = MsgLoader.GetMsg(11622)
        Me.Label6.Text = MsgLoader.GetMsg(11623)
        Me.Label5.Text = MsgLoader.GetMsg(11624)
        Me.Label3.Text = MsgLoader.GetMsg(11625)
        Me.Label2.Text = MsgLoader.GetMsg(11626)
        Me.Label1.Text = MsgLoader.GetMsg(11627)

        '****************MessagTab3*************************
        Me.TabAiuti.Text = MsgLoader.GetMsg(11628)
        Me.opOsnap13.Text = MsgLoader.GetMsg(11629)
        Me.opOsnap14.Text = MsgLoader.GetMsg(11630)
        Me.opOsnap12.Text = MsgLoader.GetMsg(11631)
        Me.Label14.Text = MsgLoader.GetMsg(11632)
        Me.Label12.Text = MsgLoader.GetMsg(11633)
        Me.Label10.Text = MsgLoader.GetMsg(11634)
        Me.opPuntPolar.Text = MsgLoader.GetMsg(11635)
        Me.opOsnap11.Text = MsgLoader.GetMsg(11636)
        Me.opOsnap10.Text = MsgLoader.GetMsg(11637)
        Me.opOsnap9.Text = MsgLoader.GetMsg(11638)
        Me.opOsnap8.Text = MsgLoader.GetMsg(11639)
        Me.opOsnap7.Text = MsgLoader.GetMsg(11640)
        Me.opOsnap6.Text = MsgLoader.GetMsg(11641)
        Me.opOsnap5.Text = MsgLoader.GetMsg(11642)
        Me.opOsnap4.Text = MsgLoader.GetMsg(11643)
        Me.opOsnap3.Text = MsgLoader.GetMsg(11644)
        Me.opOsnap2.Text = MsgLoader.GetMsg(11645)
        Me.opOsnap1.Text = MsgLoader.GetMsg(11646)
        Me.Label9.Text = MsgLoader.GetMsg(11647)
        Me.opOsnap.Text = MsgLoader.GetMsg(11648)
        Me.opOrto.Text = MsgLoader.GetMsg(11649)
        Me.Label8.Text = MsgLoader.GetMsg(11650)

        '****************MessagTab4*************************
        Me.TabSistema.Text = MsgLoader.GetMsg(11651)
        Me.Label17.Text = MsgLoader.GetMsg(11652)
        Me.Label67.Text = MsgLoader.GetMsg(11653)
        Me.Label65.Text = MsgLoader.GetMsg(11654)
        Me.Label66.Text = MsgLoader.GetMsg(11655)
        Me.Label64.Text = MsgLoader.GetMsg(11656)
        Me.Label4.Text = MsgLoader.GetMsg(11657)
        Me.Label48.Text = MsgLoader.GetMsg(11658)
        Me.Label36.Text = MsgLoader.GetMsg(11659)
        Me.Label23.Text = MsgLoader.GetMsg(11660)
        Me.Label22.Text = MsgLoader.GetMsg(11661)
        Me.Label21.Text = MsgLoader.GetMsg(11662)
        Me.Label20.Text = MsgLoader.GetMsg(11663)
        Me.Label19.Text = MsgLoader.GetMsg(11664)
        Me.Label18.Text = MsgLoader.GetMsg(11665)
        Me.OpSistCatasto.Text = MsgLoader.GetMsg(11666)
        Me.opSistCart.Text = MsgLoader.GetMsg(11667)
        Me.Label16.Text = MsgLoader.GetMsg(11668)

        '****************MessagTab5*************************
        Me.TabParametratura.Text = MsgLoader.GetMsg(11669)
        Me.Label32.Text = MsgLoader.GetMsg(11670)
        Me.Label30.Text = MsgLoader.GetMsg(11671)
        Me.Label29.Text = MsgLoader.GetMsg(11672)
        Me.Label28.Text = MsgLoader.GetMsg(11673)
        Me.Label27.Text = MsgLoader.GetMsg(11674)
        Me.Label26.Text = MsgLoader.GetMsg(11675)
        Me.Label25.Text = MsgLoader.GetMsg(11676)
        Me.lbl_layer_param.Text = MsgLoader.GetMsg(11677)
        Me.op_param_tipo5.Text = MsgLoader.GetMsg(11678)
        Me.op_param_tipo4.Text = MsgLoader.GetMsg(11679)
        Me.op_param_tipo3.Text = MsgLoader.GetMsg(11680)
        Me.op_param_tipo2.Text = MsgLoader.GetMsg(11681)
        Me.op_param_tipo1.Text = MsgLoader.GetMsg(11682)
        Me.op_parametratura.Text = MsgLoader.GetMsg(11683)
        Me.Label24.Text = MsgLoader.GetMsg(11684)

        '***************MessagTabTecnici********************
        Me.TabTecnici.Text = MsgLoader.GetMsg(11685)
        Me.Label63.Text = MsgLoader.GetMsg(11686)
        Me.Label62.Text = MsgLoader.GetMsg(11687)
        Me.Label61.Text = MsgLoader.GetMsg(11688)
        Me.Label50.Text = MsgLoader.GetMsg(11689)
        Me.Label49.Text = MsgLoader.GetMsg(11690)
        Me.Label47.Text = MsgLoader.GetMsg(11691)
        Me.BtnModifTecnico.Text = MsgLoader.GetMsg(11692)
        Me.Label46.Text = MsgLoader.GetMsg(11693)
        Me.Label45.Text = MsgLoader.GetMsg(11694)
        Me.Label44.Text = MsgLoader.GetMsg(11695)
        Me.Label43.Text = MsgLoader.GetMsg(11696)
        Me.Label42.Text = MsgLoader.GetMsg(11697)
        Me.Label41.Text = MsgLoader.GetMsg(11698)


        '***************Altri paragrafi*********************
        Me.btn_annulla.Text = MsgLoader.GetMsg(11699)
        ' The form's own title comes from message 11700, after the cancel button's 11699.
        Me.Text = MsgLoader.GetMsg(11700)
        ' The remaining labels use the 11740 to 11744 range, and Label34 gets 11743 while Label33
        ' gets 11742.
        Me.Label68.Text = MsgLoader.GetMsg(11740)
        Me.Label35.Text = MsgLoader.GetMsg(11741)
        Me.Label34.Text = MsgLoader.GetMsg(11743)
        Me.Label33.Text = MsgLoader.GetMsg(11742)
        Me.Label31.Text = MsgLoader.GetMsg(11744)
    End Sub

    ''' <summary>
    ''' Stores the picked item in RappresentazioneAngolare and its index in ComeRappresento. For an
    ''' index other than 0 or 1, such as -1, neither variable changes, but the current value is
    ''' still written to settings.
    ''' </summary>
    Private Sub ListRappresentazioneAngolare_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListRappresentazioneAngolare.SelectedIndexChanged
        Select Case ListRappresentazioneAngolare.SelectedIndex
            Case 0
                ' Items(0) is the list entry itself, so the saved representation is whatever that
                ' entry holds, not its index.
                RappresentazioneAngolare = ListRappresentazioneAngolare.Items(0)
                ComeRappresento = 0
            Case 1
                RappresentazioneAngolare = ListRappresentazioneAngolare.Items(1)
                ComeRappresento = 1
        End Select
        ' Saved to My.Settings and persisted at once on every selection change, unlike
        ' UniMisAngle, which changes only on confirm.
        My.Settings.RappresentazioneAngolare = RappresentazioneAngolare
        My.Settings.Save()
    End Sub


End Class
End Namespace
