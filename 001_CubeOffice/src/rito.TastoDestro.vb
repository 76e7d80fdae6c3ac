' Handles right-clicks during interactive commands, plus the toolbar and menu handlers for the 3D
' view, layers and object snaps. TastoDestroMouse reads the shared command state: VarCmdP is the
' active command name and VarCmdS its current step. From these it either opens a context menu or
' resends the default option VarCmdOpDef through InviaComando, also echoing it in RigaComando. The
' 3D buttons keep mutually exclusive Checked states, and the view presets set AngOriz and AngVert;
' both redraw through RigeneraGrafica(False). The layer and snap handlers send fixed message-table
' commands, or copy each button's state into the Osnap array before calling
' AttivaDisattivaSnapOggetto.
Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Picks the right-click action from VarCmdP and VarCmdS alone and never reads the mouse
    ''' arguments. Popups open at the screen cursor position.
    ''' </summary>
    Private Sub TastoDestroMouse(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' The Case labels mix message-table texts from MsgLoader.GetMsg with literal command
        ' names, and the first matching Case wins. A command that matches no label gets no
        ' right-click action.
        Select Case VarCmdP
            ' When no command is active, the selection menu opens as a normal context menu, with
            ' Properties available and Confirm Selection greyed out.
            Case ""
                ConfermaSelezioneToolStripMenuItem.Enabled = False
                ProprietaToolStripMenuItem.Enabled = True
                PopMenuSelez.Show(Cursor.Position.X, Cursor.Position.Y)

            ' For this large group, step 1 is an object-selection step, so right-click offers to
            ' confirm the selection and disables Properties. Steps other than 1, 4 and 5 do
            ' nothing here.
            Case MsgLoader.GetMsg(1104), MsgLoader.GetMsg(1105), MsgLoader.GetMsg(1106), MsgLoader.GetMsg(1107), MsgLoader.GetMsg(1108), MsgLoader.GetMsg(1182), MsgLoader.GetMsg(1117), MsgLoader.GetMsg(1109), MsgLoader.GetMsg(1119), MsgLoader.GetMsg(17), MsgLoader.GetMsg(19), MsgLoader.GetMsg(18), MsgLoader.GetMsg(20), MsgLoader.GetMsg(11), MsgLoader.GetMsg(1118), MsgLoader.GetMsg(1110), MsgLoader.GetMsg(1174), MsgLoader.GetMsg(1176), MsgLoader.GetMsg(1248), MsgLoader.GetMsg(1103), MsgLoader.GetMsg(1125), MsgLoader.GetMsg(1116), MsgLoader.GetMsg(1126), MsgLoader.GetMsg(1249), MsgLoader.GetMsg(1131), MsgLoader.GetMsg(1250), MsgLoader.GetMsg(1290), MsgLoader.GetMsg(923), MsgLoader.GetMsg(925), "collegaallin", "scollega", "strumout", MsgLoader.GetMsg(1178), MsgLoader.GetMsg(2012), MsgLoader.GetMsg(1197), "nuvgeoref", MsgLoader.GetMsg(1254), "orstaztps", MsgLoader.GetMsg(1256), "demelab", MsgLoader.GetMsg(1085), MsgLoader.GetMsg(1206), MsgLoader.GetMsg(1258), "prgsuplanim", "collxyz", MsgLoader.GetMsg(1102), MsgLoader.GetMsg(1294)
                If VarCmdS = 1 Then
                    ConfermaSelezioneToolStripMenuItem.Enabled = True
                    ProprietaToolStripMenuItem.Enabled = False
                    PopMenuSelez.Show(Cursor.Position.X, Cursor.Position.Y)
                End If

                ' Repeats the default option as if it had been typed. This needs the command to be
                ' "copia", the step to be 4 and a default to exist. Like every right-click resend,
                ' it passes False as the second argument of InviaComando.
                If (VarCmdS = 4) And (VarCmdP = "copia") And (VarCmdOpDef <> "") Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If
                ' For the command GetMsg(1107), the default is resent at step 4 or 5. For example,
                ' at VarCmdS = 5 with VarCmdOpDef set, the default is echoed and sent, while at
                ' step 3 nothing happens.
                If ((VarCmdS = 4) Or (VarCmdS = 5)) And (VarCmdP = MsgLoader.GetMsg(1107)) And (VarCmdOpDef <> "") Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If

            ' Step 1 opens the selection menu. Steps 3 and 7 resend VarCmdOpDef without first
            ' checking whether it holds any text.
            Case MsgLoader.GetMsg(1180)
                If VarCmdS = 1 Then
                    ConfermaSelezioneToolStripMenuItem.Enabled = True
                    ProprietaToolStripMenuItem.Enabled = False
                    PopMenuSelez.Show(Cursor.Position.X, Cursor.Position.Y)
                End If
                If (VarCmdS = 3) Or (VarCmdS = 7) Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If

            ' These two commands select at step 2, not step 1, so the confirm menu appears only
            ' there.
            Case MsgLoader.GetMsg(1114), MsgLoader.GetMsg(1120)
                If VarCmdS = 2 Then
                    ConfermaSelezioneToolStripMenuItem.Enabled = True
                    ProprietaToolStripMenuItem.Enabled = False
                    PopMenuSelez.Show(Cursor.Position.X, Cursor.Position.Y)
                End If

            ' These two commands resend the default at every step, without testing the step or the
            ' default.
            Case MsgLoader.GetMsg(1113), MsgLoader.GetMsg(1115)
                RigaComando.Text = VarCmdOpDef
                InviaComando(VarCmdOpDef, False)

            ' At any step, right-click accepts the default option, but only when one has been set.
            ' An empty VarCmdOpDef leaves the command untouched.
            Case MsgLoader.GetMsg(1235), MsgLoader.GetMsg(1226), MsgLoader.GetMsg(492), MsgLoader.GetMsg(25), MsgLoader.GetMsg(2364), MsgLoader.GetMsg(1124), MsgLoader.GetMsg(1095), "contornocanc", "contornoprop", "contaggpti", "divarea", MsgLoader.GetMsg(2013), "dissez", "dissezmul", "adattalib", "divarecon", MsgLoader.GetMsg(1252), "elimstaz", "monografiapf", "distpfmis", "distpftaf", "misdistsq", "misinterall", MsgLoader.GetMsg(1203), "gpsptinq", "nstaztps", MsgLoader.GetMsg(1204), "disprof", "disprogsez", "dislincostr", MsgLoader.GetMsg(24), "andterrprof", "dtmpp", MsgLoader.GetMsg(1202)
                If VarCmdOpDef <> "" Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If

            ' All three commands resend the default at steps 1 and 2. Only "nuovastaz" also does
            ' it at step 4, so "nuovagps" at step 4 does nothing.
            Case "nuovastaz", "nuovagps", "nuovalivell"
                If (VarCmdS = 1) Or (VarCmdS = 2) Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If

                If (VarCmdP = "nuovastaz") And (VarCmdS = 4) Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If

            ' Step 1 opens the selection menu and step 4 accepts the default option. Other steps
            ' are ignored.
            Case "collegastaz", "collegagps"

                If VarCmdS = 1 Then
                    ConfermaSelezioneToolStripMenuItem.Enabled = True
                    ProprietaToolStripMenuItem.Enabled = False
                    PopMenuSelez.Show(Cursor.Position.X, Cursor.Position.Y)
                End If

                If VarCmdS = 4 Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If

            ' Selection happens at step 1, and any step from 3 to 6 takes the default. Step 2 and
            ' steps above 6 do nothing.
            Case MsgLoader.GetMsg(2010), MsgLoader.GetMsg(2011)
                If VarCmdS = 1 Then
                    ConfermaSelezioneToolStripMenuItem.Enabled = True
                    ProprietaToolStripMenuItem.Enabled = False
                    PopMenuSelez.Show(Cursor.Position.X, Cursor.Position.Y)
                End If
                If (VarCmdS = 3) Or (VarCmdS = 4) Or (VarCmdS = 5) Or (VarCmdS = 6) Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If

            ' These are contour-tracing commands. At step 3 a dedicated menu opens, offering to
            ' undo the last picked point, end the tracing or enter a point sequence.
            Case "contornonc", "contornorc", "contornovc", "contornont", "contornort", "contornovt", "contornonp", "contornorp", "contornovp", "contornopart", "contornofabb", "contornocorte", "contornostrad", "contornoh2o", MsgLoader.GetMsg(2479), MsgLoader.GetMsg(2502)

                If (VarCmdS = 3) Then
                    AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Enabled = True
                    FineTracciamentoContornoToolStripMenuItem.Enabled = True
                    SequenzaPuntiToolStripMenuItem.Enabled = True
                    PopMenuContorni.Show(Cursor.Position.X, Cursor.Position.Y)
                End If

                ' At step 1 these commands take the default option, if one exists.
                If (VarCmdOpDef <> "") And (VarCmdS = 1) Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If

            ' Steps 1 to 4 all resend the default, whether or not it is empty.
            Case "nuovoallin"
                If (VarCmdS = 1) Or (VarCmdS = 2) Or (VarCmdS = 3) Or (VarCmdS = 4) Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If
            ' Steps 2 to 4 resend the default. Step 1 is excluded.
            Case MsgLoader.GetMsg(1246), MsgLoader.GetMsg(401), "ptodasez"
                If (VarCmdS = 2) Or (VarCmdS = 3) Or (VarCmdS = 4) Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If
            ' This needs both a non-empty default and step 2 or 3.
            Case MsgLoader.GetMsg(868), MsgLoader.GetMsg(904), "rasterraddcad", MsgLoader.GetMsg(867)
                If (VarCmdOpDef <> "") And ((VarCmdS = 2) Or (VarCmdS = 3)) Then

                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If
            ' This needs a non-empty default and a step anywhere from 3 to 7.
            Case MsgLoader.GetMsg(1262), "rasterradd"
                If (VarCmdOpDef <> "") And ((VarCmdS = 3) Or (VarCmdS = 4) Or (VarCmdS = 5) Or (VarCmdS = 6) Or (VarCmdS = 7)) Then

                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If
            ' Only step 5 reacts.
            Case "offset3d"
                If VarCmdS = 5 Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If

            ' Only step 1 reacts, by resending the default.
            Case "pregeopv", "pregeopd", "cancpvpd"
                If VarCmdS = 1 Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If

            ' These commands use high step numbers, and only steps 11 and 12 respond to
            ' right-click.
            Case MsgLoader.GetMsg(1306), MsgLoader.GetMsg(1307), MsgLoader.GetMsg(1308), MsgLoader.GetMsg(1309), MsgLoader.GetMsg(1310), MsgLoader.GetMsg(1345), MsgLoader.GetMsg(1346), MsgLoader.GetMsg(1347), MsgLoader.GetMsg(1349)
                If (VarCmdS = 11) Or (VarCmdS = 12) Then
                    RigaComando.Text = VarCmdOpDef
                    InviaComando(VarCmdOpDef, False)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Orbit, dynamic pan and selection form a group of three exclusive modes, and each handler
    ''' checks its own button and clears the other two. No redraw follows, because only the mouse
    ''' interaction mode changes.
    ''' </summary>
    Private Sub btnOrbita3D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOrbita3D.Click
        btnSelezione3D.Checked = False
        btnPanDinamico3D.Checked = False
        btnOrbita3D.Checked = True
    End Sub

    Private Sub btnPanDinamico3D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPanDinamico3D.Click
        btnSelezione3D.Checked = False
        btnPanDinamico3D.Checked = True
        btnOrbita3D.Checked = False
    End Sub

    Private Sub btnSelezione3D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelezione3D.Click
        btnSelezione3D.Checked = True
        btnPanDinamico3D.Checked = False
        btnOrbita3D.Checked = False
    End Sub

    ''' <summary>
    ''' This handler only triggers a redraw and never changes any button's Checked state.
    ''' </summary>
    Private Sub btnGrid3D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGrid3D.Click
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Edges, shading with edges and shading form an exclusive group of render modes. The redraw
    ''' comes after the Checked flags are set.
    ''' </summary>
    Private Sub btnBordo3D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBordo3D.Click
        btnBordo3D.Checked = True
        btnOmbreBordo3D.Checked = False
        btnOmbre3D.Checked = False
        RigeneraGrafica(False)
    End Sub

    Private Sub btnOmbreBordo3D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOmbreBordo3D.Click
        btnBordo3D.Checked = False
        btnOmbreBordo3D.Checked = True
        btnOmbre3D.Checked = False
        RigeneraGrafica(False)
    End Sub

    Private Sub btnOmbre3D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOmbre3D.Click
        btnBordo3D.Checked = False
        btnOmbreBordo3D.Checked = False
        btnOmbre3D.Checked = True
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' The presets place the front view at 0, right at 100, back at 200 and left at 300, four equal
    ''' steps round the horizontal circle. AngVert is 0 for this preset, 200 for the bottom preset
    ''' and 100 for the four side presets.
    ''' </summary>
    Private Sub AltoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AltoToolStripMenuItem.Click
        AngOriz = 0
        AngVert = 0
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' This uses the same horizontal angle as the top preset but the opposite vertical value, 200.
    ''' </summary>
    Private Sub BassoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BassoToolStripMenuItem.Click
        AngOriz = 0
        AngVert = 200
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' All four side presets share AngVert 100 and differ only in AngOriz.
    ''' </summary>
    Private Sub DestraToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestraToolStripMenuItem.Click
        AngOriz = 100
        AngVert = 100
        RigeneraGrafica(False)
    End Sub

    Private Sub SinistraToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SinistraToolStripMenuItem.Click
        AngOriz = 300
        AngVert = 100
        RigeneraGrafica(False)
    End Sub

    Private Sub FronteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FronteToolStripMenuItem.Click
        AngOriz = 0
        AngVert = 100
        RigeneraGrafica(False)
    End Sub

    Private Sub RetroToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetroToolStripMenuItem.Click
        AngOriz = 200
        AngVert = 100
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' The four diagonal presets use AngVert 50, halfway between the top value 0 and the side value
    ''' 100. SO takes AngOriz 250, halfway between the back (200) and left (300) presets.
    ''' </summary>
    Private Sub SOAssonometricoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SOAssonometricoToolStripMenuItem.Click
        AngOriz = 250
        AngVert = 50
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' SE uses 150, midway between the right (100) and back (200) presets.
    ''' </summary>
    Private Sub SEAssonometricoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SEAssonometricoToolStripMenuItem.Click
        AngOriz = 150
        AngVert = 50
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' NE uses 50, midway between the front (0) and right (100) presets.
    ''' </summary>
    Private Sub NEAssonometricoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NEAssonometricoToolStripMenuItem.Click
        AngOriz = 50
        AngVert = 50
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' NO uses 350, midway between the left preset (300) and the front preset once a full turn is
    ''' counted (0 + 400).
    ''' </summary>
    Private Sub NOAssonometricoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NOAssonometricoToolStripMenuItem.Click
        AngOriz = 350
        AngVert = 50
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Layer commands are sent by their message-table name with True as the second argument.
    ''' Right-click resends pass False instead.
    ''' </summary>
    Private Sub btnLayer_Click(sender As Object, e As EventArgs) Handles btnLayer.Click
        InviaComando(MsgLoader.GetMsg(1096), True)
    End Sub

    Private Sub btnOnOff_Click(sender As Object, e As EventArgs) Handles btnOnOff.Click
        InviaComando(MsgLoader.GetMsg(1382), True)
    End Sub

    Private Sub LayerDaEntToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LayerDaEntToolStripMenuItem.Click
        ' GetMsg(16) is not in the right-click case list, so while this command runs, right-click
        ' does nothing.
        InviaComando(MsgLoader.GetMsg(16), True)
    End Sub

    ''' <summary>
    ''' GetMsg(17) through GetMsg(20) appear in the first right-click group. At their step 1,
    ''' right-click therefore opens the confirm-selection menu.
    ''' </summary>
    Private Sub SpostaSuLayerCorrenteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SpostaSuLayerCorrenteToolStripMenuItem.Click
        InviaComando(MsgLoader.GetMsg(17), True)
    End Sub

    Private Sub IsolaILayerToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles IsolaILayerToolStripMenuItem.Click
        InviaComando(MsgLoader.GetMsg(18), True)
    End Sub

    Private Sub SpegniILayerSelezionatiToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SpegniILayerSelezionatiToolStripMenuItem.Click
        InviaComando(MsgLoader.GetMsg(19), True)
    End Sub

    Private Sub BloccaILayerSelezionatiToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BloccaILayerSelezionatiToolStripMenuItem.Click
        InviaComando(MsgLoader.GetMsg(20), True)
    End Sub

    ''' <summary>
    ''' GetMsg(21) and GetMsg(22) match no right-click case.
    ''' </summary>
    Private Sub AttivaTuttiILayerToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AttivaTuttiILayerToolStripMenuItem.Click
        InviaComando(MsgLoader.GetMsg(21), True)
    End Sub

    Private Sub SbloccaTuttiILayerToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SbloccaTuttiILayerToolStripMenuItem.Click
        InviaComando(MsgLoader.GetMsg(22), True)
    End Sub

    ''' <summary>
    ''' Osnap(1) is set to True only when the button is fully Checked, so any other CheckState
    ''' counts as off. The matching menu item is synchronised before AttivaDisattivaSnapOggetto
    ''' runs, so that it sees the updated array.
    ''' </summary>
    Private Sub btnOsnap1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOsnap1.Click
        If btnOsnap1.CheckState = CheckState.Checked Then
            Osnap(1) = True
        Else
            Osnap(1) = False
        End If
        OpOsnap1.Checked = Osnap(1)
        AttivaDisattivaSnapOggetto()
    End Sub

    ''' <summary>
    ''' Modes 2 to 8 follow the same pattern: the button sets the array entry, the array drives the
    ''' OpOsnap item, and the snap state is reapplied last.
    ''' </summary>
    Private Sub BtnOsnap2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap2.Click
        If BtnOsnap2.CheckState = CheckState.Checked Then
            Osnap(2) = True
        Else
            Osnap(2) = False
        End If
        OpOsnap2.Checked = Osnap(2)
        AttivaDisattivaSnapOggetto()
    End Sub

    Private Sub BtnOsnap3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap3.Click
        If BtnOsnap3.CheckState = CheckState.Checked Then
            Osnap(3) = True
        Else
            Osnap(3) = False
        End If
        OpOsnap3.Checked = Osnap(3)
        AttivaDisattivaSnapOggetto()
    End Sub

    Private Sub BtnOsnap4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap4.Click
        If BtnOsnap4.CheckState = CheckState.Checked Then
            Osnap(4) = True
        Else
            Osnap(4) = False
        End If
        OpOsnap4.Checked = Osnap(4)
        AttivaDisattivaSnapOggetto()
    End Sub

    Private Sub BtnOsnap5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap5.Click
        If BtnOsnap5.CheckState = CheckState.Checked Then
            Osnap(5) = True
        Else
            Osnap(5) = False
        End If
        OpOsnap5.Checked = Osnap(5)
        AttivaDisattivaSnapOggetto()
    End Sub

    Private Sub BtnOsnap6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap6.Click
        If BtnOsnap6.CheckState = CheckState.Checked Then
            Osnap(6) = True
        Else
            Osnap(6) = False
        End If
        OpOsnap6.Checked = Osnap(6)
        AttivaDisattivaSnapOggetto()
    End Sub

    Private Sub BtnOsnap7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap7.Click
        If BtnOsnap7.CheckState = CheckState.Checked Then
            Osnap(7) = True
        Else
            Osnap(7) = False
        End If
        OpOsnap7.Checked = Osnap(7)
        AttivaDisattivaSnapOggetto()
    End Sub

    Private Sub BtnOsnap8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap8.Click
        If BtnOsnap8.CheckState = CheckState.Checked Then
            Osnap(8) = True
        Else
            Osnap(8) = False
        End If
        OpOsnap8.Checked = Osnap(8)
        AttivaDisattivaSnapOggetto()
    End Sub

    ''' <summary>
    ''' From mode 9 onward, no OpOsnap menu item is updated here. Only the array entry and the snap
    ''' activation change.
    ''' </summary>
    Private Sub BtnOsnap9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap9.Click
        If BtnOsnap9.CheckState = CheckState.Checked Then
            Osnap(9) = True
        Else
            Osnap(9) = False
        End If
        AttivaDisattivaSnapOggetto()
    End Sub

    Private Sub BtnOsnap10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap10.Click
        If BtnOsnap10.CheckState = CheckState.Checked Then
            Osnap(10) = True
        Else
            Osnap(10) = False
        End If
        AttivaDisattivaSnapOggetto()
    End Sub

    Private Sub BtnOsnap11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap11.Click
        If BtnOsnap11.CheckState = CheckState.Checked Then
            Osnap(11) = True
        Else
            Osnap(11) = False
        End If
        AttivaDisattivaSnapOggetto()
    End Sub

    Private Sub BtnOsnap12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap12.Click
        If BtnOsnap12.CheckState = CheckState.Checked Then
            Osnap(12) = True
        Else
            Osnap(12) = False
        End If
        AttivaDisattivaSnapOggetto()
    End Sub

    ''' <summary>
    ''' Index 13 is the highest snap mode handled in this class, and it follows the same steps as
    ''' modes 9 to 12.
    ''' </summary>
    Private Sub BtnOsnap13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOsnap13.Click
        If BtnOsnap13.CheckState = CheckState.Checked Then
            Osnap(13) = True
        Else
            Osnap(13) = False
        End If

        AttivaDisattivaSnapOggetto()

    End Sub

End Class
