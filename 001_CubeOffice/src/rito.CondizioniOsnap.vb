' Two read-only predicates decide whether object snapping applies right now, based on the form's
' current command name VarCmdP and its step counter VarCmdS. OsnapAttivo picks exact
' command-and-step pairs where snapping is active. SiSimboloOsnap accepts a wider set, often any
' step of a command, where the snap symbol may be shown. Neither changes state. The answer depends
' only on VarCmdP, VarCmdS, TipoGrips and, for one case, LocalVarInteger(2), so callers must query
' again after the command or step advances. Command names come either from MsgLoader.GetMsg by id
' or from literal strings.
Imports System.Math
Imports Ini
Imports System.Data.SqlTypes
Imports System.Data.OleDb
Imports System.Data.Sql
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region " Variabili "


    ' informazioni coerenti col punto inquadrato per la barra di stato

#End Region

#Region " Funzioni Comuni per i Rilievi Multipli "

    ' funzione che indica la condizione di attivazione dell'OSNAP
    Private Function OsnapAttivo() As Boolean
        ' Each alternative pairs a command name with the step or steps at which it qualifies.
        ' Because And binds tighter than Or in VB, every "name And step" pair groups on its own,
        ' and parentheses appear only where a pair allows several steps. Or and And do not
        ' short-circuit, so every GetMsg lookup runs on each call. An empty command name with
        ' TipoGrips above zero also counts as active, which covers grips outside any command.
        ' Example: VarCmdP "dissez" with VarCmdS 5 returns True, but with VarCmdS 3 it does not.
        If VarCmdP = MsgLoader.GetMsg(24) And VarCmdS = 2 Or VarCmdP = MsgLoader.GetMsg(23) And VarCmdS = 2 Or VarCmdP = MsgLoader.GetMsg(25) And VarCmdS = 2 Or _
        VarCmdP = MsgLoader.GetMsg(1105) And VarCmdS = 4 Or VarCmdP = "" And TipoGrips > 0 Or VarCmdP = MsgLoader.GetMsg(26) And VarCmdS > 1 Or _
        VarCmdP = MsgLoader.GetMsg(1101) And VarCmdS = 2 Or VarCmdP = MsgLoader.GetMsg(1106) And VarCmdS = 4 Or VarCmdP = MsgLoader.GetMsg(1107) And VarCmdS = 4 Or _
        VarCmdP = MsgLoader.GetMsg(1108) And VarCmdS = 4 Or VarCmdP = MsgLoader.GetMsg(2364) And VarCmdS = 2 Or VarCmdP = MsgLoader.GetMsg(803) And VarCmdS = 2 Or _
        VarCmdP = MsgLoader.GetMsg(890) And VarCmdS = 3 Or VarCmdP = MsgLoader.GetMsg(893) And VarCmdS = 3 Or VarCmdP = MsgLoader.GetMsg(1122) And VarCmdS = 2 Or _
        VarCmdP = MsgLoader.GetMsg(1109) And VarCmdS = 4 Or VarCmdP = MsgLoader.GetMsg(1098) And VarCmdS > 1 Or VarCmdP = MsgLoader.GetMsg(1232) And VarCmdS = 2 Or _
        VarCmdP = MsgLoader.GetMsg(1233) And VarCmdS = 4 Or VarCmdP = MsgLoader.GetMsg(1237) And VarCmdS > 1 Or VarCmdP = MsgLoader.GetMsg(1239) And VarCmdS > 1 Or _
        VarCmdP = MsgLoader.GetMsg(27) And VarCmdS = 2 Or VarCmdP = MsgLoader.GetMsg(28) And VarCmdS = 2 Or VarCmdP = MsgLoader.GetMsg(491) And VarCmdS = 2 Or _
        VarCmdP = MsgLoader.GetMsg(1110) And (VarCmdS = 4 Or VarCmdS = 6) Or VarCmdP = MsgLoader.GetMsg(1127) And VarCmdS = 3 Or _
        VarCmdP = MsgLoader.GetMsg(1128) And VarCmdS = 3 Or VarCmdP = MsgLoader.GetMsg(1129) And VarCmdS = 3 Or VarCmdP = MsgLoader.GetMsg(1124) And VarCmdS = 2 Or _
        VarCmdP = MsgLoader.GetMsg(1099) And VarCmdS = 2 Or VarCmdP = MsgLoader.GetMsg(29) And (VarCmdS = 2 Or VarCmdS = 3) Or _
        VarCmdP = MsgLoader.GetMsg(1249) And VarCmdS = 4 Or VarCmdP = MsgLoader.GetMsg(1123) And VarCmdS = 2 Or VarCmdP = MsgLoader.GetMsg(2010) And VarCmdS = 4 Or _
        VarCmdP = MsgLoader.GetMsg(1262) And VarCmdS = 4 Or VarCmdP = "rasterradd" And VarCmdS = 4 Or VarCmdP = "dissez" And VarCmdS = 5 Or _
        VarCmdP = "dissezmul" And VarCmdS = 5 Or VarCmdP = "orientalib" And (VarCmdS = 2 Or VarCmdS = 4) Or VarCmdP = "gpsptinq" And VarCmdS = 2 Or _
        VarCmdP = "disprof" And VarCmdS = 5 Or VarCmdP = "dtmpp" And VarCmdS = 2 Or _
        VarCmdP = MsgLoader.GetMsg(2037) And VarCmdS = 3 _
        Then Return True
        ' Reached when no name-and-step pair matches, including the case of an empty VarCmdP while
        ' TipoGrips is zero or below.
        Return False
    End Function

    ' funzione che definisce i simboli disponibili per l'OSnap commands
    Private Function SiSimboloOsnap() As Boolean
        ' This set is wider than OsnapAttivo, since many commands here match at every step, so the
        ' symbol can be shown before snapping itself is active. Precedence matters here too: in
        ' the first clause only the GetMsg(25) name is limited to steps 1 and 2, while the
        ' GetMsg(24) and GetMsg(23) names match at any step. The "divarea" case also needs
        ' LocalVarInteger(2) to equal 3, and several GetMsg ids match only while VarCmdS is below
        ' 10. Example: "dissez" at step 3 returns True here but False from OsnapAttivo; "dtmpp"
        ' matches steps 1 and 2 here but only step 2 there.
        If VarCmdP = MsgLoader.GetMsg(24) Or VarCmdP = MsgLoader.GetMsg(23) Or VarCmdP = MsgLoader.GetMsg(25) And (VarCmdS = 1 Or VarCmdS = 2) Or _
            VarCmdP = MsgLoader.GetMsg(1105) And (VarCmdS = 3 Or VarCmdS = 4) Or VarCmdP = "" And TipoGrips > 0 Or VarCmdP = MsgLoader.GetMsg(26) Or _
            VarCmdP = MsgLoader.GetMsg(1101) Or VarCmdP = MsgLoader.GetMsg(1106) And (VarCmdS = 3 Or VarCmdS = 4) Or _
            VarCmdP = MsgLoader.GetMsg(1107) And (VarCmdS = 3 Or VarCmdS = 4) Or VarCmdP = MsgLoader.GetMsg(1108) And (VarCmdS = 3 Or VarCmdS = 4) Or _
            VarCmdP = MsgLoader.GetMsg(2364) And (VarCmdS = 1 Or VarCmdS = 2) Or VarCmdP = MsgLoader.GetMsg(803) And (VarCmdS = 1 Or VarCmdS = 2) Or _
            VarCmdP = MsgLoader.GetMsg(1115) And (VarCmdS = 2 Or VarCmdS = 3) Or VarCmdP = MsgLoader.GetMsg(890) And (VarCmdS = 2 Or VarCmdS = 3) Or _
            VarCmdP = MsgLoader.GetMsg(893) And (VarCmdS = 2 Or VarCmdS = 3) Or VarCmdP = MsgLoader.GetMsg(868) And VarCmdS = 1 Or _
            VarCmdP = MsgLoader.GetMsg(2369) And (VarCmdS = 2 Or VarCmdS = 3) Or VarCmdP = MsgLoader.GetMsg(1122) And (VarCmdS = 1 Or VarCmdS = 2) Or _
            VarCmdP = MsgLoader.GetMsg(1109) And (VarCmdS = 3 Or VarCmdS = 4) Or VarCmdP = MsgLoader.GetMsg(11) And VarCmdS = 3 Or VarCmdP = MsgLoader.GetMsg(12) And VarCmdS = 1 Or _
            VarCmdP = MsgLoader.GetMsg(1098) Or VarCmdP = MsgLoader.GetMsg(1232) Or VarCmdP = MsgLoader.GetMsg(1233) And (VarCmdS = 3 Or VarCmdS = 4) Or _
            VarCmdP = MsgLoader.GetMsg(1237) Or VarCmdP = MsgLoader.GetMsg(1239) Or VarCmdP = MsgLoader.GetMsg(27) Or VarCmdP = MsgLoader.GetMsg(28) Or _
            VarCmdP = MsgLoader.GetMsg(491) Or VarCmdP = MsgLoader.GetMsg(1110) And VarCmdS > 2 Or VarCmdP = MsgLoader.GetMsg(1127) Or VarCmdP = MsgLoader.GetMsg(1128) Or _
            VarCmdP = MsgLoader.GetMsg(1129) Or VarCmdP = MsgLoader.GetMsg(1124) Or VarCmdP = MsgLoader.GetMsg(1103) And VarCmdS = 3 Or _
            VarCmdP = MsgLoader.GetMsg(1099) Or VarCmdP = MsgLoader.GetMsg(1246) And VarCmdS = 1 Or VarCmdP = MsgLoader.GetMsg(8) And VarCmdS = 1 Or VarCmdP = MsgLoader.GetMsg(29) Or _
            VarCmdP = MsgLoader.GetMsg(900) And (VarCmdS = 2 Or VarCmdS = 3) Or VarCmdP = MsgLoader.GetMsg(1189) And VarCmdS = 1 Or _
            VarCmdP = MsgLoader.GetMsg(1192) And VarCmdS = 2 Or VarCmdP = MsgLoader.GetMsg(1249) And (VarCmdS = 3 Or VarCmdS = 4) Or _
            VarCmdP = "divarea" And VarCmdS = 3 And LocalVarInteger(2) = 3 Or _
            VarCmdP = MsgLoader.GetMsg(1123) And (VarCmdS = 1 Or VarCmdS = 2 Or VarCmdS = 3) _
            Or VarCmdP = MsgLoader.GetMsg(1084) And VarCmdS = 1 Or VarCmdP = MsgLoader.GetMsg(2010) _
            And (VarCmdS = 3 Or VarCmdS = 4 Or VarCmdS = 5 Or VarCmdS = 6) Or VarCmdP = MsgLoader.GetMsg(1262) And (VarCmdS = 3 Or VarCmdS = 4 Or VarCmdS = 5 Or VarCmdS = 6) Or _
            VarCmdP = "rasterradd" And (VarCmdS = 3 Or VarCmdS = 4) Or _
            VarCmdP = "dissez" Or _
            VarCmdP = "nuvgeoref" Or VarCmdP = "nuvallin" Or VarCmdP = "spiana" And VarCmdS > 1 Or VarCmdP = "pianipr" And VarCmdS > 1 Or _
            VarCmdP = "dissezmul" Or _
            VarCmdP = MsgLoader.GetMsg(1212) Or _
            VarCmdP = MsgLoader.GetMsg(1213) Or _
            VarCmdP = MsgLoader.GetMsg(1214) Or _
            VarCmdP = MsgLoader.GetMsg(1215) Or _
            VarCmdP = "xyzdagraf" And VarCmdS = 2 Or VarCmdP = "orientalib" Or _
            VarCmdP = MsgLoader.GetMsg(1121) And VarCmdS = 1 Or VarCmdP = "inqdagraf" And VarCmdS = 2 Or _
            VarCmdP = "gpsptinq" And VarCmdS = 2 Or VarCmdP = "gpsriftrc" And VarCmdS = 2 Or VarCmdP = "gpstraccxyz" And VarCmdS = 1 Or _
            VarCmdP = MsgLoader.GetMsg(1306) And VarCmdS < 10 Or VarCmdP = MsgLoader.GetMsg(1307) And VarCmdS < 10 Or VarCmdP = MsgLoader.GetMsg(1308) And VarCmdS < 10 Or _
            VarCmdP = MsgLoader.GetMsg(1309) And VarCmdS < 10 Or VarCmdP = MsgLoader.GetMsg(1310) And VarCmdS < 10 Or VarCmdP = MsgLoader.GetMsg(1345) And VarCmdS < 10 Or _
            VarCmdP = MsgLoader.GetMsg(1346) And VarCmdS < 10 Or VarCmdP = MsgLoader.GetMsg(1347) And VarCmdS < 10 Or VarCmdP = MsgLoader.GetMsg(1348) And VarCmdS < 10 Or _
            VarCmdP = "tpspicch" Or VarCmdP = MsgLoader.GetMsg(896) And VarCmdS > 2 Or _
            VarCmdP = MsgLoader.GetMsg(1349) And VarCmdS < 10 Or VarCmdP = "disprof" Or VarCmdP = "dtmpp" And (VarCmdS = 1 Or VarCmdS = 2) Or _
            VarCmdP = MsgLoader.GetMsg(2037) And (VarCmdS = 2 Or VarCmdS = 3) _
        Then Return True
        ' Any unlisted name, or a listed name at a step outside its range, yields False, so
        ' callers treat that state as having no snap symbol.
        Return False
    End Function

#End Region

End Class
