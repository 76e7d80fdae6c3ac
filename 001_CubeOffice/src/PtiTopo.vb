' Works on the survey points of the active CubeDocument. It can fill a point's name, elevation,
' description or code from the nearest selected text, and it can place a block read from a text
' file at each selected named point. It also loads a symbol library and assigns its shapes to
' points, and it creates points at characteristic positions of selected drawing entities. Each
' editing command first opens an undo record with ReindirFileUndo and writes a record code and
' ThpFinCAD to MemUndo, followed by counts or by point snapshots from MemorizzaDatiUndoPuntiTopo
' taken before a point changes. LoadSimboli fills the private EntSimb table, which
' AttribuisciSimboloPunto and idxSimbByid search. Points and entities are addressed by 1-based
' indexes, and the arrays built here leave slot 0 unused.
Imports System
Imports System.IO
Imports System.Type
Imports System.collections
Imports System.Windows.Forms
Imports System.Data.SqlTypes
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math
Imports System.Text
Imports CubeDoc

Public Class PtiTopo

#Region " Variabili "

    ''' <summary>
    ''' One library symbol. id is the value matched by AttribuisciSimboloPunto and idxSimbByid, and
    ''' Vert holds two vertices for each NumL, stored from index 1.
    ''' </summary>
    Private Structure Simboli
        Dim id As Short
        Dim Nome As String
        Dim NumL As Short
        Dim Vert() As PointF
    End Structure
    ''' <summary>
    ''' Symbol table filled by LoadSimboli from index 1. It is Nothing until a load finds at least
    ''' one line with enough fields.
    ''' </summary>
    Private EntSimb() As Simboli
    ''' <summary>
    ''' Set by LoadSimboli. AttribuisciSimboloPunto does nothing while it is False.
    ''' </summary>
    Property SimbLoaded As Boolean

#End Region

#Region " Modifica Punto da Testo Vicino"
    ''' <summary>
    ''' For each selected point, finds the selected texts whose insertion point lies within Raggio
    ''' of the point on both axes. It copies the nearest one's string into the field chosen in the
    ''' options dialog. Every point ends deselected, and so does every drawing entity.
    ''' </summary>
    Public Sub ModifPtoByNearTxt()

        Dim ptoNome As String

        Dim Punti As Integer

        Dim ptoX As Double
        Dim ptoY As Double

        Dim NumPtiSelez As Integer
        Dim Raggio As Single
        Dim Opzioni As Short

        Dim doc As CubeDocument = getActiveDocument()
        Dim lay = doc.GetLayers()
        Dim pti = doc.GetPuntiTopo()
        Dim disp = doc.GetEntDisPianta()

        Dim CCorr As Integer
        Dim DCorr As Integer
        Dim EstrCor As Integer

        With doc
