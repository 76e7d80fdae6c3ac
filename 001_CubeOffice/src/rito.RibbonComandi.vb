Imports Microsoft.Win32
Imports System.Security.AccessControl


Imports CubeDoc
Imports CubeDoc.Doc
Imports CubeDoc.Types
Imports CubeDoc.MathFunc
Imports Cube_App


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region " Richiami "

#End Region

#Region " Funzioni "
    ''' <summary>
    ''' Rebuilds LineeLibretto from scratch with one line from each station to each accepted point
    ''' it observed. Settings are loaded before the loop so the colours match the current settings.
    ''' If there are no books, stations or points, the result is an empty array with a count of 0.
    ''' </summary>
    Public Sub CostruisceLineeLibretto()
        ' An upper bound of -1 gives a zero-length array rather than Nothing, so callers see
        ' Length 0 and an upper bound of -1 when no line is built.
        ReDim LineeLibretto(-1)
        ' The counter is reset together with the array because each new line goes to index
        ' ContalineeLibretto − 1, and the ReDim Preserve below sizes the array from it. A count
        ' left over from an earlier call would put the first new line after a run of empty
        ' elements.
        ContalineeLibretto = 0

        'Carica le variabili con le impostazioni
        variabiliSchemaLibretto.LoadFromSettings()

        'Costruisce le linee
        Dim numlib As Integer
        ' All three loops start at 1, so element 0 of LibrettiMisure, of each FieldBook and of
        ' each NomePunto array is never read.
        For numlib = 1 To var_global.LibrettiMisure.GetUpperBound(0)
            ' Only books with TipoTrasfGPS = 1 add lines. Any other value adds nothing for that
            ' book.
            Select Case var_global.LibrettiMisure(numlib).TipoTrasfGPS
                ' There is no Case Else, so a book with any other TipoTrasfGPS value, such as 0 or
                ' 2, falls through without error and the loop goes on to the next book.
                Case 1


                    'TOTALE
                    For i As Integer = 1 To var_global.LibrettiMisure(numlib).FieldBook.GetUpperBound(0)

                        'Stazione
                        Dim stzNAme As String = var_global.LibrettiMisure(numlib).FieldBook(i).NomeStazione.ToLower

                        ' A fresh Punto3D is made for each station and filled component by
                        ' component, so the stored lines hold the coordinate values read at this
                        ' point.
                        Dim StartL As New Punto3D

                        ' These station coordinates are read once for each station and become the
                        ' start point of every line drawn from it, so all lines of one station
                        ' share the same StartL values.
                        StartL.x = var_global.LibrettiMisure(numlib).FieldBook(i).CoordinateStazione.x
                        StartL.y = var_global.LibrettiMisure(numlib).FieldBook(i).CoordinateStazione.y
                        StartL.z = var_global.LibrettiMisure(numlib).FieldBook(i).CoordinateStazione.z

                        'Disegna le linee
                        For b As Integer = 1 To var_global.LibrettiMisure(numlib).FieldBook(i).NomePunto.GetUpperBound(0)
                            ' The observed name keeps its original case here, while stzNAme was
                            ' lowered above. That is why the station test below lowers both sides
                            ' before it compares them.
                            Dim sName As String = var_global.LibrettiMisure(numlib).FieldBook(i).NomePunto(b)
                            ' Both tests always run because And does not short-circuit, so
                            ' TipoPunto(b) is read for every b. TipoPunto and CoordinatePunto must
                            ' therefore be at least as long as NomePunto. Only points with a
                            ' non-empty name and a non-zero type become lines.
                            If sName <> "" And var_global.LibrettiMisure(numlib).FieldBook(i).TipoPunto(b) <> 0 Then

                                'Disegna la linea
                                Dim isBk As Boolean = False
                                ' The match ignores case. For example, station "S1" observing
                                ' points "s1" and "P5" gives two lines: the "s1" line is coloured
                                ' Colorestazioneavanti and the "P5" line Colorepuntoorientamento.
                                If stzNAme.ToLower = sName.ToLower Then isBk = True

                                ' A new end point is made for each observed point, and its x, y
                                ' and z are copied from CoordinatePunto(b).
                                Dim EndL As New Punto3D
                                EndL.x = var_global.LibrettiMisure(numlib).FieldBook(i).CoordinatePunto(b).x
                                EndL.y = var_global.LibrettiMisure(numlib).FieldBook(i).CoordinatePunto(b).y
                                EndL.z = var_global.LibrettiMisure(numlib).FieldBook(i).CoordinatePunto(b).z

                                'Carica la linea nell'array
                                ContalineeLibretto += 1
                                ' Preserve keeps the lines already stored, and the array grows by
                                ' exactly one element for each accepted point.
                                ReDim Preserve LineeLibretto(ContalineeLibretto - 1)
                                ' Every field of the new element is set here, so nothing is left
                                ' from an earlier build.
                                LineeLibretto(ContalineeLibretto - 1).Punto1 = stzNAme
                                ' Punto2 is stored as written in the book, but Punto1 is always
                                ' lowercase. Any later code that pairs the two names must compare
                                ' them ignoring case, as isBk does.
                                LineeLibretto(ContalineeLibretto - 1).Punto2 = sName
                                ' The array is rebuilt from scratch on every call, so these
                                ' coordinates show the book as it was when CostruisceLineeLibretto
                                ' last ran. After the book is edited, the method has to run again
                                ' to pick up the change.
                                LineeLibretto(ContalineeLibretto - 1).StartL.x = StartL.x
                                LineeLibretto(ContalineeLibretto - 1).StartL.y = StartL.y
                                LineeLibretto(ContalineeLibretto - 1).StartL.z = StartL.z
                                LineeLibretto(ContalineeLibretto - 1).EndL.x = EndL.x
                                LineeLibretto(ContalineeLibretto - 1).EndL.y = EndL.y
                                LineeLibretto(ContalineeLibretto - 1).EndL.z = EndL.z
                                If EndL.x < 10 Or EndL.y < 10 Then
                                    EndL.x = 10
                                End If
                                ' Exactly one of the two colour settings is applied to every
                                ' stored line, chosen only by the station-name match.
                                If isBk = True Then
                                    LineeLibretto(ContalineeLibretto - 1).Colore = variabiliSchemaLibretto.Colorestazioneavanti
                                Else
                                    ' The match is on the whole name. For station "S1", an
                                    ' observed point "S1A" does not match, so it gets this colour
                                    ' just like "P5".
                                    LineeLibretto(ContalineeLibretto - 1).Colore = variabiliSchemaLibretto.Colorepuntoorientamento
                                End If
                            End If

                        Next

                    Next
            End Select
        Next
        ' Fine del ciclo dei libretti
    End Sub

#End Region

#Region " Handles "


#Region " Barra Rapida "


    ''' <summary>
    ''' No other handler in this file sends message 1998, so this button is the only ribbon route to
    ''' that command. Its tooltip is built separately in RibbonButtonUndo_ToolTipPopUp.
    ''' </summary>
    Private Sub RibbonButtonUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonUndo.Click
        ' Each handler sends the command text that MsgLoader returns for its id. Buttons that
        ' share an id send the same command, so changing an id in one of a pair changes only that
        ' button.
        InviaComando(MsgLoader.GetMsg(1998), True)
    End Sub
    ''' <summary>
    ''' The title and text are set every time the tooltip pops up. The text is built from a new
    ''' ClsCmd's StringaAnnulla on each hover rather than fixed once.
    ''' </summary>
    Private Sub RibbonButtonUndo_ToolTipPopUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.RibbonElementPopupEventArgs) Handles RibbonButtonUndo.ToolTipPopUp
        Dim cmd As New ClsCmd
        ' Title and text are looked up through MsgLoader when the pointer hovers. They follow
        ' whatever message set is loaded at that moment, not the one loaded when the form was
        ' built.
        Me.RibbonButtonUndo.ToolTipTitle = MsgLoader.GetMsg(213)
        ' StringaAnnulla is read from the ClsCmd created just above. The tooltip therefore shows
        ' what that property returns for a new instance, joined after message 811 by one space.
        Me.RibbonButtonUndo.ToolTip = MsgLoader.GetMsg(811) & " " & cmd.StringaAnnulla
        ' This only clears the local reference; the tooltip text has already been built.
        cmd = Nothing
    End Sub


    ''' <summary>
    ''' Message 494 is also sent by RibbonOrbMenuItemNuovo, so both controls run the same command.
    ''' </summary>
    Private Sub RibbonButtonNuovo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNuovo.Click
        ' Any change to how InviaComando handles message 494 shows up in this button and the orb
        ' menu item at the same time.
        InviaComando(MsgLoader.GetMsg(494), True)
    End Sub

    ''' <summary>
    ''' Message 493 is also sent by RibbonOrbMenuItemApri and RibbonButtonImpTHP.
    ''' </summary>
    Private Sub RibbonButtonApri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonApri.Click
        ' Three controls share this id. A control that should do something different needs its own
        ' message id, because changing what 493 does would change all three.
        InviaComando(MsgLoader.GetMsg(493), True)
    End Sub

    ''' <summary>
    ''' Message 1079 is also sent by RibbonOrbMenuItemSalva.
    ''' </summary>
    Private Sub RibbonButtonSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSalva.Click
        ' The second argument is the literal True in every handler in this file, so none of them
        ' depends on another value for it.
        InviaComando(MsgLoader.GetMsg(1079), True)
    End Sub

    Private Sub RibbonButtonStampa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonStampa.Click
        ' Message 9 is also sent by RibbonButtonStampa1.
        InviaComando(MsgLoader.GetMsg(9), True)
    End Sub

    Private Sub RibbonButtonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonHelp.Click
        ' Message 15 is also sent by RibbonOrbOptionButtonGuida.
        InviaComando(MsgLoader.GetMsg(15), True)
    End Sub

    Private Sub RibbonButtonVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonVideo.Click
        ' Only VerPers values 0 and 1 open a page. Any other value makes the button do nothing.
        If My.Settings.VerPers = 0 Then
            ' Process.Start is not wrapped in a Try, so if it throws, the exception leaves this
            ' click handler with nothing here to catch it.
            System.Diagnostics.Process.Start("http://www.vendor.example")
        ElseIf My.Settings.VerPers = 1 Then
            ' VerPers is read from My.Settings on each click, so a change to the setting takes
            ' effect on the next press.
            System.Diagnostics.Process.Start("http://survey-blog.example/category/topografia/")
        End If
    End Sub


