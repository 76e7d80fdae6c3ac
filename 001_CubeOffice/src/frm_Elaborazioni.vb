' Windows form with three panels behind one Elabora button. The first updates topographic points
' that carry the checked codes and can draw lines and polylines between them; the other two show
' the ground footprint of one photo for a flight height, field of view and aspect ratio. On Shown,
' the visible panel fills its lists. For the point-code panel this loads the chosen coding into
' CodiciAttivi, then the control codes and the separator, then the distinct codes found in the
' document; the last step splits codes with cSep, so it must come after the second. The code run
' writes one undo record per point to MemUndo before changing it. It then walks successive point
' names to find partner points, adding CAD entities to the active document. Used end points are
' kept in an array passed by reference through the recursive drawing calls.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports ThEditor
Imports CubeDoc
Imports CubeDoc.Types
Partial Public Class frm_Elaborazioni

    ''' <summary>
    ''' ID della comp. Attiva
    ''' </summary>
    ''' <remarks></remarks>
    Private _idEnt As Integer
    ''' <summary>
    ''' Read by CalcoloSuperficieRilievo as the index given to EntDisPiantaByIndex. Shown computes
    ''' the area at once when Pannello7 is visible, so this must be set before the form is shown.
    ''' </summary>
    Public Property idEnt() As Integer
        Get
            Return _idEnt
        End Get
        Set(ByVal value As Integer)
            _idEnt = value
        End Set
    End Property

    ''' <summary>
    ''' One row of a coding file as parsed by CaricaCodifica. Columns 0 to 5 of a line fill these
    ''' fields in declaration order, and the three numeric ones go through Val, so non-numeric text
    ''' becomes 0.
    ''' </summary>
    Private Structure CodiciPunto
        Public Codice As String
        Public Descrizione As String
        Public Layer As String
        Public Colore As Short
        Public TipoLin As Short
        Public Simb As Short
    End Structure
    ''' <summary>
    ''' Rows are stored from index 1; index 0 stays unused and every lookup loops from 1 to
    ''' GetUpperBound(0). Lookups compare Codice with = against an upper-cased code, so only
    ''' upper-case codes in the coding file can match.
    ''' </summary>
    Private CodiciAttivi() As CodiciPunto

    ''' <summary>
    ''' These nine values and cSep are filled by position from the first ten lines of
    ''' thcodecont.dat. The drawing routines append them after CodeSel and cSep to build the whole
    ''' codes or prefixes they look for on the following points.
    ''' </summary>
    Private ccil As String  ' Codice controllo inizio linea
    Private ccfl As String     ' Codice controllo fine line
    Private ccfil As String  ' Codice contorllo file inizione line
    Private ccfilnc As String  ' Codice contorllo file inizione line non definiti
    Private ccip As String  ' Codice controllo inizio polilinea
    Private ccfp As String     ' Codice controllo fine polilinea
    Private ccfip As String  ' Codice contorllo file inizione polilinea
    Private ccfipnc As String  ' Codice contorllo file inizione polilinea non definiti
    Private ccfpnp As String  ' Codice contorllo file per postare due polilinee 

    Private cSep As String       ' Separatore per il codice  

    Private idxDis As Short

#Region "Funzioni di caricamento"

    ''' <summary>
    ''' Carico la codifica scelta dalle impostazioni utente
    ''' </summary>
    ''' <param name="Codif">numero della codifica</param>
    ''' <remarks></remarks>
    Private Sub CaricaCodifica(ByVal Codif As Short)
        ' Codif is the zero-based list index, so the first entry of P5_ListCodifiche loads
        ' thcodep0.dat and the third loads thcodep2.dat.
        Dim path As String = ThpResDir + "\thcodep" + Codif.ToString.Trim + ".dat"
        ' When the file is not ready, CodiciAttivi keeps whatever coding was loaded before.
        If (Not FileReady(path)) Then
            Return
        End If

        Dim R As String
        Dim NumR As Short
        ' Encoding.Default reads the file in the system's default code page.
        Using sr As New IO.StreamReader(path, System.Text.Encoding.Default)

            NumR = 0
            Do While Not sr.EndOfStream
                R = sr.ReadLine
                ' Only lines for which estrai returns more than 6 are kept. StrEstr(0) to
                ' StrEstr(5) are then read into the six fields of the row.
                If (estrai("|", R) > 6) Then
                    NumR += 1
                    ' ReDim Preserve grows the array by one row per kept line, and on a reload it
                    ' also trims the array to the rows of the new file. If no line qualifies, the
                    ' array is not touched and the previous coding remains.
                    ReDim Preserve CodiciAttivi(NumR)
                    CodiciAttivi(NumR).Codice = StrEstr(0)
                    ' Seven fixed Italian descriptions are replaced by localized messages before
                    ' being stored; any other description is stored as read.
                    Select Case StrEstr(1)
                        Case "Stazione"
                            StrEstr(1) = MsgLoader.GetMsg(1557)
                        Case "Punto fiduciale"
                            StrEstr(1) = MsgLoader.GetMsg(1558)
                        Case "Spigolo fabbricato"
                            StrEstr(1) = MsgLoader.GetMsg(1559)
                        Case "Chiodo"
                            StrEstr(1) = MsgLoader.GetMsg(1560)
                        Case "Picchetto"
                            StrEstr(1) = MsgLoader.GetMsg(1561)
                        Case "Cippo"
                            StrEstr(1) = MsgLoader.GetMsg(1562)
                        Case "Dividente"
                            StrEstr(1) = MsgLoader.GetMsg(1563)
                        Case Else
                            CodiciAttivi(NumR).Descrizione = StrEstr(1)
                    End Select
                    CodiciAttivi(NumR).Descrizione = StrEstr(1)
                    CodiciAttivi(NumR).Layer = StrEstr(2)
                    ' Val returns a Double, which is narrowed to Short on assignment.
                    CodiciAttivi(NumR).Colore = Val(StrEstr(3))
                    CodiciAttivi(NumR).TipoLin = Val(StrEstr(4))
                    CodiciAttivi(NumR).Simb = Val(StrEstr(5))
                End If
            Loop
            sr.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Carico la lista dei codici presenti nell"intero lavoro
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CaricaCodiciLavoro()
        ' Fills P5_ListaCodeLav with each distinct first piece of the codes of named points, in
        ' order of first appearance. cSep must already have been read by CaricaCodiciControllo.
        Dim CD As CubeDoc.CubeDocument = getActiveDocument()
        CD.GetLayers()
        Dim PuntiTopo As CubeDoc.CubePuntiTopo
        PuntiTopo = CD.GetPuntiTopo
        P5_ListaCodeLav.Items.Clear()

        ' Collected codes use indices from 1, matching NumCodici as the count.
        Dim CodiceLav(1000) As String
        Dim NumCodici As Short
        Dim i As Integer, j As Short

        Dim Ptp As CubeDoc.CubePuntoTopo

        NumCodici = 0
        For i = 1 To PuntiTopo.GetCount
            Ptp = PuntiTopo.PointByIndex(i)
            ' Points with an empty Nome are ignored here, just as in the processing step.
            If Ptp.Nome <> "" Then
                estrai(cSep, Ptp.Code)
                ' StrEstr(0) is compared with every code collected so far using =, which is
                ' case-sensitive. Codes that differ only in case are therefore listed separately,
                ' while ElaboraCodiciLavoro upper-cases both sides before comparing.
                For j = 1 To NumCodici
                    estrai(cSep, Ptp.Code)
                    ' A match jumps past the add step to ProssimoPunto, which only advances the
                    ' outer loop.
                    If StrEstr(0) = CodiceLav(j) Then GoTo ProssimoPunto
                Next
                If CInt(NumCodici) <= 1000 Then
                    NumCodici = NumCodici + 1
                    CodiceLav(NumCodici) = StrEstr(0)
                End If
            End If
ProssimoPunto:
        Next

        P5_ListaCodeLav.Items.Clear()
        For i = 1 To NumCodici
            ' True adds each item already checked, so by default every code found is processed.
            P5_ListaCodeLav.Items.Add(CodiceLav(i), True)
        Next
        CodiceLav = Nothing
    End Sub

    ''' <summary>
    ''' Carico i codici di controllo di linea e polilinea
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CaricaCodiciControllo()
        ' Line order in thcodecont.dat is the format: line n feeds the n-th field of the chain
        ' below. Lines after the tenth are read and ignored, and a shorter file leaves the
        ' remaining fields as they were.
        Dim path As String = ThpResDir + "\thcodecont.dat"
        If (Not FileReady(path)) Then
            Return
        End If
        Dim R As String
        Dim NumR As Short
        Using sr As New IO.StreamReader(path, System.Text.Encoding.Default)

            NumR = 0
            Do While Not sr.EndOfStream
                NumR = NumR + 1

                R = sr.ReadLine
                ' NumR counts every line read, blank ones included, so a blank line still occupies
                ' its position.
                If NumR = 1 Then
                    ccil = R
                ElseIf NumR = 2 Then
                    ccfl = R
                ElseIf NumR = 3 Then
                    ccfil = R
                ElseIf NumR = 4 Then
                    ccfilnc = R
                ElseIf NumR = 5 Then
                    ccip = R
                ElseIf NumR = 6 Then
                    ccfp = R
                ElseIf NumR = 7 Then
                    ccfip = R
                ElseIf NumR = 8 Then
                    ccfipnc = R
                ElseIf NumR = 9 Then
                    ccfpnp = R
                ElseIf NumR = 10 Then
                    ' The separator is the whole tenth line, taken without trimming.
                    cSep = R
                End If
            Loop
        End Using
    End Sub
