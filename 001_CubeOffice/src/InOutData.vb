' Turns parsed CAD data and text settings into content of the active document. DisegnaDXF walks
' the records in memDXF and, according to each record's tipo, adds drawing entities or topographic
' points, using ConvLType's line-type mapping style and ControlloTesti to drop empty texts.
' FormattedText and EmpityRow write fixed-order ADDTEXT records to a StreamWriter, and
' idPtoByNomeByLib finds survey points by name and booklet. The class-level state these methods
' read (memDXF, LineTypeArray, LayerActive, CharFact) must be filled before they are called, since
' none of them fills it.
Imports CubeDoc
Imports CubeDoc.Types
Imports System.IO
Imports System.Data.SQLite
Imports CubeOffice.ExifMetadata
Imports System.Math
Imports System.Drawing.Printing
Imports System.Drawing
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Partial Public Class InOutData

    ''' <summary>
    ''' Pairs a numeric line type with a CAD line-type name; ConvLType reads these two fields from
    ''' the LineTypeArray entries.
    ''' </summary>
    Private Structure LTConv
        Dim TypeVB As Integer
        Dim NameCad As String
    End Structure

    ''' <summary>
    ''' Writes one ten-line ADDTEXT record in a fixed order that EmpityRow repeats, so a reader of
    ''' the stream can consume it field by field.
    ''' </summary>
    Private Sub FormattedText(ByVal MyStreamW As StreamWriter, ByVal MyText As String, ByVal MyFont As String,
                              ByVal DimFont As Short, ByVal FontColor As String, ByVal FontBackColor As String, ByVal Bold As Short, ByVal Italic As Short, ByVal Underline As Short, ByVal Selvabex As Short)

        MyStreamW.WriteLine("ADDTEXT")
        MyStreamW.WriteLine(MyText)
        MyStreamW.WriteLine(MyFont)
        ' The size is written multiplied by 20, so DimFont 12 becomes "240".
        MyStreamW.WriteLine((DimFont * 20).ToString.Trim)
        MyStreamW.WriteLine(FontColor)
        MyStreamW.WriteLine(FontBackColor)
        MyStreamW.WriteLine(Bold.ToString.Trim)
        MyStreamW.WriteLine(Italic.ToString.Trim)
        MyStreamW.WriteLine(Underline.ToString.Trim)

        ' Selvabex 0 to 3 map to "dx", "sx", "ce" and "gi"; any other value writes no alignment
        ' line at all.
        Select Case Selvabex
            Case 0
                MyStreamW.WriteLine("dx")
            Case 1
                MyStreamW.WriteLine("sx")
            Case 2
                MyStreamW.WriteLine("ce")
            Case 3
                MyStreamW.WriteLine("gi")
        End Select

    End Sub

    ''' <summary>
    ''' Emits a blank ADDTEXT record with the same field order as FormattedText: a single space in
    ''' Arial, white colours, no styling and "sx" alignment, so DimRow only sets the row height
    ''' (DimRow 10 gives "200").
    ''' </summary>
    Private Sub EmpityRow(ByVal MyStreamW As StreamWriter, ByVal DimRow As Short)
        MyStreamW.WriteLine("ADDTEXT")
        MyStreamW.WriteLine(" ")
        MyStreamW.WriteLine("Arial")
        MyStreamW.WriteLine((DimRow * 20).ToString.Trim)
        MyStreamW.WriteLine("&HFFFFFFFF")
        MyStreamW.WriteLine("&HFFFFFFFF")
        MyStreamW.WriteLine("0")
        MyStreamW.WriteLine("0")
        MyStreamW.WriteLine("0")
        MyStreamW.WriteLine("sx")
    End Sub

    ''' <summary>
    ''' Wraps the string in double quotes (Chr(34)), so ab becomes "ab"; inner quotes are not
    ''' escaped.
    ''' </summary>
    Private Function AddApex(ByVal Stringa As String) As String
        AddApex = Chr(34) & Stringa & Chr(34)
    End Function

    ''' <summary>
    ''' Linear scan of the active document's points from index 1; returns the first index whose name
    ''' matches case-insensitively and whose idLibretto equals the argument, or -1 when none does.
    ''' </summary>
    Private Function idPtoByNomeByLib(ByVal NomePunto As String, ByVal idLibretto As Short) As Integer
        With GetActiveDocument.GetPuntiTopo
            For i = 1 To .GetCount
                Dim ptoAppo As CubeDoc.CubePuntoTopo = .PointByIndex(i)
                ' Points with no name are skipped before the comparison.
                If Not IsNothing(ptoAppo.Nome) Then
                    If String.Compare(ptoAppo.Nome, NomePunto, True) = 0 And ptoAppo.idLibretto = idLibretto Then
                        Return i
                    End If
                End If
            Next
        End With
        Return -1
    End Function

    ''' <summary>
    ''' A text record is kept only if its text is not blank after trimming and its height is
    ''' positive.
    ''' </summary>
    Private Function ControlloTesti(ByVal EntTxt As DXFElem) As Boolean
        If EntTxt.Text.Trim = "" Or EntTxt.TextHeight <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Names beginning with STXCUBE in any case carry their type number directly, so "stxcube12"
    ''' gives 12, and a non-numeric suffix gives 0 through Val.
    ''' </summary>
    Private Function ConvLType(ByVal LTName As String) As Integer
        If LTName.ToUpper.StartsWith("STXCUBE") Then
            Return CInt(Val(LTName.ToUpper.Replace("STXCUBE", "")))
        Else
            ' Otherwise the name must match an entry exactly, including case, searching from index
            ' 1; an unknown name falls back to type 0.
            For i = 1 To LineTypeArray.GetUpperBound(0)
                If LineTypeArray(i).NameCad = LTName Then
                    Return LineTypeArray(i).TypeVB
                End If
            Next
            Return 0
        End If
    End Function


    ''' <summary>
    ''' Builds entities from memDXF records 1 to the upper bound; record 0 is never read. UnLayer
    ''' puts everything on LayerActive instead of the DXF layer, and NewPoint turns DXF points into
    ''' topographic points. PtoStart is ByRef, so any change made to it while naming points or
    ''' inside DisegnaBlocco reaches the caller.
    ''' </summary>
    Private Sub DisegnaDXF(ByVal UnLayer As Boolean, ByVal NewPoint As Boolean, ByVal Scala As Single, ByRef PtoStart As Integer, ByVal DescrDef As String, ByVal AttribRead As Short,
                           ByVal AttribNome As String, ByVal AttribDescr As String, ByVal AttribCode As String)
        Dim Doc As CubeDoc.CubeDocument = GetActiveDocument()
        Dim cLayers As CubeDoc.CubeLayers = Doc.GetLayers
        Dim cPuntiTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        Dim cEntDisPianta As CubeDoc.CubeEntDisPianta = Doc.GetEntDisPianta

        Dim MaxDXF As Integer = memDXF.GetUpperBound(0)
        Dim i As Integer
        Dim j As Integer
        Dim TotEnt As Integer
        Dim TotPt As Integer
        Dim MyX As Double
        Dim MyY As Double
        Dim MyZ As Double
        Dim TestSc As Single
        ' TestSc equals Scala raised to 1.98: Scala 1 gives 1, Scala 2 gives about 3.94; text
        ' heights are divided by it.
        TestSc = Pow(Scala, 0.98) * Scala
        Dim Blk As Integer
        Dim BlkCounter As Integer
        Dim BlkTope As Integer
        Dim NewPtIdx As Integer
        BlkTope = 500
        BlkCounter = 1
        ' TotEnt and TotPt start from the document's current counts and are raised for each entity
        ' or point added, then handed on to DisegnaBlocco.
        TotEnt = cEntDisPianta.GetCount
        TotPt = cPuntiTopo.GetCount - 1

        ' Each tipo test is independent, but the tipo values tested never overlap, so a record
        ' yields at most one kind of output.
        For i = 1 To MaxDXF
            '-----linea
            If memDXF(i).tipo = 1 Then
                ' A line needs two vertices (Nvrt is the last vertex index), and only Vert(0) and
                ' Vert(1) are copied into the 1-based Vertex array.
                If memDXF(i).Nvrt >= 1 Then
                    TotEnt += 1
                    With cEntDisPianta.AddNewEntityOfType(EntityTypeEnum.Line)
                        .Num = 2
                        ReDim .Vertex(2)
                        .Vertex(1) = memDXF(i).Vert(0)
                        .Vertex(2) = memDXF(i).Vert(1)
                        .Colore = memDXF(i).Color
                        .TipoLin = memDXF(i).TipoLinea
                        .Spessore = -1
                        If UnLayer Then
                            .Layer = LayerActive
                        Else
                            DeterminaLayer(memDXF(i).layer, .Layer)
                        End If
                    End With
                End If
            End If
            '-----testo
            If memDXF(i).tipo = 5 Then
                If memDXF(i).Nvrt >= 0 Then
                    TotEnt += 1
                    ' Tipo 5 records become Circle entities: Vertex(1) is the centre and
                    ' Vertex(2).x takes the value the record carries in TextHeight.
                    With cEntDisPianta.AddNewEntityOfType(EntityTypeEnum.Circle)
                        .Num = 2
                        ReDim .Vertex(2)

                        .Vertex(1) = memDXF(i).Vert(0)
                        .Vertex(2).x = memDXF(i).TextHeight
                        .Colore = memDXF(i).Color
                        .TipoLin = memDXF(i).TipoLinea
                        .Spessore = -1
                        If UnLayer Then
                            .Layer = LayerActive
                        Else
                            DeterminaLayer(memDXF(i).layer, .Layer)
                        End If
                    End With
                End If
            End If
            '-----arco
            If memDXF(i).tipo = 8 Then
                If memDXF(i).Nvrt >= 0 Then
                    TotEnt += 1
                    With cEntDisPianta.AddNewEntityOfType(EntityTypeEnum.Arc)
                        .Num = 2
                        ReDim .Vertex(2)
                        .Vertex(1) = memDXF(i).Vert(0)
                        .Vertex(2).x = memDXF(i).TextHeight
                        ' Arc data: Vertex(2).y holds ang2 and Vertex(2).z the sweep angle minus
                        ' ang2.
                        .Vertex(2).y = memDXF(i).ang2
                        .Vertex(2).z = memDXF(i).angle - memDXF(i).ang2
                        ' A negative sweep is wrapped by adding 2π; angle 0.5 with ang2 6.0 gives
                        ' -5.5, stored as about 0.783.
                        If .Vertex(2).z < 0 Then .Vertex(2).z = 6.283185307179586 + .Vertex(2).z
                        .Colore = memDXF(i).Color
                        .TipoLin = memDXF(i).TipoLinea
                        .Spessore = -1
                        If UnLayer Then
                            .Layer = LayerActive
                        Else
                            DeterminaLayer(memDXF(i).layer, .Layer)
                        End If
                    End With
                End If
            End If
            '-----point
            If memDXF(i).tipo = 13 Then
                ' Without NewPoint a DXF point becomes a plain Point entity; with it a topographic
                ' point is created instead and counted in TotPt, not TotEnt.
                If NewPoint = False Then
                    If memDXF(i).Nvrt >= 0 Then
                        TotEnt += 1
                        With cEntDisPianta.AddNewEntityOfType(EntityTypeEnum.Point)
                            .Num = 1
                            ReDim .Vertex(1)
                            .Vertex(1) = memDXF(i).Vert(0)
                            .Colore = memDXF(i).Color
                            .TipoLin = memDXF(i).TipoLinea
                            .Spessore = -1
                            If UnLayer Then
                                .Layer = LayerActive
                            Else
                                DeterminaLayer(memDXF(i).layer, .Layer)
                            End If
                        End With
                    End If
                Else
                    TotPt += 1
                    Dim ptoT As CubeDoc.CubePuntoTopo
                    ptoT = cPuntiTopo.AddNewPointEx(NewPtIdx)
                    ' The point's name comes from NomePuntoLibero with PtoStart, and the remaining
                    ' fields are fixed defaults apart from the text colour and the description
                    ' passed in.
                    ptoT.Nome = NomePuntoLibero(PtoStart)
                    ptoT.Pos = memDXF(i).Vert(0)
                    ptoT.Tipo = 1
                    ptoT.Etichetta = "[nome]"
                    ptoT.DimSimb = 2
                    ptoT.RotSimb = 0
                    ptoT.HFont = 4
                    ptoT.OffsetX = 1
                    ptoT.OffsetY = -1
                    ptoT.Risorsa = ""
                    ptoT.NomeFont = "Arial"
                    ptoT.Simbolo = 1
                    ptoT.ColoreTxt = memDXF(i).Color
                    ptoT.ColoreSimb = 1
                    ptoT.Descrizione = DescrDef
                    ptoT.Code = "DXF"
                    ptoT.idLibretto = 0
                    If UnLayer = True Then
                        ptoT.Layer = LayerActive
                    Else
                        DeterminaLayer(memDXF(i).layer, ptoT.Layer)
                    End If
                End If
            End If
            '-----polilinea
            If memDXF(i).tipo = 3 Or memDXF(i).tipo = 10 Then
                ' Tipo 3 and 10 both become polylines with at least two vertices; DXF vertices
                ' 0..Nvrt are shifted to Vertex 1..Nvrt+1.
                If memDXF(i).Nvrt >= 1 Then
                    TotEnt += 1
                    With cEntDisPianta.AddNewEntityOfType(EntityTypeEnum.Polyline)
                        .Colore = memDXF(i).Color
                        .TipoLin = memDXF(i).TipoLinea
                        .Spessore = -1
                        If UnLayer Then
                            .Layer = LayerActive
                        Else
                            DeterminaLayer(memDXF(i).layer, .Layer)
                        End If
                        ReDim .Vertex(memDXF(i).Nvrt + 1)
                        .Num = memDXF(i).Nvrt + 1
                        For p = 0 To memDXF(i).Nvrt
                            .Vertex(p + 1) = memDXF(i).Vert(p)
                        Next
                        ' A closed polyline (flag 1) gets a copy of the first vertex appended:
                        ' Nvrt 3 gives 4 vertices, then Num 5 with Vertex(5) equal to Vert(0).
                        If memDXF(i).flag = 1 Then
                            .Flag = 1
                            ReDim Preserve .Vertex(memDXF(i).Nvrt + 2)
                            .Num = memDXF(i).Nvrt + 2
                            .Vertex(memDXF(i).Nvrt + 2) = memDXF(i).Vert(0)
                        Else
                            .Flag = 0
                        End If
                    End With
                End If
            End If
            '-----------------testo 3D allineamento
            If (memDXF(i).tipo = 4 Or memDXF(i).tipo = 12 Or memDXF(i).tipo = 14) And ControlloTesti(memDXF(i)) = True Then
                If memDXF(i).Nvrt >= 0 Then
                    TotEnt += 1
                    With cEntDisPianta.AddNewEntityOfType(EntityTypeEnum.Text)
                        .Num = 2
                        ReDim .Vertex(2)
                        If memDXF(i).tipo = 4 Then
                            ' Tipo 4 heights are used as read, while tipo 12 and 14 add 0.06
                            ' first; with TestSc 1 and height 2.5 that is 2.5 or 2.56 times
                            ' CharFact.
                            .Vertex(2).x = memDXF(i).TextHeight * CharFact / TestSc
                        Else
                            .Vertex(2).x = (memDXF(i).TextHeight + 0.06) * CharFact / TestSc
                        End If

                        ' A non-positive result is replaced by 0.004 so the text keeps a visible
                        ' height.
                        If .Vertex(2).x <= 0 Then
                            .Vertex(2).x = 0.004
                        End If
                        ' The rotation is stored as 2π minus the DXF angle.
                        .Vertex(2).y = 6.283185307179586 - memDXF(i).angle
                        ' For tipo 12 the insertion point is moved back along the rotated
                        ' direction by the full (flag 1) or half (flag 4) stored height times
                        ' CharFact; other flags and tipos use Vert(0) unchanged.
                        If memDXF(i).tipo = 12 Then
                            If memDXF(i).flag = 1 Then
                                .Vertex(1).x = memDXF(i).Vert(0).x - .Vertex(2).x * CharFact * Sin(.Vertex(2).y)
                                .Vertex(1).y = memDXF(i).Vert(0).y - .Vertex(2).x * CharFact * Cos(.Vertex(2).y)
                            ElseIf memDXF(i).flag = 4 Then
                                .Vertex(1).x = memDXF(i).Vert(0).x - .Vertex(2).x * CharFact * 0.5 * Sin(.Vertex(2).y)
                                .Vertex(1).y = memDXF(i).Vert(0).y - .Vertex(2).x * CharFact * 0.5 * Cos(.Vertex(2).y)
                            Else
                                .Vertex(1).x = memDXF(i).Vert(0).x
                                .Vertex(1).y = memDXF(i).Vert(0).y
                            End If
                        Else
                            .Vertex(1).x = memDXF(i).Vert(0).x
                            .Vertex(1).y = memDXF(i).Vert(0).y
                        End If
                        .Stri = memDXF(i).Text.Trim
                        .Colore = memDXF(i).Color
                        ' Texts with no font name fall back to Verdana.
                        If memDXF(i).TextFont <> "" Then .StriNomi = memDXF(i).TextFont Else .StriNomi = "Verdana"
                        If UnLayer Then
                            .Layer = LayerActive
                        Else
                            DeterminaLayer(memDXF(i).layer, .Layer)
                        End If
                    End With
                End If
            End If
            '-----Solidi
            If memDXF(i).tipo = 15 Then
                ' Solids need at least four vertices and are stored as Hatch entities with line
                ' type 0.
                If memDXF(i).Nvrt >= 3 Then
                    TotEnt += 1
                    With cEntDisPianta.AddNewEntityOfType(EntityTypeEnum.Hatch)
                        .Colore = memDXF(i).Color
                        .TipoLin = 0
                        .Spessore = -1
                        If UnLayer Then
                            .Layer = LayerActive
                        Else
                            DeterminaLayer(memDXF(i).layer, .Layer)
                        End If
                        ReDim .Vertex(memDXF(i).Nvrt + 1)
                        .Num = memDXF(i).Nvrt + 1
                        For p = 0 To memDXF(i).Nvrt
                            .Vertex(p + 1) = memDXF(i).Vert(p)
                        Next
                        ' Vertex(0) lies outside the 1-based vertex range and carries a marker in
                        ' its y: 255 when flag is 1, otherwise 128.
                        If memDXF(i).flag = 1 Then
                            .Vertex(0).y = 255
                        Else
                            .Vertex(0).y = 128
                        End If
                    End With
                End If
            End If
            '-----face3D
            If memDXF(i).tipo = 18 Then
                ' Only the first three vertices are copied, even when the record holds a fourth.
                If memDXF(i).Nvrt >= 2 Then
                    TotEnt += 1
                    Dim entFace As Disegno = cEntDisPianta.AddNewEntityOfType(EntityTypeEnum.Face3D)
                    With entFace
                        .Num = 3
                        ReDim .Vertex(3)
                        .Vertex(1) = memDXF(i).Vert(0)
                        .Vertex(2) = memDXF(i).Vert(1)
                        .Vertex(3) = memDXF(i).Vert(2)
                        .Colore = memDXF(i).Color
                        .TipoLin = memDXF(i).TipoLinea
                        .Spessore = -1
                        If UnLayer Then
                            .Layer = LayerActive
                        Else
                            DeterminaLayer(memDXF(i).layer, .Layer)
                        End If
                    End With
                    ' Called after the With block, once all three vertices of the face are set.
                    Faccia3DInSensoOrario(entFace)
                End If
            End If
            '-----Blocchi
            If memDXF(i).tipo = 7 Then
                ' Blocks add nothing here; the insertion point, angle, scale, attributes and the
                ' running counters go to DisegnaBlocco together with the caller's attribute
                ' settings.
                If memDXF(i).Nvrt >= 0 Then
                    MyX = memDXF(i).Vert(0).x
                    MyY = memDXF(i).Vert(0).y
                    MyZ = memDXF(i).Vert(0).z
                    DisegnaBlocco(TotEnt, TotPt, BlkTope, memDXF(i).TextAttrib, MyX, MyY, MyZ, memDXF(i).angle,
                                  TestSc, UnLayer, memDXF(i).layer, NewPoint, PtoStart, BlkCounter, memDXF(i).BlkScale, DescrDef, memDXF(i).Text,
                                  AttribRead, memDXF(i).AttNum, memDXF(i).AttName, memDXF(i).AttValue,
                                  AttribNome, AttribDescr, AttribCode)
                End If
            End If
            '-----Immagini
            If memDXF(i).tipo = 16 And memDXF(i).Nvrt >= 2 Then
                CaricaRaster(UnLayer, i)
            End If

        Next
    End Sub

End Class
