' Writes point symbols into a DXF text stream as raw group-code/value line pairs: a rotated square
' made of four LINE entities, a circle with a cross, and a square with a cross. Each routine takes
' the open StreamWriter and one topographic point, and looks up the point's model layer once. It
' then emits every entity with the same header: a handle from DxfHandleHEX, layer "SYMB_" plus the
' model layer name, linetype STXCUBE0, and a colour code only when the point carries one. Geometry
' comes from the point's position, its DimSimb size and its RotSimb angle in radians, and every
' number is formatted by MyOutFormat with prec_dec. The Op2D check box is read for each Z value,
' so all vertices sit at Z 0 when it is checked and at the point's own Z otherwise. Only entity
' records are written, so the caller decides where in the file they go.
Imports CubeDoc
Imports CubeDoc.Types
Imports CaratteristichePuntiGPS
Imports ArchPunti
Imports System.IO
Partial Public Class frm_dxf
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the square as four separate LINE entities rather than a polyline. It walks the corners
    ''' in order, so each line ends where the next one starts and the last one returns to the first
    ''' corner. The square's side equals DimSimb and it is centred on the point.
    ''' </summary>
    Private Sub SimboloQuadrato(ByVal MyFile As StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)
        ' Resolved once and reused for every entity, so all four edges share the same SYMB_ layer;
        ' Punto.Layer has to be a valid index into the active document's layers.
        Dim LayerModello = getActiveDocument.GetLayers.LayerByIndex(Punto.Layer)
        ' Group code 0 opens a new entity. Every record here is a code line followed by its value
        ' line, so one missing or extra WriteLine shifts every later pair out of step.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        ' Group 5 is the entity handle; DxfHandleHEX is read once for each entity written.
        MyFile.WriteLine(DxfHandleHEX)
        ' The AcDbEntity subclass marker has to come before the common properties (layer,
        ' linetype, colour), and AcDbLine has to come before the coordinates, which is why the
        ' markers sit where they do.
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        ' The layer name is the model layer's name with a SYMB_ prefix, so symbols land on a layer
        ' of their own derived from the point's layer.
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        ' Linetype is fixed to STXCUBE0 for every symbol entity in this file.
        MyFile.WriteLine("STXCUBE0")
        ' A ColoreSimb of -1 means no explicit colour: group 62 is left out and the entity takes
        ' its layer's colour. Any other value is written as the colour number.
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' Corners lie on a circle of radius DimSimb times 0.70710677 (half of √2), the
        ' half-diagonal of a square whose side is DimSimb. Offsets are subtracted, using sine for
        ' X and cosine for Y. Example with point (0,0), DimSimb 2, RotSimb 0: the radius is
        ' 1.4142, and angle π/4 gives sin = cos = 0.7071, so this corner is (-1,-1).
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        ' With Op2D checked the Z is forced to 0 so the symbol is flat; otherwise it is drawn at
        ' the point's elevation. The same test is repeated for every start and end point.
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        ' The end of the first edge is at angle 3π/4, where sin is 0.7071 and cos is -0.7071. With
        ' the example values the edge runs from (-1,-1) up to (-1,1).
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        ' The second edge starts at the previous end point and goes to angle 5π/4, which is (1,1)
        ' in the example, giving the top side.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If


        ' The third edge runs from 5π/4 to 7π/4, from (1,1) down to (1,-1) in the example. Because
        ' X uses a minus sine and Y a minus cosine, a positive RotSimb turns all four corners
        ' clockwise.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        ' The fourth edge closes the outline from the 7π/4 corner back to the π/4 corner, (1,-1)
        ' to (-1,-1) in the example.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' These end expressions have to stay identical to the first edge's start expressions,
        ' otherwise the outline no longer closes.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
    End Sub


    ''' <summary>
    ''' Writes a circle of diameter DimSimb centred on the point, then two diameters at right angles
    ''' that form a cross inside it, so the cross arms touch the circle.
    ''' </summary>
    Private Sub SimboloCerchioCroce(ByVal MyFile As StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)
        Dim LayerModello = getActiveDocument.GetLayers.LayerByIndex(Punto.Layer)
        ' The CIRCLE record uses the AcDbCircle subclass with a single centre (10/20/30) and a
        ' radius (40), unlike the LINE records, which need a start and an end point.
        MyFile.WriteLine("0")
        MyFile.WriteLine("CIRCLE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbCircle")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x, prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y, prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        ' Group 40 is the radius, half of DimSimb: DimSimb 2 gives radius 1.
        MyFile.WriteLine("40")
        MyFile.WriteLine(MyOutFormat(Punto.DimSimb / 2, prec_dec, 0))

        ' The first cross arm runs through the centre in the direction set by RotSimb, reaching
        ' half of DimSimb on each side.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The start is the centre minus (sin R, cos R) times DimSimb/2. With centre (0,0), DimSimb
        ' 2 and RotSimb 0 this is (0,-1), and the end below is (0,1), a vertical arm; the same
        ' clockwise rotation convention as the square applies.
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

        ' The second arm is the first one turned by π/2, so the two stay perpendicular whatever
        ' RotSimb is.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' With RotSimb 0, sin(π/2) is 1 and cos(π/2) is 0, so in the example this arm runs from
        ' (-1,0) to (1,0).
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
    End Sub


    ''' <summary>
    ''' Combines the square outline and the cross. The four square edges use exactly the same corner
    ''' formulas as SimboloQuadrato, and the two arms use the same formulas as SimboloCerchioCroce.
    ''' With a side of DimSimb and arms of half-length DimSimb/2, each arm ends at the midpoint of a
    ''' side. A change to either shape has to be made here as well as in its standalone routine.
    ''' </summary>
    Private Sub SimboloQuadratoCroce(ByVal MyFile As StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)
        ' One lookup serves all six entities.
        Dim LayerModello = getActiveDocument.GetLayers.LayerByIndex(Punto.Layer)

        'Quadrato
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The first corner is at π/4 + RotSimb, which is (-1,-1) for point (0,0), DimSimb 2 and
        ' RotSimb 0. The edges then visit 3π/4, 5π/4 and 7π/4 before returning here.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        ' Each edge starts with the same header block; the records differ only in their pair of
        ' corner angles.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        ' The third edge goes from the 5π/4 corner to the 7π/4 corner, the right side in the
        ' unrotated example.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7 / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' The closing edge ends on the first corner, so the square has no gap.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        ' Croce
        MyFile.WriteLine("0")
        ' The cross arms are written after the outline, so the four square records come before the
        ' two arm records in the stream.
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' A vertical arm from (0,-1) to (0,1) in the example. It touches the bottom and top sides
        ' of the square at their midpoints, because the half-length DimSimb/2 equals half the
        ' side.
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

        ' The perpendicular arm at RotSimb + π/2 runs from (-1,0) to (1,0) in the example, meeting
        ' the left and right sides at their midpoints.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & LayerModello.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The same sine and cosine offsets as the second arm of the circle symbol, so both cross
        ' symbols turn identically with RotSimb.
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
    End Sub

End Class
