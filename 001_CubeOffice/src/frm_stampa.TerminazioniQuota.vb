' Draws end markers at the two endpoints, Vertex(1) and Vertex(2), of a Disegno entity onto a
' print page, with TipoLin choosing the marker shape. Marker size comes from Vertex(0).z in
' drawing units. Each world point becomes a page point through RealToPrinterX and RealToPrinterY
' against Orig, and circle diameters are scaled with ScalaStampa and FattUniMis, which the form
' shares with its other printing code. The direction from Vertex(1) to Vertex(2) comes from
' fCAD.Azimut and orients the arrowheads and ticks.
Imports CubeDoc.Types
Imports CubeDoc
Imports System.Math
Partial Public Class frm_stampa
    Inherits Form

    ''' <summary>
    ''' Must run inside a PrintPage handler, because it draws straight onto e.Graphics. BrushGen is
    ''' used only by the filled shapes (cases 1 and 2), and Penna by the outlined and stroked ones
    ''' (cases 3 to 6).
    ''' </summary>
    Private Sub StampaTerminazioniQuotatura(ByVal EntCAD As Disegno, ByVal BrushGen As SolidBrush, ByVal Penna As Pen, ByVal Orig As PointF, ByVal e As Printing.PrintPageEventArgs, fCAD As ThpCAD)
        Dim deltaX, deltaY, az As Double
        ' Only values 1 to 6 draw anything. Any other TipoLin matches no case, so the entity gets
        ' no end markers.
        Select Case EntCAD.TipoLin
            Case 1
                ' Case 1 draws solid arrowheads. Each one is a triangle with its tip on the
                ' endpoint, and the same three-point array is refilled for the second end.
                Dim D(2) As PointF
                D(0).X = RealToPrinterX(EntCAD.Vertex(1).x, Orig.X)
                D(0).Y = RealToPrinterY(EntCAD.Vertex(1).y, Orig.Y)
                deltaX = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
                deltaY = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
                ' az is filled in by fCAD.Azimut. The offsets below pair Sin with X and Cos with
                ' Y, so az is read as an angle measured from the +Y axis.
                fCAD.Azimut(deltaX, deltaY, az)
                ' The two wing points lie a distance Vertex(0).z from Vertex(1), one at each side
                ' of the direction toward Vertex(2) by the same fixed angle. The triangle
                ' therefore opens toward the other end, and its tip points outward.
                D(1).X = RealToPrinterX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Sin(az - 0.26166701316833496), Orig.X)
                D(1).Y = RealToPrinterY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Cos(az - 0.26166701316833496), Orig.Y)
                D(2).X = RealToPrinterX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Sin(az + 0.26166701316833496), Orig.X)
                D(2).Y = RealToPrinterY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Cos(az + 0.26166701316833496), Orig.Y)
                e.Graphics.FillPolygon(BrushGen, D)
                ' Turning az by PI aims the second arrowhead back toward Vertex(1), so both tips
                ' point away from the line's middle.
                az = az + PI
                ' One subtraction keeps az within 0 to 2*PI when az started in that range. For
                ' example, az = 4 gives 7.14, which drops to about 0.86. Sin and Cos give the same
                ' points either way.
                If az > 2 * PI Then az = az - 2 * PI
                D(0).X = RealToPrinterX(EntCAD.Vertex(2).x, Orig.X)
                D(0).Y = RealToPrinterY(EntCAD.Vertex(2).y, Orig.Y)
                D(1).X = RealToPrinterX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Sin(az + 0.26166701316833496), Orig.X)
                D(1).Y = RealToPrinterY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Cos(az + 0.26166701316833496), Orig.Y)
                D(2).X = RealToPrinterX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Sin(az - 0.26166701316833496), Orig.X)
                D(2).Y = RealToPrinterY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Cos(az - 0.26166701316833496), Orig.Y)
                e.Graphics.FillPolygon(BrushGen, D)
            Case 2
                ' Case 2 draws a filled dot at each endpoint. The bounding box starts half of
                ' Vertex(0).z off the vertex on each axis, and its width and height are
                ' Vertex(0).z divided by ScalaStampa and multiplied by FattUniMis. For example, z
                ' = 2, ScalaStampa = 100 and FattUniMis = 1000 give a 20-unit box.
                e.Graphics.FillEllipse(BrushGen, RealToPrinterX(EntCAD.Vertex(1).x - EntCAD.Vertex(0).z / 2, Orig.X), RealToPrinterY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z / 2, Orig.Y), Convert.ToSingle(EntCAD.Vertex(0).z / ScalaStampa * FattUniMis), Convert.ToSingle(EntCAD.Vertex(0).z / ScalaStampa * FattUniMis))
                e.Graphics.FillEllipse(BrushGen, RealToPrinterX(EntCAD.Vertex(2).x - EntCAD.Vertex(0).z / 2, Orig.X), RealToPrinterY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z / 2, Orig.Y), Convert.ToSingle(EntCAD.Vertex(0).z / ScalaStampa * FattUniMis), Convert.ToSingle(EntCAD.Vertex(0).z / ScalaStampa * FattUniMis))
            ' Case 3 uses the same triangle geometry as case 1, but outlines it with Penna instead
            ' of filling it.
            Case 3
                Dim D(2) As PointF
                D(0).X = RealToPrinterX(EntCAD.Vertex(1).x, Orig.X)
                D(0).Y = RealToPrinterY(EntCAD.Vertex(1).y, Orig.Y)
                deltaX = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
                deltaY = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
                fCAD.Azimut(deltaX, deltaY, az)
                D(1).X = RealToPrinterX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Sin(az - 0.26166701316833496), Orig.X)
                D(1).Y = RealToPrinterY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Cos(az - 0.26166701316833496), Orig.Y)
                D(2).X = RealToPrinterX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Sin(az + 0.26166701316833496), Orig.X)
                D(2).Y = RealToPrinterY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Cos(az + 0.26166701316833496), Orig.Y)
                e.Graphics.DrawPolygon(Penna, D)
                az = az + PI
                If az > 2 * PI Then az = az - 2 * PI
                D(0).X = RealToPrinterX(EntCAD.Vertex(2).x, Orig.X)
                D(0).Y = RealToPrinterY(EntCAD.Vertex(2).y, Orig.Y)
                D(1).X = RealToPrinterX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Sin(az + 0.26166701316833496), Orig.X)
                D(1).Y = RealToPrinterY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Cos(az + 0.26166701316833496), Orig.Y)
                D(2).X = RealToPrinterX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Sin(az - 0.26166701316833496), Orig.X)
                D(2).Y = RealToPrinterY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Cos(az - 0.26166701316833496), Orig.Y)
                e.Graphics.DrawPolygon(Penna, D)
            ' Case 4 uses the same box as case 2, but draws only the circle outline.
            Case 4
                e.Graphics.DrawEllipse(Penna, RealToPrinterX(EntCAD.Vertex(1).x - EntCAD.Vertex(0).z / 2, Orig.X), RealToPrinterY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z / 2, Orig.Y), Convert.ToSingle(EntCAD.Vertex(0).z / ScalaStampa * FattUniMis), Convert.ToSingle(EntCAD.Vertex(0).z / ScalaStampa * FattUniMis))
                e.Graphics.DrawEllipse(Penna, RealToPrinterX(EntCAD.Vertex(2).x - EntCAD.Vertex(0).z / 2, Orig.X), RealToPrinterY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z / 2, Orig.Y), Convert.ToSingle(EntCAD.Vertex(0).z / ScalaStampa * FattUniMis), Convert.ToSingle(EntCAD.Vertex(0).z / ScalaStampa * FattUniMis))
            ' Case 5 computes the same three points as case 1, but strokes only the two wings from
            ' the tip. This leaves an open arrowhead with no base line.
            Case 5
                Dim D(2) As PointF
                D(0).X = RealToPrinterX(EntCAD.Vertex(1).x, Orig.X)
                D(0).Y = RealToPrinterY(EntCAD.Vertex(1).y, Orig.Y)
                deltaX = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
                deltaY = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
                fCAD.Azimut(deltaX, deltaY, az)
                D(1).X = RealToPrinterX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Sin(az - 0.26166701316833496), Orig.X)
                D(1).Y = RealToPrinterY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Cos(az - 0.26166701316833496), Orig.Y)
                D(2).X = RealToPrinterX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Sin(az + 0.26166701316833496), Orig.X)
                D(2).Y = RealToPrinterY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Cos(az + 0.26166701316833496), Orig.Y)
                e.Graphics.DrawLine(Penna, D(0), D(1))
                e.Graphics.DrawLine(Penna, D(0), D(2))
                az = az + PI
                If az > 2 * PI Then az = az - 2 * PI
                D(0).X = RealToPrinterX(EntCAD.Vertex(2).x, Orig.X)
                D(0).Y = RealToPrinterY(EntCAD.Vertex(2).y, Orig.Y)
                D(1).X = RealToPrinterX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Sin(az + 0.26166701316833496), Orig.X)
                D(1).Y = RealToPrinterY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Cos(az + 0.26166701316833496), Orig.Y)
                D(2).X = RealToPrinterX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Sin(az - 0.26166701316833496), Orig.X)
                D(2).Y = RealToPrinterY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Cos(az - 0.26166701316833496), Orig.Y)
                e.Graphics.DrawLine(Penna, D(0), D(1))
                e.Graphics.DrawLine(Penna, D(0), D(2))
            ' Case 6 draws a straight tick through each endpoint, turned by PI/4 from the line
            ' direction.
            Case 6
                Dim p(1) As PointF
                deltaX = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
                deltaY = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
                fCAD.Azimut(deltaX, deltaY, az)
                ' The tick runs Vertex(0).z / 2 to each side of Vertex(1), so its total length is
                ' Vertex(0).z. For example, z = 4 gives a 4-unit stroke centred on the vertex.
                p(0).X = RealToPrinterX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z / 2 * Sin(az - PI / 4), Orig.X)
                p(0).Y = RealToPrinterY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z / 2 * Cos(az - PI / 4), Orig.Y)
                p(1).X = RealToPrinterX(EntCAD.Vertex(1).x - EntCAD.Vertex(0).z / 2 * Sin(az - PI / 4), Orig.X)
                p(1).Y = RealToPrinterY(EntCAD.Vertex(1).y - EntCAD.Vertex(0).z / 2 * Cos(az - PI / 4), Orig.Y)
                e.Graphics.DrawLine(Penna, p(0), p(1))
                ' The second tick reuses az without adding PI. Both ticks are therefore parallel
                ' and lean the same way.
                p(0).X = RealToPrinterX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z / 2 * Sin(az - PI / 4), Orig.X)
                p(0).Y = RealToPrinterY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z / 2 * Cos(az - PI / 4), Orig.Y)
                p(1).X = RealToPrinterX(EntCAD.Vertex(2).x - EntCAD.Vertex(0).z / 2 * Sin(az - PI / 4), Orig.X)
                p(1).Y = RealToPrinterY(EntCAD.Vertex(2).y - EntCAD.Vertex(0).z / 2 * Cos(az - PI / 4), Orig.Y)
                e.Graphics.DrawLine(Penna, p(0), p(1))
        End Select
    End Sub

End Class