#End Region

#Region "Elaborazione codici di punto"

    ''' <summary>
    ''' Questa funzione modifica i caratteristici dei punti che hanno uno dei codici indicati 
    ''' ed eventualmente disegna linee o polilinee
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ElaboraCodiciLavoro()
        ' For each checked code, finds its row in CodiciAttivi and resolves its layer name to an
        ' index, creating the layer if needed. It then edits every matching named point and, when
        ' auto drawing is on, may start a line or polyline from it. Checked codes with no row in
        ' the coding are skipped. The form closes and disposes itself at the end.
        Dim i, j As Short
        Dim CodeSel As String

        Dim id As Integer
        Dim idcode As Short
        Dim idLayer As Short
        Dim kk As Integer
        ' VetCad holds the indices of points already used as line or polyline ends. It starts with
        ' the unused slot 0, grows through AggiungiPuntoFinaleFatto, and is shared by reference
        ' across all codes and drawing calls of one run.
        Dim VetCad(0) As Integer

        ' With auto drawing on, the span in TxtNps must be above 2. Otherwise a warning is shown
        ' before the undo file or any point is touched.
        If P5_DisegnoAutoCode.Checked Then
            If Val(TxtNps.Text) <= 2 Then
                MessageBox.Show(MsgLoader.GetMsg(2176), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If

        Dim CD As CubeDoc.CubeDocument = getActiveDocument()
        Dim CL As CubeDoc.CubeLayers = CD.GetLayers
        Dim PuntiTopo As CubeDoc.CubePuntiTopo = CD.GetPuntiTopo
        Dim EntCAD As CubeDoc.CubeEntDisPianta = CD.GetEntDisPianta

        Cursor.Current = Cursors.WaitCursor
        ' From here on the undo header and records go to MemUndo, and the stream is closed only at
        ' the end of this method. Any new early exit after this point would leave it open.
        ReindirFileUndo()
        MemUndo.Write(CShort(114))

        MemUndo.Write(ThpFinCAD)    '*** Memorizzo come "Memoria dell'utente" il valore di FinCAD ***
        MemUndo.Write(EntCAD.GetCount)           '*** Memorizzo come "Memoria dell'utente" il numero di entità grafiche ***
        MemUndo.Seek(4, IO.SeekOrigin.Current)    '*** Salto il numero intero relativo alla variabile 
        ' kk counts the point records written. MemorizzaDatiUndoPuntiTopo increments it through
        ' ByRef, and its final value goes into the header after the loop, once it is known.
        kk = 0

        For i = 0 To P5_ListaCodeLav.CheckedItems.Count - 1

            ' Items are trimmed and upper-cased before the row lookup and before comparing with
            ' point codes.
            CodeSel = P5_ListaCodeLav.CheckedItems(i).ToString.Trim.ToUpper

            idcode = 0
            ' CodiciAttivi must be loaded before this runs, since GetUpperBound is called on it
            ' directly.
            Dim LenCA As Integer = CodiciAttivi.GetUpperBound(0)
            ' Rows 1 to LenCA are searched and the first one with an equal Codice wins, so a
            ' repeated code later in the file is never used.
            For id = 1 To LenCA
                If CodiciAttivi(id).Codice = CodeSel Then
                    idcode = id
                    Exit For
                End If
            Next

            If idcode > 0 Then

                ' True lets LayerByName create the layer, so it exists even if no point ends up on
                ' it.
                idLayer = LayerByName(CodiciAttivi(idcode).Layer.Trim, True)

                Dim LenPT As Integer = PuntiTopo.GetCount
                For id = 1 To LenPT

                    ' Determino i punti topo che hanno nome e Code appropriate
                    Dim PtoTopo As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(id)

                    Dim ly As Types.Layer = CL.LayerByIndex(PtoTopo.Layer)
                    If PtoTopo.Nome = "" Then Continue For
                    ' And binds tighter than Or. A point is therefore kept when Op_code_visibili
                    ' is unchecked, or when it is checked and the point's layer is visible.
                    If Not (ly.visibile And Op_code_visibili.Checked Or Not Op_code_visibili.Checked) Then Continue For

                    ' The point code is trimmed and upper-cased before splitting on cSep. j is the
                    ' count estrai returns; j must be greater than 1 before StrEstr(1) is read as
                    ' a control code below.
                    j = estrai(cSep, PtoTopo.Code.Trim.ToUpper())
                    If j < 1 Then Continue For
                    ' Only the first piece of the point code decides whether the point belongs to
                    ' the selected code.
                    If StrEstr(0) <> CodeSel Then Continue For

                    ' The undo record is written before any field changes, so it holds the point's
                    ' original state.
                    MemorizzaDatiUndoPuntiTopo(kk, PtoTopo, id)     '*** Memorizzo come "Memoria dell'utente" i dati relativi al punto topo ***

                    ' P5_OpAggLibMis can be checked only while P5_OpAggNote is, which is why it is
                    ' tested inside this block.
                    If P5_OpAggNote.Checked Then
                        PtoTopo.Descrizione = CodiciAttivi(idcode).Descrizione
                        If P5_OpAggLibMis.Checked Then AggiornaLibrettoMisure(PtoTopo)
                    End If
                    If P5_OpAggLayerPti.Checked Then PtoTopo.Layer = idLayer
                    If P5_OpAggSimb.Checked Then PtoTopo.Simbolo = CodiciAttivi(idcode).Simb
                    If P5_OpAggColoreSimb.Checked Then PtoTopo.ColoreSimb = CodiciAttivi(idcode).Colore
                    ' StrEstr(1) is the piece after the point's own code. A line-start or
                    ' polyline-start value triggers the matching routine; any other value gets
                    ' only the attribute updates above. idcode, idLayer and CodeSel are passed
                    ' ByRef, so a code switch made inside those routines also applies to the
                    ' remaining points of this loop.
                    If P5_DisegnoAutoCode.Checked And j > 1 Then
                        If StrEstr(1) = ccil Then
                            DisegnaLineaByCode(PtoTopo, idcode, idLayer, CodeSel, VetCad)
                        ElseIf StrEstr(1) = ccip Then
                            DisegnaPolilineaByCode(PtoTopo, idcode, idLayer, CodeSel, VetCad)
                        End If
                    End If
                Next

            End If

        Next

        MemUndo.Seek(8, IO.SeekOrigin.Begin)        '*** Salto i primi 8 Bytes ***
        MemUndo.Write(kk)         '*** Memorizzo come "Memoria dell'utente" il numero di punti memorizzati in undo 
        MemUndo.Close()

        Cursor.Current = Cursors.Default
        ' Closing and disposing here ends the form after one run.
        Me.Close()
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Collego il punto topo con gli elementi collegati: 
    ''' testo, lettura nota, paline e tagli polaroid
    ''' che hanno come riferimento questo punto topo 
    ''' </summary>
    ''' <param name="Punto">punto topo da modificare</param>
    ''' <remarks></remarks>
    Private Sub AggiornaLibrettoMisure(ByVal Punto As CubeDoc.CubePuntoTopo)
    End Sub


#End Region

#Region "Gestione Undo"

    ''' <summary>
    ''' Appends one point record to MemUndo. It writes the collection index ii first, then the point
    ''' fields in a fixed order that forms the record layout.
    ''' </summary>
    Private Sub MemorizzaDatiUndoPuntiTopo(ByRef kk As Integer, ByVal Punto As CubeDoc.CubePuntoTopo, ByVal ii As Integer)

        ' kk is the caller's running count of records, incremented through ByRef.
        kk = kk + 1
        MemUndo.Write(ii)
        MemUndo.Write(Punto.Nome)
        MemUndo.Write(Punto.Tipo)
        MemUndo.Write(Punto.Pos.x)     '*** 3DPoint x ***
        MemUndo.Write(Punto.Pos.y)     '*** 3DPoint y ***
        MemUndo.Write(Punto.Pos.z)     '*** 3DPoint z ***
        MemUndo.Write(Punto.OffsetX)    '*** Offset X del simbolo della stazione ***
        MemUndo.Write(Punto.OffsetY)    '*** Offset Y del simbolo della stazione ***
        ' Writing "" in place of Nothing keeps every string slot present, so the sequence of
        ' fields never changes.
        If IsNothing(Punto.Descrizione) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(Punto.Descrizione)    '*** Descrizione associata al punto topo ***
        End If
        If IsNothing(Punto.Code) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(Punto.Code)
        End If
        MemUndo.Write(Punto.Simbolo)
        MemUndo.Write(Punto.ColoreSimb)
        MemUndo.Write(Punto.ColoreTxt)
        MemUndo.Write(Punto.DimSimb)
        MemUndo.Write(Punto.RotSimb)
        MemUndo.Write(Punto.HFont)
        MemUndo.Write(Punto.NomeFont)
        MemUndo.Write(Punto.Layer)

        MemUndo.Write(Punto.idLibretto)  '*** Legame con il libretto delle misure ***
        If IsNothing(Punto.Risorsa) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(Punto.Risorsa)
        End If
        MemUndo.Write(Punto.sqmX)
        MemUndo.Write(Punto.sqmY)
        MemUndo.Write(Punto.sqmZ)
        If IsNothing(Punto.Etichetta) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(Punto.Etichetta)
        End If

        ' The vertex block is written only for symbol numbers above 100 that have vertices: the
        ' upper bound as Short, then X and Y for indices 0 to ln. The record length therefore
        ' depends on Simbolo.
        If Punto.Simbolo > 100 AndAlso Not IsNothing(Punto.VertSimb) Then
            Dim ln As Short = Punto.VertSimb.GetUpperBound(0)
            MemUndo.Write(ln)
            Dim id As Short
            For id = 0 To ln
                MemUndo.Write(Punto.VertSimb(id).X)
                MemUndo.Write(Punto.VertSimb(id).Y)
            Next
        End If
    End Sub

