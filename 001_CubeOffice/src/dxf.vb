' Reads a DXF text file as group-code/value pairs and turns its LAYER, LTYPE and entity records
' into in-memory tables, then hands them to the drawing routines. LoadDXF asks for import options
' and counts the lines for the progress bar. It then walks the file with a state code (stato) that
' names the record being read. Fields gather in local buffers, and when the next group 0 or a
' SEQEND arrives, WriteObj commits the record to memDXF, or to memBLK while a block definition is
' open. After VerificaEntitaDXF accepts the result, ImpostaLayer, DisegnaDXF and EliminaLayer run
' in that order. CaricaRaster and CaricaRasterBlocco turn a stored IMAGE entity into a raster,
' using TrovaRifImmagine to match it to its IMAGEDEF by handle.
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports System.IO.Directory
Imports System.IO.FileStream
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Globalization.CultureInfo
Imports System.Drawing.Drawing2D.DashStyle
Imports System.BitConverter
Imports CubeOffice.Messaggi
Imports CubeDoc
Imports CubeDoc.CubeDocument
Imports CubeDoc.Types

Partial Public Class InOutData

    ''' <summary>
    ''' Entity tables filled by WriteObj: memDXF holds entities read outside any block definition,
    ''' and memBLK holds those read between BLOCK and ENDBLK. Slot 0 is never written, so entries
    ''' run from 1 to DXFCount and BLKCount. LoadDXF trims both arrays to those counts after
    ''' reading.
    ''' </summary>
    Dim memDXF() As DXFElem
    Dim memBLK() As DXFElem
    ''' <summary>
    ''' Index of the last entity written to memDXF and memBLK; LoadDXF resets both to 0 at the start
    ''' of each import.
    ''' </summary>
    Dim DXFCount As Integer
    Dim BLKCount As Integer

    ''' <summary>
    ''' Layer table built from the DXF LAYER records, filled from index 1 up to nLayers as each
    ''' LAYER record ends; Visible comes from the sign of group 62 and NoPrint from group 290.
    ''' </summary>
    Dim Layers() As rkLayer
    Dim nLayers As Integer 'Contatore layer
    Dim BlkStart As Integer

    ''' <summary>
    ''' One entry per LTYPE record, starting at index 1: NameCad is the group 2 name and TypeVB is a
    ''' class chosen from how many group 49 dash lengths the record has.
    ''' </summary>
    Dim LineTypeArray() As LTConv
    ''' <summary>
    ''' Makes two passes over the file: the first only counts lines to scale the progress bar, the
    ''' second parses. Every call resets the counters and tables. After drawing, or when
    ''' verification fails, memDXF, memBLK and Layers are set to Nothing.
    ''' </summary>
    Sub LoadDXF(ByVal nomedxf As String, ByVal Scala As Single)
        Dim Docum As CubeDocument = getActiveDocument()
        Docum.GetLayers()
        Dim MyTopo As CubePuntiTopo = Docum.GetPuntiTopo()

        Dim PtoStart As Integer = Nothing

        ' Bulge (group 42) of the last LWPOLYLINE vertex read. It describes the segment to the
        ' next vertex, so it is held until that vertex's y arrives or, for a closed polyline,
        ' until the record is committed.
        Dim ArcBulg As Single = 0.0

        Dim NumLineType As Short

        DXFCount = 0
        nLayers = 0
        BLKCount = 0
        NumLineType = 0

        Dim num As Short
        Dim bb As Short
        Dim np As Integer

        Dim tipo As Short = Nothing
        Dim stato As Short = Nothing

        ' Shared vertex buffer reused for every entity; np is the index of the last filled vertex
        ' and -1 means none yet. Each group 10 to 19 opens a new vertex, and WriteObj copies 0..np
        ' out before the buffer is reset.
        Dim Vert() As co3d
        Dim r As String = Nothing
        Dim colore As Short = Nothing

        Dim layer As String = Nothing
        Dim bloc As String = Nothing
        Dim attri As String = Nothing

        Dim angle As Single = Nothing
        Dim ang2 As Single = Nothing

        Dim Alt As Single = Nothing

        Dim Qu As Single = Nothing

        Dim text2 As String = Nothing
        Dim MTextPre As String = ""

        Dim LineType As Short = Nothing
        Dim HatchCPline As Boolean = False
        Dim Line As String = Nothing
        Dim LineNum As Integer
        Dim ForceLayerCurrent As Boolean
        Dim PointAsAtc As Boolean
        Dim DescriPT As String = Nothing
        Dim NewNomeSeq As Short = Nothing
        Dim DxfAttName As String = ""
        Dim DxfAttDescri As String = ""
        Dim DxfAttCode As String = ""

        Dim CADReader As StreamReader
        ' If the file cannot be opened, the user gets a warning and nothing else runs.
        Try
            CADReader = New StreamReader(nomedxf, System.Text.Encoding.Default)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1550), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try

        'Reset e definizione variabili per analisi DXF
        stato = 0
        ' A value of -1 marks colour, vertex index and line type as not yet read for the current
        ' record.
        colore = -1
        np = -1
        LineType = -1
        HatchCPline = False

        ' The options dialog decides how layers and points are imported; if it is cancelled, the
        ' reader is closed and LoadDXF returns before parsing.
        If OpzioniDiCalcolo(5, MsgLoader.GetMsg(20076), MsgLoader.GetMsg(20077), 0, Nothing) Then
            DescriPT = ""
            If frm_OpCalc.op_dxf_unlayer.Checked Then
                ForceLayerCurrent = True
            Else
                ForceLayerCurrent = False
            End If

            If frm_OpCalc.op_dxf_ptitopo.Checked Then
                PointAsAtc = True
                ' NewNomeSeq records which of the three naming options is checked (0, 1 or 2).
                ' Only option 2 reads the three attribute names for name, description and code,
                ' and saves them in the user settings.
                If frm_OpCalc.op_dxf_nome_seq.Checked Then
                    NewNomeSeq = 0
                ElseIf frm_OpCalc.op_dxf_nome_attrib.Checked Then
                    NewNomeSeq = 1
                ElseIf frm_OpCalc.op_dxf_caratt_attrib.Checked Then
                    NewNomeSeq = 2
                    DxfAttName = frm_OpCalc.TxtAttribNome.Text
                    DxfAttDescri = frm_OpCalc.TxtAttribDescriz.Text
                    DxfAttCode = frm_OpCalc.TxtAttribCode.Text
                    My.Settings.AttNome = DxfAttName
                    My.Settings.AttDescriz = DxfAttDescri
                    My.Settings.AttCode = DxfAttCode
                    My.Settings.Save()
                End If
                ' Val reads only a leading number, so an empty or non-numeric start value gives 0.
                PtoStart = Val(frm_OpCalc.txt_dxf_nomestart.Text)
                DescriPT = frm_OpCalc.txt_dxf_descr.Text
            Else
                ' Without point import, the naming choice falls back to 0 and PtoStart stays 0.
                PointAsAtc = False
                NewNomeSeq = 0
            End If

            frm_OpCalc.Close()
            frm_OpCalc.Dispose()
        Else
            frm_OpCalc.Dispose()
            CADReader.Close()
            Exit Sub
        End If

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ReDim LineTypeArray(0)

        ' Starting capacities. Vert grows by 2000, memDXF by 5000, memBLK by 3000 and Layers by
        ' 1000 whenever an index passes the current upper bound.
        Dim NumMaxVertex As Integer = 2000
        ReDim Vert(NumMaxVertex)

        Dim NumMaxMemDXF As Integer = 5000
        ReDim memDXF(NumMaxMemDXF)

        Dim NumMaxMemBLK As Integer = 3000
        ReDim memBLK(NumMaxMemBLK)

        Dim NumMaxLayer As Integer = 1000
        ReDim Layers(NumMaxLayer)

        Line = "0"
        num = -1

        layer = CStr(0)

        tipo = 0

        r = ""
        bloc = ""
        attri = ""

        text2 = ""

        '---- Gestione Blocchi  ------------------------------------------------
        Vert(0).x = 0
        Vert(0).y = 0
        Vert(0).z = 0
        Dim BBDim As co3d = Nothing
        BBDim.x = 1
        BBDim.y = 1
        BBDim.z = 1
        '-----------------------------------------------------------------------

        Dim scala1 As Single = 0.0

        Dim ir As Integer = 0

        Dim PrintOFF As Boolean = False
        Dim AttributeON As Boolean = False

        Dim AttName() As String
        Dim AttValue() As String
        Dim AttNum As Short = 0
        ReDim AttName(0)
        ReDim AttValue(0)

        'Determina il numero di linee che compongono il DXF
        While CADReader.EndOfStream = False
            CADReader.ReadLine()
            ir += 1
        End While
        CADReader.Close()

        rito.ProgBar.Value = 0
        rito.ProgBar.Visible = True
        ' Lines come in pairs (group code, value), so ir is the pair count plus one. For a
        ' 1000-line file ir is 501, the last pair gives 500 / 501 * 100, about 99.8, and the bar
        ' stays within 100.
        ir = ir / 2 + 1
        CADReader = New StreamReader(nomedxf, System.Text.Encoding.Default)

        ' MinMax drives the shared extents MinX, MaxX, MinY and MaxY: at 0 the first x sets MinX
        ' and MaxX, at 1 the first y sets MinY and MaxY, and at 2 the extents are only widened.
        ' When the document already holds topographic points it starts at 2, so the existing
        ' extents are widened instead of replaced.
        Dim MinMax As Integer = MyTopo.GetCount()
        If MinMax > 0 Then MinMax = 2

        While CADReader.EndOfStream = False
            ' Each iteration reads one pair: the group code line, converted to Int16, then the
            ' value line, trimmed. LineNum counts pairs for the progress bar.
            Line = CADReader.ReadLine().Replace(".", ", ")
            LineNum = LineNum + 1
            If rito.ProgBar.Value < CInt(LineNum / ir * 100) Then
                rito.ProgBar.Value = (LineNum / ir * 100)
            End If
            '-- legge record -------
            num = Convert.ToInt16(Line)   'il numero di record da leggere
            Line = CADReader.ReadLine().Trim 'il record DXF
            '-----------------------
            If AttributeON = True And Line = "SEQEND" Then
                AttributeON = False
                stato = 7
            End If

            ' A LAYER record is complete at the next group 0: its name, colour, line type and plot
            ' flag become a new Layers entry and the buffers reset.
            If stato = 9 Then
                If num = 0 Then
                    layer = NomeLayer(layer)
                    nLayers = nLayers + 1 'numerazione dei layer presenti in DXF
                    If nLayers > NumMaxLayer Then
                        NumMaxLayer = NumMaxLayer + 1000
                        ReDim Preserve Layers(NumMaxLayer)
                    End If
                    Layers(nLayers).nome = layer
                    ' Colours above 255 are stored as 0.
                    If colore > 255 Then
                        colore = Nothing
                    End If
                    ' A negative colour marks a layer that is off: -3 is stored as colour 3 with
                    ' Visible set to False.
                    If colore < 0 Then
                        colore = colore * -1
                        Layers(nLayers).Visible = False
                    Else
                        Layers(nLayers).Visible = True
                    End If
                    ' A layer without a group 6 line type gets type 0.
                    If LineType < 0 Then LineType = 0
                    Layers(nLayers).Color = colore
                    Layers(nLayers).TipoLinea = LineType
                    Layers(nLayers).NoPrint = PrintOFF
                    colore = -1
                    LineType = -1
                    layer = ""
                    PrintOFF = False
                    ' The LAYER state ends here; the next LAYER record (below) starts it again,
                    ' while ENDTAB leaves it, so no empty layer is committed after the table.
                    stato = 0
                End If
            ElseIf stato = 11 Then
                ' The LTYPE state ends the same way at the next group 0: an LTYPE entry is no
                ' object, so it is not committed and adds no empty layer.
                If num = 0 Then stato = 0
            Else
                'Oggetto nuovo: lo mette in memoria se il precedente era completo 
                If (AttributeON = False And num = 0 And stato <> 0 And stato <> 6 And Line <> "VERTEX" And np >= 0) _
                Or (Line = "SEQEND" And np >= 0) Then
                    ' Reached when a new group 0 starts while a state is active, the state is not
                    ' the BLOCK header (6), the new record is not a VERTEX, no attribute sequence
                    ' is open and at least one vertex was read; SEQEND also commits. An entity
                    ' with no group 10 to 19 coordinate is never stored.
                    If np > NumMaxVertex Then np = NumMaxVertex
                    ' A closed LWPOLYLINE (flag 1) whose last vertex carries a bulge gets its
                    ' first vertex appended after the last. InsertArcoSuPoli then receives the
                    ' buffer, the count and the pending bulge.
                    If ArcBulg <> 0 And tipo = 1 And stato = 10 Then
                        np += 1
                        If np > NumMaxVertex Then
                            NumMaxVertex = NumMaxVertex + 2000
                            ReDim Preserve Vert(NumMaxVertex)
                        End If
                        Vert(np) = Vert(0)
                        InsertArcoSuPoli(Vert, np, NumMaxVertex, ArcBulg, False)
                        ArcBulg = 0
                    End If
                    ' NumMaxMemDXF and NumMaxMemBLK go in ByRef so WriteObj can raise them when it
                    ' grows memDXF or memBLK.
                    WriteObj(stato, np, Vert, layer, colore, r, angle, Alt, bloc, attri, ang2, tipo, LineType, text2, BBDim, _
                             NumMaxMemDXF, NumMaxMemBLK, AttName, AttValue, AttNum)
                    ' Every per-entity field is reset here, but bloc is not. Entities keep going
                    ' to memBLK until ENDBLK clears the block name.
                    Vert(0).x = 0
                    Vert(0).y = 0
                    Vert(0).z = 0
                    BBDim.x = 1
                    BBDim.y = 1
                    BBDim.z = 1
                    np = -1
                    stato = 0
                    tipo = 0
                    colore = -1
                    r = ""
                    layer = ""
                    angle = 0
                    ang2 = 0
                    Alt = 0
                    Qu = 0
                    attri = ""
                    text2 = ""
                    LineType = -1
                    AttNum = 0
                    ReDim AttName(0)
                    ReDim AttValue(0)
                    ArcBulg = 0
                End If
                '-----------------------
            End If
            ' A group 0 names the next record. The state set here also becomes the tipo of the
            ' stored entity: 1 LINE, 3 POLYLINE, 4 TEXT, 5 CIRCLE, 7 INSERT, 8 ARC, 10 LWPOLYLINE,
            ' 12 MTEXT, 13 POINT, 15 HATCH, 16 IMAGE, 17 IMAGEDEF and 18 3DFACE.
            If num = 0 Then 'Entita` appena trovata - prepara per Vettore invio 1
                If Line = "LINE" Then
                    np = -1
                    stato = 1
                ElseIf Line = "HATCH" Then
                    np = -1
                    stato = 15
                    HatchCPline = False
                ElseIf Line = "POINT" Then
                    np = -1
                    stato = 13
                ElseIf Line = "POLYLINE" Then 'supporta polilinee 2D
                    ' The POLYLINE header is read here up to its first VERTEX, keeping only group
                    ' 70 in tipo; these pairs bypass the main loop and LineNum.
                    Do
                        num = Convert.ToInt16(CADReader.ReadLine().Replace(".", ", "))
                        Line = CADReader.ReadLine()

                        If (num = 70) Then
                            tipo = Val(Line)
                        End If
                    Loop While Line <> "VERTEX"
                    ' Later VERTEX records neither commit nor change the state, so every vertex's
                    ' coordinates append to the same buffer until SEQEND writes the whole
                    ' polyline.
                    stato = 3
                    np = -1
                ElseIf Line = "LWPOLYLINE" Then
                    stato = 10
                    np = -1
                    Qu = 0 'Quota Z per LWPolyline
                ElseIf Line = "TEXT" Then
                    np = -1
                    stato = 4
                ElseIf Line = "MTEXT" Then
                    np = -1
                    stato = 12
                    MTextPre = ""
                ElseIf Line = "CIRCLE" Then
                    stato = 5
                    np = -1
                ElseIf Line = "ARC" Then
                    stato = 8
                    np = -1
                ElseIf Line = "LAYER" Then
                    stato = 9
                    np = -1
                ElseIf Line = "BLOCK" Then
                    stato = 6
                ElseIf Line = "SEQEND" Then
                    stato = 0
                ElseIf Line = "INSERT" Then
                    stato = 7
                    np = -1
                ElseIf Line = "ENDBLK" Then
                    bloc = ""
                    stato = 0
                ElseIf Line = "LTYPE" Then
                    stato = 11
                    ' For LTYPE, np starts at 0 and serves as the group 49 counter, so the first
                    ' dash length makes it 1.
                    np = 0
                ElseIf Line = "ATTRIB" Then
                    stato = 14
                ElseIf Line = "IMAGE" Then
                    stato = 16
                    np = -1
                ElseIf Line = "IMAGEDEF" Then
                    stato = 17
                    np = -1
                ElseIf Line = "3DFACE" Then
                    stato = 18
                    np = -1

                End If
                ' The group 0 value is fully handled above; nothing below applies to it.
                Continue While
            End If
            ' Pairs outside any active record are skipped, as are HEADER variable names (group 9).
            If stato = 0 Or num = 0 Or num = 9 Then
                Continue While
            End If
            Select Case num
                Case 1
                    If stato = 4 Then 'Value TEXT
                        r = Line
                    ElseIf stato = 12 Then
                        ' MTEXT text arrives as group 3 chunks followed by a group 1; the chunks
                        ' are joined first, then split at ';'. The piece at index bb - 1 is kept,
                        ' with \P turned into a space and braces dropped, so Hello\PWorld} becomes
                        ' Hello World. With two or more pieces, the part of the first piece before
                        ' '|', minus \f, goes to text2, which WriteObj stores as the font.
                        Line = MTextPre & Line
                        bb = estrai(";", Line)
                        If bb >= 1 Then
                            r = StrEstr(bb - 1).Replace("\P", " ").Replace("}", "").Replace("{", "")
                            If bb >= 2 Then
                                bb = estrai("|", StrEstr(0))
                                If bb >= 1 Then
                                    If StrEstr(0).Trim() <> "" Then
                                        text2 = StrEstr(0).Replace("\f", "")
                                    End If
                                End If
                            End If
                        Else
                            ' Without any ';' the whole value is used, but only if no text was
                            ' stored before.
                            If r = "" Then r = Line
                        End If
                    ElseIf stato = 14 Then
                        ' Each ATTRIB group 1 opens a new attribute slot holding its value, and
                        ' the first value also becomes the entity text. A group 2 tag is written
                        ' to the slot of the latest value, AttNum.
                        If r = "" Then r = Line
                        AttNum += 1
                        ReDim Preserve AttName(AttNum)
                        ReDim Preserve AttValue(AttNum)
                        AttValue(AttNum) = Line
                    ElseIf stato = 17 Then
                        ' For IMAGEDEF, the group 1 value is the image file path, later returned
                        ' by TrovaRifImmagine.
                        r = Line
                    End If
                Case 2
                    If stato = 6 Then 'Nome blocco (INIZIO BLOCCO  2 BLOCK)
                        ' Only the first group 2 of a BLOCK names the block; while bloc is set,
                        ' every committed entity goes to memBLK.
                        If bloc = "" Then bloc = Line
                    ElseIf stato = 7 Then 'Nome blocco (Nome,inserisce blocco  2 INSERT)
                        ' For INSERT, the referenced block name is stored in attri, which WriteObj
                        ' saves as TextAttrib.
                        If attri = "" Then attri = Line
                    ElseIf stato = 9 Then ' Layer
                        layer = Line
                    ElseIf stato = 11 Then
                        ' nome line type
                        NumLineType += 1
                        ReDim Preserve LineTypeArray(NumLineType)
                        LineTypeArray(NumLineType).NameCad = Line
                        LineTypeArray(NumLineType).TypeVB = 0
                        scala1 = 0.0
                    ElseIf stato = 14 Then ' Attributi Blocco
                        AttName(AttNum) = Line
                        ' nome attributo
                    End If
                Case 3
                    If stato = 12 Then MTextPre &= Line
                Case 4
                Case 5
                    If stato = 17 Then
                        ' The IMAGEDEF's own handle goes to attri, saved as TextAttrib, which is
                        ' the key TrovaRifImmagine matches.
                        attri = Line ' Handle dell'immagine
                    End If
                Case 6 'Applica il Line Type per gli oggetti che non hanno il layer
                    ' ConvLType maps the line type name; the result feeds both entities and LAYER
                    ' records.
                    LineType = ConvLType(Line)
                Case 7 'LayoutA Entita` in Categorie
                Case 8
                    ' ATTRIB layers are ignored, so the INSERT keeps its own layer while its
                    ' attributes are read.
                    If stato <> 14 Then layer = Line
                Case 10 To 19  'Inizio sottovettore 2D
                    ' For HATCH, only x and y coordinates read while HatchCPline is set are kept.
                    ' That window runs from group 93 to groups 96-98, so the elevation point and
                    ' seed points are skipped.
                    If stato = 15 Then
                        If HatchCPline = True Then
                            np = np + 1
                            If np > NumMaxVertex Then
                                NumMaxVertex = NumMaxVertex + 2000
                                ReDim Preserve Vert(NumMaxVertex)
                            End If
                            Vert(np).x = Val(Line)
                        End If
                    Else
                        ' Every other record opens a new vertex for each group 10 to 19, so
                        ' secondary points follow the first. IMAGE groups 11 and 12 land in
                        ' Vert(1) and Vert(2), which CaricaRaster reads as scale. ATTRIB points
                        ' append to the INSERT's buffer.
                        np = np + 1
                        If np > NumMaxVertex Then
                            NumMaxVertex = NumMaxVertex + 2000
                            ReDim Preserve Vert(NumMaxVertex)
                        End If
                        Vert(np).x = Val(Line)
                        ' z defaults to the LWPOLYLINE elevation Qu (group 38), which is 0 for
                        ' other records; a later group 30 overwrites it.
                        Vert(np).z = Qu
                        ' Only LINE, POINT, LWPOLYLINE, ARC, INSERT and 3DFACE coordinates widen
                        ' the extents; TEXT, CIRCLE, POLYLINE, HATCH and IMAGE points do not.
                        If stato = 1 Or stato = 13 Or stato = 10 Or stato = 8 _
                            Or stato = 7 Or stato = 18 Then 'Elementi che prevedono tutte le dimensioni

                            '-------- Per determinazione Min Max
                            If MinMax = 0 Then
                                MinX = Vert(np).x
                                MaxX = Vert(np).x
                                MinMax = 1
                            Else
                                If Vert(np).x < MinX Then
                                    MinX = Vert(np).x
                                End If
                                If Vert(np).x > MaxX Then
                                    MaxX = Vert(np).x
                                End If
                            End If
                            '--------------------------------

                        End If

                    End If
                Case 20 To 29
                    If stato = 15 Then ' Inizio sottovettore 2D
                        If HatchCPline = True Then
                            If np > NumMaxVertex Then
                                NumMaxVertex = NumMaxVertex + 2000
                                ReDim Preserve Vert(NumMaxVertex)
                            End If
                            If np >= 0 Then
                                Vert(np).y = Val(Line)
                            End If
                        End If
                    Else
                        ' Inizio sottovettore 2D
                        If np > NumMaxVertex Then
                            NumMaxVertex = NumMaxVertex + 2000
                            ReDim Preserve Vert(NumMaxVertex)
                        End If
                        If np >= 0 Then
                            Vert(np).y = Val(Line)

                        End If
                        ' The previous vertex's bulge describes the segment ending at this vertex.
                        ' Once this vertex's y is known, InsertArcoSuPoli gets the pending bulge
                        ' and ArcBulg is cleared.
                        If stato = 10 And ArcBulg <> 0 And np > 0 Then

                            InsertArcoSuPoli(Vert, np, NumMaxVertex, ArcBulg, True)
                            ArcBulg = 0
                        End If
                        If stato = 1 Or stato = 13 Or stato = 10 Or stato = 8 _
                            Or stato = 7 Or stato = 18 Then 'Elementi che prevedono tutte le dimensioni
                            ' Inizio sottovettore 2D

                            '-------- Per determinazione Min Max
                            If MinMax = 1 Then
                                MinY = Vert(np).y
                                MaxY = Vert(np).y
                                MinMax = 2
                            Else
                                If Vert(np).y < MinY Then
                                    MinY = Vert(np).y
                                End If
                                If Vert(np).y > MaxY Then
                                    MaxY = Vert(np).y
                                End If
                            End If
                            '--------------------------------


                        End If
                    End If
                Case 30 To 39
                    If stato <> 15 Then
                        ' Group 38 is the LWPOLYLINE elevation and comes before the vertices, so
                        ' it feeds Qu for the coordinates that follow.
                        If stato = 10 And num = 38 Then
                            Qu = Val(Line)
                        End If
                        If np > NumMaxVertex Then
                            NumMaxVertex = NumMaxVertex + 2000
                            ReDim Preserve Vert(NumMaxVertex)

                        End If
                        If np >= 0 Then
                            Vert(np).z = Val(Line)
                        End If
                    End If
                Case 40
                    ' Radius for CIRCLE and ARC.
                    If stato = 5 Or stato = 8 Then
                        Alt = Val(Line)
                    End If
                    ' For LTYPE, group 40 is the total pattern length compared with the first
                    ' group 49 dash; for TEXT, MTEXT and ATTRIB it is the text height.
                    If stato = 11 Then ' Scala di linetype
                        scala1 = Val(Line)
                    ElseIf stato = 4 Then ' Altezza di testo
                        Alt = Val(Line)
                    ElseIf stato = 12 Then ' Altezza di testo
                        Alt = Val(Line)
                    ElseIf stato = 14 Then ' Altezza di testo
                        Alt = Val(Line)
                    End If
                Case 41
                    If stato = 7 Then ' Scala del blocco
                        ' INSERT scale factors 41, 42 and 43 fill BBDim, which starts at 1 on each
                        ' axis, so a missing factor leaves that axis unscaled.
                        BBDim.x = Val(Line)
                    End If
                    ' For HATCH, the group 41 value is kept in ang2.
                    If stato = 15 Then
                        ' AREA attenzione all'idenfiticazione del codice...
                        ang2 = Val(Line)
                    End If

                Case 42
                    If stato = 7 Then ' Scala del blocco
                        BBDim.y = Val(Line)
                    ElseIf stato = 10 Then ' Potrebbe rappresentare un Arco o una LWPL
                        ' In LWPOLYLINE, group 42 follows the vertex it belongs to.
                        ArcBulg = Val(Line)
                    End If
                Case 43
                    If stato = 7 Then ' Scala del blocco
                        BBDim.z = Val(Line)
                    End If

                Case 50
                    ' Group 50 is read for every record: text rotation, ARC start angle or INSERT
                    ' rotation.
                    angle = Val(Line)   'Angolo di testo

                Case 51
                    ' For ARC, group 51 is the end angle.
                    ang2 = Val(Line)
                Case 62
                    ' Colour values with a magnitude of 32700 or more are stored as 0. Smaller
                    ' ones keep their sign, which LAYER records read as off.
                    If Abs(Val(Line)) < 32700 Then
                        colore = Val(Line)  'Colore
                    Else
                        colore = 0
                    End If
                Case 66
                    ' Group 66 on an INSERT means ATTRIB records follow; the commit waits for
                    ' SEQEND so they are stored with the insert.
                    AttributeON = CBool(Val(Line))   'gestione Attributi di blocco
                    If AttributeON = True Then np = -1
                Case 70
                    If stato = 10 Or stato = 15 Then
                        ' Closed flag for LWPOLYLINE and boundary flag for HATCH; WriteObj stores
                        ' tipo as the entity's flag.
                        tipo = Val(Line)   'Flag "Chiusura"
                    End If
                Case 71
                    If stato = 12 Then
                        tipo = Val(Line)   'Flag "Attachment Point 1=TL;2=TM;3=TR;4=ML;5=MM;6=MR;7=BL;8=BM;9=BR
                    End If
                Case 49
                    ' Line type class from the dash count. The first dash gives 2 if its length
                    ' differs from the group 40 total, else 0; the 2nd and 3rd give 1, the 4th and
                    ' 5th give 3, and the 6th and later give 4. Each dash overwrites the class, so
                    ' a total of 0.75 with dashes 0.5 and -0.25 ends as 1.
                    If stato = 11 Then
                        np += 1
                        If np = 1 And Val(Line) <> scala1 Then
                            LineTypeArray(NumLineType).TypeVB = 2
                        Else
                            LineTypeArray(NumLineType).TypeVB = 0
                        End If
                        If np >= 2 And np <= 3 Then
                            LineTypeArray(NumLineType).TypeVB = 1 ', punti ***
                        End If
                        If np >= 4 And np <= 5 Then
                            LineTypeArray(NumLineType).TypeVB = 3 ', punti (x)
                        End If
                        If np >= 6 Then
                            LineTypeArray(NumLineType).TypeVB = 4 ', punti x
                        End If


                    End If

                Case 75   'Per HATCH indica l` HATCH Style (0=Parita,1=Archi)
                Case 93   'Per HATCH indica il Numero di punti della Contour List
                    If stato = 15 Then
                        ' Group 93 starts collecting only while no hatch vertex has been read, so
                        ' only the first boundary path is kept.
                        If np = -1 Then
                            HatchCPline = True
                        End If
                    End If

                Case 96 To 98   'Per HATCH indica il Numero di punti della Contour List
                    If stato = 15 Then
                        ' Groups 96 to 98 end the boundary vertices being collected.
                        HatchCPline = False
                    End If
                Case 290
                    ' LAYER plot flag: 0 marks the layer NoPrint.
                    If stato = 9 Then
                        If Val(Line) = 0 Then
                            PrintOFF = True
                        Else
                            PrintOFF = False
                        End If
                    End If
                Case 340
                    If stato = 16 Then

                        ' IMAGE group 340 holds the IMAGEDEF handle; it is stored as the entity
                        ' text and resolved by TrovaRifImmagine.
                        r = Line  'Handle dell'immagine
                    End If
            End Select
        End While
        CADReader.Close()

        ' Trims the tables to their used size so their upper bounds equal DXFCount, BLKCount and
        ' nLayers; TrovaRifImmagine scans up to that bound.
        ReDim Preserve memDXF(DXFCount)
        ReDim Preserve memBLK(BLKCount)
        ReDim Preserve Layers(nLayers)


        ' If VerificaEntitaDXF rejects the data, the tables are dropped and nothing is drawn.
        If Not VerificaEntitaDXF() Then
            memDXF = Nothing
            memBLK = Nothing
            Layers = Nothing
            CADReader.Dispose()
            rito.ProgBar.Value = 0
            rito.ProgBar.Visible = False
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        ' ImpostaLayer runs before DisegnaDXF and EliminaLayer after it; the options from the
        ' dialog go straight to DisegnaDXF.
        BlkStart = 1
        ImpostaLayer()

        DisegnaDXF(ForceLayerCurrent, PointAsAtc, Scala, PtoStart, DescriPT, NewNomeSeq, _
                   DxfAttName, DxfAttDescri, DxfAttCode)

        rito.ProgBar.Value = 0
        rito.ProgBar.Visible = False
        Cursor.Current = System.Windows.Forms.Cursors.Default

        EliminaLayer()
        memDXF = Nothing
        memBLK = Nothing
        Layers = Nothing
        CADReader.Dispose()

    End Sub

    ''' <summary>
    ''' Adds the image referenced by IMAGE entity memDXF(i) as a raster entity and writes an undo
    ''' record. If any step after the copy check fails, rasters past the count taken before the add
    ''' are removed.
    ''' </summary>
    Private Sub CaricaRaster(ByVal UnLayer As Boolean, ByVal i As Integer)
        Dim ActiveDoc As CubeDocument = getActiveDocument()

        Dim actEntR As CubeEntRaster = ActiveDoc.GetEntRaster()

        Dim RasterFile As String = ""
        Dim EntRaster As RasterImage
        Dim RstrIdx As Short
        Dim TempRasterFile As String

        TrovaRifImmagine(memDXF(i).Text, RasterFile)
        If (RasterFile <> "") And File.Exists(RasterFile) Then
            ' The temporary copy is named after the path length and the file name: C:\img\a.bmp
            ' becomes 12a.bmp in ThpTempDir.
            TempRasterFile = ThpTempDir & "\" & RasterFile.Length.ToString.Trim & RasterFile.Substring(RasterFile.LastIndexOf("\") + 1)

            ' An existing copy means this image file was already loaded, so it is not added again.
            If File.Exists(TempRasterFile) Then Exit Sub
            Try
                RstrIdx = actEntR.GetCount()


                ' The copy is made before AddNewEntRaster, so a failed copy adds no raster. The
                ' Bitmap is built from the copy, so the lock GDI+ keeps on a file-backed Bitmap
                ' falls on the copy.
                File.Copy(RasterFile, TempRasterFile, True)
                EntRaster = actEntR.AddNewEntRaster()


                EntRaster.Bmp = New System.Drawing.Bitmap(TempRasterFile, True)
                EntRaster.FileRaster = RasterFile
                ' Scale comes from the IMAGE U vector's x (Vert(1)) and V vector's y (Vert(2));
                ' the origin comes from the insertion point Vert(0).
                EntRaster.FattScalaX = memDXF(i).Vert(1).x
                EntRaster.FattScalaY = memDXF(i).Vert(2).y
                EntRaster.Origine.x = memDXF(i).Vert(0).x
                EntRaster.Origine.y = memDXF(i).Vert(0).y
                EntRaster.PaletteByLayer = False
                EntRaster.TraspON = False
                EntRaster.TraspColor = White
                If UnLayer = True Then
                    EntRaster.Layer = LayerActive
                Else
                    DeterminaLayer(memDXF(i).layer, EntRaster.Layer)
                End If

                ' Undo record: code 12, then ThpFinCAD, then the raster count read before the add.
                ReindirFileUndo()
                MemUndo.Write(Convert.ToInt16(12))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(RstrIdx)
                MemUndo.Close()

            Catch ex As Exception
                ' On failure, rasters after RstrIdx - 1 are deleted, rolling back to the count
                ' read before the add.
                RstrIdx = RstrIdx - 1
                actEntR.DeleteAllEntRasterAfterIndex(RstrIdx)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Finds the IMAGEDEF whose handle equals ImgHandle, ignoring case. FileImg gets the first
    ''' match's file path, or an empty string when nothing matches.
    ''' </summary>
    Private Sub TrovaRifImmagine(ByVal ImgHandle As String, ByRef FileImg As String)

        Dim j As Long

        ' The scan starts at 1 because slot 0 is unused; only memDXF is searched, never memBLK.
        For j = 1 To memDXF.GetUpperBound(0)
            If memDXF(j).tipo = 17 Then
                If memDXF(j).TextAttrib.ToUpper = ImgHandle.ToUpper Then
                    FileImg = memDXF(j).Text
                    Exit Sub
                End If
            End If
        Next

        FileImg = ""

    End Sub

    ''' <summary>
    ''' Block variant of CaricaRaster: the image comes from memBLK(i), its origin is shifted by
    ''' Ori_x and Ori_y, and palette and transparency are left unset.
    ''' </summary>
    Private Sub CaricaRasterBlocco(ByVal UnLayer As Boolean, ByVal i As Integer, ByVal Ori_x As Double, ByVal Ori_y As Double)
        Dim ActiveDoc As CubeDocument = getActiveDocument()

        Dim actEntR As CubeEntRaster = ActiveDoc.GetEntRaster()
        Dim RasterFile As String = ""
        Dim EntRaster As RasterImage
        Dim RstrIdx As Short
        Dim TempRasterFile As String

        TrovaRifImmagine(memBLK(i).Text, RasterFile)

        If (RasterFile <> "") And File.Exists(RasterFile) Then
            TempRasterFile = ThpTempDir & "\" & RasterFile.Length.ToString.Trim & RasterFile.Substring(RasterFile.LastIndexOf("\") + 1)

            If File.Exists(TempRasterFile) Then Exit Sub
            Try
                RstrIdx = actEntR.GetCount()

                ' Here the raster is added before the file is copied, so a failed copy is rolled
                ' back by the catch below.
                EntRaster = actEntR.AddNewEntRaster()


                File.Copy(RasterFile, TempRasterFile, True)
                EntRaster.Bmp = New System.Drawing.Bitmap(TempRasterFile, True)
                EntRaster.FileRaster = RasterFile
                EntRaster.FattScalaX = memBLK(i).Vert(1).x
                EntRaster.FattScalaY = memBLK(i).Vert(2).y
                EntRaster.Origine.x = memBLK(i).Vert(0).x + Ori_x
                EntRaster.Origine.y = memBLK(i).Vert(0).y + Ori_y
                If UnLayer = True Then
                    EntRaster.Layer = LayerActive
                Else
                    DeterminaLayer(memBLK(i).layer, EntRaster.Layer)
                End If

                ReindirFileUndo()
                MemUndo.Write(Convert.ToInt16(12))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(RstrIdx)
                MemUndo.Close()


            Catch ex As Exception
                RstrIdx = RstrIdx - 1
                actEntR.DeleteAllEntRasterAfterIndex(RstrIdx)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Stores one finished record. Colour is normalized and the layer is checked with
    ''' VerificaLayerEsistente; the data go to memDXF, or to memBLK when Block names a block. upDXF
    ''' and upBLK are the caller's capacities and grow with the arrays.
    ''' </summary>
    Private Sub WriteObj(ByVal stato As Short, ByVal IV As Integer, ByVal Vert() As co3d, _
                         ByVal layer As String, ByVal col As Short, ByVal Text As String, _
                         ByVal angolo As Single, ByVal TextHeight As Single, _
                         ByVal Block As String, ByVal TextAttrib As String, _
                         ByVal ang2 As Single, ByVal flag As Short, ByVal tipolin As Short, _
                         ByVal NomeFont As String, ByVal BlkScale As co3d, _
                         ByRef upDXF As Integer, ByRef upBLK As Integer, _
                         ByVal AttName() As String, ByVal AttValue() As String, _
                         ByVal AttNum As Short)

        Dim i, k As Integer

        ' Colour mapping applied in order: 7 becomes 15 and then 0, and 8 and 15 become 0, so all
        ' three end as 0.
        If col = 7 Then col = 15
        If col = 8 Then col = 0
        If col = 15 Then col = 0
        VerificaLayerEsistente(layer)

        If Block = "" Then
            DXFCount = DXFCount + 1
            ' Slot 0 is skipped, so the first entity lands at index 1.
            If DXFCount > upDXF Then
                upDXF = upDXF + 5000
                ReDim Preserve memDXF(upDXF)
            End If
            k = DXFCount
            ' Vert refers to the caller's reused buffer, so vertices 0..IV are copied into a fresh
            ' array owned by the entry.
            ReDim memDXF(k).Vert(IV)
            memDXF(k).Nvrt = IV
            memDXF(k).tipo = stato
            memDXF(k).flag = flag
            memDXF(k).layer = layer
            memDXF(k).Text = Text
            memDXF(k).angle = angolo
            memDXF(k).TextHeight = TextHeight
            memDXF(k).Block = Block
            memDXF(k).TextAttrib = TextAttrib
            memDXF(k).ang2 = ang2
            memDXF(k).Color = col
            memDXF(k).TipoLinea = tipolin
            memDXF(k).TextFont = NomeFont
            memDXF(k).BlkScale = BlkScale


            For i = 0 To IV
                memDXF(k).Vert(i) = Vert(i)
            Next i
            ' Attribute arrays, including slot 0, are copied only when at least one attribute was
            ' read; otherwise the entry's attribute fields are not assigned.
            If AttNum > 0 Then
                memDXF(k).AttNum = AttNum
                ReDim memDXF(k).AttValue(AttNum)
                ReDim memDXF(k).AttName(AttNum)
                Array.Copy(AttValue, memDXF(k).AttValue, AttNum + 1)
                Array.Copy(AttName, memDXF(k).AttName, AttNum + 1)
            End If
        Else

            BLKCount = BLKCount + 1
            If BLKCount > upBLK Then
                upBLK = upBLK + 3000
                ReDim Preserve memBLK(upBLK)
            End If
            k = BLKCount
            ReDim memBLK(k).Vert(IV)
            memBLK(k).Nvrt = IV
            memBLK(k).tipo = stato
            memBLK(k).flag = flag
            memBLK(k).layer = layer
            memBLK(k).Text = Text
            memBLK(k).angle = angolo
            memBLK(k).TextHeight = TextHeight
            memBLK(k).Block = Block
            memBLK(k).TextAttrib = TextAttrib
            memBLK(k).ang2 = ang2
            memBLK(k).Color = col
            memBLK(k).TipoLinea = tipolin
            memBLK(k).TextFont = NomeFont
            memBLK(k).BlkScale = BlkScale

            For i = 0 To IV
                memBLK(k).Vert(i) = Vert(i)
            Next i
            If AttNum > 0 Then
                memBLK(k).AttNum = AttNum
                ReDim memBLK(k).AttValue(AttNum)
                ReDim memBLK(k).AttName(AttNum)
                Array.Copy(AttValue, memBLK(k).AttValue, AttNum + 1)
                Array.Copy(AttName, memBLK(k).AttName, AttNum + 1)
            End If
        End If
    End Sub

End Class
