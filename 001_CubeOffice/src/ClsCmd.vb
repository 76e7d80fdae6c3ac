Imports System.IO
Imports AppShared.GlobalColorTable
Imports CubeDoc.Types
Imports CubeDoc

''' <summary>
''' Maps typed commands to the prompt and selection state of the command line. It also names the
''' last undoable action and checks commands against the CAD setup and the active link.
''' </summary>
Public Class ClsCmd

    ''' <summary>
    ''' Turns a typed command into the state the command line waits in. VarCmdP takes the command,
    ''' StriIstruz the prompt, VarCmdOpDef the default option, and TipoSelAttiva the selection mode.
    ''' Returns True when the command is recognised. Every branch that sets CmdTrasp sets it to
    ''' False.
    ''' </summary>
    Public Function EseguiComandoInviato(ByVal StriCmd As String, ByRef VarCmdP As String, ByRef StriIstruz As String, _
                   ByRef VarCmdS As Short, ByRef VarCmdOpDef As String, ByRef CmdTrasp As Boolean, _
                   ByRef TipoSelAttiva As Short, ByRef SiReset As Boolean, ByRef AspettaStringa As Boolean, ByRef NumVC As Integer) As Boolean
        ' The document and its layer and point collections are fetched on every call, even for
        ' unrecognised commands. Only the new-point branch uses them.
        Dim cdoc As CubeDocument = getActiveDocument()
        ' The layer collection serves two lookups in the new-point branch: the colour of a point's
        ' own layer when that point's colour is -1, and the name of the active layer shown in the
        ' dialog. Other branches fetch it but never read it.
        Dim vLayers As CubeLayers = cdoc.GetLayers()
        ' The point collection is read by index from GetCount downward in the new-point branch.
        ' The code treats GetCount as the index of the last point and uses index 0 as the value
        ' where the backward scan stops.
        Dim pti As CubePuntiTopo = cdoc.GetPuntiTopo()
        ' Each Case compares against a MsgLoader text, so command names follow the loaded message
        ' set. Select Case tries the cases in order and calls GetMsg for each one until a case
        ' matches. If two message ids return the same text, the earlier case wins. The literal
        ' names near the end match only when no earlier GetMsg text equals them.
        Select Case StriCmd
            ' Every recognised case stores the typed text itself in VarCmdP, not a fixed internal
            ' name, so later comparisons against VarCmdP must use the same loaded message text.
            ' Among the MsgLoader-matched cases, every branch that sets TipoSelAttiva to 0 also
            ' sets SiReset to True, except the cancelled new-point dialog. Every branch that sets,
            ' or may set, mode 1, 2, 3 or 5 sets SiReset to False.
            Case MsgLoader.GetMsg(1178) '"filter"
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1179)
                VarCmdS = 1
                ' Every branch that sets a nonzero selection mode uses message 601 as the default
                ' option. Some mode-0 cases also use it: 1116, 1131, 1125, 1290, 923, 925 and the
                ' literal contour commands "contornocanc", "contornoprop" and "contaggpti". The
                ' rest leave the default empty or use 1070, 1187, 1228 or 1229.
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                ' Mode 2 is used only here and in the 1248, 1249, 1250 and 1254 cases.
                TipoSelAttiva = 2
                SiReset = False
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(11) '"copiaappunti"
                VarCmdP = StriCmd
                ' With ThpFinCAD 1 or 3 the command gets one prompt and mode 1; with 2 it gets
                ' another prompt and mode 5. Any other value leaves StriIstruz and TipoSelAttiva
                ' as the caller passed them. The same split repeats in many cases below, and
                ' wherever the mode depends on ThpFinCAD, the value 2 always gives 5.
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1133)
                    ' Setups 1 and 3 get mode 1 for this command and also for 1106, 1108, 1119,
                    ' 1117/1182, 1118, 1109 and 1102. The other setup-dependent commands (17, 18,
                    ' 19, 20, 1104, 1105, 1107, 1110) get mode 3 for the same setups.
                    TipoSelAttiva = 1
                ElseIf ThpFinCAD = 2 Then
                    ' ComandoValido accepts every command for ThpFinCAD 2, and this branch then
                    ' uses the second prompt of the pair. ComandoValido returns False for any
                    ' setup outside 1 to 3, which is the only situation in which this If leaves
                    ' the prompt and mode as passed.
                    StriIstruz = MsgLoader.GetMsg(1135)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True
            ' The paste command needs no selection, so it uses mode 0, an empty default and
            ' SiReset True. Most prompt-only commands further down have this same shape and differ
            ' only in the prompt message.
            Case MsgLoader.GetMsg(12) '"incollaappunti"
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1132)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            ' The plain point selection uses mode 1 in every setup. The contour-point selection of
            ' 1085 and the forced selection of 1180 both use mode 3 and differ from each other
            ' only in their prompt, 1137 versus 1181.
            Case MsgLoader.GetMsg(1103) 'selezione punto
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1136)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 1
                SiReset = False
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(1085) 'selezione punto contorno
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1137)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 3
                SiReset = False
                EseguiComandoInviato = True


            Case MsgLoader.GetMsg(1180) ' Selez Entit Cad o pto topo forzata
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1181)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 3
                SiReset = False
                EseguiComandoInviato = True

            ' This case has the same shape as the paste case above, but its prompt is message
            ' 1139.
            Case MsgLoader.GetMsg(16) 'alt + M
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1139)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' Here setups 1 and 3 choose mode 3, as in cases 18, 19, 20, 1104, 1105, 1107 and
            ' 1110. Each of these commands has its own pair of prompts, one for setups 1 and 3 and
            ' one for setup 2.
            Case MsgLoader.GetMsg(17)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1140)
                    TipoSelAttiva = 3
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1142)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(18)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1143)
                    TipoSelAttiva = 3
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1144)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(19)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1145)
                    TipoSelAttiva = 3
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1146)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(20)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1147)
                    TipoSelAttiva = 3
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1148)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1104)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1149)
                    TipoSelAttiva = 3
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1150)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1105)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1151)
                    TipoSelAttiva = 3
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1152)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            ' The command name 1106 is also the text StringaAnnulla shows for undo codes 4 and
            ' 153, so the undo label matches what the user typed to start the action.
            Case MsgLoader.GetMsg(1106)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1153)
                    TipoSelAttiva = 1
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1154)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1107)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1155)
                    TipoSelAttiva = 3
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1156)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            ' The name 1108 is also the undo text for codes 8 and 155. ComandoLinkAttivo lists
            ' this command, so it is refused while the link is active.
            Case MsgLoader.GetMsg(1108)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1157)
                    TipoSelAttiva = 1
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1158)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1119)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1159)
                    TipoSelAttiva = 1
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1160)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            ' The prompt pair 1161/1162 is the only part that depends on the setup. The name 803
            ' is also the undo text StringaAnnulla gives for codes 38 and 151.
            Case MsgLoader.GetMsg(803)
                VarCmdP = StriCmd
                ' Only the prompt depends on ThpFinCAD here; the mode is fixed at 0 below.
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1161)
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1162)
                End If
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' Cases 1112 and 1111 share prompt 1163 and set identical state, so VarCmdP is the
            ' only thing that tells them apart. StringaAnnulla shows 1112 for undo codes 10 and
            ' 156, and 1111 for code 29.
            Case MsgLoader.GetMsg(1112)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1163)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1111)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1163)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' Cases 1114 and 1113 share prompt 1164. In StringaAnnulla, codes 7 and 160 show 1114,
            ' and codes 27 and 158 show 1113.
            Case MsgLoader.GetMsg(1114)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1164)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' The name 1115 is also the undo text for codes 11 and 159.
            Case MsgLoader.GetMsg(1115)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1165)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' Two command names share this setup, and VarCmdP still records which one was typed.
            Case MsgLoader.GetMsg(1117), MsgLoader.GetMsg(1182)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1183)
                    TipoSelAttiva = 1
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1184)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True


            Case MsgLoader.GetMsg(1118)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1166)
                    TipoSelAttiva = 1
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1167)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1109)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1168)
                    TipoSelAttiva = 1
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1169)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            ' The name 1110 is the undo text for three codes: 25, 152 and 33. ComandoLinkAttivo
            ' also lists this command.
            Case MsgLoader.GetMsg(1110)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1170)
                    TipoSelAttiva = 3
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1171)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                ' This case does not assign CmdTrasp, so it keeps the value the caller passed in.
                SiReset = False
                EseguiComandoInviato = True


            Case MsgLoader.GetMsg(1113)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1164)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True


            Case MsgLoader.GetMsg(1120)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1172)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True


            ' Case 1116 pairs mode 0 with the 601 default option. Its name is the undo text for
            ' code 40.
            Case MsgLoader.GetMsg(1116)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1173)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True


            ' This is one of three cases, with 1226 and 1235, that set VarCmdS to 0. Each pairs it
            ' with its own default option instead of message 601.
            Case MsgLoader.GetMsg(1185)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1186)
                VarCmdS = 0
                VarCmdOpDef = MsgLoader.GetMsg(1187)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' Cases 1174 and 1176 set identical state with mode 1 and differ only in their
            ' prompts, 1175 and 1177.
            Case MsgLoader.GetMsg(1174)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1175)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 1
                SiReset = False
                EseguiComandoInviato = True


            Case MsgLoader.GetMsg(1176)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1177)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 1
                SiReset = False
                EseguiComandoInviato = True

            ' Only the prompt depends on the setup here. The setup-1/3 prompt of case 1192,
            ' message 1193, is reused by case 1203 for every setup. Its setup-2 prompt, 1194, is
            ' also the setup-2 prompt of 1199/1200.
            Case MsgLoader.GetMsg(1189)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1190)
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1191)
                End If
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1192)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1193)
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1194)
                End If
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True


            Case MsgLoader.GetMsg(1195)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1196)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' This point selection uses mode 1 in every setup. ComandoLinkAttivo lists 1197, so it
            ' is refused while the link is active.
            Case MsgLoader.GetMsg(1197)		' txt_selezionapunto
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1198)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 1
                SiReset = False
                EseguiComandoInviato = True

            ' The two names share the setup-1/3 prompt 1201 with case 1202. ComandoLinkAttivo
            ' lists only 1199 of the pair.
            Case MsgLoader.GetMsg(1199), MsgLoader.GetMsg(1200)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1201)
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1194)
                End If
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1202)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1201)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1203)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1193)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1204)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1205)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1206)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1207)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 1
                SiReset = False
                EseguiComandoInviato = True
            
            ' Command 1102 follows the same mode-1-or-5 split as the copy command. It appears in
            ' ComandoLinkAttivo's list.
            Case MsgLoader.GetMsg(1102)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1208)
                    TipoSelAttiva = 1
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1209)
                    TipoSelAttiva = 5
                End If
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                SiReset = False
                EseguiComandoInviato = True

            ' Cases 1127, 1128 and 1129 all use prompt 1210 and the same state, so VarCmdP alone
            ' records which one started.
            Case MsgLoader.GetMsg(1127)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1210)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1128)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1210)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1129)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1210)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1131)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1211)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            ' Four command names share prompt 1216.
            Case MsgLoader.GetMsg(1212), MsgLoader.GetMsg(1213), MsgLoader.GetMsg(1214), MsgLoader.GetMsg(1215)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1216)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' This case uses prompt 1218. The ten-name group near the end uses the same message
            ' with " 1" appended.
            Case MsgLoader.GetMsg(1130)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1217)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1121)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1218)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' In setups 1 and 3 this command uses message 435. Cases 1098, 1232, 26 and 29 use
            ' that same prompt in every setup.
            Case MsgLoader.GetMsg(1122)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(435)
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1219)
                End If
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1123)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1220)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1124)
                VarCmdP = StriCmd
                If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                    StriIstruz = MsgLoader.GetMsg(1221)
                ElseIf ThpFinCAD = 2 Then
                    StriIstruz = MsgLoader.GetMsg(1222)
                End If
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' Case 1125 uses mode 0 but still offers 601 as the default option. Case 1126 below
            ' asks for a mode-3 selection with the same default.
            Case MsgLoader.GetMsg(1125)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1223)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1126)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1224)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 3
                SiReset = False
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(31)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1225)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(24)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(826)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(25)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(831)
                VarCmdS = 1
                ' NumVC starts again from 0 whenever this command begins; "contaggpti" does the
                ' same.
                NumVC = 0
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True


            Case MsgLoader.GetMsg(1226)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1227)
                VarCmdS = 0
                VarCmdOpDef = MsgLoader.GetMsg(1228)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True


            Case MsgLoader.GetMsg(23)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(833)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' Cases 1098, 1232, 26 and 29 are prompt-only commands that all show message 435. Of
            ' the four, only 29 is in ComandoLinkAttivo's list.
            Case MsgLoader.GetMsg(1098)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(435)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1232)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(435)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1233)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1234)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1235)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1236)
                VarCmdS = 0
                VarCmdOpDef = MsgLoader.GetMsg(1229)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(26)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(435)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1237)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1238)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1239)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1240)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(27)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1241)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(28)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1242)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1099)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1243)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1100)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1244)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1101)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1245)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' Case 492 shares prompt 1245 with case 1101 just above. Both 492 and 1100, but not
            ' 1101, are refused while the link is active.
            Case MsgLoader.GetMsg(492)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1245)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(29)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(435)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' Fills the new-point dialog with defaults copied from the newest named point and
            ' shows it modally. The accepted values are stored in LocalVarStringNewPoint.
            Case MsgLoader.GetMsg(1246)
                ' form inserimento punto
                Dim sPti As New PtiTopo()
                ' This must run before idxSimbByid below, which maps symbol ids through the loaded
                ' symbols.
                sPti.LoadSimboli()

                ' NomeNewPoint has no initial value. Every path through the Try below assigns it
                ' before IncrementaNomePq reads it.
                Dim NomeNewPoint As String
                ' NumVp starts at 0, the value that means no named point was found. Every "If
                ' NumVp > 0" test below relies on this.
                Dim NumVp As Integer
                Dim NomeFont As String
                ' idxSimb is a Short, so the previous point's Simbolo is stored as a Short before
                ' the above-100 test.
                Dim idxSimb As Short
                Dim Lay As Layer
                Dim HFnt As Double
                ' DimSimb is an Integer, so the previous point's size is stored as a whole number
                ' before it is formatted. Offset X is also derived from that whole number; for
                ' example, size 3 gives (3 / 2.0) * 1.1 = 1.65.
                Dim DimSimb As Integer
                Dim ArgSimb As Double
                Dim OffsetTestoCoordX As Double
                Dim OffsetTestoCoordY As Double
                Try
                    ' Scans down from the last index to find the newest point with a non-blank
                    ' name; that point supplies every default below. If all names are blank, the
                    ' loop stops at 0. Exceptions end the scan silently; if GetCount throws, NumVp
                    ' stays 0.
                    NumVp = pti.GetCount()
                    ' Do…Loop While tests after the body, so the body runs at least once. Index 0
                    ' is read only when GetCount returns 0. With a positive count, the loop ends
                    ' as soon as NumVp reaches 0, without reading index 0. Example: with 5 points,
                    ' where points 5 and 4 have blank names and point 3 is named, NumVp ends at 3.
                    Do
                        ' Trim makes a name made only of spaces count as blank. If reading a name
                        ' throws partway through the scan, NumVp keeps the index being tested,
                        ' which is above 0, so the defaults below come from that point.
                        If pti.PointByIndex(NumVp).Nome.Trim() <> "" Then
                            Exit Do
                        End If
                        NumVp = NumVp - 1
                    Loop While NumVp <> 0
                Catch ex As Exception

                End Try
                ' This lookup has its own Try, so a failure here only sets the name to "0" and
                ' leaves NumVp as the scan left it.
                Try
                    ' The name to increment comes from the point at the last index, even when that
                    ' name is blank, not from the point found above. An empty list or an error
                    ' gives "0".
                    Dim NumPti As Integer = pti.GetCount()
                    If NumPti > 0 Then
                        ' Example: with 5 points, where point 5 has a blank name and point 3 is
                        ' named, NumVp is 3, but IncrementaNomePq receives point 5's blank name.
                        NomeNewPoint = pti.PointByIndex(NumPti).Nome
                    Else
                        NomeNewPoint = "0"
                    End If
                Catch ex As Exception
                    NomeNewPoint = "0"
                End Try
                ' The suggested name is whatever IncrementaNomePq makes of that name with a step
                ' of 1.
                IncrementaNomePq(NomeNewPoint, 1)
                ' The user may edit this text box. Slot 0 stores whatever it holds when the dialog
                ' is accepted.
                frm_NuovoPunto.txt_nome_punto.Text = NomeNewPoint
                NomeFont = "Arial"
                ' Each default below is copied from point NumVp only when such a point was found.
                ' Otherwise fixed values apply: Arial, symbol 1, colours 1 and 7, font height 4,
                ' symbol size 2, rotation 0.
                If NumVp > 0 Then
                    NomeFont = pti.PointByIndex(NumVp).NomeFont
                End If
                frm_NuovoPunto.lbl_font.Text = NomeFont

                ' Symbol 1 is the default when there is no named point. Since 1 is not above 100,
                ' it is used directly as list position 1.
                idxSimb = 1
                If NumVp > 0 Then
                    idxSimb = pti.PointByIndex(NumVp).Simbolo
                End If

                ' Symbol codes above 100 are ids of loaded symbols. The code subtracts 100, looks
                ' up that id's position, then skips 15 list entries. For example, code 103 selects
                ' idxSimbByid(3) + 15. Codes up to 100 are used directly as the list position.
                If idxSimb > 100 Then
                    frm_NuovoPunto.ListSimboli.SelectedIndex = sPti.idxSimbByid(idxSimb - 100) + 15
                Else
                    ' Codes from 0 to 100 go straight to SelectedIndex; for example, Simbolo 7
                    ' selects list entry 7.
                    frm_NuovoPunto.ListSimboli.SelectedIndex = idxSimb
                End If

                ' The information field starts from InfoRipetitiva, not from the previous point,
                ' and the code list starts empty.
                frm_NuovoPunto.txt_informazione.Text = InfoRipetitiva
                ' Because list_code is cleared, slot 4 holds only what the user types in the
                ' dialog.
                frm_NuovoPunto.list_code.Text = ""
                If NumVp > 0 Then
                    ' A value of -1 means the colour comes from the point's layer. The swatch
                    ' shows the layer colour, and the label shows message 567 instead of a number.
                    ' That label text is what slot 5 receives below.
                    If pti.PointByIndex(NumVp).ColoreSimb = -1 Then
                        ' The point's Layer value is used as an index into the layer collection.
                        ' That layer's colore number then indexes GlobalColorTable.ColorTable to
                        ' paint the swatch.
                        Dim bgf As CubeDoc.CubePuntoTopo = pti.PointByIndex(NumVp)
                        Dim bgl As Layer = vLayers.LayerByIndex(bgf.Layer)
                        frm_NuovoPunto.lbl_colore_simb.BackColor = GlobalColorTable.ColorTable(bgl.colore)
                        frm_NuovoPunto.lbl_colore_simb.Text = MsgLoader.GetMsg(567)
                    Else
                        frm_NuovoPunto.lbl_colore_simb.BackColor = GlobalColorTable.ColorTable(pti.PointByIndex(NumVp).ColoreSimb)
                        ' Example: ColoreSimb 3 paints the swatch with ColorTable(3) and sets the
                        ' label to "3", which is the text slot 5 later stores.
                        frm_NuovoPunto.lbl_colore_simb.Text = pti.PointByIndex(NumVp).ColoreSimb.ToString().Trim()
                    End If
                Else
                    ' With no named point, the symbol colour defaults to 1, shown as swatch
                    ' ColorTable(1) and label "1".
                    frm_NuovoPunto.lbl_colore_simb.BackColor = GlobalColorTable.ColorTable(1)
                    frm_NuovoPunto.lbl_colore_simb.Text = "1"
                End If

                If NumVp > 0 Then
                    ' The same -1 rule applies to the text colour, and this label feeds slot 6.
                    If pti.PointByIndex(NumVp).ColoreTxt = -1 Then
                        Dim fgf As CubeDoc.CubePuntoTopo = pti.PointByIndex(NumVp)
                        Dim fgl As Layer = vLayers.LayerByIndex(fgf.Layer)
                        frm_NuovoPunto.lbl_colore.BackColor = GlobalColorTable.ColorTable(fgl.colore)
                        frm_NuovoPunto.lbl_colore.Text = MsgLoader.GetMsg(567)
                    Else
                        frm_NuovoPunto.lbl_colore.BackColor = GlobalColorTable.ColorTable(pti.PointByIndex(NumVp).ColoreTxt)
                        ' Example: ColoreTxt 12 paints ColorTable(12) and stores "12" as the label
                        ' text that slot 6 later receives.
                        frm_NuovoPunto.lbl_colore.Text = pti.PointByIndex(NumVp).ColoreTxt.ToString.Trim()
                    End If
                Else
                    ' With no named point, the text colour defaults to 7, so slot 6 receives "7"
                    ' unless the dialog changes it.
                    frm_NuovoPunto.lbl_colore.BackColor = GlobalColorTable.ColorTable(7)
                    ' ForeColor is set only in this branch; the other branches keep whatever
                    ' foreground the label already has.
                    frm_NuovoPunto.lbl_colore.ForeColor = GlobalColorTable.ColorTable(255)
                    frm_NuovoPunto.lbl_colore.Text = "7"
                End If
                ' The layer is always the active one, never the previous point's layer.
                Lay = vLayers.LayerByIndex(LayerActive)
                ' Slot 7 later receives this label, so the layer is passed on by its name, not by
                ' its index.
                frm_NuovoPunto.lbl_layer.Text = Lay.Nome

                ' The default height 4 also drives offset Y, giving 4 / 6 ≈ 0.667 when no named
                ' point exists.
                HFnt = 4

                If NumVp > 0 Then
                    HFnt = pti.PointByIndex(NumVp).HFont
                End If
                ' Font height and symbol size are both formatted with dec_mis; rotation uses
                ' dec_ang and the offsets use dec_coord.
                frm_NuovoPunto.txt_dim_font.Text = MyOutFormat(HFnt, dec_mis, 0)


                DimSimb = 2
                If NumVp > 0 Then
                    DimSimb = pti.PointByIndex(NumVp).DimSimb
                End If
                frm_NuovoPunto.txt_dim_simb.Text = MyOutFormat(DimSimb, dec_mis, 0)
                ' Rotation defaults to 0 when no named point exists. Otherwise the previous
                ' point's RotSimb is taken as it stands.
                ArgSimb = 0
                If NumVp > 0 Then
                    ArgSimb = pti.PointByIndex(NumVp).RotSimb
                End If
                ' RotSimb holds radians, and RadToUAng converts it to the angle unit shown in the
                ' dialog.
                frm_NuovoPunto.txt_rotaz_simb.Text = MyOutFormat(RadToUAng(ArgSimb), dec_ang, 0)
                ' The text offsets are derived, not copied from the previous point. X is half the
                ' symbol size plus 10%, and Y is one sixth of the font height. With the defaults,
                ' size 2 and height 4 give X = 1.1 and Y ≈ 0.667.
                OffsetTestoCoordX = (DimSimb / 2.0R) * 1.1R
                ' Example: a font height of 2.5 gives Y ≈ 0.4167. Neither offset is rounded here;
                ' MyOutFormat receives the full value and formats it with dec_coord.
                OffsetTestoCoordY = (HFnt / 6.0R)
                ' After commas are replaced with dots, these two text boxes become slots 11 and
                ' 12.
                frm_NuovoPunto.txt_offsetx.Text = MyOutFormat(OffsetTestoCoordX, dec_coord, 0)
                frm_NuovoPunto.txt_offsety.Text = MyOutFormat(OffsetTestoCoordY, dec_coord, 0)

                ' The dialog is modal, so this branch waits here until it closes. Annulla is
                ' checked as soon as it returns.
                frm_NuovoPunto.ShowDialog()
                ' On cancel nothing is stored, and VarCmdP, StriIstruz and VarCmdS keep the
                ' caller's values. True is still returned, so the command counts as handled.
                If Annulla Then
                    ' On cancel, the default option is cleared and mode 0 is set with SiReset
                    ' False. This is the only mode-0 exit among the MsgLoader cases that leaves
                    ' SiReset False.
                    VarCmdOpDef = ""
                    CmdTrasp = False
                    TipoSelAttiva = 0
                    SiReset = False
                    ' StriCmd is passed ByVal, so clearing it changes only this function's copy
                    ' and leaves the caller's command text untouched.
                    StriCmd = ""
                    EseguiComandoInviato = True
                    ' Leaving here skips the Close and Dispose calls below; they run only on the
                    ' accepted path.
                    Exit Function
                End If
                ' Every control is read here, before the Close and Dispose below. Slots 0–12 and
                ' 17 are written; slots 13–16 keep what they held before.
                LocalVarStringNewPoint(0) = frm_NuovoPunto.txt_nome_punto.Text
                LocalVarStringNewPoint(1) = frm_NuovoPunto.lbl_font.Text
                ' Slot 2 stores the list position, and slot 17 stores the visible text of the same
                ' choice.
                LocalVarStringNewPoint(2) = frm_NuovoPunto.ListSimboli.SelectedIndex
                ' SelectedIndex is zero-based. For example, picking the fourth entry puts 3 in
                ' slot 2 and that entry's visible text in slot 17.
                LocalVarStringNewPoint(17) = frm_NuovoPunto.ListSimboli.Text
                LocalVarStringNewPoint(3) = frm_NuovoPunto.txt_informazione.Text
                LocalVarStringNewPoint(4) = frm_NuovoPunto.list_code.Text
                ' When the dialog keeps the defaults set above, slot 5 holds either a colour
                ' number such as "3" or the text of message 567 for a colour that follows the
                ' layer. Slot 6 follows the same rule for the text colour.
                LocalVarStringNewPoint(5) = frm_NuovoPunto.lbl_colore_simb.Text
                LocalVarStringNewPoint(6) = frm_NuovoPunto.lbl_colore.Text
                LocalVarStringNewPoint(7) = frm_NuovoPunto.lbl_layer.Text
                ' Commas become dots in the numeric fields, so a value shown or typed as "1,50" is
                ' stored as "1.50".
                LocalVarStringNewPoint(8) = frm_NuovoPunto.txt_dim_font.Text.Replace(",", ".")
                ' Only commas are changed, so "0,25" becomes "0.25" and a value already written
                ' with a dot passes through as typed.
                LocalVarStringNewPoint(9) = frm_NuovoPunto.txt_dim_simb.Text.Replace(",", ".")
                LocalVarStringNewPoint(10) = frm_NuovoPunto.txt_rotaz_simb.Text.Replace(",", ".")
                LocalVarStringNewPoint(11) = frm_NuovoPunto.txt_offsetx.Text.Replace(",", ".")
                LocalVarStringNewPoint(12) = frm_NuovoPunto.txt_offsety.Text.Replace(",", ".")
                ' The form is closed and disposed only after all its values have been copied into
                ' LocalVarStringNewPoint.
                frm_NuovoPunto.Close()
                frm_NuovoPunto.Dispose()


                ' The prompt for placing the point is set only after the dialog is accepted.
                VarCmdP = StriCmd
                ' Prompt 1247 is the placement prompt that follows the dialog. Mode 0 and SiReset
                ' True match the other prompt-only commands.
                StriIstruz = MsgLoader.GetMsg(1247)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True


            ' The 1248 and 1249 cases share prompt 652 and selection mode 2.
            Case MsgLoader.GetMsg(1248)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(652)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 2
                SiReset = False
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(1249)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(652)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 2
                SiReset = False
                EseguiComandoInviato = True
            ' Case 1250 uses the same mode 2 and default option as 1248 and 1249, but with its own
            ' prompt, 1251.
            Case MsgLoader.GetMsg(1250)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1251)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 2
                SiReset = False
                EseguiComandoInviato = True
            ' Among the MsgLoader-matched cases, only 1252 uses 1070 as its default option. The
            ' literal PF commands near the end use it too.
            Case MsgLoader.GetMsg(1252)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1253)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(1070)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            ' Mode 2 here matches the filter and the 1248 to 1250 cases. Cases 1256 and 1258 below
            ' use modes 3 and 1.
            Case MsgLoader.GetMsg(1254)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1255)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 2
                SiReset = False
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(1256)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1257)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 3
                SiReset = False
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(1258)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1259)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 1
                SiReset = False
                EseguiComandoInviato = True

            ' The 868, 867 and 880 cases share prompt 1260.
            Case MsgLoader.GetMsg(868)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1260)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(867)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1260)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            ' Names 912 and 2369 share prompt 1261. ComandoLinkAttivo lists both, so both are
            ' refused while the link is active.
            Case MsgLoader.GetMsg(912), MsgLoader.GetMsg(2369)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1261)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1262)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1263)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(890)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1264)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(893)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1265)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(900)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1266)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(904)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1267)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            ' Of the prompt-only commands from 868 to 1288 in this stretch, only 884, 907 and 1288
            ' are not named in ComandoLinkAttivo's list. The others are refused while the link is
            ' active.
            Case MsgLoader.GetMsg(884)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1268)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(872)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1269)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(876)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1270)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(880)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1260)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(887)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1271)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1272)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1273)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1274)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1275)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1276)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1277)
                ' Case 1290, like 923 and 925 below, uses mode 0 with the 601 default option.
                ' ComandoLinkAttivo lists 1290 and 925 but not 923.
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1278)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1279)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(907)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1280)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(896)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1281)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(1282)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1283)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(1284)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1285)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(1286)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1287)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(1288)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1289)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1290)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1291)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(923)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1292)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True


            Case MsgLoader.GetMsg(925)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1293)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True


            ' Case 1294 asks for a mode-1 selection in every setup and is named in
            ' ComandoLinkAttivo's list.
            Case MsgLoader.GetMsg(1294)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1295)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 1
                SiReset = False
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1296)
                VarCmdP = StriCmd
                ' Prompt 1297 goes with the AspettaStringa flag set just below, so the caller
                ' receives both the prompt and the request for string input.
                StriIstruz = MsgLoader.GetMsg(1297)
                VarCmdS = 1
                VarCmdOpDef = ""
                ' This is the only case that sets AspettaStringa, and no branch here sets it back
                ' to False.
                AspettaStringa = True
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            ' Cases 1298, 1300, 1302 and 1304 are prompt-only commands that are not named in
            ' ComandoLinkAttivo's list.
            Case MsgLoader.GetMsg(1298)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1299)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1300)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1301)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1302)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1303)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1304)
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(1305)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True

            Case MsgLoader.GetMsg(1306), MsgLoader.GetMsg(1307), MsgLoader.GetMsg(1308), _
                 MsgLoader.GetMsg(1309), MsgLoader.GetMsg(1310), MsgLoader.GetMsg(1345), MsgLoader.GetMsg(1346), _
                 MsgLoader.GetMsg(1347), MsgLoader.GetMsg(1348), MsgLoader.GetMsg(1349)
                VarCmdP = StriCmd
                ' Ten command names share prompt 1218 with " 1" appended.
                StriIstruz = MsgLoader.GetMsg(1218) + " 1"
                ' All ten names get the same prompt and state, so only VarCmdP tells them apart.
                ' All ten are in ComandoLinkAttivo's list.
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            ' These cases match literal names rather than MsgLoader texts, and their prompts are
            ' fixed Italian strings. SiReset stays False here even though the mode is 0.
            Case "monografiapf"
                VarCmdP = StriCmd
                ' The braces inside the prompt text are part of the literal string and are passed
                ' through to StriIstruz unchanged.
                StriIstruz = "Seleziona il PF ({tab}ella)"
                VarCmdS = 1
                ' The literal PF commands "monografiapf", "distpfmis", "distpftaf", "pregeopv",
                ' "pregeopd" and "cancpvpd" all use default option 1070. ComandoLinkAttivo names
                ' each of them literally.
                VarCmdOpDef = MsgLoader.GetMsg(1070)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True

            ' This case and "distpftaf" differ only in the name stored in VarCmdP.
            Case "distpfmis"	 ' misura distanza tra pti topo
                VarCmdP = StriCmd
                StriIstruz = "Primo PF ({tab}ella)"
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(1070)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True

            Case "distpftaf"	 ' misura distanza tra pti topo su taf
                VarCmdP = StriCmd
                StriIstruz = "Primo PF ({tab}ella)"
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(1070)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True

            Case "pregeopv"	 'Cambio' di stato di un punto topografico standard a PV
                VarCmdP = StriCmd
                StriIstruz = "Seleziona il punto topografico che diventerà PV ({tab}ella)"
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(1070)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True



            Case "pregeopd"	 ' Cambio di stato di un punto topografico a PD
                VarCmdP = StriCmd
                StriIstruz = "Seleziona il punto topografico che diventerà PD ({tab}ella)"
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(1070)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True


            Case "cancpvpd"	 'Annullamento di un PV o PD
                VarCmdP = StriCmd
                StriIstruz = "Seleziona il PD o PV da annullare ({tab}ella)"
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(1070)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True

            ' "contornocanc" and "contornoprop" offer 601 as the default option with mode 0 and
            ' SiReset False. Like every name beginning with "cont", they are refused while the
            ' link is active.
            Case "contornocanc"	 ' cancella contorno
                VarCmdP = StriCmd
                StriIstruz = "Seleziona i contorni da cancellare ({conf}erma)"
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True

            ' "contmodtr", "continspto", "contelimpto" and "contdiv" show only a prompt, with an
            ' empty default option.
            Case "contmodtr"	 ' modifica tratto
                VarCmdP = StriCmd
                StriIstruz = "Seleziona il tratto di contorno da modificare"
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True

            Case "contornoprop"	 ' modifica proprietà contorno
                VarCmdP = StriCmd
                StriIstruz = "Seleziona i contorni da modificare ({conf}erma)"
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True
            Case "continspto"	 ' Inserimento di un punto topografico nel contorno
                VarCmdP = StriCmd
                StriIstruz = "Seleziona il punto topografico da inserire"
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True

            Case "contelimpto"	 ' eliminazione di un punto topografico nel contorno
                VarCmdP = StriCmd
                StriIstruz = "Seleziona il punto topografico da rimuovere"
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True

            Case "contaggpti"	 ' aggiungi punti (non solo vertici) a fine contorno
                VarCmdP = StriCmd
                StriIstruz = "Seleziona punti da aggiungere ({conf}erma)"
                VarCmdS = 1
                ' NumVC is reset here as it is in case 25, so each start of this command counts
                ' from 0.
                NumVC = 0
                VarCmdOpDef = MsgLoader.GetMsg(601)
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True
            Case "contdiv"		 'divisine contorno lungo divisorie
                VarCmdP = StriCmd
                StriIstruz = "Seleziona il contorno da dividere"
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = False
                EseguiComandoInviato = True
            ' None of the four ids 2037, 2038, 2040 and 2045 is named in ComandoLinkAttivo's list.
            ' Each pairs mode 0 with SiReset True, like the other prompt-only MsgLoader cases.
            Case MsgLoader.GetMsg(2037) 'acquisire punti da formati csv ( contorni )
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(2020)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(2038) 'acquisire punti da formati log ( contorni )
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(2039)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            Case MsgLoader.GetMsg(2040) 'acquisire punti da formati xyz ( contorni )
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(2023)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            ' The 2040 and 2045 cases share prompt 2023.
            Case MsgLoader.GetMsg(2045) 'acquisire punti da formati yxz ( contorni )
                VarCmdP = StriCmd
                StriIstruz = MsgLoader.GetMsg(2023)
                VarCmdS = 1
                VarCmdOpDef = ""
                CmdTrasp = False
                TipoSelAttiva = 0
                SiReset = True
                EseguiComandoInviato = True
            ' An unrecognised command returns False and assigns none of the ByRef arguments.
            Case Else
                ' Because the ByRef arguments stay untouched, a caller that reads them after a
                ' False result still sees the values it passed in.
                EseguiComandoInviato = False
        End Select
        ' Every branch has already assigned the return value by this point.
        Exit Function
    End Function


    ''' <summary>
    ''' Builds the text naming the action the next undo would reverse, from a code stored at the
    ''' start of the undo temp file.
    ''' </summary>
    Public Function StringaAnnulla() As String

        ' MemUndo is closed before the file is opened. File.Open below requests exclusive
        ' read/write access, so any handle still open on the undo file would make it fail and
        ' produce code 0.
        MemUndo.Close()

        ' az is a Short, so every value ReadInt16 can return fits. A negative code still reaches
        ' Select Case and falls to Case Else.
        Dim az As Short
        Try
            ' Only the first undo file is checked, and only its first two bytes decide the text.
            If File.Exists(ThpTempDir + "\thundo1.tmp") Then
                ' File.Open with only a FileMode asks for read/write access with no sharing. If
                ' another handle still holds the file, the open fails and the Catch sets the code
                ' to 0.
                Using bwl As BinaryReader = New BinaryReader(File.Open(ThpTempDir + "\thundo1.tmp", FileMode.Open))
                    ' Only the first Int16 is read, in the little-endian order BinaryReader uses.
                    ' An empty or one-byte file throws EndOfStreamException, which also ends in 0.
                    az = bwl.ReadInt16()
                    ' Closing a BinaryReader also closes the FileStream it wraps, so the Dispose
                    ' at the end of the Using block has nothing left to release.
                    bwl.Close()
                End Using
            Else
                ' A missing file also gives code 0.
                az = 0
            End If
        Catch ex As Exception
            ' Any failure, such as a locked file or a file shorter than two bytes, gives code 0,
            ' the same as having no undo file. The result is then message 1080 with no prefix.
            az = 0
        End Try

        Dim StriOutCmd As String
        ' Several actions have two codes that share one text, for example 4 and 153. Codes with no
        ' case of their own, such as 23 or 60, fall through to Case Else.
        Select Case az
            ' Code 0 is the only code that gets a MsgLoader text without the 1381 prefix added at
            ' the end.
            Case 0
                StriOutCmd = MsgLoader.GetMsg(1080)
            Case 1
                StriOutCmd = MsgLoader.GetMsg(1327)
            Case 2
                StriOutCmd = MsgLoader.GetMsg(1336)
            Case 3
                ' Many texts in this list are fixed Italian literals, not MsgLoader messages, so
                ' they stay the same whatever message set is loaded.
                StriOutCmd = "spostamento"
            Case 4, 153
                ' The GetMsg ids in this list are command names matched in EseguiComandoInviato.
                ' For example, the text for code 4 is the same text that case 1106 matches as a
                ' command.
                StriOutCmd = MsgLoader.GetMsg(1106)
            Case 5
                StriOutCmd = "modifica con grips"
            Case 6
                StriOutCmd = "importazione file DXF"
            Case 7, 160
                StriOutCmd = MsgLoader.GetMsg(1114)
            Case 8, 155
                StriOutCmd = MsgLoader.GetMsg(1108)
            Case 9
                StriOutCmd = "raggruppa entità"
            Case 10, 156
                StriOutCmd = MsgLoader.GetMsg(1112)
            Case 11, 159
                StriOutCmd = MsgLoader.GetMsg(1115)
            Case 12
                StriOutCmd = "caricamento raster"
            Case 13
                StriOutCmd = "scalatura su distanza"
            Case 14
                StriOutCmd = "spostamento raster"
            Case 15
                StriOutCmd = "cancellazione raster"
            Case 16, 154
                StriOutCmd = "scalatura"
            Case 17, 161
                StriOutCmd = "modifica proprietà"
            Case 18
                StriOutCmd = "cambio layer da entità"
            Case 19, 157
                StriOutCmd = "spostamento su layer corrente"
            Case 20
                StriOutCmd = "blocco layer"
            Case 21
                StriOutCmd = "cancellazione layer"
            Case 22
                StriOutCmd = "rotazione raster"
            Case 24
                StriOutCmd = "separazione"
            Case 25, 152
                StriOutCmd = MsgLoader.GetMsg(1110)
            Case 26
                StriOutCmd = "modifica quotatura"
            Case 27, 158
                StriOutCmd = MsgLoader.GetMsg(1113)
            Case 28
                StriOutCmd = "ordine secondo piano"
            Case 29
                StriOutCmd = MsgLoader.GetMsg(1111)
            Case 30
                StriOutCmd = "nuovo punto topografico"
            Case 31
                StriOutCmd = "cambio proprietà punto topografico"
            Case 32
                StriOutCmd = "nuovo spostamento punto topografico"
            Case 33
                ' Codes 25, 152 and 33 all produce message 1110.
                StriOutCmd = MsgLoader.GetMsg(1110)
            Case 34
                StriOutCmd = "cancellazione punti topografici"
            Case 35
                StriOutCmd = "modifiche punto topografico"
            Case 36
                StriOutCmd = "incolla da appunti"
            Case 37
                StriOutCmd = "copia proprietà CAD"
            Case 38, 151
                StriOutCmd = MsgLoader.GetMsg(803)
            Case 39
                StriOutCmd = "importazione libretto Pregeo"
            Case 40
                StriOutCmd = MsgLoader.GetMsg(1116)
            Case 41
                StriOutCmd = "disegno contorno"
            Case 42
                StriOutCmd = "cancella contorno"
            Case 43
                StriOutCmd = "cambio proprietà contorno"
            Case 44
                StriOutCmd = "inserimento punto contorno"
            Case 45
                StriOutCmd = "rimozione punto contorno"
            Case 46
                StriOutCmd = "importazione file EMP"
            Case 47
                StriOutCmd = "creazione DTM (facce 3D)"
            Case 48
                StriOutCmd = "inversione facce 3D"
            Case 49
                StriOutCmd = "incolla immagine raster"
            Case 50
                StriOutCmd = "importazione file ASCI"
            Case 51
                StriOutCmd = "inserimento/rimozione vert. polilinea"
            Case 52
                StriOutCmd = "inserimento dividente"
            Case 53
                StriOutCmd = "cambio proprietà raster"
            Case 54
                StriOutCmd = "offset testi punti"
            Case 55
                StriOutCmd = "aggiornamento quotature"
            Case 56
                StriOutCmd = "punto vertice o direzione"
            Case 57
                StriOutCmd = "importazione blocchi punto"
            Case 58
                StriOutCmd = "creazione curve di livello"
            Case 68
                StriOutCmd = "elaborazione libretto"
            Case 94
                StriOutCmd = "punto di inquadramento"
            Case 110
                StriOutCmd = "raccordo polilinea"
            Case 113
                StriOutCmd = "spostamento stazione"
            Case 114
                StriOutCmd = "elaborazione codici"
            Case 115
                StriOutCmd = "ordine immagini"
            Case 116
                StriOutCmd = "capovolgimento immagine"
            Case 117
                StriOutCmd = "trasparenza immagine"
            Case 118
                StriOutCmd = "scala di grigi"
            Case 119
                StriOutCmd = "attivazione proposta agg."
            Case 120
                StriOutCmd = "orientamento rilievo"
            Case 122
                StriOutCmd = "spostamento dividente"
            Case 123
                StriOutCmd = "cancellazione intersezione"
            Case 124
                StriOutCmd = "modifica entità CAD"
            Case 125
                StriOutCmd = "unione basi GPS"
            Case 126, 127
                StriOutCmd = "compensazione libretto"
            Case 128
                StriOutCmd = "nuovo layer"
            Case 129
                StriOutCmd = "vettorizzazione raster"
            Case 130, 131
                StriOutCmd = "nuovo punto rilevato"
            Case 132
                StriOutCmd = "nuovo stazione celerimetrica"
            Case 133
                StriOutCmd = "nuovo libretto celerimetrico"
            Case 135
                StriOutCmd = "divisione contorno"
            Case 136
                StriOutCmd = "importazione file CXF"
            Case 137
                StriOutCmd = "quotatura curve livello"
            Case 138
                StriOutCmd = "unione immagini raster"
            Case 139
                StriOutCmd = "allineamento immagine"
            Case 140
                StriOutCmd = "creazione punti caratteristici"
            Case 141
                StriOutCmd = "importazione libretto celerimetrico"
            Case 142
                StriOutCmd = "modifica nome delle sezioni"
            Case 143
                StriOutCmd = "nuovo progetto sezione"
            Case 144
                StriOutCmd = "modifica progetto"
            Case 145
                StriOutCmd = "cancellazione progetti sezione"
            ' Codes 143 and 146 produce the same literal text, so the label alone cannot tell them
            ' apart.
            Case 146
                StriOutCmd = "nuovo progetto sezione"
            Case 147
                StriOutCmd = "eliminazione progetto sezione"
            Case 148
                StriOutCmd = "incolla appunti sezione"
            Case 149
                StriOutCmd = "spostamento sezione"
            Case 150
                StriOutCmd = "rotazione sezione"
            Case 162
                StriOutCmd = "inversione profilo"
            Case 163
                StriOutCmd = "DTM da sezioni"
            Case 164
                StriOutCmd = "inserimento vertice su sezione di progetto"
            Case 165
                StriOutCmd = "cancellazione vertice su sezione di progetto"
            Case 166
                StriOutCmd = "raccordo vertice sezione progetto"
            Case 167
                StriOutCmd = "punto profilo"
            Case 168
                StriOutCmd = "cancellazione punto profilo"
            Case 169, 170
                StriOutCmd = "nuovo profilo da punti"
            Case 171
                StriOutCmd = "raggruppa sezioni di progetto"
            Case 172
                StriOutCmd = "separa sezioni di progetto"
            Case 174
                StriOutCmd = "cancellazione proposta aggiornamento"
            Case 180
                StriOutCmd = "cancellazione estratto di mappa"
            ' Case Else covers unlisted positive codes, such as 59 or 121, and every negative
            ' code.
            Case Else
                StriOutCmd = "ultimo comando"
        End Select
        ' Example: code 3 yields GetMsg(1381) & " spostamento". Code -5 yields "ultimo comando"
        ' with no prefix, because only codes above 0 get the prefix.
        If az > 0 Then
            StriOutCmd = MsgLoader.GetMsg(1381) & " " & StriOutCmd
        End If
        ' The result is always a non-empty label. When no code is recognised, it falls back to
        ' "ultimo comando".
        Return StriOutCmd
    End Function

    ''' <summary>
    ''' Returns True if the current ThpFinCAD setup lets the command run. Blocked commands in setups
    ''' 1 and 3 show a warning before False is returned.
    ''' </summary>
    Public Function ComandoValido(ByVal StriCmd As String) As Boolean

        ' Both lists use Or, which does not short-circuit, so every comparison and the GetMsg(9)
        ' lookup run on each call.
        Select Case ThpFinCAD
            ' Setup 1 blocks 23 literal command names, each compared as a whole string. None of
            ' the literal names matched in EseguiComandoInviato is among them.
            Case 1 'autocad con DB locale
                If StriCmd = "oldThopos_nuovolibretto" Or StriCmd = "elimlibretto" Or StriCmd = "duplilibretto" Or StriCmd = "regdatiin" Or StriCmd = "ptodasez" Or StriCmd = "disprogsez" Or StriCmd = "dislincostr" Or StriCmd = "gestprogsez" Or StriCmd = "calcvolsez" Or StriCmd = "dtmdasez" Or StriCmd = "andterrprof" Or StriCmd = "prgsuplanim" Or StriCmd = "ptoprof1" Or StriCmd = "ptoprof2" Or StriCmd = "ptoprof3" Or StriCmd = "ptoprofcanc" Or StriCmd = "aggprofpp" Or StriCmd = "aggprogliv" Or StriCmd = "impgrupposez" Or StriCmd = "insprofsx" Or StriCmd = "insprofdx" Or StriCmd = "progdaterr" Or StriCmd = "prgl1l2" Then
                    ' Message 1415 appears first for every blocked name. Only the four names
                    ' checked next get a second dialog.
                    MessageBox.Show(MsgLoader.GetMsg(1415), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Only these four of the blocked commands offer to open the measurement table
                    ' through rito. The answer does not change the False result.
                    If StriCmd = "oldThopos_nuovolibretto" Or StriCmd = "elimlibretto" Or StriCmd = "duplilibretto" Or StriCmd = "regdatiin" Then
                        ' The YesNo dialog waits for an answer. Only Yes runs the external
                        ' command, and No simply goes on to return False.
                        If MessageBox.Show(MsgLoader.GetMsg(1412), MsgLoader.GetMsg(1413), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            ' The table is opened through rito with argument 0, and the typed
                            ' command is still reported as not valid.
                            rito.ExternalCommand(RitOffice.Commands.ApriTabLibrettoMisure, 0)
                        End If
                    End If
                    Return False
                Else
                    ' Any name outside the 23 is accepted in setup 1 without a message.
                    Return True
                End If

            ' Setup 3 blocks 24 names: GetMsg(9) plus the same 23 literals. None of the four
            ' measurement-table commands gets the offer to open the table here.
            Case 3
                ' This is the same list as setup 1 plus the command GetMsg(9). Here the warning
                ' uses message 1414 and offers no alternative.
                If StriCmd = MsgLoader.GetMsg(9) Or StriCmd = "oldThopos_nuovolibretto" Or StriCmd = "elimlibretto" Or StriCmd = "duplilibretto" Or StriCmd = "regdatiin" Or StriCmd = "ptodasez" Or StriCmd = "disprogsez" Or StriCmd = "dislincostr" Or StriCmd = "gestprogsez" Or StriCmd = "calcvolsez" Or StriCmd = "dtmdasez" Or StriCmd = "andterrprof" Or StriCmd = "prgsuplanim" Or StriCmd = "ptoprof1" Or StriCmd = "ptoprof2" Or StriCmd = "ptoprof3" Or StriCmd = "ptoprofcanc" Or StriCmd = "aggprofpp" Or StriCmd = "aggprogliv" Or StriCmd = "impgrupposez" Or StriCmd = "insprofsx" Or StriCmd = "insprofdx" Or StriCmd = "progdaterr" Or StriCmd = "prgl1l2" Then
                    MessageBox.Show(MsgLoader.GetMsg(1414), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Setup 3 returns False right after the single warning, with no further
                    ' dialog.
                    Return False
                Else

                    Return True
                End If
            ' Setup 2 accepts every command, including the names that setups 1 and 3 block.
            Case 2
                Return True
            ' Any ThpFinCAD other than 1, 2 or 3 rejects every command and shows no
            ' message.
            Case Else
                Return False
        End Select


    End Function
    ''' <summary>
    ''' Returns False, after a warning, for the commands listed below that cannot run while the link
    ''' is active. True lets the command proceed.
    ''' </summary>
    Public Function ComandoLinkAttivo(ByVal StriCmd As String) As Boolean

        ' Or does not short-circuit, so every operand runs on each call. All the MsgLoader lookups
        ' happen, and StriCmd.StartsWith is always reached, which throws if StriCmd is Nothing.
        ' Any name that begins with "cont" or "drone" matches by prefix, so it is caught here
        ' without being listed.
        If StriCmd = "empin" Or _
            StriCmd = "pregeoin" Or _
            StriCmd = MsgLoader.GetMsg(2004) Or _
        StriCmd = MsgLoader.GetMsg(2002) Or _
        StriCmd = "regdatiin" Or _
        StriCmd = "rilgoogle" Or _
        StriCmd = "vistalibretto" Or _
        StriCmd = "vistapisez_v" Or _
        StriCmd = "vistapisez_o" Or _
        StriCmd = "vistasez3d_v" Or _
        StriCmd = "vistasez3d_o" Or _
        StriCmd = "vistasezlib_v" Or _
        StriCmd = "vistasezlib_o" Or _
       StriCmd = MsgLoader.GetMsg(30) Or _
         StriCmd = MsgLoader.GetMsg(2001) Or _
        StriCmd = "rilbing" Or _
            StriCmd = MsgLoader.GetMsg(1103) Or _
        StriCmd = MsgLoader.GetMsg(8) Or _
        StriCmd = MsgLoader.GetMsg(868) Or _
        StriCmd = MsgLoader.GetMsg(872) Or _
        StriCmd = MsgLoader.GetMsg(867) Or _
        StriCmd = MsgLoader.GetMsg(912) Or _
        StriCmd = MsgLoader.GetMsg(2369) Or _
        StriCmd = MsgLoader.GetMsg(1262) Or _
        StriCmd = "rasterradd" Or _
        StriCmd = "rasterraddcad" Or _
        StriCmd = "rasterriddis" Or _
        StriCmd = MsgLoader.GetMsg(890) Or _
        StriCmd = MsgLoader.GetMsg(893) Or _
        StriCmd = MsgLoader.GetMsg(900) Or _
        StriCmd = MsgLoader.GetMsg(904) Or _
        StriCmd = MsgLoader.GetMsg(887) Or _
        StriCmd = MsgLoader.GetMsg(876) Or _
        StriCmd = MsgLoader.GetMsg(880) Or _
        StriCmd = MsgLoader.GetMsg(2378) Or _
        StriCmd = MsgLoader.GetMsg(1272) Or _
        StriCmd = MsgLoader.GetMsg(1274) Or _
        StriCmd = MsgLoader.GetMsg(1276) Or _
        StriCmd = MsgLoader.GetMsg(1278) Or _
        StriCmd = "rastertrasp" Or _
        StriCmd = "rasterfil" Or _
        StriCmd = MsgLoader.GetMsg(1282) Or _
        StriCmd = MsgLoader.GetMsg(1100) Or _
        StriCmd = MsgLoader.GetMsg(896) Or _
        StriCmd = MsgLoader.GetMsg(29) Or _
        StriCmd = MsgLoader.GetMsg(492) Or _
        StriCmd = MsgLoader.GetMsg(1108) Or _
        StriCmd = MsgLoader.GetMsg(1110) Or _
        StriCmd = MsgLoader.GetMsg(1109) Or _
        StriCmd = MsgLoader.GetMsg(1102) Or _
        StriCmd = MsgLoader.GetMsg(1102) Or _
        StriCmd = MsgLoader.GetMsg(1199) Or _
        StriCmd = MsgLoader.GetMsg(1197) Or _
        StriCmd = MsgLoader.GetMsg(1203) Or _
        StriCmd = MsgLoader.GetMsg(2519) Or _
        StriCmd = MsgLoader.GetMsg(2510) Or _
        StriCmd = MsgLoader.GetMsg(1085) Or _
        StriCmd = MsgLoader.GetMsg(2035) Or _
       StriCmd = "sisterout" Or _
       StriCmd = "firmapdf" Or _
    StriCmd = "empin" Or _
            StriCmd = MsgLoader.GetMsg(10) Or _
        StriCmd = MsgLoader.GetMsg(2008) Or _
        StriCmd = MsgLoader.GetMsg(2412) Or _
              StriCmd = MsgLoader.GetMsg(2389) Or _
        StriCmd = MsgLoader.GetMsg(2390) Or _
              StriCmd = MsgLoader.GetMsg(2391) Or _
        StriCmd = MsgLoader.GetMsg(2392) Or _
              StriCmd = MsgLoader.GetMsg(2393) Or _
        StriCmd = MsgLoader.GetMsg(2394) Or _
              StriCmd = MsgLoader.GetMsg(2395) Or _
        StriCmd = MsgLoader.GetMsg(2396) Or _
              StriCmd = MsgLoader.GetMsg(2397) Or _
        StriCmd = MsgLoader.GetMsg(2398) Or _
          StriCmd = MsgLoader.GetMsg(2399) Or _
        StriCmd = MsgLoader.GetMsg(2400) Or _
              StriCmd = MsgLoader.GetMsg(2373) Or _
        StriCmd = MsgLoader.GetMsg(1284) Or _
        StriCmd = MsgLoader.GetMsg(1286) Or _
        StriCmd = MsgLoader.GetMsg(1296) Or _
        StriCmd = MsgLoader.GetMsg(1290) Or _
        StriCmd = MsgLoader.GetMsg(925) Or _
        StriCmd = MsgLoader.GetMsg(1294) Or _
         StriCmd.StartsWith("contorno") Or StriCmd.StartsWith("cont") Or _
        StriCmd = "monografiapf" Or _
        StriCmd = "distpfmis" Or _
        StriCmd = "distpftaf" Or _
        StriCmd = "pregeopv" Or _
        StriCmd = "pregeopd" Or _
        StriCmd = "cancpvpd" Or _
        StriCmd = MsgLoader.GetMsg(1306) Or _
    StriCmd = MsgLoader.GetMsg(1307) Or _
    StriCmd = MsgLoader.GetMsg(1308) Or _
    StriCmd = MsgLoader.GetMsg(1309) Or _
        StriCmd = MsgLoader.GetMsg(1310) Or _
        StriCmd = MsgLoader.GetMsg(1345) Or _
        StriCmd = MsgLoader.GetMsg(1346) Or _
        StriCmd = MsgLoader.GetMsg(1347) Or _
        StriCmd = MsgLoader.GetMsg(1348) Or _
        StriCmd = MsgLoader.GetMsg(1349) Or _
    StriCmd = MsgLoader.GetMsg(2504) Or _
        StriCmd = "archpunti" Or _
    StriCmd.StartsWith("drone") Then

            ' Of the listed commands only "pregeoin" can pass, and only while rito.checkLanguage()
            ' returns 0. Every other listed command shows message 1378 and returns False.
            If rito.checkLanguage() = 0 And StriCmd = "pregeoin" Then 'il doc pregeo non si puo aprire mentre è impostato l'inglese
                ' Example: "pregeoin" returns True when checkLanguage() gives 0 and gets message
                ' 1378 for any other value. Because And does not short-circuit, checkLanguage is
                ' called for every listed command, not only for "pregeoin".
                Return True
            Else
                ' The title is message 458, the same title ComandoValido uses for its warnings.
                ' For example, typing "contdiv" or the 1103 point selection while the link is
                ' active ends here.
                MessageBox.Show(MsgLoader.GetMsg(1378), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' A listed command gets False after the warning, whatever EseguiComandoInviato
                ' would have prepared for it.
                Return False
            End If

        Else

            ' A command that is not in the list is always allowed, with no message.
            Return True

        End If


    End Function


End Class