#End Region

#Region "Gestione Libretto Misure"

    ''' <summary>
    ''' Ricerco il libretto attivo
    ''' </summary>
    ''' <param name="idLib">ID libretto corrente (1 per il primo libretto creato, etc)</param>
    ''' <returns>indice del libretto nell'vettore di strutture fisso</returns>
    ''' <remarks></remarks>
    Private Function IndexLibrettoById(ByVal idLib As Short) As Short
        ' Scans LibrettiMisure from index 1 and returns the first index whose idLibretto equals
        ' idLib. Ids of 0 or below never match, so such an idLib always gives -1.
        Dim i As Short
        For i = 1 To LibrettiMisure.GetUpperBound(0)
            If LibrettiMisure(i).idLibretto = idLib And LibrettiMisure(i).idLibretto > 0 Then
                IndexLibrettoById = i
                Exit Function
            End If
        Next
        Return -1
    End Function

#End Region

#Region "Eventi della form ( routine eventi di controllo)"

    ''' <summary>
    ''' Unchecking P5_OpAggNote also clears and disables P5_OpAggLibMis, matching the nested test in
    ''' ElaboraCodiciLavoro.
    ''' </summary>
    Private Sub P5_OpAggNote_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles P5_OpAggNote.CheckedChanged
        If P5_OpAggNote.Checked Then
            P5_OpAggLibMis.Enabled = True
        Else
            P5_OpAggLibMis.Checked = False
            P5_OpAggLibMis.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The search span and the end-point option matter only for auto drawing, so they are enabled
    ''' with it. OpPuntiFin is cleared on every toggle either way.
    ''' </summary>
    Private Sub P5_DisegnoAutoCode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles P5_DisegnoAutoCode.CheckedChanged
        If P5_DisegnoAutoCode.Checked Then
            TxtNps.Enabled = True
            OpPuntiFin.Checked = False
            OpPuntiFin.Enabled = True
        Else
            TxtNps.Enabled = False
            OpPuntiFin.Checked = False
            OpPuntiFin.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reloads CodiciAttivi from the file for the chosen index; the list of work codes and the
    ''' control codes are not reloaded.
    ''' </summary>
    Private Sub P5_ListCodifiche_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles P5_ListCodifiche.SelectedIndexChanged
        CaricaCodifica(P5_ListCodifiche.SelectedIndex)
    End Sub

#End Region

