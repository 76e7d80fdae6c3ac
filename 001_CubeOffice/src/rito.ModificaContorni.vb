' Lets the user edit contours of the active document step by step; a contour is a vertex list of
' topographic points. Each editing routine receives the typed or picked command text and advances
' the form-level state VarCmdS. Picks are kept between calls in LocalVarInteger, NumVC and the
' Vett* arrays. Vertices are stored in StriPunti as point names, each followed by "|";
' var_global.estrai splits that string into var_global.StrEstr. Every edit first writes an undo
' record to var_global.MemUndo, then rewrites the contour and calls ElaboraContorno,
' RigeneraGrafica and AggiornaAutoGestioneProgetto, while insertions and additions refuse points
' from another idLibretto.
Imports CubeDoc

Imports CubeDoc.Types
Imports System.IO
Imports System.Runtime.InteropServices
Imports ExifLib
Imports ExifMetadata
Imports MappeInternet

Imports LibrettoMisure
Imports System.Windows.Forms.Ribbon
Imports Pregeo1060

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Fills the ByRef parameters from the selected contours. The first selected contour supplies
    ''' every value, NumSel counts the selected contours and idSel keeps the first one's index. Each
    ''' further selected contour turns a differing field into a marker: -10 for numbers, "[xxx]" for
    ''' text. Example: two selected contours on layers 3 and 5 give NumSel 2 and Layer -10. With no
    ''' selection nothing is assigned, so the caller's initial values come back unchanged.
    ''' </summary>
    Private Sub AnalizzaSelezioneContorni(ByRef NumSel As Integer, ByRef idSel As Integer, ByRef TipoCont As Short, ByRef Layer As Short, ByRef NomeCont As String,
                                          ByRef Qualita As String, ByRef Classe As Short, ByRef SupCens As Single, ByRef RA As Single, ByRef RD As Single,
                                          ByRef Ditta As Int16, ByRef Madre As String, ByRef idLibretto As Short, ByRef areainclinata As Double, ByRef perimetro As Double, ByRef perimetroinclinato As Double,
                                          ByRef proprietario As String, ByRef località As String, ByRef nota1 As String, ByRef nota2 As String)
        Dim Cont As Contorno
        Dim icont As Integer
        Dim FlagP As Integer

        Dim Qs As CubeDoc.CubeContorni = var_global.getActiveDocument.GetContorni
        FlagP = 0


        ' Contour indices are 1-based and run from 1 to GetCount.
        For icont = 1 To Qs.GetCount
            Cont = Qs.ContornoByIndex(icont)
            If Cont.Sel Then
                NumSel = 1
                Layer = Cont.layer
                TipoCont = Cont.Tipo
                ' A Nothing name, quality or mother is returned as an empty string, so these
                ' outputs are never Nothing.
                If Not IsNothing(Cont.Nome) Then
                    NomeCont = Cont.Nome
                Else
                    NomeCont = ""
                End If
                If Not IsNothing(Cont.Qualita) Then
                    Qualita = Cont.Qualita
                Else
                    Qualita = ""
                End If

                If Not IsNothing(Cont.Madre) Then
                    Madre = Cont.Madre
                Else
                    Madre = ""
                End If
                Classe = Cont.Classe
                SupCens = Cont.SupCens
                RA = Cont.RA
                RD = Cont.RD
                Ditta = Cont.Ditta
                idLibretto = Cont.idLibretto
                areainclinata = Cont.SupCensEsposta
                perimetro = Cont.Perimetro
                perimetroinclinato = Cont.PerimetroInclinato
                ' Area on slope, both perimeters, owner, locality and notes are read only here.
                ' The second loop never compares them, so with several selected contours they
                ' carry the first contour's values.
                proprietario = Cont.Proprietario
                località = Cont.Località
                nota1 = Cont.Nota1
                nota2 = Cont.Nota2

                idSel = icont
                ' FlagP keeps the first selected index and also serves as the found flag, since
                ' any nonzero index tests true below.
                FlagP = icont
                Exit For
            End If
        Next
        If FlagP Then
            For icont = FlagP + 1 To Qs.GetCount
                Cont = Qs.ContornoByIndex((icont))
                If Cont.Sel Then
                    NumSel = NumSel + 1
                    If Layer <> Cont.layer Then
                        Layer = -10
                    End If
                    If TipoCont <> Cont.Tipo Then
                        TipoCont = -10
                    End If
                    ' A later contour whose text field is Nothing is skipped, so it never forces
                    ' the "[xxx]" marker.
                    If Not IsNothing(Cont.Nome) Then
                        If NomeCont <> Cont.Nome Then
                            NomeCont = "[xxx]"
                        End If
                    End If
                    If Not IsNothing(Cont.Qualita) Then
                        If Qualita <> Cont.Qualita Then
                            Qualita = "[xxx]"
                        End If
                    End If
                    If IsNothing(Cont.Madre) = False Then
                        If Madre <> Cont.Madre Then
                            Madre = "[xxx]"
                        End If
                    End If
                    If Classe <> Cont.Classe Then
                        Classe = -10
                    End If
                    ' Single values are compared exactly, so any difference at all yields -10.
                    If SupCens <> Cont.SupCens Then
                        SupCens = -10
                    End If
                    If RA <> Cont.RA Then
                        RA = -10
                    End If
                    If RD <> Cont.RD Then
                        RD = -10
                    End If
                    If Ditta <> Cont.Ditta Then
                        Ditta = -10
                    End If
                    If idLibretto <> Cont.idLibretto Then
                        idLibretto = -10
                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Two-step command that inserts an existing topographic point into a segment of a contour. In
    ''' state 1 the picked point's index is parked in LocalVarInteger(0). In state 2 the picked
    ''' contour and segment IdTratto receive that point, and the command returns to state 1 for the
    ''' next insertion. The point must share the contour's idLibretto.
    ''' </summary>
    Private Sub InserisciPuntoCont(StriCmd As String)
        Dim objDoc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim QLayer As CubeDoc.CubeLayers = objDoc.GetLayers
        Dim QPts As CubeDoc.CubePuntiTopo = objDoc.GetPuntiTopo
        Dim QCont As CubeDoc.CubeContorni = objDoc.GetContorni
        Dim Pt As CubeDoc.CubePuntoTopo
        Dim PosP As CubeDoc.Types.co3d
        Dim Cont As Contorno
        Dim TipoLay As Int16
        Dim LblP As String
        Dim IdPuntoCont As Integer
        Dim IdTratto As Integer
        Dim NumVert As Integer
        Dim NumUndo As Integer
        Dim KV As Int16
        Dim QualitaNewLin As String

        If VarCmdS = 1 Then
            If SelezionaSingoloPuntoTopo(StriCmd, PosP, TipoLay, IdPuntoCont) Then
                If IdPuntoCont > 0 Then
                    Pt = QPts.PointByIndex(IdPuntoCont)
                    LblIstruz.Text = "Seleziona il tratto di contorno"
                    VarCmdS = 2
                    VarCmdOpDef = ""
                    ' Kept in a form field because Pt and IdPuntoCont are locals and do not
                    ' survive until the next call in state 2.
                    Me.LocalVarInteger(0) = IdPuntoCont
                    P1Click = Pt.Pos
                End If
            End If
        ElseIf VarCmdS = 2 Then
            ' SelezionaSingoloContorno reuses IdPuntoCont for the contour index and reports the
            ' picked segment in IdTratto.
            If SelezionaSingoloContorno(StriCmd, TipoLay, IdPuntoCont, IdTratto, PosP) Then
                If IdPuntoCont > 0 Then
                    Pt = QPts.PointByIndex(Me.LocalVarInteger(0))
                    Cont = QCont.ContornoByIndex(IdPuntoCont)
                    If Cont.idLibretto <> Pt.idLibretto Then
                        MessageBox.Show("Punto non valido! Il contorno deve avere tutti i punti appartenenti al medesimo libretto", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    ' estrai splits StriPunti on "|" into var_global.StrEstr. The trailing
                    ' separator yields one extra empty piece, hence the minus one: "A|B|C|" gives
                    ' 3 vertices.
                    NumVert = var_global.estrai("|", Cont.StriPunti) - 1
                    ' Requires at least two vertices and a segment index below the vertex count.
                    ' Otherwise nothing happens and the command stays in state 2.
                    If NumVert > 1 And IdTratto < NumVert Then
                        var_global.ReindirFileUndo()

                        ' Undo record header: an Int16 tag (44 here), then ThpFinCAD, then 4
                        ' skipped bytes that hold the Integer count MemorizzaDatiUndoContorno
                        ' accumulates in NumUndo.
                        var_global.MemUndo.Write(CType(44, Int16))
                        var_global.MemUndo.Write(var_global.ThpFinCAD)
                        var_global.MemUndo.Seek(4, SeekOrigin.Current)
                        NumUndo = 0
                        MemorizzaDatiUndoContorno(NumUndo, Cont, IdPuntoCont)
                        ' Writes back the count that MemorizzaDatiUndoContorno returned in
                        ' NumUndo. Undo reads this slot, so the stream must be closed only after
                        ' this write.
                        var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                        var_global.MemUndo.Write(NumUndo)
                        var_global.MemUndo.Close()

                        QualitaNewLin = ""
                        ' NumVert is still the vertex count from estrai. The point name goes
                        ' right after vertex IdTratto, i.e. inside segment IdTratto. Example:
                        ' "A|B|C|" with IdTratto 2 becomes "A|B|P|C|".
                        For KV = 1 To NumVert
                            QualitaNewLin = QualitaNewLin & var_global.StrEstr(KV - 1) & "|"
                            If (KV = IdTratto) Then
                                QualitaNewLin = QualitaNewLin & Pt.Nome & "|"
                            End If
                        Next
                        Cont.StriPunti = QualitaNewLin
                        ' The inserted name lengthens the list by one vertex. ElaboraContorno runs
                        ' only after StriPunti and NumV both reflect it.
                        Cont.NumV = NumVert + 1
                        ElaboraContorno(IdPuntoCont)
                        RigeneraGrafica(False)
                        AggiornaAutoGestioneProgetto()
                        LblIstruz.Text = "Seleziona il punto topografico da inserire {tab}bella"
                        VarCmdS = 1
                        ' Back to state 1 with GetMsg(1070) as the default option and the parked
                        ' point index cleared.
                        VarCmdOpDef = MsgLoader.GetMsg(1070)
                        Me.LocalVarInteger(0) = 0
                    End If

                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Two-step command that removes a topographic point from a contour. State 1 parks the picked
    ''' point's index in LocalVarInteger(0). State 2 picks the contour and rebuilds StriPunti
    ''' without that point's name. Contours of exactly two vertices are refused, since removing one
    ''' would leave a single point.
    ''' </summary>
    Private Sub RimuoviPuntoCont(StriCmd As String)
        Dim objDoc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim QLayer As CubeDoc.CubeLayers = objDoc.GetLayers
        Dim QPts As CubeDoc.CubePuntiTopo = objDoc.GetPuntiTopo
        Dim QCont As CubeDoc.CubeContorni = objDoc.GetContorni
        Dim Pt As CubeDoc.CubePuntoTopo
        Dim PosP As CubeDoc.Types.co3d
        Dim Cont As Contorno
        Dim TipoLay As Int16
        Dim LblP As String
        Dim IdPuntoCont As Integer
        Dim IdTratto As Integer
        Dim NumVert As Integer
        Dim NumUndo As Integer
        Dim Qconta As Integer
        Dim KV As Int16
        Dim QualitaNewLin As String

        If VarCmdS = 1 Then
            If SelezionaSingoloPuntoTopo(StriCmd, PosP, TipoLay, IdPuntoCont) Then
                If IdPuntoCont > 0 Then
                    LblIstruz.Text = "Seleziona il contorno"
                    VarCmdS = 2
                    VarCmdOpDef = ""
                    Me.LocalVarInteger(0) = IdPuntoCont
                End If
            End If
        ElseIf VarCmdS = 2 Then
            If SelezionaSingoloContorno(StriCmd, TipoLay, IdPuntoCont, IdTratto, PosP) Then
                If IdPuntoCont > 0 Then
                    Cont = QCont.ContornoByIndex(IdPuntoCont)

                    If Cont.NumV = 2 Then
                        MessageBox.Show("Il contorno selezionato dispone solo di 2 punti, impossibile rimuovere uno dei 2. Se il contorno non serve più si può eliminare.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    NumVert = var_global.estrai("|", Cont.StriPunti) - 1
                    ' The picked segment only gates the edit through this check. Which vertex is
                    ' removed is decided by name below.
                    If NumVert > 1 And IdTratto < NumVert Then
                        var_global.ReindirFileUndo()

                        ' Same undo layout as in InserisciPuntoCont, tagged 45.
                        var_global.MemUndo.Write(CType(45, Int16))
                        var_global.MemUndo.Write(var_global.ThpFinCAD)
                        var_global.MemUndo.Seek(4, SeekOrigin.Current)
                        NumUndo = 0
                        MemorizzaDatiUndoContorno(NumUndo, Cont, IdPuntoCont)
                        var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                        var_global.MemUndo.Write(NumUndo)
                        var_global.MemUndo.Close()

                        QualitaNewLin = ""
                        Qconta = 0
                        Pt = QPts.PointByIndex(Me.LocalVarInteger(0))
                        ' The name comparison ignores case, and every matching vertex is dropped,
                        ' not only one: a closed "A|B|C|A|" losing A becomes "B|C|". If the point
                        ' is not in the contour, the list stays the same but the undo record has
                        ' already been written.
                        For KV = 1 To NumVert
                            If (String.Compare(Pt.Nome, var_global.StrEstr(KV - 1), True) <> 0) Then
                                QualitaNewLin = QualitaNewLin & var_global.StrEstr(KV - 1) & "|"
                                Qconta = Qconta + 1
                            End If
                        Next
                        Cont.StriPunti = QualitaNewLin
                        ' NumV becomes the number of vertices kept, counted in Qconta.
                        Cont.NumV = Qconta
                        ElaboraContorno(IdPuntoCont)
                        RigeneraGrafica(False)
                        AggiornaAutoGestioneProgetto()
                        LblIstruz.Text = "Seleziona il punto topografico da rimuovere"
                        VarCmdS = 1
                        VarCmdOpDef = ""
                        Me.LocalVarInteger(0) = 0
                    End If

                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Multi-step command that adds a sequence of picked points to the start or end of an open
    ''' contour. State 1 collects points in the 1-based arrays VettCoord, VettPuntiCont and
    ''' VettColTl, counted by NumVC. State 2 with the confirm text GetMsg(601) moves on, and state 3
    ''' picks the contour. State 4 reads the end-or-start choice and writes the names in.
    ''' LocalVarInteger(1) holds the first point's idLibretto until state 3 and the contour index
    ''' afterwards.
    ''' </summary>
    Private Sub AggiungiPuntiContorno(StriCmd As String)
        Dim objDoc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim QLayer As CubeDoc.CubeLayers = objDoc.GetLayers
        Dim QPts As CubeDoc.CubePuntiTopo = objDoc.GetPuntiTopo
        Dim QCont As CubeDoc.CubeContorni = objDoc.GetContorni
        Dim Pt As CubeDoc.CubePuntoTopo



        Dim PosP As CubeDoc.Types.co3d
        Dim Cont As Contorno
        Dim TipoLay As Int16
        Dim IdPuntoCont As Integer
        Dim IdTratto As Integer
        Dim LblP As String
        Dim NumVert As Integer

        Dim KV As Int16
        Dim QualitaNewLin As String

        If VarCmdS = 1 Then
            If SelezionaSingoloPuntoTopo(StriCmd, PosP, TipoLay, IdPuntoCont) Then
                If IdPuntoCont > 0 Then
                    Pt = QPts.PointByIndex(IdPuntoCont)
                    ' The first pick fixes the libretto that every later pick and the target
                    ' contour must match.
                    If NumVC = 0 Then
                        LocalVarInteger(1) = Pt.idLibretto
                    ElseIf NumVC > 0 Then
                        If Pt.idLibretto <> Me.LocalVarInteger(1) Then
                            MessageBox.Show("Punto non valido! Il contorno deve avere tutti i punti appartenenti al medesimo libretto", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                    End If

                    ' The arrays grow by one with Preserve. Slot 0 of the coordinate and name
                    ' arrays is never filled here.
                    NumVC = NumVC + 1
                    ReDim Preserve VettCoord(NumVC)
                    ReDim Preserve VettPuntiCont(NumVC)
                    ReDim Preserve VettColTl(NumVC)
                    VettCoord(NumVC) = Pt.Pos
                    VettPuntiCont(NumVC) = Pt.Nome
                    ' VettColTl is filled one slot behind, with the style code the line menu
                    ' handlers last stored in LocalVarInteger(0): the first pick writes slot 0,
                    ' the second slot 1.
                    VettColTl(NumVC - 1) = Me.LocalVarInteger(0)
                    P1Click = Pt.Pos
                End If
            End If


        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If NumVC = 0 Then
                MessageBox.Show("Selezionare almeno un punto da aggiungere", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS = 1
            Else
                LblIstruz.Text = "Seleziona il contorno"
                VarCmdS = 3
                VarCmdOpDef = ""
            End If
        ElseIf VarCmdS = 3 Then
            If SelezionaSingoloContorno(StriCmd, TipoLay, IdPuntoCont, IdTratto, PosP) Then
                If IdPuntoCont > 0 Then
                    ' Only open contours are accepted. ContornoChiuso also erases
                    ' var_global.StrEstr, which this branch does not read afterwards.
                    If ContornoChiuso(IdPuntoCont) Then
                        MessageBox.Show("Impossibile aggiungere punti ad un contorno chiuso. Utilizzare il comando 'Inserisci punti'", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    If QCont.ContornoByIndex(IdPuntoCont).idLibretto <> Me.LocalVarInteger(1) Then
                        MessageBox.Show("Contorno non valido! Il contorno selezionato appartiene ad un libretto diverso dai punti selezionati", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' From here on LocalVarInteger(1) holds the contour index, not the libretto
                    ' id, and state 4 reads it as such.
                    LocalVarInteger(1) = IdPuntoCont

                    LblIstruz.Text = MsgLoader.GetMsg(1072)
                    VarCmdS = 4
                    VarCmdOpDef = MsgLoader.GetMsg(825)
                End If
            End If
        ElseIf VarCmdS = 4 Then
            ' StriCmd is lowercased before it is compared with GetMsg(825), the default offered in
            ' state 3. GetMsg(1067) selects the start instead.
            If StriCmd.ToLower = MsgLoader.GetMsg(825) Then
                'AGGIUNGI IN FONDO AL CONTORNO
                var_global.ReindirFileUndo()

                var_global.MemUndo.Write(CType(45, Int16))
                var_global.MemUndo.Write(var_global.ThpFinCAD)
                var_global.MemUndo.Seek(4, SeekOrigin.Current)
                ' NumVert is reused as the undo entry counter for MemorizzaDatiUndoContorno, with
                ' the same header layout and tag 45 as above.
                NumVert = 0
                Cont = QCont.ContornoByIndex(Me.LocalVarInteger(1))
                MemorizzaDatiUndoContorno(NumVert, Cont, Me.LocalVarInteger(1))
                var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                var_global.MemUndo.Write(NumVert)
                var_global.MemUndo.Close()

                QualitaNewLin = ""
                For KV = 1 To NumVC
                    QualitaNewLin = QualitaNewLin & VettPuntiCont(KV) & "|"
                Next
                ' New names follow the existing ones in pick order: "A|B|" plus picks P and Q
                ' becomes "A|B|P|Q|".
                Cont.StriPunti = Cont.StriPunti & QualitaNewLin

                ElaboraContorno(Me.LocalVarInteger(1))
                RigeneraGrafica(False)
                AggiornaAutoGestioneProgetto()
                LblIstruz.Text = "Seleziona punti da aggiungere ({conf}erma)"
                ' Resets to state 1 with empty pick arrays, so the next sequence starts clean, and
                ' restores GetMsg(601) as the default.
                VarCmdS = 1
                NumVC = 0
                Erase VettCoord
                Erase VettPuntiCont
                Erase VettColTl
                VarCmdOpDef = MsgLoader.GetMsg(601)
            ElseIf StriCmd.ToLower = MsgLoader.GetMsg(1067) Then
                'AGGIUNGI IN CIMA AL CONTORNO
                var_global.ReindirFileUndo()

                var_global.MemUndo.Write(CType(45, Int16))
                var_global.MemUndo.Write(var_global.ThpFinCAD)
                var_global.MemUndo.Seek(4, SeekOrigin.Current)
                NumVert = 0
                Cont = QCont.ContornoByIndex(Me.LocalVarInteger(1))
                MemorizzaDatiUndoContorno(NumVert, Cont, Me.LocalVarInteger(1))
                var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                var_global.MemUndo.Write(NumVert)
                var_global.MemUndo.Close()

                QualitaNewLin = ""
                ' Names are prepended in reverse pick order, so the last pick becomes the first
                ' vertex and the sequence runs toward the old start: picks P and Q on "A|B|" give
                ' "Q|P|A|B|".
                For KV = NumVC To 1 Step -1
                    QualitaNewLin = QualitaNewLin & VettPuntiCont(KV) & "|"
                Next
                Cont.StriPunti = QualitaNewLin & Cont.StriPunti
                ' ColTl is shifted so its entries stay aligned with the vertices. It grows by
                ' NumVC, the old entries from index 1 are copied up by NumVC (Array.Copy handles
                ' the overlap), and the new slots 1 to NumVC are set to 1. Example: length 4 with
                ' NumVC 2 becomes length 6; old entries 1..3 move to 3..5 and entries 1 and 2
                ' become 1.
                Array.Resize(Cont.ColTl, Cont.ColTl.Length + NumVC)
                Array.Copy(Cont.ColTl, 1, Cont.ColTl, NumVC + 1, Cont.ColTl.Length - 1 - NumVC)
                For KV = 1 To NumVC
                    Cont.ColTl(KV) = 1
                Next

                ElaboraContorno(Me.LocalVarInteger(1))
                RigeneraGrafica(False)
                AggiornaAutoGestioneProgetto()
                LblIstruz.Text = "Seleziona punti da aggiungere ({conf}erma)"
                VarCmdS = 1
                NumVC = 0
                Erase VettCoord
                Erase VettPuntiCont
                Erase VettColTl
                VarCmdOpDef = MsgLoader.GetMsg(601)
            Else
                ' Any other text leaves the command in state 4, so the choice can be entered
                ' again.
                MessageBox.Show("Indicare (fi)ne o (in)izio.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single-step command that breaks an open contour at the picked segment, dropping that
    ''' segment. The original keeps vertices 1 to IdTratto, and a new contour named with "_bis" gets
    ''' the vertices from IdTratto+1 to the end. Example: "A|B|C|D|E|" split at segment 2 gives
    ''' "A|B|" and "C|D|E|".
    ''' </summary>
    Private Sub SpezzaContorno(StriCmd As String)
        Dim objDoc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim QCont As CubeDoc.CubeContorni = objDoc.GetContorni

        Dim PosP As CubeDoc.Types.co3d
        Dim Cont As Contorno
        Dim TipoLay As Int16
        Dim IdPuntoCont As Integer
        Dim IdTratto As Integer
        Dim ContSp As Contorno
        Dim NumVert As Integer
        Dim IndiceSpezzamento As Integer
        Dim KV As Short
        Dim QualitaNewLin As String

        If VarCmdS = 1 Then
            If SelezionaSingoloContorno(StriCmd, TipoLay, IdPuntoCont, IdTratto, PosP) Then
                If IdPuntoCont > 0 Then
                    Cont = QCont.ContornoByIndex(IdPuntoCont)
                    ' ContornoChiuso erases var_global.StrEstr, so estrai must run after it, as it
                    ' does next.
                    If ContornoChiuso(IdPuntoCont) Then
                        MessageBox.Show("Impossibile spezzare un contorno chiuso", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    NumVert = var_global.estrai("|", Cont.StriPunti) - 1
                    If NumVert > 1 And IdTratto < NumVert Then
                        ' Segments touching either end are refused so that both pieces keep at
                        ' least two vertices: with 5 vertices only segments 2 and 3 can be split.
                        If IdTratto > 1 And IdTratto < NumVert - 1 Then

                            var_global.ReindirFileUndo()

                            ' Undo tag 135. IndiceSpezzamento first serves as the undo entry
                            ' counter and is written back into the reserved slot.
                            var_global.MemUndo.Write(CType(135, Int16))
                            var_global.MemUndo.Write(var_global.ThpFinCAD)
                            var_global.MemUndo.Seek(4, SeekOrigin.Current)
                            IndiceSpezzamento = 0
                            MemorizzaDatiUndoContorno(IndiceSpezzamento, Cont, IdPuntoCont)
                            var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                            var_global.MemUndo.Write(IndiceSpezzamento)
                            ' After the contour data, the contour count as it stood before the
                            ' split is appended at the end of the record.
                            var_global.MemUndo.Seek(0, SeekOrigin.End)
                            IndiceSpezzamento = objDoc.GetContorni.GetCount
                            var_global.MemUndo.Write(IndiceSpezzamento)
                            var_global.MemUndo.Close()


                            QualitaNewLin = ""
                            For KV = 1 To IdTratto
                                QualitaNewLin = QualitaNewLin & var_global.StrEstr(KV - 1) & "|"
                            Next
                            Cont.StriPunti = QualitaNewLin
                            Cont.NumV = IdTratto

                            ' The new contour's index is taken as count plus one before
                            ' AddNewContorno, and the second ElaboraContorno call uses it.
                            IndiceSpezzamento = objDoc.GetContorni.GetCount + 1
                            ContSp = objDoc.GetContorni.AddNewContorno
                            ' Attributes are copied one by one. Madre, Proprietario, Località, the
                            ' notes and the values on slope are not assigned here.
                            ContSp.Nome = Cont.Nome & "_bis"
                            ContSp.Ditta = Cont.Ditta
                            ContSp.Classe = Cont.Classe
                            ContSp.idLibretto = Cont.idLibretto
                            ContSp.layer = Cont.layer
                            ContSp.Qualita = Cont.Qualita
                            ContSp.Ditta = Cont.Ditta
                            ContSp.RA = Cont.RA
                            ContSp.RD = Cont.RD
                            ContSp.SupCens = Cont.SupCens
                            ContSp.Tipo = Cont.Tipo
                            ContSp.NumV = NumVert - IdTratto
                            ' The new piece's ColTl is 1-based like the source. Entry KV of the
                            ' original goes to KV-IdTratto, so entries IdTratto+1..NumVert become
                            ' 1..NumVert-IdTratto.
                            ReDim ContSp.ColTl(NumVert - IdTratto)
                            QualitaNewLin = ""
                            For KV = IdTratto + 1 To NumVert
                                QualitaNewLin = QualitaNewLin & var_global.StrEstr(KV - 1) & "|"
                                ContSp.ColTl(KV - IdTratto) = Cont.ColTl(KV)
                            Next
                            ContSp.StriPunti = QualitaNewLin

                            ElaboraContorno(IdPuntoCont)
                            ElaboraContorno(IndiceSpezzamento)
                            RigeneraGrafica(False)
                            AggiornaAutoGestioneProgetto()
                        Else
                            MessageBox.Show("Impossibile spezzare i tratti estremi del contorno. Adoperare il comando 'Elimina punto'", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If

                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A contour counts as closed when its Tipo is positive, it has at least three vertices and the
    ''' first vertex name equals the last: "A|B|C|A|" is closed, "A|B|C|" is not. A Tipo of zero or
    ''' below returns False without parsing. The parsing paths clear var_global.StrEstr, so callers
    ''' must run estrai again before reading vertices.
    ''' </summary>
    Private Function ContornoChiuso(idCont As Integer) As Boolean
        Dim Cont As Contorno
        Dim NumVert As Int16
        Cont = var_global.getActiveDocument.GetContorni.ContornoByIndex(idCont)
        If Cont.Tipo > 0 Then
            NumVert = var_global.estrai("|", Cont.StriPunti) - 1
            If NumVert >= 3 Then
                If var_global.StrEstr(0) = var_global.StrEstr(NumVert - 1) Then
                    ContornoChiuso = True
                Else
                    ContornoChiuso = False
                End If
                Erase var_global.StrEstr
            Else
                ContornoChiuso = False
                Erase var_global.StrEstr
            End If
        Else
            ContornoChiuso = False
        End If

    End Function

    ''' <summary>
    ''' Each line-style handler stores its own code, 1 to 9, in LocalVarInteger(0). While the
    ''' contmodtr command is active the segment edit runs at once. Otherwise the code waits there,
    ''' and AggiungiPuntiContorno copies it into VettColTl with each pick.
    ''' </summary>
    Private Sub LineaNeraContinuaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LineaNeraContinuaToolStripMenuItem.Click
        Me.LocalVarInteger(0) = 1
        If VarCmdP = "contmodtr" Then
            EseguiModificaTrattoContorno()
        End If
    End Sub

    Private Sub LineaRossaContinuaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LineaRossaContinuaToolStripMenuItem.Click
        Me.LocalVarInteger(0) = 2
        If VarCmdP = "contmodtr" Then
            EseguiModificaTrattoContorno()
        End If
    End Sub

    Private Sub LineaVerdeContinuaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LineaVerdeContinuaToolStripMenuItem.Click
        Me.LocalVarInteger(0) = 3
        If VarCmdP = "contmodtr" Then
            EseguiModificaTrattoContorno()
        End If
    End Sub
    Private Sub LineaNeraTratteggiataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LineaNeraTratteggiataToolStripMenuItem.Click
        Me.LocalVarInteger(0) = 4
        If VarCmdP = "contmodtr" Then
            EseguiModificaTrattoContorno()
        End If
    End Sub
    Private Sub LineaRossaTratteggiataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LineaRossaTratteggiataToolStripMenuItem.Click
        Me.LocalVarInteger(0) = 5
        If VarCmdP = "contmodtr" Then
            EseguiModificaTrattoContorno()
        End If
    End Sub
    Private Sub LineaVerdeTratteggiataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LineaVerdeTratteggiataToolStripMenuItem.Click
        Me.LocalVarInteger(0) = 6
        If VarCmdP = "contmodtr" Then
            EseguiModificaTrattoContorno()
        End If
    End Sub
    Private Sub LineaNeraPunteggiataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LineaNeraPunteggiataToolStripMenuItem.Click
        Me.LocalVarInteger(0) = 7
        If VarCmdP = "contmodtr" Then
            EseguiModificaTrattoContorno()
        End If
    End Sub
    Private Sub LineaRossaPunteggiataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LineaRossaPunteggiataToolStripMenuItem.Click
        Me.LocalVarInteger(0) = 8
        If VarCmdP = "contmodtr" Then
            EseguiModificaTrattoContorno()
        End If
    End Sub
    Private Sub LineaVerdePunteggiataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LineaVerdePunteggiataToolStripMenuItem.Click
        Me.LocalVarInteger(0) = 9
        If VarCmdP = "contmodtr" Then
            EseguiModificaTrattoContorno()
        End If
    End Sub
    ''' <summary>
    ''' Drops the last collected pick by shrinking all three arrays and moves P1Click back to the
    ''' coordinates of the pick that is now last.
    ''' </summary>
    Private Sub AnnullaUltimoPuntoSelezionatoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Click
        If NumVC > 0 Then
            NumVC = NumVC - 1
            ReDim Preserve VettColTl(NumVC)
            ReDim Preserve VettCoord(NumVC)
            ReDim Preserve VettPuntiCont(NumVC)

            P1Click = VettCoord(NumVC)
        End If
    End Sub

    ''' <summary>
    ''' Forwards the command text "intpti" through InviaComando.
    ''' </summary>
    Private Sub SequenzaPuntiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SequenzaPuntiToolStripMenuItem.Click
        InviaComando("intpti", True)
    End Sub

    ''' <summary>
    ''' Sends GetMsg(825) as a command. In state 4 of AggiungiPuntiContorno that text selects adding
    ''' at the end.
    ''' </summary>
    Private Sub FineTracciamentoContornoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FineTracciamentoContornoToolStripMenuItem.Click
        InviaComando(MsgLoader.GetMsg(825), True)
    End Sub
End Class
