' Writes small point symbols into an open DXF text stream as plain LINE and CIRCLE entities, with
' one routine per symbol shape. Each routine takes a StreamWriter and a topographic point, looks
' up the point's layer in the active document, and appends complete entity records. Each record
' carries, in order, a handle, the layer "SYMB_" plus the layer name, the linetype STXCUBE0, an
' optional color, and the geometry. The geometry is centered on the point's position, sized by
' DimSimb and turned by RotSimb in radians, and the Op2D checkbox decides whether elevations are 0
' or the point's z. The routines emit only entity records, with no section header, so the caller
' has to invoke them while it is writing the DXF entities section.
Imports CubeDoc
Imports CubeDoc.Types
Imports System.Math
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip
Imports CubeA
Imports CubeA.EPSG
Imports CubeA.Statistics
Imports Microsoft.Win32
Imports CubeA.ImportTpl

Partial Public Class frm_dxf

    ''' <summary>
    ''' Draws four LINE entities forming two triangles whose tips meet at the point: two diagonals
    ''' through the center, each of length DimSimb, plus two closing sides. The corners lie at half
    ''' DimSimb from the center, along the angles RotSimb+PI/4 and RotSimb+3PI/4 and their
    ''' opposites. Example: DimSimb 2, RotSimb 0, point at the origin gives P1 (-0.707,-0.707), P2
    ''' (0.707,0.707), P3 (0.707,-0.707) and P4 (-0.707,0.707). The sides are then vertical at x =
    ''' 0.707 and x = -0.707, so the triangles sit to the right and left of the point.
    ''' </summary>
    Private Sub SimboloFiocco(ByVal MyFile As System.IO.StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)
        Dim Lay As Layer
        ' The layer is resolved once from the point's layer index and reused for group 8 of every
        ' entity below, so all four lines land on the same "SYMB_" layer.
        Lay = getActiveDocument.GetLayers().LayerByIndex(Punto.Layer)
        ' Group 0 opens a new entity; every group written until the next group 0 belongs to this
        ' LINE.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        ' Group 5 is the entity handle; DxfHandleHEX is read again for each entity rather than
        ' kept in a local.
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        ' AcDbEntity must precede the common groups (layer, linetype, color) and AcDbLine must
        ' precede the geometry, because DXF readers parse groups by subclass in this order.
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        ' Group 6 names the linetype; a DXF reader expects STXCUBE0 to be defined in the file's
        ' linetype table.
        MyFile.WriteLine("STXCUBE0")
        ' A symbol color of -1 omits group 62, which in DXF means the entity takes its color from
        ' its layer; any other value is written as the color number.
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' P1 = center minus half the size along angle RotSimb+PI/4. The offsets use Sin for x and
        ' Cos for y, so angle 0 points along +Y and a positive RotSimb turns the symbol clockwise
        ' toward +X.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Sin(Punto.RotSimb + PI / 4), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Cos(Punto.RotSimb + PI / 4), prec_dec, 0))
        MyFile.WriteLine("30")
        ' With the 2D option checked, every z is written as 0; otherwise each vertex takes the
        ' point's own z, so the symbol lies flat at the point's elevation.
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' P2 mirrors P1 through the center, so this first line is a diagonal through the point,
        ' DimSimb long.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Sin(Punto.RotSimb + PI / 4), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Cos(Punto.RotSimb + PI / 4), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        ' Second line, from P2 to P3: the closing side of the first triangle.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Sin(Punto.RotSimb + PI / 4), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Cos(Punto.RotSimb + PI / 4), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' P3 uses angle RotSimb+3PI/4, a quarter turn from P2 around the center, so side P2-P3 is
        ' half the size times the square root of 2 long (1.414 when DimSimb is 2).
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Sin(Punto.RotSimb + 3 * PI / 4), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Cos(Punto.RotSimb + 3 * PI / 4), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        ' Third line, from P3 through the center to P4: the second diagonal, crossing the first at
        ' the point.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Sin(Punto.RotSimb + 3 * PI / 4), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Cos(Punto.RotSimb + 3 * PI / 4), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' P4 mirrors P3 through the center.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Sin(Punto.RotSimb + 3 * PI / 4), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Cos(Punto.RotSimb + 3 * PI / 4), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        ' Fourth line, from P4 back to P1: it closes the second triangle.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Sin(Punto.RotSimb + 3 * PI / 4), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Cos(Punto.RotSimb + 3 * PI / 4), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' These end coordinates repeat the start expressions of the first line exactly, so the
        ' outline meets itself with no gap.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Sin(Punto.RotSimb + PI / 4), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Cos(Punto.RotSimb + PI / 4), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

    End Sub

    ''' <summary>
    ''' Writes a cross of two perpendicular LINE entities through the point, each DimSimb long and
    ''' turned by RotSimb, plus a CIRCLE centered on the point. Example: DimSimb 2, RotSimb 0 at the
    ''' origin gives lines (0,-1)-(0,1) and (-1,0)-(1,0) and a circle of radius 0.5, so each arm
    ''' reaches 0.5 beyond the circle.
    ''' </summary>
    Private Sub SimboloCerchioPicCrocetta(ByVal MyFile As System.IO.StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)
        Dim Lay As Layer
        Lay = getActiveDocument.GetLayers().LayerByIndex(Punto.Layer)
        'linea verticale
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' At RotSimb 0 the offset is (0, half size), so this line runs along Y; a nonzero RotSimb
        ' tilts it clockwise.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'linea orizzontale
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' Adding PI/2 turns the offset a quarter turn, keeping this line perpendicular to the
        ' first for any RotSimb; at RotSimb 0, Sin gives 1 and Cos gives 0, so it runs along X.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Sin(Punto.RotSimb + PI / 2), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Cos(Punto.RotSimb + PI / 2), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Sin(Punto.RotSimb + PI / 2), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Cos(Punto.RotSimb + PI / 2), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'cercio centrale
        MyFile.WriteLine("0")
        ' The circle carries no rotation because it is symmetric; under AcDbCircle, groups
        ' 10/20/30 are its center and group 40 its radius.
        MyFile.WriteLine("CIRCLE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbCircle")
        MyFile.WriteLine("10")
        ' The center is the point itself, with no offset, so the circle and the cross share the
        ' same middle.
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
        ' The radius is a quarter of DimSimb, half the arm length, so for any positive size the
        ' cross arms always extend past the circle.
        MyFile.WriteLine(MyOutFormat(Punto.DimSimb / 4, prec_dec, 0))
    End Sub

    ''' <summary>
    ''' Writes the same cross as SimboloCerchioPicCrocetta, then four LINE entities forming a closed
    ''' square around the point. The corners lie at angles PI/4, 3PI/4, 5PI/4 and 7PI/4 plus
    ''' RotSimb, at a distance of DimSimb/2 times 0.70710677 from the center. This makes the sides
    ''' parallel to the cross arms and about DimSimb/2 long. Example: DimSimb 2, RotSimb 0, origin
    ''' gives corners (-0.5,-0.5), (-0.5,0.5), (0.5,0.5) and (0.5,-0.5), with arms reaching ±1.
    ''' </summary>
    Private Sub SimboloQuadratoPicCrocetta(ByVal MyFile As System.IO.StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)
        Dim Lay As Layer
        Lay = getActiveDocument.GetLayers().LayerByIndex(Punto.Layer)
        'linea verticale
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' These are the same formulas as the vertical arm of SimboloCerchioPicCrocetta, so both
        ' symbols draw an identical cross.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'linea orizzontale
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The same quarter-turn offset as the circle variant's horizontal arm, so this arm stays
        ' perpendicular to the first.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * Sin(Punto.RotSimb + PI / 2), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * Cos(Punto.RotSimb + PI / 2), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x + Punto.DimSimb / 2 * Sin(Punto.RotSimb + PI / 2), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y + Punto.DimSimb / 2 * Cos(Punto.RotSimb + PI / 2), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'cerchio poligonale
        'lato1
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The first corner is the offset along PI/4+RotSimb, subtracted from the center; with the
        ' example numbers it is (-0.5,-0.5). The Single literal 0.70710677F is widened to Double
        ' inside this expression.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Sin(PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Cos(PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' The next corner is at 3PI/4+RotSimb; at RotSimb 0 this side runs from (-0.5,-0.5) to
        ' (-0.5,0.5), the left edge.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Sin(3 * PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Cos(3 * PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'lato2
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The second side starts with exactly the expressions that ended the first side, so the
        ' corners join precisely.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Sin(3 * PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Cos(3 * PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' It ends at 5PI/4+RotSimb, giving the top edge at y = 0.5 when RotSimb is 0.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Sin(5 * PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Cos(5 * PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If


        'lato3
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The third side continues from the corner where the second side ended.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Sin(5 * PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Cos(5 * PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' It ends at 7PI/4+RotSimb, giving the right edge at x = 0.5 when RotSimb is 0.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Sin(7 * PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Cos(7 * PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

        'lato4
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & Lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If (Punto.ColoreSimb <> -1) Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' The fourth side starts at the corner where the third side ended.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Sin(7 * PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Cos(7 * PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' It ends with the same expressions as the first side's start, closing the square; at
        ' RotSimb 0 this is the bottom edge at y = -0.5.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.x - Punto.DimSimb / 2 * 0.70710677F * Sin(PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.y - Punto.DimSimb / 2 * 0.70710677F * Cos(PI / 4 + Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.z, prec_dec, 0))
        End If

    End Sub


End Class