#Region "Disegno linee e polilinee con i codici individuati"

    ''' <summary>
    ''' Calcolo il nome del punto successivo di quello indicato
    ''' </summary>
    ''' <param name="NomePrec">Nome del punto precedente</param>
    ''' <returns>Nome del punto successivo</returns>
    ''' <remarks></remarks>
    Private Function NomePuntoSuccessivo(ByVal NomePrec As String) As String
        ' Builds the next name by pulling every digit out of the name, adding 1 to their joined
        ' value and appending it to the other characters in their order. P12 gives P13. A1B2 gives
        ' AB13, because the digits 1 and 2 are joined as 12. P009 gives P10, because leading zeros
        ' are lost.
        Dim i As Short
        Dim NomeLettere As String = ""
        Dim NomeNumeri As String = ""
        For i = 0 To NomePrec.Length - 1
            If NomePrec.Substring(i, 1) = "0" Or NomePrec.Substring(i, 1) = "1" Or NomePrec.Substring(i, 1) = "2" Or
                NomePrec.Substring(i, 1) = "3" Or NomePrec.Substring(i, 1) = "4" Or NomePrec.Substring(i, 1) = "5" Or
                NomePrec.Substring(i, 1) = "6" Or NomePrec.Substring(i, 1) = "7" Or NomePrec.Substring(i, 1) = "8" Or NomePrec.Substring(i, 1) = "9" Then
                NomeNumeri = NomeNumeri + NomePrec.Substring(i, 1)
            Else
                NomeLettere = NomeLettere + NomePrec.Substring(i, 1)
            End If
        Next
        ' A digit run larger than the Integer range makes CInt throw OverflowException.
        Dim numd As Integer = CInt(Val(NomeNumeri))
        numd = numd + 1
        Return NomeLettere + numd.ToString.Trim
    End Function

    ''' <summary>
    ''' A partire dal punto indicato, seguendo la numerazione progressiva dei punti, 
    ''' cerco quello successivo con lo stesso code 
    ''' e con il codice di inizio linea indicato; 
    ''' se trovao tale codice disegno una linea dal punto indicato al punto trovato. 
    ''' </summary>
    ''' <param name="PtoStart">punto di partenza della linea</param>
    ''' <param name="idc">indice di codici attivi della struttura dei codice attivi</param>
    ''' <param name="idLayer">indice del layer dove mettere la linea</param>
    ''' <param name="CodeSel">codice di controllo iniziale</param>
    ''' <param name="idPuntiFatti">elenco degli indici dei punti già connessi con linee e polilinee</param>
    ''' <remarks></remarks>
    Private Sub DisegnaLineaByCode(ByVal PtoStart As CubeDoc.CubePuntoTopo, ByRef idc As Short, ByRef idLayer As Short, ByRef CodeSel As String, ByRef idPuntiFatti() As Integer)

        ' Runs up to three searches forward from PtoStart, each over successive names from
        ' NomePuntoSuccessivo. The first looks for the whole end-of-line code; finding it draws
        ' one line and stops. The second looks for the continuing code; it draws a line and
        ' recurses from the found point. The third looks for a prefix that switches to a new code,
        ' draws, re-resolves idc and idLayer, and recurses. A later search runs only when the
        ' earlier one gave up.
        Dim i, j As Integer
        Dim id1 As Integer

        Dim CD As CubeDoc.CubeDocument = getActiveDocument()
        Dim CL As CubeDoc.CubeLayers = CD.GetLayers()
        Dim CPT As CubeDoc.CubePuntiTopo = CD.GetPuntiTopo()
        Dim CEDP As CubeDoc.CubeEntDisPianta = CD.GetEntDisPianta

        Dim NomeP0 As String = PtoStart.Nome
        Dim SeqCode, SeqCodeFinale, SeqCodeNewCode As String

        ' SeqCode and SeqCodeFinale must equal a point's whole code, compared ignoring case.
        ' SeqCodeNewCode only has to be a prefix, as tested by idPuntoConNomeAndCodeNewCode.
        SeqCode = CodeSel + cSep + ccfl
        SeqCodeFinale = CodeSel + cSep + ccfil
        SeqCodeNewCode = CodeSel + cSep + ccfipnc

        Dim kk As Integer = 0
        ' NumPt comes from TxtNps, which ElaboraCodiciLavoro has already required to be above 2.
        Dim NumPt As Short = Val(TxtNps.Text)

        ' kk counts names stepped over without success, and a miss when kk already equals NumPt
        ' ends the pass. So NumPt+1 names are tried: with NumPt 3 and start P10 the pass tries
        ' P11, P12, P13 and P14. A found point refused by PuntoFinalePossibile also counts as a
        ' step.
        Do
            j = idPuntoConNomeAndCode(NomePuntoSuccessivo(NomeP0), SeqCode)
            If j = -1 Then
                ' A pass that gives up resets kk and NomeP0, so the next pass scans the same names
                ' again from PtoStart.
                If kk >= NumPt Then
                    kk = 0
                    NomeP0 = PtoStart.Nome
                    Exit Do
                Else
                    NomeP0 = NomePuntoSuccessivo(NomeP0)
                    kk = kk + 1
                End If
            Else
                ' With OpPuntiFin checked, a point that already ended a line or polyline in this
                ' run is refused, and the search moves to the next name.
                If PuntoFinalePossibile(j, idPuntiFatti) Then
                    id1 = CEDP.GetCount + 1
                    ' The entity is added to the document first and then filled in. Vertex gets
                    ' upper bound 2 and uses indices 1 and 2, leaving index 0 at its default.
                    Dim disx As Disegno = CEDP.AddNewEntityOfType(EntityTypeEnum.Line)
                    disx.Tipo = EntityTypeEnum.Line
                    disx.Num = 2
                    disx.Layer = idLayer
                    disx.Colore = CodiciAttivi(idc).Colore
                    disx.TipoLin = CodiciAttivi(idc).TipoLin
                    disx.Spessore = -1
                    ReDim disx.Vertex(2)
                    disx.Vertex(1) = PtoStart.Pos
                    Dim pto As CubeDoc.CubePuntoTopo = CPT.PointByIndex(j)
                    disx.Vertex(2) = pto.Pos
                    ' Recording the end point here lets later searches refuse it when OpPuntiFin
                    ' is checked.
                    AggiungiPuntoFinaleFatto(idPuntiFatti, j)
                    Exit Sub
                Else
                    NomeP0 = NomePuntoSuccessivo(NomeP0)
                    kk = kk + 1
                End If
            End If

        Loop

        Do
            ' On a hit, the second pass draws the segment and recurses from the found point. A run
            ' of such points therefore becomes a chain of separate two-vertex lines.
            j = idPuntoConNomeAndCode(NomePuntoSuccessivo(NomeP0), SeqCodeFinale)
            If j = -1 Then
                If kk >= NumPt Then
                    kk = 0
                    NomeP0 = PtoStart.Nome
                    Exit Do
                Else
                    NomeP0 = NomePuntoSuccessivo(NomeP0)
                    kk = kk + 1
                End If
            Else
                If PuntoFinalePossibile(j, idPuntiFatti) Then
                    id1 = CEDP.GetCount + 1
                    Dim disx As Disegno = CEDP.AddNewEntityOfType(EntityTypeEnum.Line)
                    disx.Num = 2
                    disx.Layer = idLayer
                    disx.Colore = CodiciAttivi(idc).Colore
                    disx.TipoLin = CodiciAttivi(idc).TipoLin
                    disx.Spessore = -1
                    ReDim disx.Vertex(2)
                    disx.Vertex(1) = PtoStart.Pos
                    Dim pto As CubeDoc.CubePuntoTopo = CPT.PointByIndex(j)
                    disx.Vertex(2) = pto.Pos
                    AggiungiPuntoFinaleFatto(idPuntiFatti, j)
                    ' The recursion passes the same ByRef idc, idLayer, CodeSel and array, so the
                    ' whole chain shares them. Every level ends with Exit Sub, so nothing runs
                    ' here after the call returns.
                    DisegnaLineaByCode(pto, idc, idLayer, CodeSel, idPuntiFatti)
                    Exit Sub
                Else
                    NomeP0 = NomePuntoSuccessivo(NomeP0)
                    kk = kk + 1
                End If
            End If
        Loop

        Do
            ' On success, idPuntoConNomeAndCodeNewCode has already overwritten CodeSel with the
            ' text after the last separator of the found point's code. For pieces A, K and B
            ' joined by cSep, that text is B.
            j = idPuntoConNomeAndCodeNewCode(NomePuntoSuccessivo(NomeP0), SeqCodeNewCode, CodeSel)
            If j = -1 Then
                If kk >= NumPt Then
                    Exit Do
                Else
                    NomeP0 = NomePuntoSuccessivo(NomeP0)
                    kk = kk + 1
                End If
            Else
                If PuntoFinalePossibile(j, idPuntiFatti) Then
                    id1 = CEDP.GetCount + 1
                    Dim disx As Disegno = CEDP.AddNewEntityOfType(EntityTypeEnum.Line)
                    disx.Num = 2
                    disx.Layer = idLayer
                    disx.Colore = CodiciAttivi(idc).Colore
                    disx.TipoLin = CodiciAttivi(idc).TipoLin
                    disx.Spessore = -1
                    ReDim disx.Vertex(2)
                    disx.Vertex(1) = PtoStart.Pos
                    Dim pto As CubeDoc.CubePuntoTopo = CPT.PointByIndex(j)
                    disx.Vertex(2) = pto.Pos
                    AggiungiPuntoFinaleFatto(idPuntiFatti, j)
                    ' idc is looked up again for the new CodeSel; if no row matches, it keeps its
                    ' previous value.
                    For i = 1 To CodiciAttivi.GetUpperBound(0)
                        If CodiciAttivi(i).Codice = CodeSel Then
                            idc = i
                            Exit For
                        End If
                    Next
                    If idc <= 0 Then Exit Do

                    ' The new code's layer is resolved, and created if absent, before recursing,
                    ' so the following segments take the new code's colour, line type and layer.
                    idLayer = LayerByName(CodiciAttivi(idc).Layer.Trim, True)
                    DisegnaLineaByCode(pto, idc, idLayer, CodeSel, idPuntiFatti)
                    Exit Sub

                Else
                    NomeP0 = NomePuntoSuccessivo(NomeP0)
                    kk = kk + 1
                End If
            End If
        Loop
    End Sub

    ''' <summary>
    ''' A partire dal punto indicato, seguendo la numerazione progressiva dei punti, 
    ''' cerco quello successivo con lo stesso code 
    ''' e con il codice di inizio polilinea indicato; 
    ''' se trovao tale codice disegno una polilinea dal punto indicato al punto trovato.
    ''' Prosegui nel disegno della polilinea in continuazione fino a quando 
    ''' trovo un punto che esaurisce la sequenza delle polilinee. 
    ''' </summary>
    ''' <param name="PtoStart">punto di partenza della polilinea</param>
    ''' <param name="idc">indice di codici attivi della struttura dei codice attivi</param>
    ''' <param name="idLayer">indice del layer dove mettere la polilinea</param>
    ''' <param name="CodeSel">codice di controllo iniziale</param>
    ''' <param name="idPuntiFatti">elenco degli indici dei punti già connessi con linee e polilinee</param>
    ''' <remarks></remarks>
    Private Sub DisegnaPolilineaByCode(ByVal PtoStart As CubeDoc.CubePuntoTopo, ByRef idc As Short, ByRef idLayer As Short, ByRef CodeSel As String, ByRef idPuntiFatti() As Integer)

        ' Collects vertices in VP, starting with PtoStart, by looking at successive names. A point
        ' whose code equals CodeSel alone is a middle vertex: it is appended and the search
        ' continues. Otherwise the name is tried, in order, for an end code, a continue code, a
        ' new-code prefix and a point-reference prefix. Each success appends a vertex and adds one
        ' polyline of all vertices; every case except the end code then recurses from the last
        ' vertex to start the next polyline. If the search runs out, the routine returns and the
        ' gathered vertices are not drawn.
        Dim i As Short
        Dim j As Integer
        Dim id1 As Integer
        Dim CD As CubeDoc.CubeDocument = getActiveDocument()
        Dim CL As CubeDoc.CubeLayers = CD.GetLayers()
        Dim CPT As CubeDoc.CubePuntiTopo = CD.GetPuntiTopo()
        Dim CEDP As CubeDoc.CubeEntDisPianta = CD.GetEntDisPianta

        Dim NomeP0 As String = PtoStart.Nome
        Dim SeqCode, SeqCodeFinale, SeqCodeNewCode, SeqCodeNewPoint As String

        ' SeqCode and SeqCodeFinale are matched against the whole code, SeqCodeNewCode and
        ' SeqCodeNewPoint only as prefixes.
        SeqCode = CodeSel + cSep + ccfp
        SeqCodeFinale = CodeSel + cSep + ccfip
        SeqCodeNewCode = CodeSel + cSep + ccfipnc
        SeqCodeNewPoint = CodeSel + cSep + ccfpnp

        Dim kk As Integer = 0
        Dim NumPt As Short = Val(TxtNps.Text)

        ' VP is used from index 1, and NumVP is the last filled index. VP grows by 500 slots
        ' whenever NumVP passes the bound.
        Dim VP(500) As Types.co3d
        Dim NumVP As Integer
        NumVP = 1
        VP(NumVP) = PtoStart.Pos

        Do
            ' Each name is first checked for the plain CodeSel code of a middle vertex.
            j = idPuntoConNomeAndCode(NomePuntoSuccessivo(NomeP0), CodeSel)
            If j = -1 Then
                ' The plain code is tried on up to NumPt+1 names after the last vertex. The other
                ' codes are tried only on the first NumPt of them, because this exit comes before
                ' them.
                If kk >= NumPt Then
                    Exit Do
                Else
                    j = idPuntoConNomeAndCode(NomePuntoSuccessivo(NomeP0), SeqCode)
                    If j = -1 Then
                        j = idPuntoConNomeAndCode(NomePuntoSuccessivo(NomeP0), SeqCodeFinale)
                        If j = -1 Then
                            j = idPuntoConNomeAndCodeNewCode(NomePuntoSuccessivo(NomeP0), SeqCodeNewCode, CodeSel)
                            If j = -1 Then
                                ' In the point-reference case the vertex is another point: the one
                                ' named by the text after the last separator of the next point's
                                ' code, not the next point itself.
                                j = idPuntoConNomeAndCodeNewPoint(NomePuntoSuccessivo(NomeP0), SeqCodeNewPoint)
                                If j = -1 Then
                                    NomeP0 = NomePuntoSuccessivo(NomeP0)
                                    kk = kk + 1
                                Else
                                    ' As in every branch below, a refused point only advances the
                                    ' name and counts as a miss.
                                    If PuntoFinalePossibile(j, idPuntiFatti) Then
                                        NumVP = NumVP + 1
                                        If NumVP > VP.GetUpperBound(0) Then
                                            ReDim Preserve VP(VP.GetUpperBound(0) + 500)
                                        End If
                                        Dim ptop As CubeDoc.CubePuntoTopo = CPT.PointByIndex(j)
                                        VP(NumVP) = ptop.Pos
                                        If NumVP >= 2 Then
                                            id1 = CEDP.GetCount + 1
                                            Dim disx As Disegno = CEDP.AddNewEntityOfType(EntityTypeEnum.Polyline)
                                            disx.Num = NumVP
                                            disx.Layer = idLayer
                                            disx.Colore = CodiciAttivi(idc).Colore
                                            disx.TipoLin = CodiciAttivi(idc).TipoLin
                                            disx.Spessore = -1
                                            ReDim disx.Vertex(NumVP)
                                            ' Vertex gets upper bound NumVP, and Array.Copy copies
                                            ' VP(0) to VP(NumVP), so vertices stay at indices 1 to
                                            ' NumVP. With a start, two middle points and an end,
                                            ' NumVP is 4.
                                            Array.Copy(VP, disx.Vertex, disx.Vertex.GetUpperBound(0) + 1)
                                            AggiungiPuntoFinaleFatto(idPuntiFatti, j)
                                        End If
                                        ' Recursing from the referenced point starts a new
                                        ' polyline there with fresh VP and kk. It shares idc,
                                        ' idLayer, CodeSel and the list of used ends.
                                        DisegnaPolilineaByCode(ptop, idc, idLayer, CodeSel, idPuntiFatti)
                                        Exit Sub
                                    Else
                                        NomeP0 = NomePuntoSuccessivo(NomeP0)
                                        kk = kk + 1
                                    End If
                                End If
                            Else
                                If PuntoFinalePossibile(j, idPuntiFatti) Then
                                    NumVP = NumVP + 1
                                    If NumVP > VP.GetUpperBound(0) Then
                                        ReDim Preserve VP(VP.GetUpperBound(0) + 500)
                                    End If
                                    Dim ptop As CubeDoc.CubePuntoTopo = CPT.PointByIndex(j)
                                    VP(NumVP) = ptop.Pos
                                    If NumVP >= 2 Then
                                        id1 = CEDP.GetCount + 1
                                        Dim disx As Disegno = CEDP.AddNewEntityOfType(EntityTypeEnum.Polyline)
                                        disx.Num = NumVP
                                        disx.Layer = idLayer
                                        disx.Colore = CodiciAttivi(idc).Colore
                                        disx.TipoLin = CodiciAttivi(idc).TipoLin
                                        disx.Spessore = -1
                                        ReDim disx.Vertex(NumVP)
                                        Array.Copy(VP, disx.Vertex, disx.Vertex.GetUpperBound(0) + 1)
                                        AggiungiPuntoFinaleFatto(idPuntiFatti, j)
                                    End If
                                    ' CodeSel already holds the switched code. idc is looked up
                                    ' for it and keeps its old value when no row matches, then the
                                    ' layer is resolved before the next polyline starts.
                                    For i = 1 To CodiciAttivi.GetUpperBound(0)
                                        If CodiciAttivi(i).Codice = CodeSel Then
                                            idc = i
                                            Exit For
                                        End If
                                    Next
                                    If idc <= 0 Then Exit Do

                                    idLayer = LayerByName(CodiciAttivi(idc).Layer.Trim, True)
                                    DisegnaPolilineaByCode(ptop, idc, idLayer, CodeSel, idPuntiFatti)
                                    Exit Sub

                                Else
                                    NomeP0 = NomePuntoSuccessivo(NomeP0)
                                    kk = kk + 1
                                End If
                            End If

                        Else
                            ' A continue code closes this polyline at the found point and recurses
                            ' to start the next one from there with the same code.
                            If PuntoFinalePossibile(j, idPuntiFatti) Then
                                NumVP = NumVP + 1
                                If NumVP > VP.GetUpperBound(0) Then
                                    ReDim Preserve VP(VP.GetUpperBound(0) + 500)
                                End If
                                Dim ptop As CubeDoc.CubePuntoTopo = CPT.PointByIndex(j)
                                VP(NumVP) = ptop.Pos
                                If NumVP >= 2 Then
                                    id1 = CEDP.GetCount + 1
                                    Dim disx As Disegno = CEDP.AddNewEntityOfType(EntityTypeEnum.Polyline)
                                    disx.Num = NumVP
                                    disx.Layer = idLayer
                                    disx.Colore = CodiciAttivi(idc).Colore
                                    disx.TipoLin = CodiciAttivi(idc).TipoLin
                                    disx.Spessore = -1
                                    ReDim disx.Vertex(NumVP)
                                    Array.Copy(VP, disx.Vertex, disx.Vertex.GetUpperBound(0) + 1)
                                    AggiungiPuntoFinaleFatto(idPuntiFatti, j)
                                End If
                                DisegnaPolilineaByCode(ptop, idc, idLayer, CodeSel, idPuntiFatti)
                                Exit Sub
                            Else
                                NomeP0 = NomePuntoSuccessivo(NomeP0)
                                kk = kk + 1
                            End If
                        End If
                    Else
                        ' An end code closes the polyline and ends the sequence without recursing.
                        If PuntoFinalePossibile(j, idPuntiFatti) Then
                            NumVP = NumVP + 1
                            If NumVP > VP.GetUpperBound(0) Then
                                ReDim Preserve VP(VP.GetUpperBound(0) + 500)
                            End If
                            Dim ptop As CubeDoc.CubePuntoTopo = CPT.PointByIndex(j)
                            VP(NumVP) = ptop.Pos
                            If NumVP >= 2 Then
                                id1 = CEDP.GetCount + 1
                                Dim disx As Disegno = CEDP.AddNewEntityOfType(EntityTypeEnum.Polyline)
                                disx.Num = NumVP
                                disx.Layer = idLayer
                                disx.Colore = CodiciAttivi(idc).Colore
                                disx.TipoLin = CodiciAttivi(idc).TipoLin
                                disx.Spessore = -1
                                ReDim disx.Vertex(NumVP)
                                Array.Copy(VP, disx.Vertex, disx.Vertex.GetUpperBound(0) + 1)
                                AggiungiPuntoFinaleFatto(idPuntiFatti, j)
                            End If
                            Exit Sub
                        Else
                            NomeP0 = NomePuntoSuccessivo(NomeP0)
                            kk = kk + 1
                        End If
                    End If
                End If
            Else
                ' A middle vertex resets kk, so the allowed gap is counted from the latest vertex,
                ' not from PtoStart.
                NumVP = NumVP + 1
                If NumVP > VP.GetUpperBound(0) Then
                    ReDim Preserve VP(VP.GetUpperBound(0) + 500)
                End If
                Dim ptop As CubeDoc.CubePuntoTopo = CPT.PointByIndex(j)
                VP(NumVP) = ptop.Pos
                kk = 0
                NomeP0 = NomePuntoSuccessivo(NomeP0)
            End If
        Loop
    End Sub