#End Region


#Region " Orb Menu "

    Private Sub RibbonOrbMenuItemNuovo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemNuovo.Click
        ' This sends message 494, the same command as RibbonButtonNuovo.
        InviaComando(MsgLoader.GetMsg(494), True)
    End Sub

    Private Sub RibbonOrbMenuItemApri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemApri.Click
        ' This sends message 493, the same command as RibbonButtonApri.
        InviaComando(MsgLoader.GetMsg(493), True)
    End Sub

    Private Sub RibbonOrbMenuItemSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemSalva.Click
        ' This sends message 1079, the same command as RibbonButtonSalva.
        InviaComando(MsgLoader.GetMsg(1079), True)
    End Sub

    ''' <summary>
    ''' No other handler in this file sends message 4, so this orb option is the only ribbon route
    ''' to that command.
    ''' </summary>
    Private Sub RibbonOrbOptionButtonChiudi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbOptionButtonChiudi.Click
        InviaComando(MsgLoader.GetMsg(4), True)
    End Sub

    ''' <summary>
    ''' No other handler here uses message 5 either. RibbonOrbMenuItemImpostazioni sends message 14,
    ''' so these two orb entries start different commands.
    ''' </summary>
    Private Sub RibbonOrbOptionButtonConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbOptionButtonConfig.Click
        InviaComando(MsgLoader.GetMsg(5), True)
    End Sub

    ''' <summary>
    ''' The recent-files list is rebuilt on every orb click rather than once, so it follows the
    ''' current list each time the menu is opened.
    ''' </summary>
    Private Sub Ribbon1_OrbClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ribbon1.OrbClicked
        ' This runs before the orb menu is shown, so CostruisciMenuRecenti has to finish before
        ' the user sees the recent-files entries.
        CostruisciMenuRecenti()
    End Sub

    ''' <summary>
    ''' This entry sends 1999 and RibbonOrbMenuItemSalvaCopia sends 2000. Unlike the plain save
    ''' entry, neither shares its id with a quick-bar button.
    ''' </summary>
    Private Sub RibbonOrbMenuItemSalvaNome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemSalvaNome.Click
        InviaComando(MsgLoader.GetMsg(1999), True)
    End Sub

    ''' <summary>
    ''' Message 2000 is sent only from this handler. Its command stays separate from the plain save
    ''' (1079) and from the entry above (1999).
    ''' </summary>
    Private Sub RibbonOrbMenuItemSalvaCopia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemSalvaCopia.Click
        InviaComando(MsgLoader.GetMsg(2000), True)
    End Sub

