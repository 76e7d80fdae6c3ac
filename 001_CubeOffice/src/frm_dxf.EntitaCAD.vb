' Writes the ENTITIES section of a DXF text file for the active document. Each item is written as
' a group-code line followed by a value line. ScriviEntitaCAD first writes the document's raster
' images, then turns each drawing entity in the given collection into one or more DXF entities,
' chosen by its numeric Tipo. It then appends optional topographic points and closed contours
' through helper calls, and closes the section. Form controls decide what goes out: raster, fills,
' topographic points, 2D flattening and text scale. var_global.ThpFinCAD gates the raster and
' topographic parts. Fill outlines are recorded in the form's StartGroupCampit and
' NumElemGroupCampit arrays.
Imports System.Math, System.IO, Microsoft.VisualBasic, CubeDoc
Partial Public Class frm_dxf
    Inherits System.Windows.Forms.Form
#Region " Scrive documento   "

    ''' <summary>
    ''' Every WriteLine below belongs to a code/value pair, so a pair must never be split or
    ''' reordered, or every later line is read as the wrong kind. entGrafiche and the raster list
    ''' are walked 1-based. The line table is searched 0-based. Entities whose Tipo is zero,
    ''' negative or not matched by a Case write nothing at all.
    ''' </summary>
    Private Sub ScriviEntitaCAD(ByVal MyFile As StreamWriter, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        ' The layer list, raster list and line table are taken from the active document.
        ' entGrafiche comes from the caller, so it may be any drawing collection, not necessarily
        ' the one belonging to this document.
        Dim objCube As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim a_layer As CubeDoc.CubeLayers = objCube.GetLayers
        Dim a_raster As CubeDoc.CubeEntRaster = objCube.GetEntRaster
        Dim a_tlin As CubeDoc.CubeLineTable = objCube.GetLineTable
        Dim i, k As Integer
        Dim j As Short
        Dim linetipo As Short
        Dim str As String
        ' Val reads only the leading number in the text box. Text that yields zero or less,
        ' including text with no leading number, falls back to 1, so MTEXT heights are never
        ' collapsed to zero or flipped by a negative factor. Example: "0.5" halves every text
        ' height, while "abc" gives Val 0 and therefore scale 1.
        Dim TestScale As Single = CSng(Val(Me.txt_fact_testi.Text))
        If TestScale <= 0 Then TestScale = 1

        'Stampa contenuto directory entities
        MyFile.WriteLine("0")
        ' Group 0 starts a SECTION and group 2 names it ENTITIES. The matching ENDSEC is written
        ' only at the very end, after topographic points and contours, so everything those helper
        ' calls write also falls inside this section.
        MyFile.WriteLine("SECTION")
        MyFile.WriteLine("2")
        MyFile.WriteLine("ENTITIES")

        'Scrivo immagini raster:
        If (var_global.ThpFinCAD = 1 Or var_global.ThpFinCAD = 3) = True AndAlso
             Me.op_raster.Checked = True Then
            ' Raster images are exported only when ThpFinCAD is 1 or 3 and the raster option is
            ' checked; otherwise this whole block writes nothing.
            Dim Num_img As Integer = a_raster.GetCount
            Dim ent_rast As CubeDoc.Types.RasterImage, ent_layer As CubeDoc.Types.Layer
            ' Images on layer zero or below are skipped entirely. They get no IMAGE entity and use
            ' no handle from DxfHandleHEX.
            For i = 1 To Num_img
                ent_rast = a_raster.EntRasterByIndex(i)
                If ent_rast.Layer > 0 Then
                    ent_layer = a_layer.LayerByIndex(ent_rast.Layer)
                    ' The IMAGE layout follows the DXF order: common entity data (handle,
                    ' AcDbEntity marker, layer 8), then the AcDbRasterImage subclass with class
                    ' version 90. The subclass markers must stay in this order.
                    MyFile.WriteLine("0")
                    MyFile.WriteLine("IMAGE")
                    'Handle univoco del disegno grafico:
                    MyFile.WriteLine("5")
                    MyFile.WriteLine(DxfHandleHEX())
                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbEntity")
                    'Layer:
                    MyFile.WriteLine("8")
                    MyFile.WriteLine(ent_layer.Nome)
                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbRasterImage")
                    'Versione
                    MyFile.WriteLine("90")
                    MyFile.WriteLine("0")
                    '1 Punto
                    MyFile.WriteLine("10")
                    MyFile.WriteLine(MyOutFormat(ent_rast.Origine.x, prec_dec))
                    MyFile.WriteLine("20")
                    MyFile.WriteLine(MyOutFormat(ent_rast.Origine.y, prec_dec))
                    MyFile.WriteLine("30")
                    MyFile.WriteLine(MyOutFormat(0, prec_dec))
                    '2 Punto
                    MyFile.WriteLine("11")
                    MyFile.WriteLine(MyOutFormat(ent_rast.FattScalaX, prec_dec))
                    MyFile.WriteLine("21")
                    MyFile.WriteLine(MyOutFormat(0, prec_dec))
                    MyFile.WriteLine("31")
                    MyFile.WriteLine(MyOutFormat(0, prec_dec))
                    '3 Punto
                    MyFile.WriteLine("12")
                    MyFile.WriteLine(MyOutFormat(0, prec_dec))
                    MyFile.WriteLine("22")
                    MyFile.WriteLine(MyOutFormat(ent_rast.FattScalaY, prec_dec))
                    MyFile.WriteLine("32")
                    MyFile.WriteLine(MyOutFormat(0, prec_dec))
                    'Grandezza immagine x:
                    MyFile.WriteLine("13")
                    MyFile.WriteLine(MyOutFormat(ent_rast.Bmp.Width, "0.0"))
                    MyFile.WriteLine("23")
                    MyFile.WriteLine(MyOutFormat(ent_rast.Bmp.Height, "0.0"))
                    'Handle Image def
                    MyFile.WriteLine("340")
                    MyFile.WriteLine(Microsoft.VisualBasic.Hex(i + 100))
                    ' These are fixed display settings: 70 = 1 shows the image, 280 = 0 turns
                    ' clipping off, 281 and 282 set brightness and contrast to 50, and 283 sets
                    ' fade to 0.
                    MyFile.WriteLine("70")
                    MyFile.WriteLine("1")
                    MyFile.WriteLine("280")
                    MyFile.WriteLine("0")
                    MyFile.WriteLine("281")
                    MyFile.WriteLine("50")
                    MyFile.WriteLine("282")
                    MyFile.WriteLine("50")
                    MyFile.WriteLine("283")
                    MyFile.WriteLine("0")
                    ' Group 71 = 1 selects a rectangular clip boundary, and 91 = 2 says two corner
                    ' points follow as 14/24 pairs.
                    MyFile.WriteLine("71")
                    MyFile.WriteLine("1")
                    MyFile.WriteLine("91")
                    MyFile.WriteLine("2")
                    ' The clip corners sit half a pixel outside the bitmap, so the rectangle
                    ' covers every pixel. Example: a 640 by 480 image is clipped from (-0.5, -0.5)
                    ' to (639.5, 479.5).
                    MyFile.WriteLine("14")
                    MyFile.WriteLine("-0.5")
                    MyFile.WriteLine("24")
                    MyFile.WriteLine("-0.5")
                    MyFile.WriteLine("14")
                    MyFile.WriteLine(MyOutFormat(ent_rast.Bmp.Width - 0.5, "0.0"))
                    MyFile.WriteLine("24")
                    MyFile.WriteLine(MyOutFormat(ent_rast.Bmp.Height - 0.5, "0.0"))
                End If
            Next
        End If

        'Stampo Disegni
        linetipo = CShort(a_tlin.GetCount - 1)
        ' linetipo, set just above, is the last 0-based index of the line table. The search below
        ' scans indexes 0 through linetipo.
        Dim num_DisPianta As Integer
        num_DisPianta = entGrafiche.GetCount
        Dim EntDisegno As CubeDoc.Types.Disegno, for_layer As CubeDoc.Types.Layer

        ' Drawing entities are read 1-based. Tipo zero or below marks an entry that is skipped
        ' without using any handle.
        For i = 1 To num_DisPianta
            EntDisegno = entGrafiche.EntDisPiantaByIndex(i)
            If EntDisegno.Tipo > 0 Then
                'Cerco il tipo di linea:
                j = 0
                ' The line-type index j starts at 0 and is searched only when TipoLin is not -1.
                ' The first table entry whose Tipo equals TipoLin wins. If none matches, j stays
                ' 0. Example: TipoLin 5 found at table index 3 gives the name STXCUBE3.
                If EntDisegno.TipoLin <> -1 Then
                    For k = 0 To linetipo
                        If a_tlin.LineTypeByIndex(k).Tipo = EntDisegno.TipoLin Then
                            j = CShort(k)
                            Exit For
                        End If
                    Next

                    ' A matched entry flagged MultiCaps is replaced by index 0. Example: if entry
                    ' 3 above were MultiCaps, the entity would be written with STXCUBE0.
                    If a_tlin.LineTypeByIndex(j).MultiCaps = True Then
                        j = 0
                    End If
                End If
                'Cerco layer entità:
                for_layer = a_layer.LayerByIndex(EntDisegno.Layer)
                ' Entita disegno:
                Select Case EntDisegno.Tipo
                    ' Tipo 1 is a single LINE from Vertex(1) to Vertex(2). It shows the header
                    ' every case repeats: group 0 with the type, group 5 with a fresh handle, the
                    ' AcDbEntity marker, layer name 8, then optional linetype 6 and color 62, then
                    ' the type's own subclass marker.
                    Case 1
                        'Scrivo una linea:
                        MyFile.WriteLine("0")
                        MyFile.WriteLine("LINE")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'Linetype
                        If EntDisegno.TipoLin <> -1 Then
                            ' The linetype name depends only on the table position j, never on the
                            ' line type's own name. Reordering the line table therefore changes
                            ' which name each entity points to.
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                        End If
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            ' Color -1 omits group 62. In DXF an entity without 62 takes its color
                            ' from its layer. Any other value is written as its integer text.
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbLine")
                        MyFile.WriteLine("10")
                        'Coordinate
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).x,
                            prec_dec))
                        MyFile.WriteLine("20")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).y,
                            prec_dec))
                        MyFile.WriteLine("30")
                        ' With the 2D option checked, every Z coordinate is written as 0 while X
                        ' and Y stay unchanged. The same test repeats for every coordinate below.
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                           prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).z,
                          prec_dec))
                        End If
                        MyFile.WriteLine("11")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(2).x,
                            prec_dec))
                        MyFile.WriteLine("21")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(2).y,
                            prec_dec))
                        MyFile.WriteLine("31")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                            prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(2).z,
                            prec_dec))
                        End If
                    ' Tipo 3 is a CIRCLE. Its center is Vertex(1), and its radius is taken from
                    ' Vertex(2).x.
                    Case 3
                        'Scrivo un circle:
                        MyFile.WriteLine("0")
                        MyFile.WriteLine("CIRCLE")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'Linetype
                        If EntDisegno.TipoLin <> -1 Then
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                        End If
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbCircle")
                        MyFile.WriteLine("10")
                        'Coordinate
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).x,
                            prec_dec))
                        MyFile.WriteLine("20")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).y,
                            prec_dec))
                        MyFile.WriteLine("30")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                            prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).z,
                            prec_dec))
                        End If
                        ' Only the X of Vertex(2) is used, as the radius in group 40. Example:
                        ' Vertex(2).x = 2.5 gives a circle 5 units across.
                        MyFile.WriteLine("40")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(2).x,
                            prec_dec))
                    ' Tipo 4 is an ARC. It has the circle data (center Vertex(1), radius
                    ' Vertex(2).x) plus two angles. The angles are read from Vertex(2).y and
                    ' Vertex(2).z in radians and converted to degrees.
                    Case 4
                        'Scrivo un arco:
                        MyFile.WriteLine("0")
                        MyFile.WriteLine("ARC")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'Linetype
                        If EntDisegno.TipoLin <> -1 Then
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                        End If
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If
                        ' An ARC carries the AcDbCircle marker before its own AcDbArc marker
                        ' because in DXF the arc is a subclass of the circle. Removing either
                        ' marker breaks the record.
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbCircle")
                        MyFile.WriteLine("10")
                        'Coordinate
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).x,
                            prec_dec))
                        MyFile.WriteLine("20")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).y,
                            prec_dec))
                        MyFile.WriteLine("30")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                            prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).z,
                            prec_dec))
                        End If
                        MyFile.WriteLine("40")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(2).x,
                            prec_dec))
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbArc")
                        ' Start is 360 minus (y + z) in degrees, and end is 360 minus y. DXF draws
                        ' from start to end counterclockwise. Example: y = PI/2 and z = PI/2 give
                        ' start 180 and end 270. That is the span 90 to 180 mirrored across the X
                        ' axis.
                        MyFile.WriteLine("50")
                        MyFile.WriteLine(MyOutFormat(360 - _
                                ((EntDisegno.Vertex(2).y * 180 / _
                                PI) + (EntDisegno.Vertex(2).z * 180 / PI)),
                                prec_dec))
                        MyFile.WriteLine("51")
                        MyFile.WriteLine(MyOutFormat(360 - (EntDisegno.Vertex(2).y * 180 / PI),
                                prec_dec))

                    ' Tipo 5 is a POINT at Vertex(1). The linetype and color groups are written
                    ' for it just as for lines.
                    Case 5
                        'Scrivo un Punto:
                        MyFile.WriteLine("0")
                        MyFile.WriteLine("POINT")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'Linetype
                        If EntDisegno.TipoLin <> -1 Then
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                        End If
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbPoint")
                        MyFile.WriteLine("10")
                        'Coordinate
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).x,
                            prec_dec))
                        MyFile.WriteLine("20")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).y,
                            prec_dec))
                        MyFile.WriteLine("30")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                            prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).z,
                            prec_dec))
                        End If
                    ' Tipo 7 is a filled area. When the fill option is unchecked, Exit Select
                    ' leaves the case before anything is written, so no handle is used and no
                    ' group is recorded.
                    Case 7
                        'Scrivo un Solid:
                        If Not op_campiture.Checked Then Exit Select
                        ' A positive TipoLin writes the fill as separate LINE entities and records
                        ' them as a group. Zero or negative writes a single solid HATCH over the
                        ' first Num vertices.
                        If EntDisegno.TipoLin > 0 Then
                            ' Each outlined fill gets the next group index. ReDim Preserve grows
                            ' both arrays by one so earlier groups keep their start and size.
                            NumGroupCampit += 1S
                            ReDim Preserve StartGroupCampit(NumGroupCampit), NumElemGroupCampit(NumGroupCampit)
                            ' The current DxfHandle value is saved before the first line takes its
                            ' handle, so the start marks where this group's handle range begins.
                            StartGroupCampit(NumGroupCampit) = DxfHandle

                            For k = EntDisegno.Num + 1 To EntDisegno.Vertex.GetUpperBound(0) Step 2
                                MyFile.WriteLine("0")
                                MyFile.WriteLine("LINE")
                                'Handle univoco del disegno grafico:
                                MyFile.WriteLine("5")
                                MyFile.WriteLine(DxfHandleHEX())
                                MyFile.WriteLine("100")
                                MyFile.WriteLine("AcDbEntity")
                                'Layer:
                                MyFile.WriteLine("8")
                                MyFile.WriteLine(for_layer.Nome)
                                'COLORE
                                If EntDisegno.Colore <> -1 Then
                                    MyFile.WriteLine("62")
                                    MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                                End If
                                MyFile.WriteLine("100")
                                MyFile.WriteLine("AcDbLine")
                                MyFile.WriteLine("10")
                                'Coordinate
                                MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k).x,
                                     prec_dec))
                                MyFile.WriteLine("20")
                                MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k).y,
                                     prec_dec))
                                MyFile.WriteLine("30")
                                If Op2D.Checked = True Then
                                    MyFile.WriteLine(MyOutFormat(0,
                                      prec_dec))
                                Else
                                    MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k).z,
                                      prec_dec))
                                End If
                                MyFile.WriteLine("11")
                                MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k + 1).x,
                                      prec_dec))
                                MyFile.WriteLine("21")
                                MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k + 1).y,
                                     prec_dec))
                                MyFile.WriteLine("31")
                                If Op2D.Checked = True Then
                                    MyFile.WriteLine(MyOutFormat(0,
                                      prec_dec))
                                Else
                                    MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k + 1).z,
                                      prec_dec))
                                End If
                            Next
                            ' The group's size is the distance DxfHandle has moved since the start
                            ' value was saved, which counts the handle steps taken by the lines
                            ' just written.
                            NumElemGroupCampit(NumGroupCampit) = DxfHandle -
                             StartGroupCampit(NumGroupCampit)
                        ElseIf EntDisegno.TipoLin <= 0 Then
                            ' The HATCH records one solid, closed polyline boundary built from
                            ' Vertex(1) to Vertex(Num). The linetype group is still written here
                            ' when TipoLin is 0, because only -1 suppresses it.
                            MyFile.WriteLine("0")
                            MyFile.WriteLine("HATCH")
                            'Handle univoco del disegno grafico:
                            MyFile.WriteLine("5")
                            MyFile.WriteLine(DxfHandleHEX())
                            MyFile.WriteLine("100")
                            MyFile.WriteLine("AcDbEntity")
                            'Layer:
                            MyFile.WriteLine("8")
                            MyFile.WriteLine(for_layer.Nome)
                            'Linetype
                            If EntDisegno.TipoLin <> -1 Then
                                MyFile.WriteLine("6")
                                MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                            End If
                            'COLORE
                            If EntDisegno.Colore <> -1 Then
                                MyFile.WriteLine("62")
                                MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                            End If
                            MyFile.WriteLine("100")
                            MyFile.WriteLine("AcDbHatch")
                            ' For a HATCH, 10/20 form the elevation point with X and Y fixed at 0,
                            ' and 30 holds the elevation itself. Groups 210 to 230 give the
                            ' extrusion direction (0, 0, 1), so the fill lies in a plane parallel
                            ' to XY.
                            MyFile.WriteLine("10")
                            'Coordinate
                            MyFile.WriteLine("0.0")
                            MyFile.WriteLine("20")
                            MyFile.WriteLine("0.0")
                            MyFile.WriteLine("30")
                            If Op2D.Checked = True Then
                                MyFile.WriteLine(MyOutFormat(0,
                                   prec_dec))
                            Else
                                MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).z,
                                   prec_dec))
                            End If
                            MyFile.WriteLine("210")
                            MyFile.WriteLine("0.0")
                            MyFile.WriteLine("220")
                            MyFile.WriteLine("0.0")
                            MyFile.WriteLine("230")
                            MyFile.WriteLine("1.0")
                            ' Pattern name SOLID with 70 = 1 sets a solid fill. 71 = 1 marks the
                            ' hatch associative, and 91 = 1 says exactly one boundary path
                            ' follows.
                            MyFile.WriteLine("2")
                            MyFile.WriteLine("SOLID")
                            MyFile.WriteLine("70")
                            MyFile.WriteLine("1")
                            MyFile.WriteLine("71")
                            MyFile.WriteLine("1")
                            MyFile.WriteLine("91")
                            MyFile.WriteLine("1")
                            ' Group 92 = 7 sets the external, polyline and derived bits (1 + 2 +
                            ' 4). 72 = 0 means no bulge values follow, 73 = 1 closes the path, and
                            ' 93 gives the vertex count.
                            MyFile.WriteLine("92")
                            MyFile.WriteLine("7")
                            MyFile.WriteLine("72")
                            MyFile.WriteLine("0")
                            MyFile.WriteLine("73")
                            MyFile.WriteLine("1")
                            MyFile.WriteLine("93")
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Num,
                                    "0"))
                            ' Only X and Y are written per boundary vertex; the height comes from
                            ' the elevation point. Example: a square with Num = 4 writes count 4
                            ' and four 10/20 pairs, and 73 closes it back to the first point.
                            For k = 1 To EntDisegno.Num
                                MyFile.WriteLine("10")
                                'Coordinate
                                MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k).x,
                                        prec_dec))
                                MyFile.WriteLine("20")
                                MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k).y,
                                        prec_dec))
                            Next
                            ' The closing fields are fixed: 97 = 0 source boundary objects, 75 = 0
                            ' normal style, 76 = 1 predefined pattern, 47 = 1 pixel size, and 98 =
                            ' 1 seed point. The seed is placed at Vertex(1).
                            MyFile.WriteLine("97")
                            MyFile.WriteLine("0")
                            MyFile.WriteLine("75")
                            MyFile.WriteLine("0")
                            MyFile.WriteLine("76")
                            MyFile.WriteLine("1")
                            MyFile.WriteLine("47")
                            MyFile.WriteLine("1")
                            MyFile.WriteLine("98")
                            MyFile.WriteLine("1")
                            MyFile.WriteLine("10")
                            'Coordinate
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).x,
                                    prec_dec))
                            MyFile.WriteLine("20")
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).y,
                                    prec_dec))
                        End If

                    ' Tipos 8 and 6 become a POLYLINE. It has a dummy 10/20 point at 0 and an
                    ' elevation in 30. Its vertices follow as separate VERTEX entities, and a
                    ' SEQEND closes the list.
                    Case 8, 6
                        'Scrivo una Polyline:
                        MyFile.WriteLine("0")
                        MyFile.WriteLine("POLYLINE")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'Linetype
                        If EntDisegno.TipoLin <> -1 Then
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                        End If
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDb3dPolyline")
                        MyFile.WriteLine("10")
                        'Coordinate
                        MyFile.WriteLine("0.0")
                        MyFile.WriteLine("20")
                        MyFile.WriteLine("0.0")
                        MyFile.WriteLine("30")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                               prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).z,
                               prec_dec))
                        End If
                        MyFile.WriteLine("70")
                        ' Flag 1 writes the polyline as closed, so the last vertex joins the
                        ' first. Any other Flag leaves it open.
                        If EntDisegno.Flag = 1 Then
                            MyFile.WriteLine("1")
                        Else
                            MyFile.WriteLine("0")
                        End If
                        ' Each vertex is its own VERTEX entity with a handle, layer, linetype and
                        ' color, and 70 = 32 marks it as a 3D polyline vertex. A polyline of Num
                        ' vertices uses Num + 2 handles. Example: Num = 3 uses 5 handles:
                        ' polyline, three vertices and SEQEND.
                        For k = 1 To EntDisegno.Num
                            MyFile.WriteLine("0")
                            MyFile.WriteLine("VERTEX")
                            'Handle univoco del disegno grafico:
                            MyFile.WriteLine("5")
                            MyFile.WriteLine(DxfHandleHEX())
                            MyFile.WriteLine("100")
                            MyFile.WriteLine("AcDbEntity")
                            'Layer:
                            MyFile.WriteLine("8")
                            MyFile.WriteLine(for_layer.Nome)
                            'Linetype
                            If EntDisegno.TipoLin <> -1 Then
                                MyFile.WriteLine("6")
                                MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                            End If
                            'COLORE
                            If EntDisegno.Colore <> -1 Then
                                MyFile.WriteLine("62")
                                MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                            End If
                            MyFile.WriteLine("100")
                            MyFile.WriteLine("AcDbVertex")
                            MyFile.WriteLine("100")
                            MyFile.WriteLine("AcDb3dPolylineVertex")
                            MyFile.WriteLine("10")
                            'Coordinate
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k).x,
                                    prec_dec))
                            MyFile.WriteLine("20")
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k).y,
                                    prec_dec))
                            MyFile.WriteLine("30")
                            If Op2D.Checked = True Then
                                MyFile.WriteLine(MyOutFormat(0,
                                        prec_dec))
                            Else
                                MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k).z,
                                        prec_dec))
                            End If
                            MyFile.WriteLine("70")
                            MyFile.WriteLine("32")
                        Next
                        ' SEQEND ends the vertex list. Without it, a reader would take the
                        ' following entities as more vertices of this polyline.
                        MyFile.WriteLine("0")
                        MyFile.WriteLine("SEQEND")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'Linetype
                        If EntDisegno.TipoLin <> -1 Then
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                        End If
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If
                    ' Tipo 9 is a triangular 3DFACE made from Vertex(1), Vertex(2) and Vertex(3).
                    Case 9
                        'Scrivo una triangle face:
                        MyFile.WriteLine("0")
                        MyFile.WriteLine("3DFACE")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'Linetype
                        If EntDisegno.TipoLin <> -1 Then
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                        End If
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbFace")
                        MyFile.WriteLine("10")
                        'Coordinate
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).x,
                            prec_dec))
                        MyFile.WriteLine("20")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).y,
                            prec_dec))
                        MyFile.WriteLine("30")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                           prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).z,
                           prec_dec))
                        End If
                        MyFile.WriteLine("11")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(2).x,
                            prec_dec))
                        MyFile.WriteLine("21")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(2).y,
                            prec_dec))
                        MyFile.WriteLine("31")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                           prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(2).z,
                           prec_dec))
                        End If
                        MyFile.WriteLine("12")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(3).x,
                            prec_dec))
                        MyFile.WriteLine("22")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(3).y,
                            prec_dec))
                        MyFile.WriteLine("32")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                           prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(3).z,
                          prec_dec))
                        End If
                        ' A 3DFACE always has four corners, so the fourth (13/23/33) repeats the
                        ' third. This is how DXF stores a three-sided face.
                        MyFile.WriteLine("13")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(3).x,
                            prec_dec))
                        MyFile.WriteLine("23")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(3).y,
                            prec_dec))
                        MyFile.WriteLine("33")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                           prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(3).z,
                           prec_dec))
                        End If
                    ' Tipo 10 is an MTEXT at Vertex(1). Its height comes from Vertex(2).x, its
                    ' rotation from Vertex(2).y, and its style from Spessore, Flag and TipoLin. No
                    ' linetype group is written for text.
                    Case 10
                        'Scrivo un testo Mtext:
                        MyFile.WriteLine("0")
                        MyFile.WriteLine("MTEXT")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbMText")
                        MyFile.WriteLine("10")
                        'Coordinate
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).x,
                            prec_dec))
                        MyFile.WriteLine("20")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).y,
                            prec_dec))
                        MyFile.WriteLine("30")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                           prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).z,
                           prec_dec))
                        End If
                        ' Height is Vertex(2).x times CharFact times TestScale, and group 41 is
                        ' that height times the character count of Stri. Example: if Vertex(2).x
                        ' times CharFact is 2 and TestScale is 1.5, the height is 3, and a
                        ' 10-character string gets a reference width of 30.
                        MyFile.WriteLine("40")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(2).x _
                            * CharFact * TestScale, prec_dec))
                        MyFile.WriteLine("41")
                        MyFile.WriteLine(MyOutFormat((EntDisegno.Vertex(2).x * CharFact _
                            * TestScale) * EntDisegno.Stri.Length, prec_dec))
                        ' 71 = 7 anchors the text at its bottom-left corner, and 72 = 1 sets
                        ' left-to-right flow. The bare 1 that follows is the group code whose
                        ' value line is the formatted text.
                        MyFile.WriteLine("71")
                        MyFile.WriteLine("7")
                        MyFile.WriteLine("72")
                        MyFile.WriteLine("1")
                        MyFile.WriteLine("1")
                        ' The text is wrapped in an inline format block: \f starts the font name
                        ' from StriNomi, b sets bold from Spessore, i sets italic from Flag, and
                        ' c0 and p34 are fixed. Example: font Sans, bold, not italic, text A1
                        ' gives {\fSans|b1|i0|c0|p34;A1}.
                        If EntDisegno.Spessore = 1 Then    'Bold
                            str = "{\f" + EntDisegno.StriNomi + "|b1"
                        Else
                            str = "{\f" + EntDisegno.StriNomi + "|b0"  'No Bold
                        End If

                        If EntDisegno.Flag = 1 Then     'Italic
                            str = str + "|i1|c0|p34"
                        Else
                            str = str + "|i0|c0|p34"       'No Italic
                        End If
                        ' For text, TipoLin = 1 inserts \L after the font block, which underlines
                        ' the string; any other value leaves it plain.
                        If EntDisegno.TipoLin = 1 Then
                            str = str + ";\L"
                        Else
                            str = str + ";"
                        End If
                        str = str + EntDisegno.Stri + "}"
                        MyFile.WriteLine(str)
                        ' Rotation is 360 minus Vertex(2).y in degrees, the same mirrored sense as
                        ' the arc angles. Example: y = PI/6 (30 degrees) is written as 330.
                        MyFile.WriteLine("50")
                        MyFile.WriteLine(MyOutFormat(360 - (EntDisegno.Vertex(2).y * 180 / PI),
                                  prec_dec))
                    ' Tipo 11 writes a LINE from Vertex(1) to Vertex(2) and then an MTEXT label at
                    ' Vertex(1). It uses two handles, and the text is never bold, italic or
                    ' underlined.
                    Case 11
                        'Scrivo una linea + testo:
                        MyFile.WriteLine("0")
                        MyFile.WriteLine("LINE")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'Linetype
                        If EntDisegno.TipoLin <> -1 Then
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                        End If
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbLine")
                        MyFile.WriteLine("10")
                        'Coordinate
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).x,
                            prec_dec))
                        MyFile.WriteLine("20")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).y,
                             prec_dec))
                        MyFile.WriteLine("30")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                          prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).z,
                          prec_dec))
                        End If
                        MyFile.WriteLine("11")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(2).x,
                             prec_dec))
                        MyFile.WriteLine("21")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(2).y,
                             prec_dec))
                        MyFile.WriteLine("31")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                          prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(2).z,
                          prec_dec))
                        End If
                        'Testo:
                        MyFile.WriteLine("0")
                        MyFile.WriteLine("MTEXT")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbMText")
                        MyFile.WriteLine("10")
                        'Coordinate
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).x,
                             prec_dec))
                        MyFile.WriteLine("20")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).y,
                              prec_dec))
                        MyFile.WriteLine("30")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                           prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).z,
                           prec_dec))
                        End If
                        ' Unlike Tipo 10, the label height here comes from Vertex(0).z times
                        ' CharFact times TestScale. Group 41 again multiplies that height by the
                        ' length of Stri.
                        MyFile.WriteLine("40")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(0).z _
                            * CharFact * TestScale, prec_dec))
                        MyFile.WriteLine("41")
                        MyFile.WriteLine(MyOutFormat((EntDisegno.Vertex(0).z * CharFact _
                            * TestScale) * EntDisegno.Stri.Length, prec_dec))
                        MyFile.WriteLine("71")
                        MyFile.WriteLine("7")
                        MyFile.WriteLine("72")
                        MyFile.WriteLine("1")
                        MyFile.WriteLine("1")
                        ' The format block is fixed to no bold, no italic and no underline; only
                        ' the font name StriNomi and the text Stri vary.
                        str = "{\f" + EntDisegno.StriNomi
                        str = str + "|b0"
                        str = str + "|i0|c0|p34"
                        str = str + ";"
                        str = str + EntDisegno.Stri + "}"
                        MyFile.WriteLine(str)
                        ' The label rotation is always 0, whatever the direction of the line drawn
                        ' with it.
                        MyFile.WriteLine("50")
                        MyFile.WriteLine("0")
                    ' Tipos 13 and 15 write the same POLYLINE, VERTEX and SEQEND sequence as 8 and
                    ' 6, followed by an MTEXT label at Vertex(1). With Num vertices this uses Num
                    ' + 3 handles.
                    Case 13, 15
                        'Scrivo una 3d Polyline:
                        MyFile.WriteLine("0")
                        MyFile.WriteLine("POLYLINE")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'Linetype
                        If EntDisegno.TipoLin <> -1 Then
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                        End If
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDb3dPolyline")
                        MyFile.WriteLine("10")
                        'Coordinate
                        MyFile.WriteLine("0.0")
                        MyFile.WriteLine("20")
                        MyFile.WriteLine("0.0")
                        MyFile.WriteLine("30")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                           prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).z,
                           prec_dec))
                        End If
                        ' These polylines are always written open, whatever their Flag.
                        MyFile.WriteLine("70")
                        MyFile.WriteLine("0")
                        For k = 1 To EntDisegno.Num
                            MyFile.WriteLine("0")
                            MyFile.WriteLine("VERTEX")
                            'Handle univoco del disegno grafico:
                            MyFile.WriteLine("5")
                            MyFile.WriteLine(DxfHandleHEX())
                            MyFile.WriteLine("100")
                            MyFile.WriteLine("AcDbEntity")
                            'Layer:
                            MyFile.WriteLine("8")
                            MyFile.WriteLine(for_layer.Nome)
                            'Linetype
                            If EntDisegno.TipoLin <> -1 Then
                                MyFile.WriteLine("6")
                                MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                            End If
                            'COLORE
                            If EntDisegno.Colore <> -1 Then
                                MyFile.WriteLine("62")
                                MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                            End If
                            MyFile.WriteLine("100")
                            MyFile.WriteLine("AcDbVertex")
                            MyFile.WriteLine("100")
                            MyFile.WriteLine("AcDb3dPolylineVertex")
                            MyFile.WriteLine("10")
                            'Coordinate
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k).x,
                                    prec_dec))
                            MyFile.WriteLine("20")
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k).y,
                                    prec_dec))
                            MyFile.WriteLine("30")
                            If Op2D.Checked = True Then
                                MyFile.WriteLine(MyOutFormat(0,
                                    prec_dec))
                            Else
                                MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(k).z,
                                    prec_dec))
                            End If
                            MyFile.WriteLine("70")
                            MyFile.WriteLine("32")
                        Next
                        ' SEQEND must come before the label. An MTEXT written first would sit
                        ' inside the vertex sequence.
                        MyFile.WriteLine("0")
                        MyFile.WriteLine("SEQEND")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'Linetype
                        If EntDisegno.TipoLin <> -1 Then
                            MyFile.WriteLine("6")
                            MyFile.WriteLine("STXCUBE" + j.ToString.Trim)
                        End If
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If

                        'Testo:
                        MyFile.WriteLine("0")
                        ' The label copies the Tipo 11 text: height from Vertex(0).z, fixed plain
                        ' formatting, and rotation 0.
                        MyFile.WriteLine("MTEXT")
                        'Handle univoco del disegno grafico:
                        MyFile.WriteLine("5")
                        MyFile.WriteLine(DxfHandleHEX())
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbEntity")
                        'Layer:
                        MyFile.WriteLine("8")
                        MyFile.WriteLine(for_layer.Nome)
                        'COLORE
                        If EntDisegno.Colore <> -1 Then
                            MyFile.WriteLine("62")
                            MyFile.WriteLine(EntDisegno.Colore.ToString.Trim)
                        End If
                        MyFile.WriteLine("100")
                        MyFile.WriteLine("AcDbMText")
                        MyFile.WriteLine("10")
                        'Coordinate
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).x,
                             prec_dec))
                        MyFile.WriteLine("20")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).y,
                              prec_dec))
                        MyFile.WriteLine("30")
                        If Op2D.Checked = True Then
                            MyFile.WriteLine(MyOutFormat(0,
                         prec_dec))
                        Else
                            MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(1).z,
                         prec_dec))
                        End If
                        ' The height again uses Vertex(0).z times CharFact times TestScale, with
                        ' group 41 scaled by the string length, as in the Tipo 11 label.
                        MyFile.WriteLine("40")
                        MyFile.WriteLine(MyOutFormat(EntDisegno.Vertex(0).z _
                            * CharFact * TestScale, prec_dec))
                        MyFile.WriteLine("41")
                        MyFile.WriteLine(MyOutFormat((EntDisegno.Vertex(0).z * CharFact _
                            * TestScale) * EntDisegno.Stri.Length, prec_dec))
                        MyFile.WriteLine("71")
                        MyFile.WriteLine("7")
                        MyFile.WriteLine("72")
                        MyFile.WriteLine("1")
                        MyFile.WriteLine("1")
                        str = "{\f" + EntDisegno.StriNomi
                        str = str + "|b0"
                        str = str + "|i0|c0|p34"
                        str = str + ";"
                        str = str + EntDisegno.Stri + "}"
                        MyFile.WriteLine(str)
                        MyFile.WriteLine("50")
                        MyFile.WriteLine("0")

                End Select
            End If
        Next

        'Scrittura punti topografici:
        If op_ptitopo.Checked = True AndAlso (var_global.ThpFinCAD = 1 Or var_global.ThpFinCAD = 3) Then
            ' Topographic points are written only when their option is checked and ThpFinCAD is 1
            ' or 3. The helper receives the same TestScale already checked to be positive.
            ScriviPuntiTopo(MyFile, TestScale)
        End If

        'Scrittura automatica contorni chiusi:
        ScriviContorni(MyFile)
        'Scrivo la fine della Section entities:
        MyFile.WriteLine("0")
        ' Closed contours are written unconditionally just above, and ENDSEC then closes the
        ' section opened at the top. Any new entity output must be written before this pair to
        ' stay inside ENTITIES.
        MyFile.WriteLine("ENDSEC")
    End Sub
#End Region
End Class