#End Region

#Region "Funzioni di supporto all'elaborazione dei codici di punto"

    ''' <summary>
    ''' Ricerco l'indice del punto topo che ha Nome e Code voluti
    ''' </summary>
    ''' <param name="NomePunto">Nome del punto</param>
    ''' <param name="CodeP">Code del punto da trovare</param>
    ''' <returns>Indice del punto restituito dal Colector di punti topo </returns>
    ''' <remarks></remarks>
    Private Function idPuntoConNomeAndCode(ByVal NomePunto As String, ByVal CodeP As String) As Integer

        ' Scans all points and returns the lowest index whose name and whole code both equal the
        ' arguments, ignoring case. Points without a name are skipped, and so are points on hidden
        ' layers when Op_code_visibili is checked. And and AndAlso share one precedence level left
        ' to right, so the string comparisons run only for points that pass those tests. The
        ' drawing routines call this several times per name, and each call is a full scan.
        Dim i As Integer

        ' An empty NomePunto returns -1 before any scan.
        If NomePunto = "" Then
            Return -1
        End If

        Dim CD As CubeDoc.CubeDocument = getActiveDocument()
        Dim CL As CubeDoc.CubeLayers = CD.GetLayers()
        Dim CPT As CubeDoc.CubePuntiTopo = CD.GetPuntiTopo()

        For i = 1 To CPT.GetCount()
            Dim Punto As CubeDoc.CubePuntoTopo = CPT.PointByIndex(i)
            Dim layer As Types.Layer = CL.LayerByIndex(Punto.Layer)
            If Not IsNothing(Punto.Nome) And Punto.Nome <> "" _
                And (layer.visibile And Op_code_visibili.Checked Or Not Op_code_visibili.Checked) _
                AndAlso (String.Compare(Punto.Nome, NomePunto, True) = 0 And String.Compare(Punto.Code, CodeP, True) = 0) Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Ricerco l'indice del punto topo che ha Nome e Code voluti (come sottocodice di quello indicato)
    ''' </summary>
    ''' <param name="NomePunto">Nome del punto</param>
    ''' <param name="CodeP">Code del punto da trovare</param>
    ''' <param name="CodeSel">Code effettivamente trovata</param>
    ''' <returns>Indice del punto restituito dal Colector di punti topo </returns>
    ''' <remarks></remarks>
    Private Function idPuntoConNomeAndCodeNewCode(ByVal NomePunto As String, ByVal CodeP As String, ByRef CodeSel As String) As Integer
        ' Same scan and filters as idPuntoConNomeAndCode, but the point's code only has to start
        ' with CodeP, compared after upper-casing both. On a match, CodeSel is overwritten by
        ' reference with the upper-cased text after the last cSep of the point's code. This is how
        ' the drawing routines switch to another code.
        Dim i As Integer
        Dim i1 As Short

        If NomePunto = "" Then
            Return -1
        End If

        Dim CD As CubeDoc.CubeDocument = getActiveDocument()
        Dim CL As CubeDoc.CubeLayers = CD.GetLayers()
        Dim CPT As CubeDoc.CubePuntiTopo = CD.GetPuntiTopo()

        For i = 1 To CPT.GetCount()
            Dim Punto As CubeDoc.CubePuntoTopo = CPT.PointByIndex(i)
            Dim layer As Types.Layer = CL.LayerByIndex(Punto.Layer)
            If Not IsNothing(Punto.Nome) And Punto.Nome <> "" _
                And (layer.visibile And Op_code_visibili.Checked Or Not Op_code_visibili.Checked) _
                AndAlso (String.Compare(Punto.Nome, NomePunto, True) = 0 And Punto.Code.ToUpper.StartsWith(CodeP.ToUpper)) Then
                i1 = Punto.Code.ToUpper.LastIndexOf(cSep)
                CodeSel = Punto.Code.ToUpper.Substring(i1 + 1)
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Ricerco l'indice del punto topo che ha Nome indicato 
    ''' e Code appaiato con il codice di pintoi di quello indicato 
    ''' </summary>
    ''' <param name="NomePunto"></param>
    ''' <param name="CodeP"></param>
    ''' <returns>Indice del punto restituito dal Colector di punti topo </returns>
    ''' <remarks></remarks>
    Private Function idPuntoConNomeAndCodeNewPoint(ByVal NomePunto As String, ByVal CodeP As String) As Integer

        ' Finds the first named, visible point whose name is NomePunto and whose code starts with
        ' CodeP. It reads the text after the last cSep of that code as a point name, then returns
        ' the index of the first named, visible point with that name, ignoring case.
        Dim i, j As Integer
        Dim i1 As Short
        Dim Code1 As String

        If NomePunto = "" Then
            Return -1
        End If

        Dim CD As CubeDoc.CubeDocument = getActiveDocument()
        Dim CL As CubeDoc.CubeLayers = CD.GetLayers()
        Dim CPT As CubeDoc.CubePuntiTopo = CD.GetPuntiTopo()

        For i = 1 To CPT.GetCount()
            Dim Punto As CubeDoc.CubePuntoTopo = CPT.PointByIndex(i)
            Dim layer As Types.Layer = CL.LayerByIndex(Punto.Layer)
            If Not IsNothing(Punto.Nome) And Punto.Nome <> "" _
                And (layer.visibile And Op_code_visibili.Checked Or Not Op_code_visibili.Checked) _
                AndAlso (String.Compare(Punto.Nome, NomePunto, True) = 0 And Punto.Code.ToUpper.StartsWith(CodeP.ToUpper)) Then
                i1 = Punto.Code.ToUpper.LastIndexOf(cSep)
                Code1 = Punto.Code.ToUpper.Substring(i1 + 1)
                ' A blank reference gives -1.
                If Code1.Trim = "" Then Return -1

                For j = 1 To CPT.GetCount()
                    Dim Punto2 As CubeDoc.CubePuntoTopo = CPT.PointByIndex(j)
                    Dim layer2 As Types.Layer = CL.LayerByIndex(Punto2.Layer)
                    If Not IsNothing(Punto2.Nome) And Punto2.Nome <> "" _
                        And (layer2.visibile And Op_code_visibili.Checked Or Not Op_code_visibili.Checked) _
                        AndAlso (String.Compare(Punto2.Nome, Code1, True) = 0) Then
                        Return j
                    End If
                Next
                ' The search stops at the first point matching name and prefix. If its referenced
                ' name is not found, -1 is returned without trying other points of the same name.
                Return -1
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Appends idp at index GetUpperBound(0)+1, so the array must already exist; VetCad starts with
    ''' bound 0. ByRef makes the resized array visible to the caller. From bound 0, adding 57 gives
    ''' bound 1 with element 1 equal to 57.
    ''' </summary>
    Private Sub AggiungiPuntoFinaleFatto(ByRef idPuntiFatti() As Integer, ByVal idp As Integer)
        Dim n As Integer = idPuntiFatti.GetUpperBound(0) + 1
        ReDim Preserve idPuntiFatti(n)
        idPuntiFatti(n) = idp
    End Sub

    ''' <summary>
    ''' Returns True whenever OpPuntiFin is unchecked. When it is checked, idp is refused if it
    ''' appears in idPuntiFatti from index 1 upward; slot 0 is never read.
    ''' </summary>
    Private Function PuntoFinalePossibile(ByVal idp As Integer, ByVal idPuntiFatti() As Integer) As Boolean

        Dim i As Short
        If Me.OpPuntiFin.Checked = False Then
            Return True
        End If

        For i = 1 To idPuntiFatti.GetUpperBound(0)
            If idp = idPuntiFatti(i) Then Return False
        Next
        Return True
    End Function