#End Region


#Region " Barra Documento "
    ''' <summary>
    ''' This sends message 493, the same command as the Open buttons.
    ''' </summary>
    Private Sub RibbonButtonImpTHP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImpTHP.Click
        InviaComando(MsgLoader.GetMsg(493), True)
    End Sub

    Private Sub RibbonButtonImpDXF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImpDXF.Click
        ' Message 1086 is also sent by RibbonButtonDXFIn.
        InviaComando(MsgLoader.GetMsg(1086), True)
    End Sub

    ''' <summary>
    ''' Message 945 is sent only from this handler in this file, so this button is the only ribbon
    ''' route to that command.
    ''' </summary>
    Private Sub RibbonButtonImpPregeo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImpPregeo.Click
        InviaComando(MsgLoader.GetMsg(945), True)
    End Sub

    Private Sub RibbonButtonImpEMP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImpEMP.Click
    End Sub

    Private Sub RibbonButtonImpASCII_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImpASCII.Click
        ' Message 1083 is also sent by RibbonButtonNewLib.
        InviaComando(MsgLoader.GetMsg(1083), True)
    End Sub

    Private Sub RibbonButtonExpDXF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpDXF.Click
        ' Message 1087 is also sent by RibbonButtonDxfOut.
        InviaComando(MsgLoader.GetMsg(1087), True)
    End Sub

    Private Sub RibbonButtonMappaWWW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMappaWWW.Click
        ' Message 1084 is also sent by RibbonButtonInsMappaWWW.
        InviaComando(MsgLoader.GetMsg(1084), True)
    End Sub

    ''' <summary>
    ''' This handler sits in the Barra Documento region, but its Handles clause ties it to an orb
    ''' menu item. The region has no effect on which control raises it.
    ''' </summary>
    Private Sub RibbonOrbMenuItemImpostazioni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemImpostazioni.Click
        ' Message 14 is the command id for this orb entry only. No other handler in the file sends
        ' it.
        InviaComando(MsgLoader.GetMsg(14), True)
    End Sub

#End Region

    Private Sub RibbonOrbOptionButtonGuida_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbOptionButtonGuida.Click
        ' This sends message 15, the same command as RibbonButtonHelp.
        InviaComando(MsgLoader.GetMsg(15), True)
    End Sub

    Private Sub RibbonButtonExpASCII_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpASCII.Click
        ' The export command is sent only when the active document holds at least one survey
        ' point. Otherwise a warning box is shown and no command is sent.
        If var_global.getActiveDocument().GetPuntiTopo.GetCount > 0 Then
            ' The point count is checked on each click. The export becomes available as soon as
            ' the active document holds one point, with no separate step to enable it.
            InviaComando(MsgLoader.GetMsg(1178), True)
        Else
            ' Message 2429 supplies the warning text, and 458 the caption. ImportaFileDat uses the
            ' same caption 458 for its overwrite question, so changing that message changes both
            ' boxes.
            MessageBox.Show(MsgLoader.GetMsg(2429), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Messages 2001 to 2006 are each sent by exactly one handler: 2001 here, 2002 to 2004 by the
    ''' three import buttons below, and 2005 and 2006 by RibbonButtonEditTipoLinea and
    ''' RibbonButtonEditCampit.
    ''' </summary>
    Private Sub RibbonButtonExpBMP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExpBMP.Click
        InviaComando(MsgLoader.GetMsg(2001), True)
    End Sub

    ''' <summary>
    ''' The button only chooses message 2002. Whatever happens after the click is left to the
    ''' command InviaComando dispatches for that id.
    ''' </summary>
    Private Sub RibbonButtonImpGIS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImpGIS.Click
        InviaComando(MsgLoader.GetMsg(2002), True)
    End Sub

    ''' <summary>
    ''' Message 2003 is sent only here. Like the other import buttons, this handler reads no
    ''' document state before it sends.
    ''' </summary>
    Private Sub RibbonButtonImpShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImpShape.Click
        InviaComando(MsgLoader.GetMsg(2003), True)
    End Sub

    ''' <summary>
    ''' Message 2004 closes the run of import ids that starts with 2002. Each import button in the
    ''' run sends its own id.
    ''' </summary>
    Private Sub RibbonButtonImpCXF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImpCXF.Click
        InviaComando(MsgLoader.GetMsg(2004), True)
    End Sub

    ''' <summary>
    ''' Message 2005 is sent only from this handler.
    ''' </summary>
    Private Sub RibbonButtonEditTipoLinea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonEditTipoLinea.Click
        InviaComando(MsgLoader.GetMsg(2005), True)
    End Sub

    ''' <summary>
    ''' Message 2006 is sent only from this handler. It is the last of the 2001–2006 run described
    ''' above.
    ''' </summary>
    Private Sub RibbonButtonEditCampit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonEditCampit.Click
        InviaComando(MsgLoader.GetMsg(2006), True)
    End Sub

    Private Sub RibbonButtonEditSimbPto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonEditSimbPto.Click
        ' Message 2007 is also sent by RibbonButtonEditSimb.
        InviaComando(MsgLoader.GetMsg(2007), True)
    End Sub

#Region " Barra Impostazione Documento "
    ''' <summary>
    ''' Message 2008 is used by this handler alone. The other button in this region,
    ''' RibbonButtonStileQuote, sends the shared message 10.
    ''' </summary>
    Private Sub RibbonButtonStileStampa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonStileStampa.Click
        InviaComando(MsgLoader.GetMsg(2008), True)
    End Sub
    Private Sub RibbonButtonStileQuote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonStileQuote.Click
        ' Message 10 is also sent by RibbonButtonPropQuotatura.
        InviaComando(MsgLoader.GetMsg(10), True)
    End Sub
#End Region

    Private Sub RibbonButtonNewLib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNewLib.Click
        ' This sends message 1083, the same command as RibbonButtonImpASCII.
        InviaComando(MsgLoader.GetMsg(1083), True)
    End Sub

    Private Sub RibbonButtonImpPregeo1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImpPregeo1.Click
    End Sub

    Private Sub RibbonButtonInsMappaWWW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonInsMappaWWW.Click
        ' This sends message 1084, the same command as RibbonButtonMappaWWW.
        InviaComando(MsgLoader.GetMsg(1084), True)
    End Sub

    ''' <summary>
    ''' No other control in this file sends message 1085. It lies between the ids shared by the
    ''' web-map buttons (1084) and the DXF import buttons (1086).
    ''' </summary>
    Private Sub RibbonButtonToAutoCAD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonToAutoCAD.Click
        InviaComando(MsgLoader.GetMsg(1085), True)
    End Sub

    Private Sub RibbonButtonDXFIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDXFIn.Click
        ' This sends message 1086, the same command as RibbonButtonImpDXF.
        InviaComando(MsgLoader.GetMsg(1086), True)
    End Sub

    Private Sub RibbonButtonDxfOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDxfOut.Click
        ' This sends message 1087, the same command as RibbonButtonExpDXF.
        InviaComando(MsgLoader.GetMsg(1087), True)
    End Sub

    Private Sub RibbonButtonStampa1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonStampa1.Click
        ' This sends message 9, the same command as RibbonButtonStampa.
        InviaComando(MsgLoader.GetMsg(9), True)

    End Sub

    ''' <summary>
    ''' The zoom controls from here to RibbonButtonZoomPan each send their own id between 1088 and
    ''' 1095. None of these ids is shared with any other handler.
    ''' </summary>
    Private Sub RibbonButtonZoomLim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonZoomLim.Click
        InviaComando(MsgLoader.GetMsg(1088), True)
    End Sub

    ''' <summary>
    ''' Message 1089 is sent only here. As with every zoom button, the handler reads no view state
    ''' before it sends.
    ''' </summary>
    Private Sub RibbonButtonZoomFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonZoomFin.Click
        InviaComando(MsgLoader.GetMsg(1089), True)
    End Sub

    ''' <summary>
    ''' Message 1090 is sent only by this handler.
    ''' </summary>
    Private Sub RibbonButtonZoomPto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonZoomPto.Click
        InviaComando(MsgLoader.GetMsg(1090), True)
    End Sub

    ''' <summary>
    ''' Message 1091 is sent only by this handler.
    ''' </summary>
    Private Sub RibbonButtonVistaFinZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonVistaFinZoom.Click
        InviaComando(MsgLoader.GetMsg(1091), True)
    End Sub

    ''' <summary>
    ''' RibbonButtonZoomPiu sends 1092, and its counterpart RibbonButtonZoomMeno sends 1094. The two
    ''' ids are not consecutive.
    ''' </summary>
    Private Sub RibbonButtonZoomPiu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonZoomPiu.Click
        InviaComando(MsgLoader.GetMsg(1092), True)
    End Sub

    Private Sub RibbonButtonZoomMeno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonZoomMeno.Click
        InviaComando(MsgLoader.GetMsg(1094), True)
    End Sub

    ''' <summary>
    ''' Message 1095 is the last id of the zoom run and is sent only from this handler.
    ''' </summary>
    Private Sub RibbonButtonZoomPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonZoomPan.Click
        InviaComando(MsgLoader.GetMsg(1095), True)
    End Sub

    ''' <summary>
    ''' Copy and paste use the low ids 11 and 12. Each is sent only from its own handler, so the two
    ''' ribbon buttons are the only routes to them here.
    ''' </summary>
    Private Sub RibbonButtonCopia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCopia.Click
        InviaComando(MsgLoader.GetMsg(11), True)
    End Sub

    Private Sub RibbonButtonIncolla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonIncolla.Click
        InviaComando(MsgLoader.GetMsg(12), True)
    End Sub

    ''' <summary>
    ''' Message 1096 is sent only by this handler. The layer buttons that follow use a separate,
    ''' lower run of ids.
    ''' </summary>
    Private Sub RibbonButtonGestLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonGestLayer.Click
        InviaComando(MsgLoader.GetMsg(1096), True)
    End Sub

    ''' <summary>
    ''' The layer buttons from here to RibbonButtonLayerSblTutti send the consecutive ids 16 to 22,
    ''' one for each button in file order.
    ''' </summary>
    Private Sub RibbonButtonLayerDaEnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerDaEnt.Click
        InviaComando(MsgLoader.GetMsg(16), True)
    End Sub

    Private Sub RibbonButtonLayerSpostaSu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerSpostaSu.Click
        InviaComando(MsgLoader.GetMsg(17), True)
    End Sub

    Private Sub RibbonButtonLayerIsola_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerIsola.Click
        InviaComando(MsgLoader.GetMsg(18), True)
    End Sub

    ''' <summary>
    ''' Message 19 sits in the middle of the 16–22 layer run and is sent only here.
    ''' </summary>
    Private Sub RibbonButtonLayerSpegni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerSpegni.Click
        InviaComando(MsgLoader.GetMsg(19), True)
    End Sub

    Private Sub RibbonButtonLayerBlocca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerBlocca.Click
        InviaComando(MsgLoader.GetMsg(20), True)
    End Sub

    Private Sub RibbonButtonLayerOnTutti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerOnTutti.Click
        InviaComando(MsgLoader.GetMsg(21), True)
    End Sub
    ''' <summary>
    ''' Message 22 ends the layer run. No other handler in the file sends it.
    ''' </summary>
    Private Sub RibbonButtonLayerSblTutti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLayerSblTutti.Click
        InviaComando(MsgLoader.GetMsg(22), True)
    End Sub

    ''' <summary>
    ''' The drawing buttons from here to RibbonButtonDisPto send the consecutive ids 23 to 31, one
    ''' for each button in file order.
    ''' </summary>
    Private Sub RibbonButtonDisCerch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisCerch.Click
        InviaComando(MsgLoader.GetMsg(23), True)
    End Sub

    Private Sub RibbonButtonDisLinea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisLinea.Click
        InviaComando(MsgLoader.GetMsg(24), True)
    End Sub

    Private Sub RibbonButtonDisPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisPoli.Click
        InviaComando(MsgLoader.GetMsg(25), True)
    End Sub

    Private Sub RibbonButtonDisArco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisArco.Click
        InviaComando(MsgLoader.GetMsg(26), True)
    End Sub

    Private Sub RibbonButtonDisRett_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisRett.Click
        InviaComando(MsgLoader.GetMsg(27), True)
    End Sub

    Private Sub RibbonButtonDisEllisse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisEllisse.Click
        InviaComando(MsgLoader.GetMsg(28), True)
    End Sub

    ''' <summary>
    ''' Message 29 belongs to the 23–31 drawing run and is sent only from this handler.
    ''' </summary>
    Private Sub RibbonButtonDisFaccia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisFaccia.Click
        InviaComando(MsgLoader.GetMsg(29), True)
    End Sub

    Private Sub RibbonButtonDisCampit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisCampit.Click
        InviaComando(MsgLoader.GetMsg(30), True)
    End Sub

    ''' <summary>
    ''' Message 31 ends the 23–31 drawing run.
    ''' </summary>
    Private Sub RibbonButtonDisPto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisPto.Click
        InviaComando(MsgLoader.GetMsg(31), True)
    End Sub

    ''' <summary>
    ''' The next three drawing buttons use the higher ids 1099, 1100 and 1101, each sent only once
    ''' in the file.
    ''' </summary>
    Private Sub RibbonButtonDisPoligono_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisPoligono.Click
        InviaComando(MsgLoader.GetMsg(1099), True)
    End Sub

    Private Sub RibbonButtonDisBarb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisBarb.Click
        InviaComando(MsgLoader.GetMsg(1100), True)
    End Sub

    Private Sub RibbonButtonDisTXTmulti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisTXTmulti.Click
        InviaComando(MsgLoader.GetMsg(1101), True)
    End Sub

    ''' <summary>
    ''' RibbonButtonDisTXTdin sends 492, well outside the 1099–1101 ids of its neighbours, so it
    ''' does not follow their numbering.
    ''' </summary>
    Private Sub RibbonButtonDisTXTdin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDisTXTdin.Click
        InviaComando(MsgLoader.GetMsg(492), True)
    End Sub

    ''' <summary>
    ''' The edit buttons from here to RibbonButtonCADSepara send the ids 1104 to 1118 in file order,
    ''' one each. The exception is RibbonButtonCADOffset, which takes no id from that run.
    ''' </summary>
    Private Sub RibbonButtonCanc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCanc.Click
        InviaComando(MsgLoader.GetMsg(1104), True)
    End Sub

    Private Sub RibbonButtonCADSposta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADSposta.Click
        InviaComando(MsgLoader.GetMsg(1105), True)
    End Sub

    Private Sub RibbonButtonCADCopia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADCopia.Click
        InviaComando(MsgLoader.GetMsg(1106), True)
    End Sub

    ''' <summary>
    ''' Message 1107 belongs to the 1104–1118 edit run and is sent only here.
    ''' </summary>
    Private Sub RibbonButtonCADRuota_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADRuota.Click
        InviaComando(MsgLoader.GetMsg(1107), True)
    End Sub

    Private Sub RibbonButtonCADspecchio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADspecchio.Click
        InviaComando(MsgLoader.GetMsg(1108), True)
    End Sub

    Private Sub RibbonButtonCADscala_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADscala.Click
        InviaComando(MsgLoader.GetMsg(1109), True)
    End Sub

    Private Sub RibbonButtonCADallinea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADallinea.Click
        InviaComando(MsgLoader.GetMsg(1110), True)
    End Sub

    Private Sub RibbonButtonCADRacc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADRacc.Click
        InviaComando(MsgLoader.GetMsg(1111), True)
    End Sub

    Private Sub RibbonButtonCADCima_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADCima.Click
        InviaComando(MsgLoader.GetMsg(1112), True)
    End Sub

    ''' <summary>
    ''' RibbonButtonCADOffset sends 803. That is not in the 1104–1118 run, so RibbonButtonCADTaglia
    ''' below continues the run with 1113.
    ''' </summary>
    Private Sub RibbonButtonCADOffset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADOffset.Click
        InviaComando(MsgLoader.GetMsg(803), True)
    End Sub

    Private Sub RibbonButtonCADTaglia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADTaglia.Click
        InviaComando(MsgLoader.GetMsg(1113), True)
    End Sub

    Private Sub RibbonButtonCADEstendi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADEstendi.Click
        InviaComando(MsgLoader.GetMsg(1114), True)
    End Sub

    Private Sub RibbonButtonCADSpezza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADSpezza.Click
        InviaComando(MsgLoader.GetMsg(1115), True)
    End Sub

    Private Sub RibbonButtonCADEsplodi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADEsplodi.Click
        InviaComando(MsgLoader.GetMsg(1116), True)
    End Sub

    Private Sub RibbonButtonCADRaggrupa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADRaggrupa.Click
        InviaComando(MsgLoader.GetMsg(1117), True)
    End Sub

    ''' <summary>
    ''' Message 1118 ends the edit run and is sent only from this handler.
    ''' </summary>
    Private Sub RibbonButtonCADSepara_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADSepara.Click
        InviaComando(MsgLoader.GetMsg(1118), True)
    End Sub

    ''' <summary>
    ''' The circle and arc buttons from here to RibbonButtonArcoInFi send 1098, 1232, 1233, 1237 and
    ''' 1239. Each id is used once in the file.
    ''' </summary>
    Private Sub RibbonButtonCerch3P_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCerch3P.Click
        InviaComando(MsgLoader.GetMsg(1098), True)
    End Sub

    Private Sub RibbonButtonCerch2P_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCerch2P.Click
        InviaComando(MsgLoader.GetMsg(1232), True)
    End Sub

    Private Sub RibbonButtonCerchTTR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCerchTTR.Click
        InviaComando(MsgLoader.GetMsg(1233), True)
    End Sub

    ''' <summary>
    ''' Message 1237 is sent only by this handler. RibbonButtonArcoInFi below uses 1239.
    ''' </summary>
    Private Sub RibbonButtonArcoCeRa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonArcoCeRa.Click
        InviaComando(MsgLoader.GetMsg(1237), True)
    End Sub

    Private Sub RibbonButtonArcoInFi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonArcoInFi.Click
        InviaComando(MsgLoader.GetMsg(1239), True)
    End Sub

    ''' <summary>
    ''' Message 1102 is sent only here. The two block buttons that follow use 8 and 1103.
    ''' </summary>
    Private Sub RibbonButtonCreaSerie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCreaSerie.Click
        InviaComando(MsgLoader.GetMsg(1102), True)
    End Sub

    ''' <summary>
    ''' Message 8 is a low id, sent only by this handler.
    ''' </summary>
    Private Sub RibbonButtonImpBlocco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonImpBlocco.Click
        InviaComando(MsgLoader.GetMsg(8), True)
    End Sub

    ''' <summary>
    ''' Message 1103 is sent only from this handler.
    ''' </summary>
    Private Sub RibbonButtonCreaBlocco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCreaBlocco.Click
        InviaComando(MsgLoader.GetMsg(1103), True)
    End Sub

    ''' <summary>
    ''' The property buttons use 1119 and 1120, and the order buttons use 1174 and 1176. Each id is
    ''' sent once in the file.
    ''' </summary>
    Private Sub RibbonButtonCADProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADProp.Click
        InviaComando(MsgLoader.GetMsg(1119), True)
    End Sub

    Private Sub RibbonButtonCopiaProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCopiaProp.Click
        InviaComando(MsgLoader.GetMsg(1120), True)
    End Sub

    ''' <summary>
    ''' Message 1174 is sent only here. RibbonButtonSecondoPiano uses 1176.
    ''' </summary>
    Private Sub RibbonButtonPrimoPiano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPrimoPiano.Click
        InviaComando(MsgLoader.GetMsg(1174), True)
    End Sub

    Private Sub RibbonButtonSecondoPiano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSecondoPiano.Click
        InviaComando(MsgLoader.GetMsg(1176), True)
    End Sub

    ''' <summary>
    ''' The polyline buttons from here to RibbonButtonPoliInquota send 1189, 1192, 1199, 1195, 1204,
    ''' 2009, 1197, 1203 and 1206. The ids are not in file order, and each is used once.
    ''' </summary>
    Private Sub RibbonButtonInsVertPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonInsVertPoli.Click
        InviaComando(MsgLoader.GetMsg(1189), True)
    End Sub

    Private Sub RibbonButtonRimVertPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRimVertPoli.Click
        InviaComando(MsgLoader.GetMsg(1192), True)
    End Sub

    Private Sub RibbonButtonRaccVPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRaccVPoli.Click
        InviaComando(MsgLoader.GetMsg(1199), True)
    End Sub

    ''' <summary>
    ''' Visual Basic names are not case-sensitive, so RibbonButtonUniLInee_Click and the control
    ''' RibbonButtonUniLinee match. Either way, the Handles clause alone makes the connection.
    ''' </summary>
    Private Sub RibbonButtonUniLInee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonUniLinee.Click
        InviaComando(MsgLoader.GetMsg(1195), True)
    End Sub

    Private Sub RibbonButtonUnisciPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonUnisciPoli.Click
        InviaComando(MsgLoader.GetMsg(1204), True)
    End Sub

    ''' <summary>
    ''' Message 2009 is sent only from this handler. It falls outside the 11xx–12xx ids of the other
    ''' polyline buttons.
    ''' </summary>
    Private Sub RibbonButtonPerimetra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPerimetra.Click
        InviaComando(MsgLoader.GetMsg(2009), True)
    End Sub

    Private Sub RibbonButtonPoliVinc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPoliVinc.Click
        InviaComando(MsgLoader.GetMsg(1197), True)
    End Sub

    Private Sub RibbonButtonOrtoPoli_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonOrtoPoli.Click
        InviaComando(MsgLoader.GetMsg(1203), True)
    End Sub

    ''' <summary>
    ''' As with RibbonButtonUniLinee, the Handles clause names RibbonButtonPoliInQuota with
    ''' different capitals than the method name. Visual Basic does not care about case, so the click
    ''' still arrives here.
    ''' </summary>
    Private Sub RibbonButtonPoliInquota_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPoliInQuota.Click
        InviaComando(MsgLoader.GetMsg(1206), True)
    End Sub

    ''' <summary>
    ''' The measuring buttons from here to RibbonButtonListEnt send the consecutive ids 1121 to
    ''' 1126, one for each button in file order.
    ''' </summary>
    Private Sub RibbonButtonMisCoord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMisCoord.Click
        InviaComando(MsgLoader.GetMsg(1121), True)
    End Sub

    Private Sub RibbonButtonMisDist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMisDist.Click
        InviaComando(MsgLoader.GetMsg(1122), True)
    End Sub

    Private Sub RibbonButtonMisAng_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMisAng.Click
        InviaComando(MsgLoader.GetMsg(1123), True)
    End Sub

    ''' <summary>
    ''' Message 1124 belongs to the 1121–1126 run and is sent only here.
    ''' </summary>
    Private Sub RibbonButtonMisArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMisArea.Click
        InviaComando(MsgLoader.GetMsg(1124), True)
    End Sub

    Private Sub RibbonButtonMisVol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMisVol.Click
        InviaComando(MsgLoader.GetMsg(1125), True)
    End Sub

    ''' <summary>
    ''' Message 1126 ends the 1121–1126 run.
    ''' </summary>
    Private Sub RibbonButtonListEnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonListEnt.Click
        InviaComando(MsgLoader.GetMsg(1126), True)
    End Sub

    Private Sub RibbonButtonPropQuotatura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPropQuotatura.Click
        ' This sends message 10, the same command as RibbonButtonStileQuote.
        InviaComando(MsgLoader.GetMsg(10), True)
    End Sub

    ''' <summary>
    ''' The dimension buttons from here to RibbonButtonQtCurve send 1127, 1128, 1129, 1212, 1131 and
    ''' 1130. Each id is used once, and the last two appear in reverse order.
    ''' </summary>
    Private Sub RibbonButtonQTOrizz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonQTOrizz.Click
        InviaComando(MsgLoader.GetMsg(1127), True)
    End Sub

    Private Sub RibbonButtonQTVert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonQTVert.Click
        InviaComando(MsgLoader.GetMsg(1128), True)
    End Sub

    Private Sub RibbonButtonQtSelvabex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonQtSelvabex.Click
        InviaComando(MsgLoader.GetMsg(1129), True)
    End Sub

    ''' <summary>
    ''' RibbonButtonQtPianoCAD sends 1212 rather than 1130, so the ids of this group are not
    ''' consecutive.
    ''' </summary>
    Private Sub RibbonButtonQtPianoCAD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonQtPianoCAD.Click
        InviaComando(MsgLoader.GetMsg(1212), True)
    End Sub

    Private Sub RibbonButtonQtAgg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonQtAgg.Click
        InviaComando(MsgLoader.GetMsg(1131), True)
    End Sub

    ''' <summary>
    ''' The doubled _Click in the method name has no effect. The Handles clause alone ties this
    ''' method to RibbonButtonQtCurve.Click.
    ''' </summary>
    Private Sub RibbonButtonQtCurve_Click_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonQtCurve.Click
        InviaComando(MsgLoader.GetMsg(1130), True)
    End Sub

    ''' <summary>
    ''' The survey-point buttons from here to RibbonButtonTabPtiTopo send 1246, 1248, 1258, 1249,
    ''' 401, 1256, 1250, 1252 and 1385. Each id is used once in the file.
    ''' </summary>
    Private Sub RibbonButtonNewPtoTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNewPtoTopo.Click
        InviaComando(MsgLoader.GetMsg(1246), True)
    End Sub

    Private Sub RibbonButtonPropPtiTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPropPtiTopo.Click
        InviaComando(MsgLoader.GetMsg(1248), True)
    End Sub

    Private Sub RibbonButtonPtiCaratt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPtiCaratt.Click
        InviaComando(MsgLoader.GetMsg(1258), True)
    End Sub
    ''' <summary>
    ''' Message 1249 is sent only by this handler.
    ''' </summary>
    Private Sub RibbonButtonOffSetTxtTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonOffSetTxtTopo.Click
        InviaComando(MsgLoader.GetMsg(1249), True)
    End Sub

    ''' <summary>
    ''' RibbonButtonRinPti sends 401, far from the 1246–1258 ids of the survey-point buttons around
    ''' it.
    ''' </summary>
    Private Sub RibbonButtonRinPti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonRinPti.Click
        InviaComando(MsgLoader.GetMsg(401), True)
    End Sub

    Private Sub RibbonButtonPropByTxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPropByTxt.Click
        InviaComando(MsgLoader.GetMsg(1256), True)
    End Sub

    ''' <summary>
    ''' Message 1250 is sent only from this handler. RibbonButtonAssImg below uses 1252.
    ''' </summary>
    Private Sub RibbonButtonAssBlocco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonAssBlocco.Click
        InviaComando(MsgLoader.GetMsg(1250), True)
    End Sub

    Private Sub RibbonButtonAssImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonAssImg.Click
        InviaComando(MsgLoader.GetMsg(1252), True)
    End Sub

    ''' <summary>
    ''' Message 1385 is sent only here. It ends the survey-point group before the shared symbol
    ''' editor id 2007.
    ''' </summary>
    Private Sub RibbonButtonTabPtiTopo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonTabPtiTopo.Click
        InviaComando(MsgLoader.GetMsg(1385), True)
    End Sub

    Private Sub RibbonButtonEditSimb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonEditSimb.Click
        ' This sends message 2007, the same command as RibbonButtonEditSimbPto.
        InviaComando(MsgLoader.GetMsg(2007), True)
    End Sub


    ''' <summary>
    ''' The seven handlers from here to RibbonButtonElabCodeP send the ids 2010 to 2016 in file
    ''' order, one each.
    ''' </summary>
    Private Sub RibbonButtonTrasfCoord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        InviaComando(MsgLoader.GetMsg(2010), True)
    End Sub

    ''' <summary>
    ''' Message 2011 is sent only by this handler.
    ''' </summary>
    Private Sub RibbonButtonTrasFacc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        InviaComando(MsgLoader.GetMsg(2011), True)
    End Sub

    ''' <summary>
    ''' Message 2012 is sent only by this handler.
    ''' </summary>
    Private Sub RibbonButtonConvCoord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InviaComando(MsgLoader.GetMsg(2012), True)
    End Sub

    ''' <summary>
    ''' Message 2013 is sent only by this handler.
    ''' </summary>
    Private Sub RibbonButtonDefPolig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InviaComando(MsgLoader.GetMsg(2013), True)
    End Sub

    ''' <summary>
    ''' Message 2014 is sent only by this handler.
    ''' </summary>
    Private Sub RibbonButtonCompRig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InviaComando(MsgLoader.GetMsg(2014), True)
    End Sub

    ''' <summary>
    ''' Message 2015 is sent only here. RibbonButtonElabCodeP below sends the next id, 2016.
    ''' </summary>
    Private Sub RibbonButtonGestoCodeP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InviaComando(MsgLoader.GetMsg(2015), True)
    End Sub


    Private Sub RibbonButtonElabCodeP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InviaComando(MsgLoader.GetMsg(2016), True)
    End Sub


    ''' <summary>
    ''' Message 1254 is sent only by this handler. It sits apart from the 2010–2016 run above it.
    ''' </summary>
    Private Sub RibbonButtonCaposaldo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        InviaComando(MsgLoader.GetMsg(1254), True)
    End Sub

    ''' <summary>
    ''' The calculation buttons from here to RibbonButtonCOGO_IntPend use two consecutive runs: 1306
    ''' to 1310, then 1345 to 1349, one id for each button in file order.
    ''' </summary>
    Private Sub RibbonButtonCOGO_Medio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_Medio.Click
        InviaComando(MsgLoader.GetMsg(1306), True)
    End Sub

    Private Sub RibbonButtonCOGO_Inter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_Inter.Click
        InviaComando(MsgLoader.GetMsg(1307), True)
    End Sub

    Private Sub RibbonButtonCOGO_Proiez_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_Proiez.Click
        InviaComando(MsgLoader.GetMsg(1308), True)
    End Sub

    Private Sub RibbonButtonCOGO_4rett_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_4rett.Click
        InviaComando(MsgLoader.GetMsg(1309), True)
    End Sub

    ''' <summary>
    ''' Message 1310 ends the first run. RibbonButtonCOGO_Squadro below starts the second run at
    ''' 1345.
    ''' </summary>
    Private Sub RibbonButtonCOGO_prolung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_prolung.Click
        InviaComando(MsgLoader.GetMsg(1310), True)
    End Sub

    Private Sub RibbonButtonCOGO_Squadro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_Squadro.Click
        InviaComando(MsgLoader.GetMsg(1345), True)
    End Sub

    Private Sub RibbonButtonCOGO_Irraggiam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_Irraggiam.Click
        InviaComando(MsgLoader.GetMsg(1346), True)
    End Sub

    Private Sub RibbonButtonCOGO_SvilArc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_SvilArc.Click
        InviaComando(MsgLoader.GetMsg(1347), True)
    End Sub

    Private Sub RibbonButtonCOGO_PicchCurva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_PicchCurva.Click
        InviaComando(MsgLoader.GetMsg(1348), True)
    End Sub

    ''' <summary>
    ''' Message 1349 ends the second run and is sent only from this handler.
    ''' </summary>
    Private Sub RibbonButtonCOGO_IntPend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCOGO_IntPend.Click
        InviaComando(MsgLoader.GetMsg(1349), True)
    End Sub
    ''' <summary>
    ''' The boundary commands are passed as literal text rather than through MsgLoader, so their
    ''' command names do not change with the loaded messages.
    ''' </summary>
    Private Sub RibbonButtonContNC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContNC.Click
        InviaComando("contornonc", True)
    End Sub

    ''' <summary>
    ''' Each boundary button sends a distinct literal. A typing error in one of these strings
    ''' affects only that button.
    ''' </summary>
    Private Sub RibbonButtonContRC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContRC.Click
        InviaComando("contornorc", True)
    End Sub

    Private Sub RibbonButtonContVC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContVC.Click
        InviaComando("contornovc", True)
    End Sub

    Private Sub RibbonButtonContNT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContNT.Click
        InviaComando("contornont", True)
    End Sub

    Private Sub RibbonButtonContRT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContRT.Click
        InviaComando("contornort", True)
    End Sub

    Private Sub RibbonButtonContVT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContVT.Click
        InviaComando("contornovt", True)

    End Sub

    ''' <summary>
    ''' These texts are compared nowhere in this file. The exact spelling, including case, is
    ''' whatever InviaComando receives.
    ''' </summary>
    Private Sub RibbonButtonContNP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContNP.Click
        InviaComando("contornonp", True)
    End Sub

    Private Sub RibbonButtonContRP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContRP.Click
        InviaComando("contornorp", True)
    End Sub

    Private Sub RibbonButtonContVP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContVP.Click
        InviaComando("contornovp", True)
    End Sub

    Private Sub RibbonButtonContPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContPart.Click
        InviaComando("contornopart", True)
    End Sub

    Private Sub RibbonButtonContFabb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContFabb.Click
        InviaComando("contornofabb", True)
    End Sub

    ''' <summary>
    ''' The command text is "contornocorte", although the control is named ContAI. InviaComando
    ''' receives only this text, so the control name plays no part in which command runs.
    ''' </summary>
    Private Sub RibbonButtonContAI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContAI.Click
        InviaComando("contornocorte", True)
    End Sub

    ''' <summary>
    ''' "contornostrad" and "contornoh2o" are the last per-kind boundary literals, each sent by one
    ''' button only.
    ''' </summary>
    Private Sub RibbonButtonContStrad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContStrad.Click
        InviaComando("contornostrad", True)
    End Sub

    Private Sub RibbonButtonContH2O_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonContH2O.Click
        InviaComando("contornoh2o", True)
    End Sub

    Private Sub RibbonButtonDTMVinc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDTMVinc.Click
        ' Message 2479 is also sent by RibbonButtonDTMVinc1.
        InviaComando(MsgLoader.GetMsg(2479), True)
    End Sub

    Private Sub RibbonButtonDTMEscl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDTMEscl.Click
        ' Message 2502 is also sent by RibbonButtonDTMEscl1.
        InviaComando(MsgLoader.GetMsg(2502), True)
    End Sub

    ''' <summary>
    ''' From here on, the literals change form: "contornoprop" and "contornocanc", then shorter
    ''' texts beginning with "cont" for the remaining boundary buttons.
    ''' </summary>
    Private Sub RibbonButtonPropCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPropCont.Click
        InviaComando("contornoprop", True)
    End Sub


    Private Sub RibbonButtonCancCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCancCont.Click
        InviaComando("contornocanc", True)
    End Sub

    ''' <summary>
    ''' The point and segment boundary commands use the literals "continspto", "contelimpto",
    ''' "contaggpti", "contmodtr" and "contdiv", each sent by one button only.
    ''' </summary>
    Private Sub RibbonButtonInserPtoCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonInserPtoCont.Click
        InviaComando("continspto", True)
    End Sub

    Private Sub RibbonButtonElimPtoCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonElimPtoCont.Click
        InviaComando("contelimpto", True)
    End Sub

    Private Sub RibbonButtonAggSeriePtiCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonAggSeriePtiCont.Click

        InviaComando("contaggpti", True)
    End Sub

    ''' <summary>
    ''' Like the other boundary literals, "contmodtr" does not pass through MsgLoader, so no message
    ''' file can change it.
    ''' </summary>
    Private Sub RibbonButtonModTrattoCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonModTrattoCont.Click
        InviaComando("contmodtr", True)
    End Sub

    Private Sub RibbonButtonDividiCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDividiCont.Click
        InviaComando("contdiv", True)
    End Sub

    ''' <summary>
    ''' Message 1284 is sent only from this button. The constraint and exclusion ids 2479 and 2502
    ''' can each be reached from two buttons.
    ''' </summary>
    Private Sub RibbonButtonElabDTM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonElabDTM.Click
        InviaComando(MsgLoader.GetMsg(1284), True)
    End Sub

    Private Sub RibbonButtonDTMVinc1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDTMVinc1.Click
        ' This sends message 2479, the same command as RibbonButtonDTMVinc.
        InviaComando(MsgLoader.GetMsg(2479), True)
    End Sub

    Private Sub RibbonButtonDTMEscl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDTMEscl1.Click
        ' This sends message 2502, the same command as RibbonButtonDTMEscl.
        InviaComando(MsgLoader.GetMsg(2502), True)
    End Sub

    ''' <summary>
    ''' Message 1286 is sent only from this button, the last handler in the file.
    ''' </summary>
    Private Sub RibbonButtonDTMInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDTMInvert.Click
        InviaComando(MsgLoader.GetMsg(1286), True)
    End Sub

#End Region

End Class