#Region " Controlli prelim "
            ' The checked option maps to Opzioni 1 name, 2 elevation, 3 description or 4 code, and
            ' if several are checked the last test wins. With none checked Opzioni stays 0, so
            ' points are snapshotted for undo but not changed. The form is closed and disposed on
            ' both paths.
            If (OpzioniDiCalcolo(15, GetMsg(20078), GetMsg(20079) & vbCrLf & GetMsg(20080), 0, Nothing)) Then
                Opzioni = 0
                If frm_OpCalc.OpPtTxt_Nome.Checked Then Opzioni = 1
                If frm_OpCalc.OpPtTxt_Quota.Checked Then Opzioni = 2
                If frm_OpCalc.OpPtTxt_Descriz.Checked Then Opzioni = 3
                If frm_OpCalc.OpPtTxt_Code.Checked Then Opzioni = 4
                ' Val reads only the leading number of the text, so an empty or non-numeric entry
                ' gives 0 and is rejected just below.
                Raggio = Val(frm_OpCalc.TxtRaggRicTxt.Text)
                frm_OpCalc.Close()
                frm_OpCalc.Dispose()
            Else
                frm_OpCalc.Close()
                frm_OpCalc.Dispose()
                Exit Sub
            End If
            If Raggio <= 0 Then
                MessageBox.Show(MsgLoader.GetMsg(2451), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If


#End Region
            ' Undo record 31. After the code and ThpFinCAD, four bytes are skipped; at the end the
            ' stream seeks to offset 4 and stores Punti, the number of point snapshots that
            ' follow.
            ReindirFileUndo()
            With MemUndo
                .Write(CShort(31))
                .Write(ThpFinCAD)
                .Seek(4, SeekOrigin.Current)
            End With
            Punti = 0
            ' Texts matched for the current point, stored from index 1; slot 0 is never used.
            Dim EntSel(0) As Types.Disegno
            With pti
                ' A For limit is evaluated once on entry, so reusing NumPtiSelez inside the loop
                ' as the per-point match counter does not change how many points are visited.
                NumPtiSelez = .GetCount()
                For CCorr = 1 To NumPtiSelez
                    With .PointByIndex(CCorr)
                        ' Reset for every point. EntSel entries left from the previous point are
                        ' overwritten as new matches are stored again from index 1.
                        NumPtiSelez = 0
                        If .Sel Then
                            ptoX = .Pos.x
                            ptoY = .Pos.y
                            For DCorr = 1 To disp.GetCount()
                                With disp.EntDisPiantaByIndex(DCorr)
                                    If .Tipo = Types.EntityTypeEnum.Text And .sel Then
                                        ' The test is a square box, not a circle. With Raggio 5, a
                                        ' text offset (4,4) from the point matches although its
                                        ' distance is about 5.66.
                                        If .Vertex(1).x >= (ptoX - Raggio) And .Vertex(1).x <= (ptoX + Raggio) And .Vertex(1).y >= (ptoY - Raggio) And .Vertex(1).y <= (ptoY + Raggio) Then
                                            NumPtiSelez += 1
                                            ReDim Preserve EntSel(NumPtiSelez)
                                            EntSel(NumPtiSelez) = disp.EntDisPiantaByIndex(DCorr)
                                        End If
                                    End If
                                End With
                            Next
                        End If
                        ' With several matches, keep the nearest in plan, using x and y only. For
                        ' a point at (0,0) with texts at (3,4) and (1,1), the distances are 5 and
                        ' about 1.41, so the second moves to slot 1 and the count becomes 1. On a
                        ' tie the first text found is kept.
                        If NumPtiSelez > 1 Then
                            EstrCor = 1
                            Dim Distanza As Double = Sqrt((.Pos.x - EntSel(1).Vertex(1).x) ^ 2 + (.Pos.y - EntSel(1).Vertex(1).y) ^ 2)
                            For DCorr = 2 To NumPtiSelez
                                If Sqrt((.Pos.x - EntSel(DCorr).Vertex(1).x) ^ 2 + (.Pos.y - EntSel(DCorr).Vertex(1).y) ^ 2) < Distanza Then
                                    EstrCor = DCorr
                                    Distanza = Sqrt((.Pos.x - EntSel(DCorr).Vertex(1).x) ^ 2 + (.Pos.y - EntSel(DCorr).Vertex(1).y) ^ 2)
                                End If
                            Next
                            EntSel(1) = EntSel(EstrCor)
                            NumPtiSelez = 1
                        End If
                        ' Exactly one text remains. The point is snapshotted before any change, so
                        ' the undo record holds its old values.
                        If NumPtiSelez = 1 Then
                            ' Points of type 2, 102 or 202 count as connected and are not
                            ' modified, but they are still deselected below.
                            If Not PuntoCollegato(pti.PointByIndex(CCorr)) Then
                                MemorizzaDatiUndoPuntiTopo(Punti, pti.PointByIndex(CCorr), CCorr)
                                Select Case Opzioni
                                    Case 1
                                        ' NomePuntoValido rewrites ptoNome in place. The name is
                                        ' applied only if no other point with the same idLibretto
                                        ' already uses it, compared without case; the point itself
                                        ' is excluded by passing CCorr.
                                        ptoNome = EntSel(1).Stri.ToUpper
                                        If NomePuntoValido(ptoNome) Then
                                            If Not PuntoEsistente(ptoNome, .idLibretto, CCorr) Then
                                                .Nome = ptoNome
                                            End If
                                        End If
                                    Case 2
                                        ' Only z changes. Val takes the leading number of the
                                        ' string, so "12.5m" gives 12.5 and a string with no
                                        ' leading number gives 0.
                                        .Pos = New CubeDoc.Types.co3d(.Pos.x, .Pos.y, Val(EntSel(1).Stri))
                                    Case 3
                                        .Descrizione = EntSel(1).Stri
                                    Case 4
                                        .Code = EntSel(1).Stri
                                End Select

                            End If
                            .Sel = False
                        ElseIf NumPtiSelez = 0 Then
                            .Sel = False
                        End If
                    End With
                Next
            End With
            ' Clears the selection of every drawing entity, including selected texts that were not
            ' used.
            disp.UnselectAll()
            EntSel = Nothing
            ' Writes the snapshot count into the slot at offset 4; the record is complete only
            ' after this write and Close.
            MemUndo.Seek(4, SeekOrigin.Begin)
            MemUndo.Write(Punti)
            MemUndo.Close()
        End With
    End Sub
#End Region

#Region " Associa Blocco "
    ''' <summary>
    ''' Reads a block definition (origin, layers and entities) from a chosen file. For each selected
    ''' point that has a name, it adds a copy of every block entity, moved so that the block origin
    ''' falls on the point and tagged with a code from ThpCAD.FreeBlock. The point's Simbolo is set
    ''' to 0 and the point is deselected.
    ''' </summary>
    Public Sub AssociaBloccoPunto()

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim linelen As Int16

        Dim Punti As Integer

        Dim doc As CubeDocument = getActiveDocument()
        Dim lay = doc.GetLayers()
        Dim pti = doc.GetPuntiTopo()
        Dim disp = doc.GetEntDisPianta()
        Dim PosPto As Types.co3d
        Dim LayersBlocco() As Types.Layer
        Dim EntBlocco() As Types.Disegno
        Dim Modo As Short
        Dim Modo1 As Short
        Dim elem_dxf As Integer
        Dim elemento3d As Integer
        Dim TempInt1 As Integer

        Dim OpenReadLayVar As StreamReader
        Dim FileLayVar As String
        Dim StringLayVar As String

        Dim SepBlocchi As String

        With doc
#Region " Lettura File Layer con variabili "

            ' The dialog filters on fileExtens; cancelling returns before the document is touched.
            Dim unOpenFile As New OpenFileDialog()
            unOpenFile.FileName = ""
            unOpenFile.Filter = MsgLoader.GetMsg(1360) & " (*." & fileExtens & ")|*." & fileExtens
            unOpenFile.FilterIndex = 0
            If unOpenFile.ShowDialog() <> DialogResult.OK Then Exit Sub
            Cursor.Current = Cursors.WaitCursor
            FileLayVar = unOpenFile.FileName
            SepBlocchi = Chr(1)

            OpenReadLayVar = New StreamReader(FileLayVar)
            Try
                ReDim LayersBlocco(0)
                ReDim EntBlocco(0)
                Do While Not (OpenReadLayVar.EndOfStream)
                    StringLayVar = OpenReadLayVar.ReadLine()
                    ' The value returned by estrai is used as the number of fields it placed in
                    ' StrEstr. A one-field line is a section header that switches Modo1 and resets
                    ' Modo and the per-section counter elemento3d; unknown headers are ignored.
                    linelen = estrai(SepBlocchi, StringLayVar)
                    If linelen = 1 Then
                        Select Case StrEstr(0)
                            Case "[variabili]"
                                Modo1 = 1
                                Modo = 0
                                elemento3d = 0
                            Case "[layer]"
                                Modo1 = 2
                                Modo = 0
                                elemento3d = 0
                            Case "[entcad]"
                                Modo1 = 3
                                Modo = 0
                                elemento3d = 0
                        End Select
                    ElseIf linelen > 1 Then
                        Select Case Modo1
                            Case 1
                                ' The block origin is subtracted from every entity vertex when the
                                ' block is placed. Other variable names are ignored.
                                If StrEstr(0) = "OrigineBlocco" Then
                                    PosPto.x = Val(StrEstr(1))
                                    PosPto.y = Val(StrEstr(2))
                                    PosPto.z = Val(StrEstr(3))
                                End If
                            ' In the layer section, a "dm" line must come first. Each row then has
                            ' ten fields: locked, colour, line type scale, no-print, name,
                            ' thickness, line type, visible, names off and symbols off. "eob"
                            ' closes the section, and a row before "dm" stops the command with
                            ' error (1).
                            Case 2
                                If StrEstr(0) = "dm" Then
                                    ' "dm" gives the upper bound of the layer array; its
                                    ' slots are empty and each row creates its layer. More
                                    ' layer rows than that throw, and the exception is
                                    ' reported as error (4).
                                    ReDim LayersBlocco(Val(StrEstr(1)))
                                    Modo = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    ' At "eob", each listed layer whose name the document lacks is
                                    ' added by name. This lets the entity section's layer names
                                    ' resolve, so [layer] has to come before [entcad] in the file.
                                    For i = 1 To elemento3d
                                        If lay.LayerExists(LayersBlocco(i).Nome) = False Then
                                            lay.AddNewLayer(LayersBlocco(i).Nome)
                                        End If
                                    Next
                                    Modo1 = 0
                                ElseIf Modo = 1 Then
                                    elemento3d = elemento3d + 1
                                    LayersBlocco(elemento3d) = New Types.Layer()
                                    ' Convert.ToBoolean accepts only "True" or "False" text in any
                                    ' case; any other value throws and is reported as error (4).
                                    LayersBlocco(elemento3d).bloccato = Convert.ToBoolean(StrEstr(0))
                                    LayersBlocco(elemento3d).colore = Val(StrEstr(1))
                                    LayersBlocco(elemento3d).LineTypeScale = Val(StrEstr(2))
                                    LayersBlocco(elemento3d).no_print = Convert.ToBoolean(StrEstr(3))
                                    LayersBlocco(elemento3d).Nome = StrEstr(4)
                                    LayersBlocco(elemento3d).spessore = Val(StrEstr(5))
                                    LayersBlocco(elemento3d).tipo_linea = Val(StrEstr(6))
                                    LayersBlocco(elemento3d).visibile = Convert.ToBoolean(StrEstr(7))
                                    LayersBlocco(elemento3d).NomiOFF = Convert.ToBoolean(StrEstr(8))
                                    LayersBlocco(elemento3d).SimbOFF = Convert.ToBoolean(StrEstr(9))
                                Else
                                    MessageBox.Show(MsgLoader.GetMsg(1849) & " (1)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    OpenReadLayVar.Close()
                                    OpenReadLayVar.Dispose()
                                    Exit Sub
                                End If
                            ' In the entity section, "dm" sizes EntBlocco and each "ec" row
                            ' defines one entity. "eob" trims the array to the rows read, so its
                            ' upper bound is the entity count used when placing the block. Rows
                            ' before "dm" give error (3), and rows not starting with "ec" give
                            ' error (2).
                            Case 3
                                If StrEstr(0) = "dm" Then
                                    ReDim EntBlocco(Val(StrEstr(1)))
                                    Modo = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    ReDim Preserve EntBlocco(elemento3d)
                                    Modo1 = 0
                                Else
                                    If Modo = 1 Then
                                        If StrEstr(0) = "ec" Then
                                            elemento3d = elemento3d + 1
                                            ' The entity of the row's type is created as the
                                            ' document creates its own, then filled.
                                            EntBlocco(elemento3d) = CubeEntDisPianta.AllocNewEntity(disp, Val(StrEstr(1)), -1)
                                            ' Row fields: 1 type, 2 colour, 3 flag, 5 Num, 7
                                            ' thickness, 8 and 9 strings, 10 line type, 11 highest
                                            ' vertex index, 12 layer name. Fields 4 and 6 are not
                                            ' read.
                                            EntBlocco(elemento3d).Tipo = Val(StrEstr(1))
                                            EntBlocco(elemento3d).Colore = Val(StrEstr(2))
                                            EntBlocco(elemento3d).Flag = Val(StrEstr(3))
                                            EntBlocco(elemento3d).Num = Val(StrEstr(5))
                                            EntBlocco(elemento3d).Spessore = Val(StrEstr(7))
                                            EntBlocco(elemento3d).Stri = StrEstr(8)
                                            EntBlocco(elemento3d).StriNomi = StrEstr(9)
                                            EntBlocco(elemento3d).TipoLin = Val(StrEstr(10))
                                            EntBlocco(elemento3d).Sel = True
                                            TempInt1 = Val(StrEstr(11))
                                            ' The layer is looked up without being created; an
                                            ' unknown name falls back to layer index 1.
                                            Dim TempShort = LayerByName(StrEstr(12), False)
                                            If TempShort = -1 Then TempShort = 1
                                            EntBlocco(elemento3d).Layer = TempShort
                                            ' The vertices follow the row as TempInt1 + 1 groups
                                            ' of three lines (x, y, z), starting at index 0. A
                                            ' value of 2 in field 11 consumes nine more lines
                                            ' here, outside the section parser.
                                            ReDim EntBlocco(elemento3d).Vertex(TempInt1)
                                            For elem_dxf = 0 To TempInt1
                                                StringLayVar = OpenReadLayVar.ReadLine()
                                                EntBlocco(elemento3d).Vertex(elem_dxf).x = Val(StringLayVar)

                                                StringLayVar = OpenReadLayVar.ReadLine()
                                                EntBlocco(elemento3d).Vertex(elem_dxf).y = Val(StringLayVar)

                                                StringLayVar = OpenReadLayVar.ReadLine()
                                                EntBlocco(elemento3d).Vertex(elem_dxf).z = Val(StringLayVar)
                                            Next
                                        Else
                                            MessageBox.Show(MsgLoader.GetMsg(1849) & " (2)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            OpenReadLayVar.Close()
                                            OpenReadLayVar.Dispose()
                                            Exit Sub
                                        End If
                                    Else
                                        MessageBox.Show(MsgLoader.GetMsg(1849) & " (3)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        OpenReadLayVar.Close()
                                        OpenReadLayVar.Dispose()
                                        Exit Sub
                                    End If
                                End If
                        End Select
                    End If
                Loop
            Catch E As Exception
                ' Any exception while parsing ends here with error (4) before any block entity is
                ' placed. Layers already added at an earlier "eob" remain in the document.
                MessageBox.Show(E.Message & vbCrLf & MsgLoader.GetMsg(1849) & " (4)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                OpenReadLayVar.Close()
                OpenReadLayVar.Dispose()
                Exit Sub
            End Try
            OpenReadLayVar.Close()
            OpenReadLayVar.Dispose()

#End Region

            LayersBlocco = Nothing

            ' Undo record 57 stores the current entity, point and layer counts and is closed
            ' before the second record is opened.
            ReindirFileUndo()
            With MemUndo
                .Write(CShort(57))
                .Write(ThpFinCAD)
                i = disp.GetCount()
                .Write(i)
                i = pti.GetCount()
                .Write(i)
                i = lay.GetCount()
                .Write(i)
                .Close()
            End With

            ' CodBlocco is passed back to FreeBlock as the starting value for each point, and each
            ' point's entities take the code it returns.
            Dim CodBlocco As Integer = 1
            Dim ThpCAD As New ThpCAD

            ' Undo record 173 holds snapshots of the points changed below, with its count written
            ' at offset 4 at the end, as in ModifPtoByNearTxt.
            ReindirFileUndo()
            With MemUndo
                .Write(CShort(173))
                .Write(ThpFinCAD)
                .Seek(4, SeekOrigin.Current)
            End With
            Punti = 0
            With pti
                For j = 1 To .GetCount()
                    With .PointByIndex(j)
                        ' Only selected points with a non-empty name receive the block; the others
                        ' keep their selection.
                        If .Sel And .Nome <> "" Then
                            MemorizzaDatiUndoPuntiTopo(Punti, pti.PointByIndex(j), j)
                            'Creaz blocco
                            CodBlocco = ThpCAD.FreeBlock(ThpFinCAD, CodBlocco)
                            .Simbolo = CShort(0)
                            k = disp.GetCount()
                            ' Each block entity becomes a new entity of its type. CreaCopiaEntCAD
                            ' gives the copy its own vertex array, so moving it leaves the
                            ' template at the block origin for the next point.
                            For elemento3d = 1 To EntBlocco.GetUpperBound(0)
                                Dim disegno = disp.AddNewEntityOfType(EntBlocco(elemento3d).Tipo)
                                CreaCopiaEntCAD(EntBlocco(elemento3d), disegno)
                                disegno.NumBlocco = CodBlocco
                                ' Vertices are shifted by the point position minus the block
                                ' origin. With origin (10,20,0) and point (100,200,5), a vertex at
                                ' (12,25,0) moves to (102,205,5). Types 1, 5, 8, 9, 11, 13 and 15
                                ' move vertices 0 to Num; types 3, 4 and 10 move only vertex 1;
                                ' types 12 and 14 use fixed ranges; other types are copied
                                ' unmoved.
                                Select Case EntBlocco(elemento3d).Tipo
                                    Case 1, 5, 8, 9, 11, 13, 15
                                        For i = 0 To disegno.Num
                                            disegno.Vertex(i).x = disegno.Vertex(i).x + .Pos.x - PosPto.x
                                            disegno.Vertex(i).y = disegno.Vertex(i).y + .Pos.y - PosPto.y
                                            disegno.Vertex(i).z = disegno.Vertex(i).z + .Pos.z - PosPto.z
                                        Next
                                    Case 3, 4, 10
                                        disegno.Vertex(1).x = disegno.Vertex(1).x + .Pos.x - PosPto.x
                                        disegno.Vertex(1).y = disegno.Vertex(1).y + .Pos.y - PosPto.y
                                        disegno.Vertex(1).z = disegno.Vertex(1).z + .Pos.z - PosPto.z
                                    Case 7
                                        ' For type 7 the range depends on TipoLin. A positive
                                        ' value moves vertices 1 to the array's upper bound, 0, -1
                                        ' and -2 move 1 to Num, and any other negative value
                                        ' leaves the vertices where they are.
                                        If disegno.TipoLin > 0 Then
                                            For i = 1 To disegno.Vertex.GetUpperBound(0)
                                                disegno.Vertex(i).x = disegno.Vertex(i).x + .Pos.x - PosPto.x
                                                disegno.Vertex(i).y = disegno.Vertex(i).y + .Pos.y - PosPto.y
                                                disegno.Vertex(i).z = disegno.Vertex(i).z + .Pos.z - PosPto.z
                                            Next
                                        Else
                                            If disegno.TipoLin = 0 Or disegno.TipoLin = -1 Or disegno.TipoLin = -2 Then
                                                For i = 1 To disegno.Num
                                                    disegno.Vertex(i).x = disegno.Vertex(i).x + .Pos.x - PosPto.x
                                                    disegno.Vertex(i).y = disegno.Vertex(i).y + .Pos.y - PosPto.y
                                                    disegno.Vertex(i).z = disegno.Vertex(i).z + .Pos.z - PosPto.z
                                                Next
                                            End If
                                        End If
                                    Case 12
                                        For i = 1 To 9
                                            disegno.Vertex(i).x = disegno.Vertex(i).x + .Pos.x - PosPto.x
                                            disegno.Vertex(i).y = disegno.Vertex(i).y + .Pos.y - PosPto.y
                                            disegno.Vertex(i).z = disegno.Vertex(i).z + .Pos.z - PosPto.z
                                        Next
                                    Case 14
                                        For i = 1 To 7
                                            disegno.Vertex(i).x = disegno.Vertex(i).x + .Pos.x - PosPto.x
                                            disegno.Vertex(i).y = disegno.Vertex(i).y + .Pos.y - PosPto.y
                                            disegno.Vertex(i).z = disegno.Vertex(i).z + .Pos.z - PosPto.z
                                        Next
                                End Select
                            Next
                            .Sel = False
                        End If
                    End With
                Next
            End With
            ' Stores the number of point snapshots in the count slot before closing the record.
            MemUndo.Seek(4, SeekOrigin.Begin)
            MemUndo.Write(Punti)
            MemUndo.Close()
            EntBlocco = Nothing
            ThpCAD = Nothing
        End With
        Cursor.Current = Cursors.Default
    End Sub
#End Region

#Region " Crea Libreria Simboli Punti Topografici "
    ''' <summary>
    ''' Loads the symbol library, preferring simbpto.user in ThpResDir over the localized
    ''' simbpto.cat. With neither file, SimbLoaded becomes False and EntSimb is left as it was.
    ''' </summary>
    Public Sub LoadSimboli()
        Dim linelen As Short
        Dim myline As String
        Dim MyFilename As String
        Dim TotPS As Short


        If File.Exists(ThpResDir & "\simbpto.user") Then
            MyFilename = "\simbpto.user"
        ElseIf File.Exists(ThpResDir & GetLocalizedFile("\simbpto.cat")) Then
            MyFilename = GetLocalizedFile("\simbpto.cat")
        Else
            SimbLoaded = False
            Exit Sub
        End If
        Dim SimbSeppar As String = Chr(1)

        Using mystreamR As New StreamReader(ThpResDir & MyFilename, System.Text.Encoding.Default)
            Do While Not (mystreamR.EndOfStream)
                myline = mystreamR.ReadLine()
                ' linelen is the highest field index, one less than the field count, so lines with
                ' fewer than seven fields are skipped.
                linelen = estrai(SimbSeppar, myline) - 1
                If linelen > 5 Then
                    ' TotPS starts at 0 on every call. On the first valid line, ReDim Preserve
                    ' shrinks any earlier table, and the table is then rebuilt from slot 1.
                    TotPS += 1
                    ReDim Preserve EntSimb(TotPS)
                    EntSimb(TotPS).id = Convert.ToInt16(StrEstr(0))
                    EntSimb(TotPS).Nome = StrEstr(1)
                    EntSimb(TotPS).NumL = Convert.ToInt16(StrEstr(2))
                    ' Fields are 0 id, 1 name and 2 NumL, followed by x,y pairs from field 3.
                    ' Vertex e takes x from field 2e+1 and y from field 2e+2.
                    ReDim EntSimb(TotPS).Vert(EntSimb(TotPS).NumL * 2)
                    ' Coordinates are read only when the highest index is exactly 4*NumL+3, one
                    ' field past the last y. With NumL = 1 the line needs fields 0 to 7: the
                    ' vertices come from fields 3-4 and 5-6, and field 7 is not read. On any other
                    ' count the entry is kept with every vertex at (0,0).
                    If linelen = (EntSimb(TotPS).NumL * 4 + 3) Then
                        For elemento3d = 1 To EntSimb(TotPS).NumL * 2
                            EntSimb(TotPS).Vert(elemento3d).X = Val(StrEstr(elemento3d * 2 - 1 + 2))
                            EntSimb(TotPS).Vert(elemento3d).Y = Val(StrEstr(elemento3d * 2 + 2))
                        Next
                    End If
                End If
            Loop
            ' True when EntSimb holds any entry, including entries kept from an earlier load if
            ' this file had no valid line.
            SimbLoaded = Not IsNothing(EntSimb)
        End Using
    End Sub
#End Region

#Region " Associa Simbolo Punto "
    ''' <summary>
    ''' Gives point idp (1-based) the first library symbol whose id is idSimb. The symbol's vertices
    ''' are copied into VertSimb from index 1 and Simbolo becomes idSimb + 100. Nothing changes if
    ''' the library is not loaded or no entry has that id.
    ''' </summary>
    Public Sub AttribuisciSimboloPunto(ByVal idp As Integer, ByVal idSimb As Short)
        If SimbLoaded Then
            Dim doc As CubeDocument = getActiveDocument()
            doc.GetLayers()
            Dim pti = doc.GetPuntiTopo()
            Dim pto = pti.PointByIndex(idp)
            For CCorr = 1 To EntSimb.GetUpperBound(0)
                If EntSimb(CCorr).id = idSimb Then
                    ReDim pto.VertSimb(EntSimb(CCorr).NumL * 2)
                    For CCorr2 = 1 To EntSimb(CCorr).NumL * 2
                        ' PointF is a structure, so each assignment copies the coordinates and the
                        ' point does not share them with the library.
                        pto.VertSimb(CCorr2) = EntSimb(CCorr).Vert(CCorr2)
                    Next
                    ' MemorizzaDatiUndoPuntiTopo writes VertSimb only when Simbolo is above 100.
                    ' For example, id 5 gives 105, and that point's vertices are saved in undo
                    ' snapshots.
                    pto.Simbolo = idSimb + 100
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region " Cerca indice del simbolo nella libreria "
    ''' <summary>
    ''' Returns the 1-based position in EntSimb of the first symbol with that id, or 0 when none
    ''' matches. EntSimb must already be filled, because GetUpperBound on Nothing throws.
    ''' </summary>
    Public Function idxSimbByid(ByVal idSimb As Short) As Short
        For CCorr = 1 To EntSimb.GetUpperBound(0)
            If EntSimb(CCorr).id = idSimb Then
                Return CCorr
            End If
        Next
        Return 0
    End Function
#End Region

#Region " Crea Punti Caratteristici - Funzioni dirette/ausiliarie "

#Region " Crea I Punti Caratteristici "
    ''' <summary>
    ''' Adds survey points on layer LayerP at characteristic positions of every selected drawing
    ''' entity, with one flag per kind of position. Each name comes from IncrementaNomePq applied to
    ''' PtoStart just before the point is stored, and the last name used returns to the caller
    ''' through PtoStart. Every selected entity is deselected whether or not it produced a point.
    ''' </summary>
    Public Sub CreaPuntiCaratteristici(ByRef PtoStart As String,
                                       ByVal LayerP As Short,
                                       ByVal PtiCAD As Boolean,
                                       ByVal EstrLin As Boolean,
                                       ByVal MedLin As Boolean,
                                       ByVal VertPoli As Boolean,
                                       ByVal VertCampit As Boolean,
                                       ByVal Vert3D As Boolean,
                                       ByVal CCerchio As Boolean,
                                       ByVal CArco As Boolean,
                                       ByVal InsTxt As Boolean,
                                       ByVal NoDoppi As Boolean)

        Dim x As Integer
        Dim z As Integer
        Dim k As Int16

        Dim DescrPunto As String

        Dim ptoN As Integer

        Dim PosTempPto As Types.co3d

        Dim doc As CubeDocument = getActiveDocument()
        Dim lay = doc.GetLayers()
        Dim pti = doc.GetPuntiTopo()
        Dim disp = doc.GetEntDisPianta()

        Dim fCAD As New ThpCAD

        'Numero Punto di inizio - codice punto da assegnare
        ptoN = pti.GetCount
        ' z starts equal to ptoN, and MemorizzaNuovoPunto raises it by 500 each time the running
        ' count passes it.
        z = ptoN

        ' Undo record 140 keeps only the point count before the command. No point snapshots are
        ' written, because this method modifies no existing point.
        ReindirFileUndo()
        With MemUndo
            .Write(CShort(140))
            .Write(ThpFinCAD)
            .Write(ptoN)
            .Close()
        End With

        With disp
            For x = 1 To .GetCount
                With .EntDisPiantaByIndex(x)
                    If .Sel Then
                        Select Case .Tipo
                            Case 1 ' Linee
                                ' For type 1 with EstrLin, vertices 1 and 2 each become a point
                                ' with code EL.
                                If EstrLin Then
                                    DescrPunto = "EL"
                                    ' When checkLanguage() returns True the short code is cleared
                                    ' and Code is stored empty; the description still comes from
                                    ' GetMsg.
                                    If checkLanguage() Then DescrPunto = ""
                                    ' With NoDoppi, a position is skipped when a point on a
                                    ' visible layer already coincides with it in plan. Points
                                    ' created earlier in this run count, so two selected lines
                                    ' sharing an end point give a single point there.
                                    If NoDoppi Then
                                        If Not PuntoSovrapposto(.Vertex(1), fCAD) Then
                                            IncrementaNomePq(PtoStart, 1)
                                            MemorizzaNuovoPunto(ptoN, z, .Vertex(1), PtoStart, GetMsg(1564), DescrPunto, LayerP)
                                        End If
                                        If Not PuntoSovrapposto(.Vertex(2), fCAD) Then
                                            IncrementaNomePq(PtoStart, 1)
                                            MemorizzaNuovoPunto(ptoN, z, .Vertex(2), PtoStart, GetMsg(1564), DescrPunto, LayerP)
                                        End If
                                    Else
                                        IncrementaNomePq(PtoStart, 1)
                                        MemorizzaNuovoPunto(ptoN, z, .Vertex(1), PtoStart, GetMsg(1564), DescrPunto, LayerP)
                                        IncrementaNomePq(PtoStart, 1)
                                        MemorizzaNuovoPunto(ptoN, z, .Vertex(2), PtoStart, GetMsg(1564), DescrPunto, LayerP)
                                    End If

                                End If
                                If MedLin Then
                                    DescrPunto = "ML"
                                    If checkLanguage() Then DescrPunto = ""
                                    ' The midpoint averages vertices 1 and 2 on all three axes;
                                    ' for example, (0,0,0) and (10,4,2) give (5,2,1).
                                    PosTempPto.x = (.Vertex(1).x + .Vertex(2).x) / 2
                                    PosTempPto.y = (.Vertex(1).y + .Vertex(2).y) / 2
                                    PosTempPto.z = (.Vertex(1).z + .Vertex(2).z) / 2
                                    If NoDoppi Then
                                        If Not PuntoSovrapposto(PosTempPto, fCAD) Then
                                            IncrementaNomePq(PtoStart, 1)
                                            MemorizzaNuovoPunto(ptoN, z, PosTempPto, PtoStart, GetMsg(1565), DescrPunto, LayerP)
                                        End If
                                    Else
                                        IncrementaNomePq(PtoStart, 1)
                                        MemorizzaNuovoPunto(ptoN, z, PosTempPto, PtoStart, GetMsg(1565), DescrPunto, LayerP)
                                    End If
                                End If
                            ' Types 3 and 4 give one point at vertex 1 when CCerchio or CArco is
                            ' set, with codes CC and CA.
                            Case 3
                                If CCerchio Then
                                    DescrPunto = "CC"
                                    If checkLanguage() Then DescrPunto = ""
                                    If NoDoppi Then
                                        If Not PuntoSovrapposto(.Vertex(1), fCAD) Then
                                            IncrementaNomePq(PtoStart, 1)
                                            MemorizzaNuovoPunto(ptoN, z, .Vertex(1), PtoStart, GetMsg(1566), DescrPunto, LayerP)
                                        End If
                                    Else
                                        IncrementaNomePq(PtoStart, 1)
                                        MemorizzaNuovoPunto(ptoN, z, .Vertex(1), PtoStart, GetMsg(1566), DescrPunto, LayerP)
                                    End If
                                End If
                            Case 4
                                If CArco Then
                                    DescrPunto = "CA"
                                    If checkLanguage() Then DescrPunto = ""
                                    If NoDoppi Then
                                        If Not PuntoSovrapposto(.Vertex(1), fCAD) Then
                                            IncrementaNomePq(PtoStart, 1)
                                            MemorizzaNuovoPunto(ptoN, z, .Vertex(1), PtoStart, GetMsg(1567), DescrPunto, LayerP)
                                        End If
                                    Else
                                        IncrementaNomePq(PtoStart, 1)
                                        MemorizzaNuovoPunto(ptoN, z, .Vertex(1), PtoStart, GetMsg(1567), DescrPunto, LayerP)
                                    End If
                                End If
                            ' Type 5 (code PC) gives a point at vertex 1 when PtiCAD is set; type
                            ' 10 (code IT) does the same under InsTxt.
                            Case 5
                                DescrPunto = "PC"
                                If checkLanguage() Then DescrPunto = ""
                                If PtiCAD Then
                                    If NoDoppi Then
                                        If Not PuntoSovrapposto(.Vertex(1), fCAD) Then
                                            IncrementaNomePq(PtoStart, 1)
                                            MemorizzaNuovoPunto(ptoN, z, .Vertex(1), PtoStart, GetMsg(200), DescrPunto, LayerP)
                                        End If
                                    Else
                                        IncrementaNomePq(PtoStart, 1)
                                        MemorizzaNuovoPunto(ptoN, z, .Vertex(1), PtoStart, GetMsg(200), DescrPunto, LayerP)
                                    End If

                                End If
                            ' Types 7, 8 and 9 give one point per vertex from 1 to Num, under
                            ' VertCampit, VertPoli and Vert3D; vertex 0 is not used. With NoDoppi,
                            ' a vertex repeating an earlier one in the same entity is also
                            ' skipped.
                            Case 7
                                DescrPunto = "VC"
                                If checkLanguage() Then DescrPunto = ""
                                If VertCampit Then
                                    For k = 1 To .Num
                                        If NoDoppi Then
                                            If Not PuntoSovrapposto(.Vertex(k), fCAD) Then
                                                IncrementaNomePq(PtoStart, 1)
                                                MemorizzaNuovoPunto(ptoN, z, .Vertex(k), PtoStart, GetMsg(1568), DescrPunto, LayerP)
                                            End If
                                        Else
                                            IncrementaNomePq(PtoStart, 1)
                                            MemorizzaNuovoPunto(ptoN, z, .Vertex(k), PtoStart, GetMsg(1568), DescrPunto, LayerP)
                                        End If
                                    Next
                                End If
                            Case 8
                                If VertPoli Then
                                    DescrPunto = "VP"
                                    If checkLanguage() Then DescrPunto = ""
                                    For k = 1 To .Num
                                        If NoDoppi Then
                                            If Not PuntoSovrapposto(.Vertex(k), fCAD) Then
                                                IncrementaNomePq(PtoStart, 1)
                                                MemorizzaNuovoPunto(ptoN, z, .Vertex(k), PtoStart, GetMsg(1569), DescrPunto, LayerP)
                                            End If
                                        Else
                                            IncrementaNomePq(PtoStart, 1)
                                            MemorizzaNuovoPunto(ptoN, z, .Vertex(k), PtoStart, GetMsg(1569), DescrPunto, LayerP)
                                        End If
                                    Next
                                End If
                            Case 9
                                DescrPunto = "VF"
                                If checkLanguage() Then DescrPunto = ""
                                If Vert3D Then
                                    For k = 1 To .Num
                                        If NoDoppi Then
                                            If Not PuntoSovrapposto(.Vertex(k), fCAD) Then
                                                IncrementaNomePq(PtoStart, 1)
                                                MemorizzaNuovoPunto(ptoN, z, .Vertex(k), PtoStart, GetMsg(1570), DescrPunto, LayerP)
                                            End If
                                        Else
                                            IncrementaNomePq(PtoStart, 1)
                                            MemorizzaNuovoPunto(ptoN, z, .Vertex(k), PtoStart, GetMsg(1570), DescrPunto, LayerP)
                                        End If
                                    Next
                                End If
                            Case 10
                                DescrPunto = "IT"
                                If checkLanguage() Then DescrPunto = ""
                                If InsTxt Then
                                    If NoDoppi Then
                                        If Not PuntoSovrapposto(.Vertex(1), fCAD) Then
                                            IncrementaNomePq(PtoStart, 1)
                                            MemorizzaNuovoPunto(ptoN, z, .Vertex(1), PtoStart, GetMsg(1571), DescrPunto, LayerP)
                                        End If
                                    Else
                                        IncrementaNomePq(PtoStart, 1)
                                        MemorizzaNuovoPunto(ptoN, z, .Vertex(1), PtoStart, GetMsg(1571), DescrPunto, LayerP)
                                    End If

                                End If
                        End Select
                        ' Deselection applies to every selected entity, including types that no
                        ' option handles.
                        .Sel = False
                    End If
                End With
            Next
        End With
        fCAD = Nothing
    End Sub
#End Region

#Region " Verifica se il punto è sovrapposto "
    ''' <summary>
    ''' Returns True when any point on a visible layer coincides with PosPto according to
    ''' ThpCAD.PuntiCoincidenti. Only x and y are passed, so elevation is ignored, and points on
    ''' hidden layers never block a new one.
    ''' </summary>
    Private Function PuntoSovrapposto(ByVal PosPto As Types.co3d, ByRef fCAD As ThpCAD) As Boolean
        Dim i As Integer
        Dim doc As CubeDocument = getActiveDocument()
        Dim lay As CubeLayers = doc.GetLayers()
        Dim pti As CubePuntiTopo = doc.GetPuntiTopo()

        For i = 1 To pti.GetCount()
            With pti.PointByIndex(i)
                If lay.LayerByIndex(.Layer).visibile AndAlso fCAD.PuntiCoincidenti(.Pos.x, .Pos.y, PosPto.x, PosPto.y) Then
                    Return True
                End If
            End With
        Next
        Return False
    End Function
#End Region

#Region " Memorizza Nuovo Punto "
    ''' <summary>
    ''' Appends a point with the given name, position, description, code and layer, plus fixed
    ''' display defaults: label "[nome]", symbol 1, Arial, offsets 1.1 and 2/3, and text colour from
    ''' ImpostDis(1). np is the running point count, and Sup is raised by 500 whenever np passes it.
    ''' </summary>
    Private Sub MemorizzaNuovoPunto(ByRef np As Integer, ByRef Sup As Integer, ByVal PosPto As Types.co3d, ByRef PtoStart As String, ByVal Descriz As String, ByVal Code As String, ByVal LayerP As Short)

        Dim doc As CubeDocument = getActiveDocument()
        doc.GetLayers()
        Dim pti = doc.GetPuntiTopo()

        np = np + 1
        If np > Sup Then
            Sup = Sup + 500
        End If

        With pti.AddNewPoint()
            .Nome = PtoStart
            .Pos = PosPto
            .Tipo = 1
            .Etichetta = "[nome]"
            .DimSimb = 2
            .RotSimb = 0
            .HFont = 4
            .OffsetX = 1.1
            .OffsetY = 2 / 3
            .Risorsa = ""
            .NomeFont = "Arial"
            .Simbolo = CShort(1)
            .ColoreTxt = ImpostDis(1)
            .ColoreSimb = CShort(1)
            .Descrizione = Descriz
            .Code = Code
            .Layer = LayerP
        End With

    End Sub
#End Region

#Region " Memorizza Dati Undo Punti Topo "
    ''' <summary>
    ''' Appends one point snapshot to MemUndo: the point's 1-based index ii, then its fields in a
    ''' fixed order that a reader has to follow. It also increments kk, the count written later into
    ''' the record's slot at offset 4.
    ''' </summary>
    Private Sub MemorizzaDatiUndoPuntiTopo(ByRef kk As Integer,
                                          ByVal Punto As CubeDoc.CubePuntoTopo,
                                          ByVal ii As Integer)


        kk = kk + 1
        MemUndo.Write(ii)
        MemUndo.Write(Punto.Nome)
        MemUndo.Write(Punto.Tipo)
        MemUndo.Write(Punto.Pos.x)
        MemUndo.Write(Punto.Pos.y)
        MemUndo.Write(Punto.Pos.z)
        MemUndo.Write(Punto.OffsetX)
        MemUndo.Write(Punto.OffsetY)
        ' Null strings are written as empty strings, so every field of the snapshot is present.
        If IsNothing(Punto.Descrizione) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(Punto.Descrizione)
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
        MemUndo.Write(Punto.idLibretto)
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
        ' Symbol vertices are appended only when Simbolo is above 100 and VertSimb exists: first
        ' the upper bound as a Short, then X and Y for each index from 0. Otherwise the snapshot
        ' ends after Etichetta, so snapshot length varies.
        If Punto.Simbolo > 100 AndAlso Not IsNothing(Punto.VertSimb) Then
            Dim CCorr As Short
            Dim UBound As Short = Punto.VertSimb.GetUpperBound(0)
            MemUndo.Write(UBound)
            For CCorr = 0 To UBound
                MemUndo.Write(Punto.VertSimb(CCorr).X)
                MemUndo.Write(Punto.VertSimb(CCorr).Y)
            Next
        End If
    End Sub
#End Region

#Region " Verifica se un punto è collegato "
    ''' <summary>
    ''' Point types 2, 102 and 202 count as connected, and ModifPtoByNearTxt leaves such points
    ''' unchanged.
    ''' </summary>
    Private Function PuntoCollegato(Pto As CubeDoc.CubePuntoTopo) As Boolean
        If Pto.Tipo = 2 Or Pto.Tipo = 102 Or Pto.Tipo = 202 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region " Verifica Validità Nome Punto "
    ''' <summary>
    ''' Returns False for a blank name. Otherwise it normalises the ByRef argument: uppercase,
    ''' spaces to underscores, cut to 30 characters, then dots and pipes to underscores. For
    ''' example, "a b.c|d" becomes "A_B_C_D", and a leading space becomes a leading underscore
    ''' because Trim is used only in the test.
    ''' </summary>
    Private Function NomePuntoValido(ByRef NomePunto As String) As Boolean
        If NomePunto.Trim = "" Then Return False
        NomePunto = NomePunto.ToUpper.Replace(" ", "_")
        If NomePunto.Length > 30 Then NomePunto = NomePunto.Substring(0, 30)
        NomePunto = NomePunto.Replace(".", "_").Replace("|", "_")
        Return True
    End Function
#End Region

#Region " Verifica Se Nome Punto è già esistente "
    ''' <summary>
    ''' Returns True when another point with the same idLibretto has the name, compared without
    ''' case; unnamed points are ignored. IdPto is the 1-based index of the point being renamed and
    ''' is skipped so the point does not clash with itself; 0 checks every point.
    ''' </summary>
    Private Function PuntoEsistente(ByVal NomePunto As String, ByVal idLibretto As Short, Optional ByVal IdPto As Integer = 0) As Boolean
        Dim i As Integer
        Dim doc As CubeDocument = getActiveDocument()
        doc.GetLayers()
        Dim pti As CubePuntiTopo = doc.GetPuntiTopo()

        For i = 1 To pti.GetCount()
            With pti.PointByIndex(i)
                If Not IsNothing(.Nome) Then
                    If String.Compare(.Nome, NomePunto, True) = 0 And .idLibretto = idLibretto Then
                        If IdPto <> 0 Then
                            If i = IdPto Then Continue For
                            Return True
                        Else
                            Return True
                        End If
                    End If
                End If
            End With
        Next
        Return False
    End Function
#End Region

#Region " Funzione Trova Layer By Name "
    ''' <summary>
    ''' Returns the index of NomeLayer. When the layer is missing and Nuovo is True, a layer is
    ''' created with a default style and its index is returned; otherwise the negative value from
    ''' LayerIndexByName is returned unchanged.
    ''' </summary>
    Private Function LayerByName(ByVal NomeLayer As String, ByVal Nuovo As Boolean) As Short
        Dim Ritorno As Integer

        Dim lay As CubeLayers = getActiveDocument().GetLayers()
        Ritorno = lay.LayerIndexByName(NomeLayer)

        If Ritorno < 0 Then
            If Nuovo Then
                Dim NewLay = lay.AddNewLayer(NomeLayer)
                If SfondoGrafica = 0 Then
                    NewLay.colore = 7
                Else
                    NewLay.colore = 0
                End If
                NewLay.no_print = False
                NewLay.visibile = True
                NewLay.spessore = 1
                NewLay.bloccato = False
                NewLay.tipo_linea = 0
                NewLay.LineTypeScale = 1
                ' AddNewLayer returns the layer object, so its position is looked up from that
                ' reference.
                Ritorno = lay.LayerIndexByLayerRef(NewLay)
            End If
        End If

        Return Ritorno
    End Function
#End Region

#Region " Crea un'entità copia di un'altra entità (EntCAD) "
    ''' <summary>
    ''' Copies EntORIG's attributes into EntCOPY and gives EntCOPY a new vertex array of the same
    ''' upper bound, copying every coordinate from index 0. Later edits to the copy's vertices
    ''' therefore do not reach the original.
    ''' </summary>
    Private Sub CreaCopiaEntCAD(ByVal EntORIG As Types.Disegno,
                                ByRef EntCOPY As Types.Disegno)

        Dim j As Integer

        EntCOPY.Tipo = EntORIG.Tipo
        EntCOPY.Colore = EntORIG.Colore
        EntCOPY.Layer = EntORIG.Layer
        EntCOPY.Num = EntORIG.Num
        EntCOPY.TipoLin = EntORIG.TipoLin
        EntCOPY.Spessore = EntORIG.Spessore
        ' NumBlocco is copied as well, and AssociaBloccoPunto overwrites it right after the call.
        EntCOPY.NumBlocco = EntORIG.NumBlocco
        EntCOPY.Stri = EntORIG.Stri
        EntCOPY.StriNomi = EntORIG.StriNomi
        EntCOPY.Flag = EntORIG.Flag
        Dim Ubound As Integer = EntORIG.Vertex.GetUpperBound(0)
        ReDim EntCOPY.Vertex(Ubound)
        For j = 0 To Ubound
            EntCOPY.Vertex(j).x = EntORIG.Vertex(j).x
            EntCOPY.Vertex(j).y = EntORIG.Vertex(j).y
            EntCOPY.Vertex(j).z = EntORIG.Vertex(j).z
        Next

    End Sub
#End Region

#Region " Trova Nome Punto Libero "
    ''' <summary>
    ''' Returns, as text, the first integer from PtoStart upward that no point uses as its name
    ''' (compared without case), and leaves that number in PtoStart. After each increment the scan
    ''' restarts from the first point; with names "5" and "6" and PtoStart 5, it returns "7".
    ''' </summary>
    Private Function NomePuntoLibero(ByRef PtoStart As Integer) As String

        Dim doc As CubeDocument = getActiveDocument()
        doc.GetLayers()
        Dim pti = doc.GetPuntiTopo()

Restart:
        With pti
            For i = 1 To .GetCount()
                With .PointByIndex(i)
                    If String.Compare(PtoStart.ToString, .Nome, True) = 0 Then
                        PtoStart = PtoStart + 1
                        GoTo Restart
                    End If
                End With
            Next
        End With

        Return PtoStart.ToString.ToUpper
    End Function
#End Region
#End Region


End Class