#End Region

#Region "Calcolo delle rotte di volo del drone"

    ''' <summary>
    ''' Calcolo la superficie del rilievo 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcoloSuperficieRilievo()

        ' idEnt selects the entity whose vertices 1 to Num are summed below.
        Dim CEDP As CubeDoc.CubeEntDisPianta = getActiveDocument().GetEntDisPianta
        Dim i As Short
        Dim Sup As Double = 0
        Dim ed As Disegno

        '*** Superficie della poligonale topo ***
        ed = CEDP.EntDisPiantaByIndex(idEnt)
        ' Trapezoid sum (x[i+1]-x[i])(y[i+1]+y[i])/2 over consecutive vertices. The closing edge
        ' is not added, so the last vertex must repeat the first. (0,0),(0,1),(1,1),(1,0),(0,0)
        ' gives +1; the reverse order gives -1, so the area is shown without its sign.
        For i = 1 To ed.Num - 1
            Sup = Sup + ((ed.Vertex(i + 1).x - ed.Vertex(i).x) * (ed.Vertex(i + 1).y + ed.Vertex(i).y)) / 2
        Next
        ' The absolute value makes the area independent of vertex order. It is shown with two
        ' decimals after the label text from MsgLoader.
        LblInfoSup.Text = MsgLoader.GetMsg(2177) + " " + MyOutFormat(Math.Abs(Sup), "0.00", 0)
    End Sub

    ''' <summary>
    ''' Disegna a video la dimensione dell'area di ripresa
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisegnoAreaFoto()
        ' Recomputes the ground footprint of one photo from flight height, field of view and
        ' aspect ratio, and shows its sides in lbl_dl and lbl_ds. When a sensor resolution is
        ' given, it also shows the ground size of a pixel. It is called from the change handlers
        ' of four inputs, so it runs on each keystroke. An invalid height or angle returns quietly
        ' and leaves the labels as they were.
        Dim DD, DL As Single
        Dim QV, fov, df, GSC As Single

        QV = Val(TxtQuotaVolo.Text)
        ' TxtFOV is in degrees and is converted to radians. Only angles strictly between 0 and 2π
        ' radians, that is 0 to 360 degrees, pass the check below.
        fov = Val(TxtFOV.Text) * Math.PI / 180
        GSC = Val(TxtMPixel.Text)

        If QV <= 0 Then
            Exit Sub
        End If

        If fov <= 0 Or fov >= (2 * Math.PI) Then
            Exit Sub
        End If

        ' df is 2·QV·tan(fov/2), the span covered by the angle fov at height QV, and the cases
        ' below treat it as the frame's diagonal. At QV 100 and FOV 84 degrees, tan 42° ≈ 0.9004
        ' gives df ≈ 180.1.
        df = 2 * QV * Math.Tan(fov / 2)
        ' For a ratio a:b, each side is df times a or b over √(a²+b²). For 4:3 this gives 0.6 and
        ' 0.8, and 337, 370 and 356 are 16²+9², 17²+9² and 16²+10². With df 180.1, 4:3 yields DL ≈
        ' 108.05 and DD ≈ 144.1. With no item selected, no case matches and both stay 0.
        Select Case ListAspectFoto.SelectedIndex + 1
            Case 1   'r4x3
                DL = 0.6 * df
                DD = 0.8 * df
            Case 2   'r3x2
                DL = (2 / Math.Sqrt(13)) * df
                DD = (3 / Math.Sqrt(13)) * df
            Case 3    'r16x9
                DL = (9 / Math.Sqrt(337)) * df
                DD = (16 / Math.Sqrt(337)) * df
            Case 4    'r17x9
                DL = (9 / Math.Sqrt(370)) * df
                DD = (17 / Math.Sqrt(370)) * df
            Case 5   'r16x10
                DL = (10 / Math.Sqrt(356)) * df
                DD = (16 / Math.Sqrt(356)) * df
        End Select

        Dim Pen1 As New Pen(Color.Black)

        Pen1.Width = 2
        ' The rectangle is drawn straight onto Pannello7 at fixed coordinates on each call, not
        ' from a Paint handler.
        Me.Pannello7.CreateGraphics.DrawRectangle(Pen1, 245, 205, 100, 65)

        lbl_dl.Text = MyOutFormat(DL, "0.00", 0)
        lbl_ds.Text = MyOutFormat(DD, "0.00", 0)

        If GSC > 0 Then
            ' TxtMPixel is in megapixels; multiplying by one million gives the pixel count used
            ' below.
            GSC = GSC * 1000000
            ' sp is the side of one pixel on the ground in centimetres, the square root of its
            ' area: 10805 cm × 14410 cm over 20 MP ≈ 7.8 cm², so 2.8 cm/pixel. Without a pixel
            ' count the GSD label keeps its previous text.
            Dim sp As Single = Math.Sqrt((DL * 100) * (DD * 100) / GSC)
            LblInfoGSD.Text = MsgLoader.GetMsg(2178) + vbCrLf + MsgLoader.GetMsg(2179) + ": " + MyOutFormat(sp, "0.0", 0) + " " + MsgLoader.GetMsg(2180)
        End If

        Pen1.Dispose()
    End Sub

    ''' <summary>
    ''' Calcolo la rotta di volo che copre l'intero poligono
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcolaRottaVolo()
        ' Applies the same height and angle limits as DisegnoAreaFoto, but reports a failure in a
        ' message box and leaves the form open. When both checks pass, the form is hidden rather
        ' than closed.
        Dim QV, fov As Single

        QV = Val(TxtQuotaVolo.Text)
        fov = Val(TxtFOV.Text) * Math.PI / 180

        If QV <= 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2181), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If fov <= 0 Or fov >= (2 * Math.PI) Then
            MessageBox.Show(MsgLoader.GetMsg(2182), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Me.Hide()
    End Sub

    ''' <summary>
    ''' Each input change redraws the footprint; setting SelectedIndex in Shown also triggers this
    ''' once.
    ''' </summary>
    Private Sub ListAspectFoto_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListAspectFoto.SelectedIndexChanged
        DisegnoAreaFoto()
    End Sub

    Private Sub TxtFOV_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFOV.TextChanged
        DisegnoAreaFoto()
    End Sub


    Private Sub TxtQuotaVolo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtQuotaVolo.TextChanged
        DisegnoAreaFoto()
    End Sub

    Private Sub TxtMPixel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMPixel.TextChanged
        DisegnoAreaFoto()
    End Sub

#End Region

#Region "Calcolo delle rotte di volo stimato lungo una polilinea"

    ''' <summary>
    ''' Disegna a video la dimensione dell'area di ripresa
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisegnaAreaFoto_P()
        ' Same footprint computation as DisegnoAreaFoto, reading the _P inputs of Pannello9 and
        ' without the pixel-size output.
        Dim DD, DL As Single
        Dim QV, fov, df As Single

        QV = Val(TxtQuotaVolo_P.Text)
        fov = Val(TxtFOV_P.Text) * Math.PI / 180

        If QV <= 0 Then
            Exit Sub
        End If

        If fov <= 0 Or fov >= (2 * Math.PI) Then
            Exit Sub
        End If

        df = 2 * QV * Math.Tan(fov / 2)
        Select Case ListAspectFoto_P.SelectedIndex + 1
            Case 1   'r4x3
                DL = 0.6 * df
                DD = 0.8 * df
            Case 2   'r3x2
                DL = (2 / Math.Sqrt(13)) * df
                DD = (3 / Math.Sqrt(13)) * df
            Case 3    'r16x9
                DL = (9 / Math.Sqrt(337)) * df
                DD = (16 / Math.Sqrt(337)) * df
            Case 4    'r17x9
                DL = (9 / Math.Sqrt(370)) * df
                DD = (17 / Math.Sqrt(370)) * df
            Case 5   'r16x10
                DL = (10 / Math.Sqrt(356)) * df
                DD = (16 / Math.Sqrt(356)) * df
        End Select

        Dim Pen1 As New Pen(Color.Black)

        Pen1.Width = 2
        ' Drawn on Pannello9 at a different vertical position than the Pannello7 rectangle.
        Me.Pannello9.CreateGraphics.DrawRectangle(Pen1, 245, 153, 100, 65)

        lbl_ds_P.Text = MyOutFormat(DD, "0.00", 0)
        lbl_dl_P.Text = MyOutFormat(DL, "0.00", 0)

        Pen1.Dispose()
    End Sub

    Private Sub TxtFOV_P_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFOV_P.TextChanged
        DisegnaAreaFoto_P()
    End Sub

    Private Sub TxtQuotaVolo_P_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtQuotaVolo_P.TextChanged
        DisegnaAreaFoto_P()
    End Sub

    Private Sub ListAspectFoto_P_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListAspectFoto_P.SelectedIndexChanged
        DisegnaAreaFoto_P()
    End Sub

    ''' <summary>
    ''' Calcolo la rotta di volo sulla polilinea
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ImpostaRottaSuPoli()
        ' Applies the same checks and messages as CalcolaRottaVolo to the Pannello9 inputs, and
        ' hides the form when they pass.
        Dim QV, fov As Single

        QV = Val(TxtQuotaVolo_P.Text)
        fov = Val(TxtFOV_P.Text) * Math.PI / 180

        If QV <= 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2181), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If fov <= 0 Or fov >= (2 * Math.PI) Then
            MessageBox.Show(MsgLoader.GetMsg(2182), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Me.Hide()
    End Sub

#End Region

#Region "Grafica della form"

    ''' <summary>
    ''' Runs on every Paint event. It draws a light grey band over the top 60 pixels and a vertical
    ''' white-to-grey gradient from 6 pixels above btn_annulla to the bottom. It then draws the icon
    ''' and a one-pixel line along the top edge.
    ''' </summary>
    Private Sub frm_Elaborazioni_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Disegna lo sfondo e la cornice superiore della form
        Dim RectArea As Rectangle

        ' Disegna il rettangolo bianco superiore della form
        Using b As New SolidBrush(Color.FromArgb(255, 240, 240, 240))
            e.Graphics.FillRectangle(b, 0, 0, Me.ClientRectangle.Width, 60)
            ' The label takes the band's colour so it blends into it.
            lbl_istruz.BackColor = b.Color
        End Using

        ' Disegna la cornice inferiore
        RectArea = New Rectangle(0, btn_annulla.Top - 6, Me.ClientRectangle.Width, Me.ClientRectangle.Height - btn_annulla.Top + 6)
        ' The 90 degree angle runs the gradient from the top to the bottom of RectArea.
        Using lb As New LinearGradientBrush(RectArea, Color.FromArgb(255, 255, 255, 255), Color.FromArgb(255, 180, 180, 180), 90.0!, False)
            e.Graphics.FillRectangle(lb, RectArea)
        End Using

        ' Disegna le icone
        e.Graphics.DrawImage(My.Resources.calculator_icon, 10, 4, 48, 48)

        'Bordo della finestra
        Using bp As New Pen(Color.DarkGray, 1)
            e.Graphics.DrawLine(bp, 0, 0, Me.ClientRectangle.Width, 0)
        End Using
    End Sub

#End Region

#Region "Funzioni varie di supporto"

    ''' <summary>
    ''' Returns the index of the layer named NomeLayer. If it is absent and Nuovo is True, a new
    ''' layer is added and its index returned; it is visible, printable and unlocked, with thickness
    ''' 1, line type 0, scale 1 and a colour chosen from SfondoGrafica. If it is absent and Nuovo is
    ''' False, the negative value from LayerIndexByName is returned unchanged.
    ''' </summary>
    Private Function LayerByName(ByVal NomeLayer As String, ByVal Nuovo As Boolean) As Short
        Dim CL As CubeDoc.CubeLayers = getActiveDocument().GetLayers()
        Dim il As Integer = CL.LayerIndexByName(NomeLayer)
        If il < 0 Then
            If Nuovo Then
                Dim l As CubeDoc.Types.Layer = CL.AddNewLayer(NomeLayer)
                If SfondoGrafica = 0 Or SfondoGrafica = 256 Or SfondoGrafica = 257 Or SfondoGrafica = 258 Then
                    l.colore = 7
                Else
                    l.colore = 0
                End If
                l.no_print = False
                l.visibile = True
                l.spessore = 1
                l.bloccato = False
                l.tipo_linea = 0
                l.LineTypeScale = 1
                il = CL.LayerIndexByLayerRef(l)
            End If
        End If
        ' CShort throws OverflowException for an index above 32767.
        Return CShort(il)
    End Function

#End Region

#Region "Routine eventi di controllo"

    ''' <summary>
    ''' Sets Annulla to True before closing and disposing; no other code in this form writes it.
    ''' </summary>
    Private Sub btn_annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        Annulla = True
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Dispatches on the first visible panel, checked in the order 5, 7, 9; with none visible,
    ''' nothing happens.
    ''' </summary>
    Private Sub BtnElabora_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnElabora.Click
        If Pannello5.Visible Then
            ElaboraCodiciLavoro()
        ElseIf Pannello7.Visible Then
            CalcolaRottaVolo()
        ElseIf Pannello9.Visible Then
            ImpostaRottaSuPoli()
        End If
    End Sub

    ''' <summary>
    ''' Each visible panel fills its own lists; the three tests are independent of each other.
    ''' </summary>
    Private Sub frm_Elaborazioni_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Pannello5.Visible Then
            P5_ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) + " 1")
            P5_ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) + " 2")
            P5_ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) + " 3")
            P5_ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) + " 4")
            P5_ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) + " 5")
            P5_ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) + " 6")
            P5_ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) + " 7")
            P5_ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) + " 8")
            P5_ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) + " 9")
            P5_ListCodifiche.Items.Add(MsgLoader.GetMsg(2127) + " 10")

            ' Setting SelectedIndex from -1 raises SelectedIndexChanged, whose handler already
            ' loads this coding. CaricaCodifica therefore runs twice with the same value.
            P5_ListCodifiche.SelectedIndex = My.Settings.CodificaAttiva

            CaricaCodifica(My.Settings.CodificaAttiva)
            ' Order matters: CaricaCodiciLavoro splits codes with cSep, which
            ' CaricaCodiciControllo reads.
            CaricaCodiciControllo()
            CaricaCodiciLavoro()
        End If

        If Pannello7.Visible Then
            ListAspectFoto.Items.Add("4:3")
            ListAspectFoto.Items.Add("3:2")
            ListAspectFoto.Items.Add("16:9")
            ListAspectFoto.Items.Add("17:9")
            ListAspectFoto.Items.Add("16:10")
            ' Selecting index 0 runs DisegnoAreaFoto through the change handler, using the inputs'
            ' current text.
            ListAspectFoto.SelectedIndex = 0

            ListOverLoad.Items.Add("0 %")
            ListOverLoad.Items.Add("5 %")
            ListOverLoad.Items.Add("10 %")
            ListOverLoad.Items.Add("15 %")
            ListOverLoad.Items.Add("20 %")
            ListOverLoad.Items.Add("25 %")
            ListOverLoad.Items.Add("30 %")
            ListOverLoad.Items.Add("35 %")
            ListOverLoad.Items.Add("40 %")
            ListOverLoad.Items.Add("45 %")
            ListOverLoad.Items.Add("50 %")
            ListOverLoad.Items.Add("55 %")
            ListOverLoad.Items.Add("60 %")
            ListOverLoad.Items.Add("65 %")
            ListOverLoad.Items.Add("70 %")
            ListOverLoad.Items.Add("75 %")
            ListOverLoad.Items.Add("80 %")
            ListOverLoad.Items.Add("85 %")
            ListOverLoad.Items.Add("90 %")
            ' Index 6 is the 30 % item.
            ListOverLoad.SelectedIndex = 6

            CalcoloSuperficieRilievo()
        End If

        If Pannello9.Visible Then
            ListAspectFoto_P.Items.Add("4:3")
            ListAspectFoto_P.Items.Add("3:2")
            ListAspectFoto_P.Items.Add("16:9")
            ListAspectFoto_P.Items.Add("17:9")
            ListAspectFoto_P.Items.Add("16:10")
            ListAspectFoto_P.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Opens FileRapp in a ShowEditor, given this form's ThpResDir, only when FileReady accepts the
    ''' file. Modo is passed through unchanged, and the Using block disposes the editor after
    ''' VisualizzaEditor returns.
    ''' </summary>
    Private Sub ShowRapportoElab(ByVal FileRapp As String, ByVal Modo As Short)
        If FileReady(FileRapp) Then
            Using Edt As New ShowEditor
                Edt.ThpResDir = ThpResDir
                Edt.VisualizzaEditor(FileRapp, Modo, Nothing, 0, 0)
                Cursor = Cursors.Default
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Appends one entity record to MemUndo in the same style as the point records. It writes the
    ''' index ii, the scalar fields, two strings with Nothing written as empty, then the vertex
    ''' upper bound followed by x, y and z of each vertex. kk counts records through ByRef.
    ''' </summary>
    Private Sub MemorizzaDatiUndoCAD(ByRef kk As Integer, ByVal EntCAD As Types.Disegno, ByVal ii As Integer)

        Dim ln, h As Integer

        kk = kk + 1
        MemUndo.Write(ii)

        MemUndo.Write(EntCAD.Tipo)
        MemUndo.Write(EntCAD.Colore)
        MemUndo.Write(EntCAD.Flag)

        MemUndo.Write(EntCAD.Layer)
        MemUndo.Write(EntCAD.Num)
        MemUndo.Write(EntCAD.NumBlocco)
        MemUndo.Write(EntCAD.Spessore)
        MemUndo.Write(EntCAD.TipoLin)

        If IsNothing(EntCAD.Stri) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(EntCAD.Stri)
        End If
        If IsNothing(EntCAD.StriNomi) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(EntCAD.StriNomi)
        End If
        ' Index 0 is included, so a line whose Vertex has upper bound 2 writes three vertices.
        ln = EntCAD.Vertex.GetUpperBound(0)
        MemUndo.Write(ln)
        For h = 0 To ln
            MemUndo.Write(EntCAD.Vertex(h).x)
            MemUndo.Write(EntCAD.Vertex(h).y)
            MemUndo.Write(EntCAD.Vertex(h).z)
        Next h

    End Sub


#End Region

    ''' <summary>
    ''' Texts are applied on Load, before Shown fills the lists.
    ''' </summary>
    Private Sub frm_Elaborazioni_Load(sender As Object, e As EventArgs) Handles Me.Load
        ApplicaMessaggi()
        idxDis = 1
    End Sub

#Region "Gestione messaggi multilingua"

    ''' <summary>
    ''' Every caption comes from MsgLoader by id. Pannello9 reuses several ids of Pannello7, so both
    ''' panels show the same texts, and the unit labels wrap their message in parentheses.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        lbl_istruz.Text = MsgLoader.GetMsg(1368)    ' "Istruzioni ..."
        btn_annulla.Text = MsgLoader.GetMsg(1324)    ' "&Annulla"

        BtnElabora.Text = MsgLoader.GetMsg(2183)    ' "Elabora"

        Pannello5.Text = MsgLoader.GetMsg(2184)    ' "Elaborazione codici di punto"
        Op_code_visibili.Text = MsgLoader.GetMsg(2185)    ' "Elabora solo i punti visibili"
        OpPuntiFin.Text = MsgLoader.GetMsg(2186)    ' "Possibili punti finali doppi"
        Label9.Text = MsgLoader.GetMsg(2187)    ' "Intervallo max ricerca punti ="
        P5_DisegnoAutoCode.Text = MsgLoader.GetMsg(2188)    ' "Disegno automatico con codici controllo"
        P5_OpAggSimb.Text = MsgLoader.GetMsg(2189)    ' "Aggiorna simboli dei punti"
        P5_OpAggLibMis.Text = MsgLoader.GetMsg(2190)    ' "Aggiorna descrizioni su libretto misure"
        P5_OpAggColoreSimb.Text = MsgLoader.GetMsg(2191)    ' "Aggiorna colore simboli"
        P5_OpAggLayerPti.Text = MsgLoader.GetMsg(2192)    ' "Aggiorna layer dei punti"
        P5_OpAggNote.Text = MsgLoader.GetMsg(2193)    ' "Aggiorna descrizione punti"
        Label8.Text = MsgLoader.GetMsg(2194)    ' "Opzioni dielaborazione :"
        Label7.Text = MsgLoader.GetMsg(2195)    ' "Elabora i seguenti codici :"
        Label5.Text = MsgLoader.GetMsg(2196)    ' "Codifica da utilizzare :"

        Pannello7.Text = MsgLoader.GetMsg(2197)    ' "Calcolo percorso di volo del drone"
        LblInfoGSD.Text = MsgLoader.GetMsg(2179) + "..."    ' "GSD ..."
        OpLanding.Text = MsgLoader.GetMsg(2198)    ' "Aggiungi punti di decollo e atterraggio"
        Label45.Text = MsgLoader.GetMsg(2199)    ' "( Opzionale )"
        Label44.Text = MsgLoader.GetMsg(2200)    ' "Risoluzione sensore fotocamera (M Pixel) ="
        Label22.Text = MsgLoader.GetMsg(2201)    ' "Sovrapposizione strisciate ( overload ) ="
        Label21.Text = MsgLoader.GetMsg(2202)    ' "Dimensione fotogramma a terra :"
        LblInfoSup.Text = MsgLoader.GetMsg(2203)    ' "Superficie da rilevare = ..."
        Label20.Text = "(" + MsgLoader.GetMsg(235) + ")"    ' "( Metri )"
        Label19.Text = "(" + MsgLoader.GetMsg(2204) + ")"    ' "( Sessagesimali )"
        Label18.Text = MsgLoader.GetMsg(2205)    ' "Aspetto ( rapporto ) dei fotogrammi ="
        Label17.Text = MsgLoader.GetMsg(2206)    ' "Quota di volo imposta ="
        Label14.Text = MsgLoader.GetMsg(2207)    ' "Angolo di campo della fotocamera (FOV) ="

        Pannello9.Text = MsgLoader.GetMsg(2208)    ' "Missione drone lungo polilinea"
        Label35.Text = MsgLoader.GetMsg(2202)    ' "Dimensione fotogramma a terra :"
        Label37.Text = "(" + MsgLoader.GetMsg(235) + ")"    ' "( Metri )"
        Label38.Text = "(" + MsgLoader.GetMsg(2204) + ")"    ' "( Sessagesimali )"
        Label39.Text = MsgLoader.GetMsg(2205)    ' "Aspetto ( rapporto ) dei fotogrammi ="
        Label40.Text = MsgLoader.GetMsg(2209)    ' "Quota di volo media imposta ="
        Label41.Text = MsgLoader.GetMsg(2207)    ' "Angolo di campo della fotocamera (FOV) ="

        Text = MsgLoader.GetMsg(2210)    ' "Elaborazioni"
    End Sub

#End Region
   
End Class
