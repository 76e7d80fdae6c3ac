' Draws the end markers of dimension lines and works out box geometry for the plan view.
' DisegnaTerminazioniQuotatura picks a marker style from TipoLin and draws it at both ends of an
' entity, Vertex(1) and Vertex(2), sized by Vertex(0).z. It converts real coordinates to screen
' pixels through RealToScreenX and RealToScreenY and draws into the Graphics it is given.
' RettangoloTesto fills four rotated corner points of a text entity's box in real coordinates.
' RettangoloPoli reduces an array of screen points to an integer bounding Rectangle.
Imports CubeDoc.Types
Imports ArchPunti
Partial Public Class GrafPianta
    ''' <summary>
    ''' One Alpha, taken from the vector running from Vertex(1) to Vertex(2), orients every style.
    ''' Each offset adds the marker length times Sin to X and the same length times Cos to Y, so the
    ''' arrow sides open from Alpha by the same fixed angle on either side. Filled styles use
    ''' BrushGen and outlined styles use Penna. A TipoLin outside 1 to 6 draws nothing.
    ''' </summary>
    Private Sub DisegnaTerminazioniQuotatura(EntCAD As Disegno, BrushGen As SolidBrush, Penna As Pen, BufferGraphic As Graphics)
        Dim ArrayPoint() As Point, DifX As Double, DifY As Double, Alpha As Double, Math2 As New ThpCAD
        Select Case EntCAD.TipoLin
            Case 1 'Freccia Aperta
                ReDim ArrayPoint(2)
                ArrayPoint(0).X = RealToScreenX(EntCAD.Vertex(1).x)
                ArrayPoint(0).Y = RealToScreenY(EntCAD.Vertex(1).y)
                DifX = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
                DifY = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
                ' Alpha points from the first end toward the second, so the side points sit back
                ' along the line from Vertex(1), and the tip stays on the end point.
                Math2.Azimut(DifX, DifY, Alpha)
                ArrayPoint(1).X = RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Math.Sin(Alpha - 0.26166701316833496))
                ArrayPoint(1).Y = RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Math.Cos(Alpha - 0.26166701316833496))
                ArrayPoint(2).X = RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Math.Sin(Alpha + 0.26166701316833496))
                ArrayPoint(2).Y = RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Math.Cos(Alpha + 0.26166701316833496))
                BufferGraphic.FillPolygon(BrushGen, ArrayPoint)
                ' Adding π turns the second arrow's sides back toward Vertex(1). The wrap keeps
                ' Alpha at or below 2π: for example, 5.5 + π ≈ 8.64 becomes about 2.36.
                Alpha += Math.PI
                If Alpha > 2 * Math.PI Then Alpha -= 2 * Math.PI
                ArrayPoint(0).X = RealToScreenX(EntCAD.Vertex(2).x)
                ArrayPoint(0).Y = RealToScreenY(EntCAD.Vertex(2).y)
                ArrayPoint(1).X = RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Math.Sin(Alpha + 0.26166701316833496))
                ArrayPoint(1).Y = RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Math.Cos(Alpha + 0.26166701316833496))
                ArrayPoint(2).X = RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Math.Sin(Alpha - 0.26166701316833496))
                ArrayPoint(2).Y = RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Math.Cos(Alpha - 0.26166701316833496))
                BufferGraphic.FillPolygon(BrushGen, ArrayPoint)
            Case 2 'Cerchio
                ' The corner is shifted by half the diameter Vertex(0).z in real units before
                ' conversion. The width and height are that diameter times FattScreen, which turns
                ' a real length into pixels.
                BufferGraphic.FillEllipse(BrushGen, RealToScreenX(EntCAD.Vertex(1).x - (EntCAD.Vertex(0).z / 2)), RealToScreenY(EntCAD.Vertex(1).y + (EntCAD.Vertex(0).z / 2)), Convert.ToSingle(EntCAD.Vertex(0).z * FattScreen), Convert.ToSingle(EntCAD.Vertex(0).z * FattScreen))
                BufferGraphic.FillEllipse(BrushGen, RealToScreenX(EntCAD.Vertex(2).x - (EntCAD.Vertex(0).z / 2)), RealToScreenY(EntCAD.Vertex(2).y + (EntCAD.Vertex(0).z / 2)), Convert.ToSingle(EntCAD.Vertex(0).z * FattScreen), Convert.ToSingle(EntCAD.Vertex(0).z * FattScreen))
            Case 3 'Freccia Chiusa
                ReDim ArrayPoint(2)
                ArrayPoint(0).X = RealToScreenX(EntCAD.Vertex(1).x)
                ArrayPoint(0).Y = RealToScreenY(EntCAD.Vertex(1).y)
                DifX = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
                DifY = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
                Math2.Azimut(DifX, DifY, Alpha)
                ArrayPoint(1).X = RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Math.Sin(Alpha - 0.26166701316833496))
                ArrayPoint(1).Y = RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Math.Cos(Alpha - 0.26166701316833496))
                ArrayPoint(2).X = RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Math.Sin(Alpha + 0.26166701316833496))
                ArrayPoint(2).Y = RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Math.Cos(Alpha + 0.26166701316833496))
                ' Same triangle as style 1, but only its outline is drawn with Penna.
                BufferGraphic.DrawPolygon(Penna, ArrayPoint)
                Alpha += Math.PI
                If Alpha > 2 * Math.PI Then Alpha -= 2 * Math.PI
                ArrayPoint(0).X = RealToScreenX(EntCAD.Vertex(2).x)
                ArrayPoint(0).Y = RealToScreenY(EntCAD.Vertex(2).y)
                ArrayPoint(1).X = RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Math.Sin(Alpha + 0.26166701316833496))
                ArrayPoint(1).Y = RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Math.Cos(Alpha + 0.26166701316833496))
                ArrayPoint(2).X = RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Math.Sin(Alpha - 0.26166701316833496))
                ArrayPoint(2).Y = RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Math.Cos(Alpha - 0.26166701316833496))
                BufferGraphic.DrawPolygon(Penna, ArrayPoint)
            Case 4 'Circoletto
                ' Outline version of style 2, with the same bounding-box calculation.
                BufferGraphic.DrawEllipse(Penna, RealToScreenX(EntCAD.Vertex(1).x - (EntCAD.Vertex(0).z / 2)), RealToScreenY(EntCAD.Vertex(1).y + (EntCAD.Vertex(0).z / 2)), Convert.ToSingle(EntCAD.Vertex(0).z * FattScreen), Convert.ToSingle(EntCAD.Vertex(0).z * FattScreen))
                BufferGraphic.DrawEllipse(Penna, RealToScreenX(EntCAD.Vertex(2).x - (EntCAD.Vertex(0).z / 2)), RealToScreenY(EntCAD.Vertex(2).y + (EntCAD.Vertex(0).z / 2)), Convert.ToSingle(EntCAD.Vertex(0).z * FattScreen), Convert.ToSingle(EntCAD.Vertex(0).z * FattScreen))
            Case 5 'Freccia Semiaperta
                ReDim ArrayPoint(2)
                ArrayPoint(0).X = RealToScreenX(EntCAD.Vertex(1).x)
                ArrayPoint(0).Y = RealToScreenY(EntCAD.Vertex(1).y)
                DifX = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
                DifY = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
                Math2.Azimut(DifX, DifY, Alpha)
                ArrayPoint(1).X = RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Math.Sin(Alpha - 0.26166701316833496))
                ArrayPoint(1).Y = RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Math.Cos(Alpha - 0.26166701316833496))
                ArrayPoint(2).X = RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Math.Sin(Alpha + 0.26166701316833496))
                ArrayPoint(2).Y = RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Math.Cos(Alpha + 0.26166701316833496))
                ' Only the two sides from the tip are drawn, so the base of the triangle stays
                ' open.
                BufferGraphic.DrawLine(Penna, ArrayPoint(0), ArrayPoint(1))
                BufferGraphic.DrawLine(Penna, ArrayPoint(0), ArrayPoint(2))
                Alpha += Math.PI
                If Alpha > 2 * Math.PI Then Alpha -= 2 * Math.PI
                ArrayPoint(0).X = RealToScreenX(EntCAD.Vertex(2).x)
                ArrayPoint(0).Y = RealToScreenY(EntCAD.Vertex(2).y)
                ArrayPoint(1).X = RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Math.Sin(Alpha + 0.26166701316833496))
                ArrayPoint(1).Y = RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Math.Cos(Alpha + 0.26166701316833496))
                ArrayPoint(2).X = RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Math.Sin(Alpha - 0.26166701316833496))
                ArrayPoint(2).Y = RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Math.Cos(Alpha - 0.26166701316833496))
                BufferGraphic.DrawLine(Penna, ArrayPoint(0), ArrayPoint(1))
                BufferGraphic.DrawLine(Penna, ArrayPoint(0), ArrayPoint(2))
            Case 6 'Tratto Obliquo
                ReDim ArrayPoint(1)
                DifX = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
                DifY = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
                Math2.Azimut(DifX, DifY, Alpha)
                ' Each tick is a segment of total length Vertex(0).z, centred on its end point and
                ' turned π/4 from Alpha. Both ends use the same Alpha, so the two ticks are
                ' parallel. Example with Alpha 0 and size 2: the offset is (sin(−π/4), cos(−π/4))
                ' ≈ (−0.71, 0.71), so the tick runs from about (x−0.71, y+0.71) to (x+0.71,
                ' y−0.71).
                ArrayPoint(0).X = RealToScreenX(EntCAD.Vertex(1).x + (EntCAD.Vertex(0).z / 2) * Math.Sin(Alpha - Math.PI / 4))
                ArrayPoint(0).Y = RealToScreenY(EntCAD.Vertex(1).y + (EntCAD.Vertex(0).z / 2) * Math.Cos(Alpha - Math.PI / 4))
                ArrayPoint(1).X = RealToScreenX(EntCAD.Vertex(1).x - (EntCAD.Vertex(0).z / 2) * Math.Sin(Alpha - Math.PI / 4))
                ArrayPoint(1).Y = RealToScreenY(EntCAD.Vertex(1).y - (EntCAD.Vertex(0).z / 2) * Math.Cos(Alpha - Math.PI / 4))
                BufferGraphic.DrawLine(Penna, ArrayPoint(0), ArrayPoint(1))
                ArrayPoint(0).X = RealToScreenX(EntCAD.Vertex(2).x + (EntCAD.Vertex(0).z / 2) * Math.Sin(Alpha - Math.PI / 4))
                ArrayPoint(0).Y = RealToScreenY(EntCAD.Vertex(2).y + (EntCAD.Vertex(0).z / 2) * Math.Cos(Alpha - Math.PI / 4))
                ArrayPoint(1).X = RealToScreenX(EntCAD.Vertex(2).x - (EntCAD.Vertex(0).z / 2) * Math.Sin(Alpha - Math.PI / 4))
                ArrayPoint(1).Y = RealToScreenY(EntCAD.Vertex(2).y - (EntCAD.Vertex(0).z / 2) * Math.Cos(Alpha - Math.PI / 4))
                BufferGraphic.DrawLine(Penna, ArrayPoint(0), ArrayPoint(1))
        End Select
    End Sub
    ''' <summary>
    ''' Writes only VertRett(1) to VertRett(4), so the caller's array needs an upper bound of at
    ''' least 4. Index 0 is never touched, and for any other Tipo the whole array is left unchanged.
    ''' Corners 1 and 2 lie along the rotation direction, and 3 and 4 are shifted across it by the
    ''' width, giving the order 1-2-3-4 around the box.
    ''' </summary>
    Private Sub RettangoloTesto(EntCad As Disegno, ByRef VertRett() As co2d)
        ' For plain text, Vertex(1) is the reference point, Vertex(2).y the angle, Vertex(0).y the
        ' extent along it and Vertex(0).x the extent across it. The box reaches 0.25 of
        ' Vertex(0).y behind the reference point and 0.7 ahead of it. Example with angle 0,
        ' reference (10,20), Vertex(0).x 30 and Vertex(0).y 4: the corners are (10,19), (10,22.8),
        ' (40,22.8) and (40,19).
        If EntCad.Tipo = EnTE.EnTeT Then 'testo
            VertRett(1).x = EntCad.Vertex(1).x - ((EntCad.Vertex(0).y * 0.25) * Math.Sin(EntCad.Vertex(2).y))
            VertRett(1).y = EntCad.Vertex(1).y - ((EntCad.Vertex(0).y * 0.25) * Math.Cos(EntCad.Vertex(2).y))
            VertRett(2).x = EntCad.Vertex(1).x + ((EntCad.Vertex(0).y * 0.7) * Math.Sin(EntCad.Vertex(2).y))
            VertRett(2).y = EntCad.Vertex(1).y + ((EntCad.Vertex(0).y * 0.7) * Math.Cos(EntCad.Vertex(2).y))
            VertRett(3).x = VertRett(2).x + (EntCad.Vertex(0).x * Math.Sin(EntCad.Vertex(2).y + Math.PI / 2))
            VertRett(3).y = VertRett(2).y + (EntCad.Vertex(0).x * Math.Cos(EntCad.Vertex(2).y + Math.PI / 2))
            VertRett(4).x = VertRett(1).x + (EntCad.Vertex(0).x * Math.Sin(EntCad.Vertex(2).y + Math.PI / 2))
            VertRett(4).y = VertRett(1).y + (EntCad.Vertex(0).x * Math.Cos(EntCad.Vertex(2).y + Math.PI / 2))
        ElseIf EntCad.Tipo = EnTE.EnStT Then
            VertRett(1).x = EntCad.Vertex(9).x - (EntCad.Vertex(12).y * Math.Sin(EntCad.Vertex(11).x))
            VertRett(1).y = EntCad.Vertex(9).y - (EntCad.Vertex(12).y * Math.Cos(EntCad.Vertex(11).x))
            VertRett(2).x = EntCad.Vertex(9).x
            VertRett(2).y = EntCad.Vertex(9).y
            VertRett(3).x = VertRett(2).x + (EntCad.Vertex(12).x * Math.Sin(EntCad.Vertex(11).x + Math.PI / 2))
            VertRett(3).y = VertRett(2).y + (EntCad.Vertex(12).x * Math.Cos(EntCad.Vertex(11).x + Math.PI / 2))
            VertRett(4).x = VertRett(1).x + (EntCad.Vertex(12).x * Math.Sin(EntCad.Vertex(11).x + Math.PI / 2))
            VertRett(4).y = VertRett(1).y + (EntCad.Vertex(12).x * Math.Cos(EntCad.Vertex(11).x + Math.PI / 2))
        End If
    End Sub
    ''' <summary>
    ''' Returns the axis-aligned bounds of the points. The array must hold at least one element,
    ''' because index 0 seeds the minimum and maximum values.
    ''' </summary>
    Private Function RettangoloPoli(ArrayPoint() As PointF) As Rectangle
        Dim i As Integer, MinX As Single, MaxX As Single, MinY As Single, MaxY As Single
        Dim RectPoli As Rectangle
        MinX = ArrayPoint(0).X
        MaxX = ArrayPoint(0).X
        MinY = ArrayPoint(0).Y
        MaxY = ArrayPoint(0).Y
        For i = 1 To ArrayPoint.GetUpperBound(0)
            If ArrayPoint(i).X < MinX Then MinX = ArrayPoint(i).X
            If ArrayPoint(i).X > MaxX Then MaxX = ArrayPoint(i).X
            If ArrayPoint(i).Y < MinY Then MinY = ArrayPoint(i).Y
            If ArrayPoint(i).Y > MaxY Then MaxY = ArrayPoint(i).Y
        Next
        ' Rectangle fields are Integer, so each Single is rounded when assigned. Width and Height
        ' are rounded from the Single differences, not from the rounded corners. For example,
        ' points (2.4,5) and (7.6,5) give X 2, Width 5 and Height 0.
        RectPoli.X = MinX
        RectPoli.Y = MinY
        RectPoli.Width = MaxX - MinX
        RectPoli.Height = MaxY - MinY
        ' A zero extent, as for a horizontal or vertical line or a single point, is widened to 1
        ' so the rectangle is never empty. In the example above, Height becomes 1.
        If RectPoli.Width = 0 Then RectPoli.Width = 1
        If RectPoli.Height = 0 Then RectPoli.Height = 1
        Return RectPoli
    End Function

End Class
