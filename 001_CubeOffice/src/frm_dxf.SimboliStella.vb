' Writes survey point symbols into a DXF text stream as group-code/value line pairs, one pair of
' WriteLine calls per field. Each method draws one symbol shape around a CubePuntoTopo: a triangle
' crossed by two diameters, an eight-spoked star, or a circle with the same star. Every entity is
' built the same way: a fresh handle from DxfHandleHEX, the layer "SYMB_" plus the point's layer
' name, linetype STXCUBE0, an optional colour, then coordinates formatted by MyOutFormat at
' prec_dec decimals. The size comes from DimSimb, the rotation from RotSimb, and the elevation
' from Pos.z unless Op2D is checked. Each call appends complete entities, so the writer must be at
' a position where DXF entities are valid.
Partial Public Class frm_dxf
    Inherits System.Windows.Forms.Form

#Region "V.23r"

    ''' <summary>
    ''' Draws an equilateral triangle inscribed in a circle of diameter DimSimb centred on Pos, then
    ''' adds two perpendicular diameters, giving five LINE entities in all. Angles use Sin for X and
    ''' Cos for Y, so RotSimb, in radians, is measured clockwise from the +Y axis, and a rotation of
    ''' 0 puts the triangle's apex straight above the point.
    ''' </summary>
    Private Sub SimboloTriangoloCroce(ByVal MyFile As System.IO.StreamWriter, Punto As CubeDoc.CubePuntoTopo)

        Dim lay As CubeDoc.Types.Layer

        ' Punto.Layer must index an existing layer, because lay.Nome is read for every entity
        ' below; it is looked up once and reused for all five lines.
        lay = getActiveDocument().GetLayers.LayerByIndex(Punto.Layer)

        'Linea 1
        MyFile.WriteLine("0")
        ' Group code 0 starts a new entity, so this pair has to come first; everything up to the
        ' next "0" belongs to this LINE.
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        ' Group 5 is the entity handle. A fresh DxfHandleHEX call is made for each entity instead
        ' of reusing one value, since DXF expects every entity handle to be distinct.
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        ' Subclass marker 100 AcDbEntity must come before the common fields (layer, linetype,
        ' colour). AcDbLine further down must come before the coordinates; moving a code across a
        ' marker changes which subclass reads it.
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        ' Symbols go on a layer named after the point's own layer with the "SYMB_" prefix. For
        ' example, points on layer "PT" produce symbols on "SYMB_PT", so symbols can be switched
        ' separately from the points.
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        ' Group 6 sets the linetype by name, so a linetype called STXCUBE0 has to be defined in
        ' the file for the reference to resolve.
        MyFile.WriteLine("STXCUBE0")
        ' -1 means no explicit colour, so group 62 is left out and the entity falls back to the
        ' DXF default, which is colour BYLAYER. Any other value is written as the colour number.
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' Start of side 1 is the apex at angle RotSimb on radius DimSimb/2. With Pos=(10,20),
        ' DimSimb=2 and RotSimb=0 this is (10+1·sin0, 20+1·cos0) = (10,21).
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        ' In 2D mode every Z is written as 0, flattening the symbol. Otherwise both endpoints
        ' share Pos.z, so the symbol lies horizontally at the point's elevation.
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' End of side 1 is the vertex 120° (2π/3) further on. With the same example it is
        ' (10+0.866, 20−0.5) = (10.866, 19.5).
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 2 * Math.PI / 3), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 2 * Math.PI / 3), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'Linea 2
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' Side 2 runs from the 120° vertex to the 240° vertex, so its start must match the
        ' previous line's end exactly, or the triangle will not close.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 2 * Math.PI / 3), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 2 * Math.PI / 3), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' The 240° vertex in the example is (10−0.866, 19.5) = (9.134, 19.5).
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 4 * Math.PI / 3), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 4 * Math.PI / 3), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'Linea 3
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' Side 3 starts at the 240° vertex and returns to the apex, closing the triangle with
        ' three separate LINE entities rather than one polyline.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 4 * Math.PI / 3), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 4 * Math.PI / 3), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' The end point repeats the apex formula from side 1, so the sides only meet if both
        ' formulas are kept identical.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'Linea 4
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'Linea 5
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' Both ends use the same angle with opposite signs, so the segment always passes through
        ' Pos whatever RotSimb is.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

    End Sub

    ''' <summary>
    ''' Draws an eight-pointed star as four LINE diameters of length DimSimb through Pos, at
    ''' RotSimb, RotSimb+90°, RotSimb+45° and RotSimb+135°. The spokes end up evenly spaced every
    ''' 45°. There is no outline, so the symbol is only these four lines.
    ''' </summary>
    Private Sub SimboloStella(ByVal MyFile As System.IO.StreamWriter, Punto As CubeDoc.CubePuntoTopo)

        Dim lay As CubeDoc.Types.Layer

        ' As in the other symbols, the layer index must resolve, since its name is written into
        ' each of the four entities.
        lay = getActiveDocument().GetLayers.LayerByIndex(Punto.Layer)

        'Linea 1
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'Linea 2
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The second diameter is perpendicular to the first. With the same example it runs from
        ' (−1,0) to (1,0).
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'Linea 3
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The 45° diagonal fills the gap between the first two lines. In the example it goes from
        ' (−0.707,−0.707) to (0.707,0.707), since sin45° = cos45° ≈ 0.707.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'Linea 4
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The 135° diagonal completes the set. In the example it runs from (−0.707,0.707) to
        ' (0.707,−0.707), giving eight spoke ends 45° apart.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' Changing any one angle here breaks the even spacing, because the four diameters only
        ' cover every 45° as a set.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

    End Sub

    ''' <summary>
    ''' Draws a CIRCLE of diameter DimSimb centred on Pos, then the same four diameters as the star,
    ''' so each spoke ends exactly on the circle. The circle has no rotation; only the spokes use
    ''' RotSimb.
    ''' </summary>
    Private Sub SimboloCerchioStella(ByVal MyFile As System.IO.StreamWriter, Punto As CubeDoc.CubePuntoTopo)

        Dim lay As CubeDoc.Types.Layer

        lay = getActiveDocument().GetLayers.LayerByIndex(Punto.Layer)

        'Cerchio
        MyFile.WriteLine("0")
        ' The CIRCLE entity uses the same handle, layer, linetype and colour fields as the lines,
        ' so it is styled and grouped with its spokes.
        MyFile.WriteLine("CIRCLE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        ' The AcDbCircle subclass marker must come before the centre and radius codes for them to
        ' be read as circle data.
        MyFile.WriteLine("AcDbCircle")
        MyFile.WriteLine("10")
        ' The circle's centre is the point position itself, with no offset.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x, prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y, prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("40")
        ' Group 40 is the radius, half of DimSimb. This is the same distance used for the spoke
        ' offsets, so the spoke ends touch the circle. For example, DimSimb=2 gives radius 1.
        MyFile.WriteLine(MyOutFormat(Punto.DimSimb / 2, prec_dec, 0))

        'Linea 2
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The vertical diameter at RotSimb runs from one side of the circle through the centre to
        ' the other.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'Linea 3
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The perpendicular diameter at RotSimb+90°, matching the star's second line.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'Linea 4
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The 45° diagonal. With Pos=(0,0), DimSimb=2 and RotSimb=0 its ends are (±0.707,±0.707),
        ' which lie on the radius-1 circle because 0.707²+0.707² ≈ 1.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'Linea 5
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" + lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The 135° diagonal, the last of the four spokes, so all eight ends are spaced 45° apart
        ' around the circle.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' The end point mirrors the start through Pos. If DimSimb is 0, every spoke and the circle
        ' collapse onto the point but are still written.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

    End Sub

#End Region

End Class
