' Writes point symbols into a DXF text stream as LINE entities and sets the translated captions of
' the DXF export form. Both symbol routines add pairs of lines to the StreamWriter they are given:
' a DXF group code, then its value. For every entity they read the same form state. The Op2D
' checkbox decides the Z values, prec_dec sets the number of decimals passed to MyOutFormat, and
' DxfHandleHEX supplies the handle. Each line goes on a layer named "SYMB_" plus the name of the
' point's own layer. Applicamessaggi is separate from the drawing code and only fills control
' texts from numbered messages.
Imports System.IO
Imports CubeDoc.Types

Partial Public Class frm_dxf
    Inherits System.Windows.Forms.Form

#Region "Routine per la costruzione del DXF"


#Region "Simboli"

    ''' <summary>
    ''' Draws two triangles with the same centre. The outer vertices lie DimSimb/2 from Pos and the
    ''' inner ones DimSimb/4. Each triangle is three separate LINE entities, so six in all. Vertices
    ''' use Sin for X and Cos for Y, with RotSimb in radians. At RotSimb 0 the first vertex is
    ''' straight above Pos, and larger angles turn clockwise. Example: Pos (100,200), DimSimb 2,
    ''' RotSimb 0 gives outer vertices (100,201), (100.866,199.5) and (99.134,199.5).
    ''' </summary>
    Private Sub SimboloTriangoloDoppio(ByVal MyFile As StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)

        Dim lay As Layer
        ' Looks up the point's layer by index only for its name, which becomes the suffix of the
        ' symbol layer written in group 8.
        lay = getActiveDocument().GetLayers().LayerByIndex(Punto.Layer)

        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        'NUMERAZIONE ENTITA'
        MyFile.WriteLine("5")
        ' Called once for each entity, so every LINE gets its own value from DxfHandleHEX rather
        ' than sharing one.
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        'LAYER
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & lay.Nome)
        ' Group 6 gives the linetype by name; each symbol line in this file writes the same one.
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        ' A colour of -1 means no explicit colour. Group 62 is then left out, so the entity takes
        ' the colour of its layer.
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        ' Start of the first outer side: the vertex at angle RotSimb. Its X is offset by Sin and
        ' its Y by Cos of the angle.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.Y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        ' When Op2D is checked every Z is written as 0. Otherwise the whole symbol lies flat at
        ' the point's elevation Pos.Z.
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        ' End of the first side: the vertex 2π/3 (120°) further clockwise.
        MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + (2 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.Y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + (2 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
        End If

        ' Second outer side runs from the 120° vertex to the 240° vertex, so consecutive lines
        ' share their endpoints exactly.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        'NUMERAZIONE ENTITA'
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        'LAYER
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + (2 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.Y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + (2 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + (4 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.Y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + (4 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
        End If


        ' Third outer side runs from the 240° vertex back to the RotSimb vertex, closing the
        ' outline.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        'NUMERAZIONE ENTITA'
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        'LAYER
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + (4 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.Y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + (4 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.Y + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
        End If


        'SECONDO TRIANGOLO
        MyFile.WriteLine("0")
        ' Inner triangle: the same three angles at half the radius, so it keeps the orientation of
        ' the outer one. With the example above, its first vertex is (100,200.5).
        MyFile.WriteLine("LINE")
        'NUMERAZIONE ENTITA'
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        'LAYER
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.Y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb + (2 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.Y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb + (2 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
        End If

        ' Second inner side, from the 120° vertex to the 240° vertex at radius DimSimb/4.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        'NUMERAZIONE ENTITA'
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        'LAYER
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb + (2 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.Y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb + (2 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb + (4 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.Y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb + (4 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
        End If


        ' Third inner side, ending on the first inner vertex to close the smaller triangle.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LINE")
        'NUMERAZIONE ENTITA'
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX())
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        'LAYER
        MyFile.WriteLine("8")
        MyFile.WriteLine("SYMB_" & lay.Nome)
        MyFile.WriteLine("6")
        MyFile.WriteLine("STXCUBE0")
        If Punto.ColoreSimb <> -1 Then
            MyFile.WriteLine("62")
            MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
        End If
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLine")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb + (4 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.Y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb + (4 * Math.PI / 3)), prec_dec, 0))
        MyFile.WriteLine("30")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
        End If
        MyFile.WriteLine("11")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("21")
        MyFile.WriteLine(MyOutFormat(Punto.Pos.Y + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb), prec_dec, 0))
        MyFile.WriteLine("31")
        If Op2D.Checked = True Then
            MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        Else
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
        End If

    End Sub


    ''' <summary>
    ''' Draws a user-defined symbol from the unit coordinates in VertSimb. Each entry is rotated by
    ''' RotSimb, scaled by DimSimb and moved to Pos. Consecutive pairs of entries form separate LINE
    ''' entities, not a connected polyline.
    ''' </summary>
    Private Sub SimboloPersonalizzato(ByVal MyFile As StreamWriter, ByVal Punto As CubeDoc.CubePuntoTopo)

        Dim i As Short
        Dim lay As Layer

        lay = getActiveDocument().GetLayers().LayerByIndex(Punto.Layer)
        ' The loop pairs entries (1,2), (3,4) and so on, so index 0 is never read. An odd upper
        ' bound leaves the last entry unused: with upper bound 5, only pairs (1,2) and (3,4) are
        ' drawn. An upper bound below 2 writes nothing.
        For i = 2 To Punto.VertSimb.GetUpperBound(0) Step 2

            MyFile.WriteLine("0")
            MyFile.WriteLine("LINE")
            'NUMERAZIONE ENTITA'
            MyFile.WriteLine("5")
            MyFile.WriteLine(DxfHandleHEX())
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbEntity")
            'LAYER
            MyFile.WriteLine("8")
            ' The layer rule and colour rule here match the triangle symbol, so both kinds of
            ' symbol share the "SYMB_" layers.
            MyFile.WriteLine("SYMB_" & lay.Nome)
            MyFile.WriteLine("6")
            MyFile.WriteLine("STXCUBE0")
            If Punto.ColoreSimb <> -1 Then
                MyFile.WriteLine("62")
                MyFile.WriteLine(Punto.ColoreSimb.ToString.Trim)
            End If
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbLine")
            MyFile.WriteLine("10")
            ' Start point. X = Pos.X + DimSimb*(vx*Cos r + vy*Sin r) and Y = Pos.Y +
            ' DimSimb*(-vx*Sin r + vy*Cos r), a clockwise turn for positive r. Example: vertex
            ' (1,0), r = π/2, DimSimb 2 lands at (Pos.X, Pos.Y-2).
            MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.VertSimb((i - 1)).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb _
            + Punto.VertSimb((i - 1)).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb, prec_dec, 0))
            MyFile.WriteLine("20")
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Y - Punto.VertSimb((i - 1)).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb _
            + Punto.VertSimb((i - 1)).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb, prec_dec, 0))
            MyFile.WriteLine("30")
            ' Z follows the same Op2D rule as the triangle symbol, so both ends of every segment
            ' share one elevation.
            If Op2D.Checked = True Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
            End If
            MyFile.WriteLine("11")
            ' End point uses the same transform on entry i, so each segment keeps the shape's
            ' proportions at any rotation.
            MyFile.WriteLine(MyOutFormat(Punto.Pos.X + Punto.VertSimb(i).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb _
            + Punto.VertSimb(i).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb, prec_dec, 0))
            MyFile.WriteLine("21")
            MyFile.WriteLine(MyOutFormat(Punto.Pos.Y - Punto.VertSimb(i).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb _
            + Punto.VertSimb(i).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb, prec_dec, 0))
            MyFile.WriteLine("31")
            If Op2D.Checked = True Then
                MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
            Else
                MyFile.WriteLine(MyOutFormat(Punto.Pos.Z, prec_dec, 0))
            End If


        Next

    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Fills the form title, the buttons, group boxes, labels and option captions with messages
    ''' fetched by number. The on-screen text therefore comes from MsgLoader, not from the designer
    ''' values.
    ''' </summary>
    Private Sub Applicamessaggi()

        Me.btn_dxf.Text = MsgLoader.GetMsg(11919)
        Me.btn_close.Text = MsgLoader.GetMsg(11920)
        Me.GroupBox1.Text = MsgLoader.GetMsg(11921)
        Me.Label2.Text = MsgLoader.GetMsg(11922)
        Me.GroupBox2.Text = MsgLoader.GetMsg(11923)
        Me.GroupBox3.Text = MsgLoader.GetMsg(11924)
        Me.Op_QuotaSep.Text = MsgLoader.GetMsg(11925)
        Me.op_NomeSep.Text = MsgLoader.GetMsg(11926)
        Me.op_point.Text = MsgLoader.GetMsg(11927)
        Me.OpAttEtichetta.Text = MsgLoader.GetMsg(11928)
        Me.op_layer.Text = MsgLoader.GetMsg(11929)
        Me.op_coordy.Text = MsgLoader.GetMsg(11930)
        Me.op_coordx.Text = MsgLoader.GetMsg(11931)
        Me.op_quota.Text = MsgLoader.GetMsg(11932)
        Me.op_code.Text = MsgLoader.GetMsg(11933)
        Me.op_descriz.Text = MsgLoader.GetMsg(11934)
        Me.op_nome.Text = MsgLoader.GetMsg(11935)
        Me.op_lay_dist.Text = MsgLoader.GetMsg(11936)
        Me.op_ptitopo.Text = MsgLoader.GetMsg(11937)
        Me.op_campiture.Text = MsgLoader.GetMsg(11938)
        Me.op_raster.Text = MsgLoader.GetMsg(11945)

        Me.Label1.Text = MsgLoader.GetMsg(11939)
        ' Joins two messages with a line break, so the Op2D caption shows on two lines.
        Me.Op2D.Text = MsgLoader.GetMsg(11940) & vbCrLf & MsgLoader.GetMsg(11941)
        Me.GroupBox4.Text = MsgLoader.GetMsg(11942)
        Me.Op_DescrizSep.Text = MsgLoader.GetMsg(11943)

        ' The form's own title bar text is set last, from its own message number.
        Me.Text = MsgLoader.GetMsg(11944)

    End Sub


End Class
