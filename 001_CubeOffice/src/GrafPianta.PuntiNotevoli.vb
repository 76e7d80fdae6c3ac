' Draws highlight markers on a caller-supplied Graphics buffer for the plan view, converting world
' coordinates with RealToScreenX and RealToScreenY. EvidenziaPuntiNotevoliTopo fetches one
' CubePuntoTopo by index from the active document and tests up to three candidate positions
' against the cursor through SiPuntoSel. It fills a red 10-pixel square on the first hit and
' returns at once. PuntiNotevoliEnt fetches one drawing entity by index and, chosen by its Tipo
' code, marks its notable points with 8-pixel squares, 10-pixel circles at segment midpoints and
' triangular end arrows. Both methods create their own brush and pen and dispose them before
' returning.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class GrafPianta

    ''' <summary>
    ''' Sottoprogramma di disegno del simbolo del punto sotto il cursore
    ''' </summary>
    Public Sub EvidenziaPuntiNotevoliTopo(ByVal idSel As Integer, ByVal cdsx As Single, ByVal cdsy As Single, ByVal BufferGr As Graphics, ByVal PtModoRil As Boolean)
        ' The document is fetched on every call, so the markers reflect whichever document
        ' getActiveDocument returns at that moment; the value returned by GetLayers is not used in
        ' this method.
        Dim Dc As CubeDocument = getActiveDocument()
        Dc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = Dc.GetPuntiTopo()
        ' One brush serves all three candidates. Each of the four exit paths disposes it exactly
        ' once, so any new exit added here must dispose it too.
        Dim MyBrushRed As New SolidBrush(Color.FromArgb(255, 250, 0, 0))

        Dim cds_x As Single
        Dim cds_y As Single

        ' dim_s, read from the dim_sa setting, is passed unchanged as the last argument of every
        ' SiPuntoSel test, so that one setting governs the hit test for all three candidates.
        Dim dim_s As Short = My.Settings.dim_sa
        Dim myPt As CubeDoc.CubePuntoTopo
        Dim PtSimb As Boolean

        ' idSel goes to PointByIndex without any range check in this method, so the caller must
        ' supply a valid index.
        myPt = PuntiTopo.PointByIndex(idSel)
        ' Candidates are tried in a fixed priority: the point itself, then its offset position,
        ' then the symbol corner. Each hit draws and exits, so at most one square is drawn per
        ' call even when several candidates lie under the cursor.
        PtSimb = SiPuntoSel(myPt.Pos.x, myPt.Pos.y, cdsx, cdsy, dim_s)
        If PtSimb = True Then
            ' Subtracting 5 pixels from both screen coordinates centers the 10×10 square on the
            ' point. For example, a point at screen (200, 150) gives a square spanning 195–205 by
            ' 145–155.
            cds_x = RealToScreenX(myPt.Pos.x) - 5
            cds_y = RealToScreenY(myPt.Pos.y) - 5
            BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 10, 10)
            MyBrushRed.Dispose()
            Exit Sub
        End If
        ' When PtModoRil is True, the offset candidate is skipped entirely and control falls
        ' through to the symbol test.
        If PtModoRil = False Then
            ' The offset position is Pos shifted by OffsetX and OffsetY in world units, and it is
            ' tested before any conversion to screen space.
            PtSimb = SiPuntoSel(myPt.Pos.x + myPt.OffsetX, myPt.Pos.y + myPt.OffsetY, cdsx, cdsy, dim_s)
            If PtSimb = True Then
                cds_x = RealToScreenX(myPt.Pos.x + myPt.OffsetX) - 5
                cds_y = RealToScreenY(myPt.Pos.y + myPt.OffsetY) - 5
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 10, 10)
                MyBrushRed.Dispose()
                Exit Sub
            End If
        End If
        ' 0.70710677 is √2/2, and the angle is 45° plus RotSimb, with Sin feeding X and Cos
        ' feeding Y, so angles run from the +Y axis towards +X. Example: DimSimb = 2 and RotSimb =
        ' 0 give a distance of 1.414 at 45°, which is an offset of (+1, +1) from Pos.
        PtSimb = SiPuntoSel(myPt.Pos.x + (myPt.DimSimb * 0.70710677F) * Math.Sin((Math.PI / 4) + myPt.RotSimb), myPt.Pos.y + (myPt.DimSimb * 0.70710677F) * Math.Cos((Math.PI / 4) + myPt.RotSimb), cdsx, cdsy, dim_s)
        If PtSimb = True Then
            ' The same world offset is recomputed here rather than stored, so these expressions
            ' must match the test above or the square will be drawn away from the position that
            ' was hit.
            cds_x = RealToScreenX(myPt.Pos.x + (myPt.DimSimb * 0.70710677F) * Math.Sin((Math.PI / 4) + myPt.RotSimb)) - 5
            cds_y = RealToScreenY(myPt.Pos.y + (myPt.DimSimb * 0.70710677F) * Math.Cos((Math.PI / 4) + myPt.RotSimb)) - 5
            BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 10, 10)
            MyBrushRed.Dispose()
            Exit Sub
        End If
        ' Reached only when no candidate is near the cursor, in which case nothing is drawn.
        MyBrushRed.Dispose()

    End Sub

    ''' <summary>
    ''' Looks up the entity at idx and dispatches on Tipo; codes without a Case (for instance 2)
    ''' draw nothing. Each square is 8×8 and offset by 4 pixels so it centers on its point, filled
    ''' with the brush and outlined with the gray pen. Geometry vertices start at index 1, while
    ''' Vertex(0) is read as an extra offset or size in types 10, 11, 13 and 15.
    ''' </summary>
    Public Sub PuntiNotevoliEnt(ByVal idx As Integer, ByVal BufferGr As Graphics)
        Dim Dc As CubeDocument = getActiveDocument()
        Dim EntPiantaC As CubeEntDisPianta = Dc.GetEntDisPianta()
        ' Despite its name, the fill color is ARGB (255, 0, 0, 128), an opaque dark blue.
        Dim MyBrushRed As New SolidBrush(Color.FromArgb(255, 0, 0, 128))
        Dim cds_x As Single
        Dim cds_y As Single
        Dim thp As New ThpCAD
        Dim mybr As Integer
        Dim MyPen As Pen
        Dim myDis As Disegno
        ' pt serves both as an accumulator for vertex sums and as the anchor point of the arrows.
        ' It is declared once per call and only one Case runs, so sums never carry over between
        ' types.
        Dim pt As co2d
        Dim val_d As Double
        Dim pto() As PointF


        ' This gray solid pen outlines every square, circle and arrow drawn below.
        MyPen = New Pen(Color.Gray)
        MyPen.DashStyle = DashStyle.Solid

        myDis = EntPiantaC.EntDisPiantaByIndex(idx)

        Select Case myDis.Tipo
            ' Marks both endpoints and their midpoint. Example: Vertex(1) = (0, 0) and Vertex(2) =
            ' (4, 2) give a third marker at (2, 1).
            Case 1
                'DISEGNO RETTANGOLO
                cds_x = RealToScreenX(myDis.Vertex(1).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(2).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(2).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX((myDis.Vertex(1).x + myDis.Vertex(2).x) / 2) - 4
                cds_y = RealToScreenY((myDis.Vertex(1).y + myDis.Vertex(2).y) / 2) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
            ' Vertex(2).x is used as a distance, not a coordinate. Markers go at Vertex(1) and at
            ' that distance along +Y, +X, −Y and −X. Example: Vertex(1) = (10, 10) and Vertex(2).x
            ' = 3 give (10, 10), (10, 13), (13, 10), (10, 7) and (7, 10).
            Case 3
                ' DISEGNO QUADRATO
                cds_x = RealToScreenX(myDis.Vertex(1).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(1).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y + myDis.Vertex(2).x) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(1).x + myDis.Vertex(2).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(1).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y - myDis.Vertex(2).x) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(1).x - myDis.Vertex(2).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
            ' Vertex(1) is the center, Vertex(2).x the distance from it, Vertex(2).y a starting
            ' angle and Vertex(2).z a sweep, all in radians. Adding π/2, with Sin for X and Cos
            ' for Y, places a point at angle a at offset (d·cos a, −d·sin a). Example: d = 2,
            ' start 0 and sweep π/2 give offsets (2, 0), (0, −2) and, for the half sweep, (1.414,
            ' −1.414).
            Case 4
                ' CERCHIO PERIFERICO
                cds_x = RealToScreenX(myDis.Vertex(1).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(1).x + myDis.Vertex(2).x * Math.Sin(myDis.Vertex(2).y + Math.PI / 2)) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y + myDis.Vertex(2).x * Math.Cos(myDis.Vertex(2).y + Math.PI / 2)) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(1).x + myDis.Vertex(2).x * Math.Sin(myDis.Vertex(2).y + myDis.Vertex(2).z + Math.PI / 2)) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y + myDis.Vertex(2).x * Math.Cos(myDis.Vertex(2).y + myDis.Vertex(2).z + Math.PI / 2)) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(1).x + myDis.Vertex(2).x * Math.Sin(myDis.Vertex(2).y + myDis.Vertex(2).z / 2 + Math.PI / 2)) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y + myDis.Vertex(2).x * Math.Cos(myDis.Vertex(2).y + myDis.Vertex(2).z / 2 + Math.PI / 2)) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
            ' Only the first vertex is marked for this type.
            Case 5
                ' DISEGNO ELLISSE
                cds_x = RealToScreenX(myDis.Vertex(1).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
            ' Marks vertices 1 to Num, then their arithmetic mean. Example: (0, 0), (3, 0) and (0,
            ' 3) with Num = 3 give an extra marker at (1, 1). Index 0 is not part of the loop.
            Case 6, 7
                ' DISEGNO  PUNTI RILIEVO E TRIANGOLO 
                For mybr = 1 To myDis.Num
                    cds_x = RealToScreenX(myDis.Vertex(mybr).x) - 4
                    cds_y = RealToScreenY(myDis.Vertex(mybr).y) - 4
                    BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                    BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                    pt.x = pt.x + myDis.Vertex(mybr).x
                    pt.y = pt.y + myDis.Vertex(mybr).y
                Next
                pt.x = pt.x / myDis.Num
                pt.y = pt.y / myDis.Num
                cds_x = RealToScreenX(pt.x) - 4
                cds_y = RealToScreenY(pt.y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
            ' Same markers as types 6 and 7, plus a 10-pixel circle at the midpoint of each
            ' consecutive pair. The mybr < Num guard keeps Vertex(mybr + 1) within the Num
            ' vertices, so Num vertices give Num − 1 circles.
            Case 8
                ' DISEGNO DELLA POLILINEA APERTA CON ESTREMI
                For mybr = 1 To myDis.Num
                    cds_x = RealToScreenX(myDis.Vertex(mybr).x) - 4
                    cds_y = RealToScreenY(myDis.Vertex(mybr).y) - 4
                    BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                    BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                    pt.x = pt.x + myDis.Vertex(mybr).x
                    pt.y = pt.y + myDis.Vertex(mybr).y
                    If mybr < myDis.Num Then
                        ' Subtracting 5 centers the 10-pixel circle, which is one pixel wider on
                        ' each side than the squares.
                        cds_x = RealToScreenX((myDis.Vertex(mybr).x + myDis.Vertex(mybr + 1).x) / 2) - 5
                        cds_y = RealToScreenY((myDis.Vertex(mybr).y + myDis.Vertex(mybr + 1).y) / 2) - 5
                        BufferGr.FillEllipse(MyBrushRed, cds_x, cds_y, 10, 10)
                        BufferGr.DrawEllipse(MyPen, cds_x, cds_y, 10, 10)
                    End If
                Next
                pt.x = pt.x / myDis.Num
                pt.y = pt.y / myDis.Num
                cds_x = RealToScreenX(pt.x) - 4
                cds_y = RealToScreenY(pt.y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                ' End arrows are drawn only when Flag is 0. They read Vertex(2) and Vertex(Num −
                ' 1), so this path assumes Num is at least 2.
                If myDis.Flag = 0 Then
                    ' ReDim pto(3) yields four points: three corners plus a copy of the first that
                    ' closes the outline.
                    ReDim pto(3)
                    ' thp.Azimut receives the first segment's dx and dy and returns its direction
                    ' in val_d, which the code below uses with Sin for X and Cos for Y.
                    thp.Azimut(myDis.Vertex(2).x - myDis.Vertex(1).x, myDis.Vertex(2).y - myDis.Vertex(1).y, val_d)
                    'Freccia Iniziale
                    pt.x = myDis.Vertex(1).x - (10 / FattScreen) * Math.Sin(val_d)
                    ' The arrow anchor is pulled back from Vertex(1), against the first segment's
                    ' direction, by 10 divided by FattScreen in world units, so the gap it leaves
                    ' follows FattScreen.
                    pt.y = myDis.Vertex(1).y - (10 / FattScreen) * Math.Cos(val_d)
                    ' pto(0) and pto(2) sit 6 pixels to either side along val_d + π/2, and pto(1)
                    ' lies 14 pixels along val_d + π. In each of these pixel offsets, the Y term
                    ' uses the opposite sign of its X term.
                    pto(0).X = RealToScreenX(pt.x) + 6 * Math.Sin(val_d + Math.PI / 2)
                    pto(0).Y = RealToScreenY(pt.y) - 6 * Math.Cos(val_d + Math.PI / 2)
                    pto(1).X = RealToScreenX(pt.x) + 14 * Math.Sin(val_d + Math.PI)
                    pto(1).Y = RealToScreenY(pt.y) - 14 * Math.Cos(val_d + Math.PI)
                    pto(2).X = RealToScreenX(pt.x) - 6 * Math.Sin(val_d + Math.PI / 2)
                    pto(2).Y = RealToScreenY(pt.y) + 6 * Math.Cos(val_d + Math.PI / 2)
                    pto(3) = pto(0)
                    BufferGr.FillPolygon(MyBrushRed, pto)
                    BufferGr.DrawPolygon(MyPen, pto)

                    ' The final arrow takes its direction from the last segment, Vertex(Num − 1)
                    ' to Vertex(Num), so it follows the polyline's last leg rather than its first.
                    thp.Azimut(myDis.Vertex(myDis.Num).x - myDis.Vertex(myDis.Num - 1).x, myDis.Vertex(myDis.Num).y - myDis.Vertex(myDis.Num - 1).y, val_d)
                    'Freccia Finale
                    pt.x = myDis.Vertex(myDis.Num).x + (10 / FattScreen) * Math.Sin(val_d)
                    ' Here the anchor is pushed forward past Vertex(Num) instead of being pulled
                    ' back.
                    pt.y = myDis.Vertex(myDis.Num).y + (10 / FattScreen) * Math.Cos(val_d)
                    pto(0).X = RealToScreenX(pt.x) + 6 * Math.Sin(val_d + Math.PI / 2)
                    pto(0).Y = RealToScreenY(pt.y) - 6 * Math.Cos(val_d + Math.PI / 2)
                    ' The signs on the 14-pixel tip are reversed relative to the initial arrow, so
                    ' the two arrows point in opposite directions along their segments.
                    pto(1).X = RealToScreenX(pt.x) - 14 * Math.Sin(val_d + Math.PI)
                    pto(1).Y = RealToScreenY(pt.y) + 14 * Math.Cos(val_d + Math.PI)
                    pto(2).X = RealToScreenX(pt.x) - 6 * Math.Sin(val_d + Math.PI / 2)
                    pto(2).Y = RealToScreenY(pt.y) + 6 * Math.Cos(val_d + Math.PI / 2)
                    pto(3) = pto(0)
                    BufferGr.FillPolygon(MyBrushRed, pto)
                    BufferGr.DrawPolygon(MyPen, pto)
                End If
            ' Always exactly three vertices, regardless of Num.
            Case 9
                'RAGGIUNGI PUNTO
                For mybr = 1 To 3
                    cds_x = RealToScreenX(myDis.Vertex(mybr).x) - 4
                    cds_y = RealToScreenY(myDis.Vertex(mybr).y) - 4
                    BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                    BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                    pt.x = pt.x + myDis.Vertex(mybr).x
                    pt.y = pt.y + myDis.Vertex(mybr).y
                Next
                ' The sums built in the loop are overwritten here by an explicit three-point mean.
                ' Example: (0, 0), (6, 0) and (0, 3) give (2, 1).
                pt.x = (myDis.Vertex(1).x + myDis.Vertex(2).x + myDis.Vertex(3).x) / 3
                pt.y = (myDis.Vertex(1).y + myDis.Vertex(2).y + myDis.Vertex(3).y) / 3
                cds_x = RealToScreenX(pt.x) - 4
                cds_y = RealToScreenY(pt.y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
            ' Marks Vertex(1) and one point measured from it.
            Case 10
                cds_x = RealToScreenX(myDis.Vertex(1).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                ' The second marker sits at half of Vertex(0).x from Vertex(1), in the direction
                ' Vertex(2).y + π/2. Example: Vertex(0).x = 4 and Vertex(2).y = 0 put it 2 units
                ' along +X.
                cds_x = RealToScreenX(myDis.Vertex(1).x + myDis.Vertex(0).x * 0.5 * Math.Sin(myDis.Vertex(2).y + Math.PI / 2)) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y + myDis.Vertex(0).x * 0.5 * Math.Cos(myDis.Vertex(2).y + Math.PI / 2)) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)

            ' Marks both ends and the midpoint as in type 1, then adds an orientation marker and
            ' arrows at both ends of the Vertex(1)–Vertex(2) segment.
            Case 11
                ' DISEGNO SEZIONE
                cds_x = RealToScreenX(myDis.Vertex(1).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(2).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(2).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX((myDis.Vertex(1).x + myDis.Vertex(2).x) / 2) - 4
                cds_y = RealToScreenY((myDis.Vertex(1).y + myDis.Vertex(2).y) / 2) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                ' The segment direction decides which end gets the orientation marker.
                thp.Azimut(myDis.Vertex(2).x - myDis.Vertex(1).x, myDis.Vertex(2).y - myDis.Vertex(1).y, val_d)
                'AGGIUNTA CERCHIO ORIENTAMENTO SEZIONE
                If (val_d >= 0) And (val_d < Math.PI) Then
                    ' For val_d in [0, π), the marker sits at Vertex(2) shifted by Vertex(0).
                    ' Otherwise it sits at Vertex(1) shifted by minus Vertex(0). Either way,
                    ' Vertex(0) acts as an offset vector rather than a point.
                    cds_x = RealToScreenX(myDis.Vertex(2).x + myDis.Vertex(0).x) - 4
                    cds_y = RealToScreenY(myDis.Vertex(2).y + myDis.Vertex(0).y) - 4
                Else
                    cds_x = RealToScreenX(myDis.Vertex(1).x - myDis.Vertex(0).x) - 4
                    cds_y = RealToScreenY(myDis.Vertex(1).y - myDis.Vertex(0).y) - 4
                End If
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                ' Both arrows below share one val_d because this type has a single segment. The
                ' final arrow is anchored past Vertex(2) rather than past Vertex(Num).
                ReDim pto(3)
                ' val_d is recomputed from the full segment before the arrows.
                thp.Azimut(myDis.Vertex(2).x - myDis.Vertex(1).x, myDis.Vertex(2).y - myDis.Vertex(1).y, val_d)
                'Freccia Iniziale
                pt.x = myDis.Vertex(1).x - (10 / FattScreen) * Math.Sin(val_d)
                pt.y = myDis.Vertex(1).y - (10 / FattScreen) * Math.Cos(val_d)
                pto(0).X = RealToScreenX(pt.x) + 6 * Math.Sin(val_d + Math.PI / 2)
                pto(0).Y = RealToScreenY(pt.y) - 6 * Math.Cos(val_d + Math.PI / 2)
                pto(1).X = RealToScreenX(pt.x) + 14 * Math.Sin(val_d + Math.PI)
                pto(1).Y = RealToScreenY(pt.y) - 14 * Math.Cos(val_d + Math.PI)
                pto(2).X = RealToScreenX(pt.x) - 6 * Math.Sin(val_d + Math.PI / 2)
                pto(2).Y = RealToScreenY(pt.y) + 6 * Math.Cos(val_d + Math.PI / 2)
                pto(3) = pto(0)
                BufferGr.FillPolygon(MyBrushRed, pto)
                BufferGr.DrawPolygon(MyPen, pto)
                'Freccia Finale
                pt.x = myDis.Vertex(2).x + (10 / FattScreen) * Math.Sin(val_d)
                pt.y = myDis.Vertex(2).y + (10 / FattScreen) * Math.Cos(val_d)
                pto(0).X = RealToScreenX(pt.x) + 6 * Math.Sin(val_d + Math.PI / 2)
                pto(0).Y = RealToScreenY(pt.y) - 6 * Math.Cos(val_d + Math.PI / 2)
                pto(1).X = RealToScreenX(pt.x) - 14 * Math.Sin(val_d + Math.PI)
                pto(1).Y = RealToScreenY(pt.y) + 14 * Math.Cos(val_d + Math.PI)
                pto(2).X = RealToScreenX(pt.x) - 6 * Math.Sin(val_d + Math.PI / 2)
                pto(2).Y = RealToScreenY(pt.y) + 6 * Math.Cos(val_d + Math.PI / 2)
                pto(3) = pto(0)
                BufferGr.FillPolygon(MyBrushRed, pto)
                BufferGr.DrawPolygon(MyPen, pto)
            ' Marks only vertices 1, 2, 7, 8 and 9, so this type needs at least nine vertices
            ' stored.
            Case 12
                'FACCIATA ESTERNA
                cds_x = RealToScreenX(myDis.Vertex(1).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(2).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(2).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(7).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(7).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(8).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(8).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(9).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(9).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
            ' Same vertex, midpoint and mean markers as type 8, but the orientation marker and
            ' both arrows are drawn unconditionally, without a Flag test.
            Case 13
                ' DISEGNO  PUNTI RILIEVO E POLIGONALE
                For mybr = 1 To myDis.Num
                    cds_x = RealToScreenX(myDis.Vertex(mybr).x) - 4
                    cds_y = RealToScreenY(myDis.Vertex(mybr).y) - 4
                    BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                    BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                    pt.x = pt.x + myDis.Vertex(mybr).x
                    pt.y = pt.y + myDis.Vertex(mybr).y
                    If mybr < myDis.Num Then
                        cds_x = RealToScreenX((myDis.Vertex(mybr).x + myDis.Vertex(mybr + 1).x) / 2) - 5
                        cds_y = RealToScreenY((myDis.Vertex(mybr).y + myDis.Vertex(mybr + 1).y) / 2) - 5
                        BufferGr.FillEllipse(MyBrushRed, cds_x, cds_y, 10, 10)
                        BufferGr.DrawEllipse(MyPen, cds_x, cds_y, 10, 10)
                    End If
                Next
                pt.x = pt.x / myDis.Num
                pt.y = pt.y / myDis.Num
                cds_x = RealToScreenX(pt.x) - 4
                cds_y = RealToScreenY(pt.y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)


                ' The orientation marker is placed using the last segment's direction. In [0, π)
                ' it goes past Vertex(Num) by Vertex(0); otherwise it goes before Vertex(1) by
                ' Vertex(0).
                thp.Azimut(myDis.Vertex(myDis.Num).x - myDis.Vertex(myDis.Num - 1).x, myDis.Vertex(myDis.Num).y - myDis.Vertex(myDis.Num - 1).y, val_d)
                'AGGIUNTE CERCHIO ORIENTAMENTO POLIGONALE
                If (val_d >= 0) And (val_d < Math.PI) Then
                    cds_x = RealToScreenX(myDis.Vertex(myDis.Num).x + myDis.Vertex(0).x) - 4
                    cds_y = RealToScreenY(myDis.Vertex(myDis.Num).y + myDis.Vertex(0).y) - 4
                Else
                    cds_x = RealToScreenX(myDis.Vertex(1).x - myDis.Vertex(0).x) - 4
                    cds_y = RealToScreenY(myDis.Vertex(1).y - myDis.Vertex(0).y) - 4
                End If
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                ReDim pto(3)
                ' val_d is reset to the first segment's direction for the initial arrow. The last
                ' segment's direction is then computed again for the final arrow, so each arrow
                ' aligns with its own end segment.
                thp.Azimut(myDis.Vertex(2).x - myDis.Vertex(1).x, myDis.Vertex(2).y - myDis.Vertex(1).y, val_d)
                'Freccia Iniziale
                pt.x = myDis.Vertex(1).x - (10 / FattScreen) * Math.Sin(val_d)
                pt.y = myDis.Vertex(1).y - (10 / FattScreen) * Math.Cos(val_d)
                pto(0).X = RealToScreenX(pt.x) + 6 * Math.Sin(val_d + Math.PI / 2)
                pto(0).Y = RealToScreenY(pt.y) - 6 * Math.Cos(val_d + Math.PI / 2)
                pto(1).X = RealToScreenX(pt.x) + 14 * Math.Sin(val_d + Math.PI)
                pto(1).Y = RealToScreenY(pt.y) - 14 * Math.Cos(val_d + Math.PI)
                pto(2).X = RealToScreenX(pt.x) - 6 * Math.Sin(val_d + Math.PI / 2)
                pto(2).Y = RealToScreenY(pt.y) + 6 * Math.Cos(val_d + Math.PI / 2)
                pto(3) = pto(0)
                BufferGr.FillPolygon(MyBrushRed, pto)
                BufferGr.DrawPolygon(MyPen, pto)
                'Freccia Finale
                thp.Azimut(myDis.Vertex(myDis.Num).x - myDis.Vertex(myDis.Num - 1).x, myDis.Vertex(myDis.Num).y - myDis.Vertex(myDis.Num - 1).y, val_d)
                pt.x = myDis.Vertex(myDis.Num).x + (10 / FattScreen) * Math.Sin(val_d)
                pt.y = myDis.Vertex(myDis.Num).y + (10 / FattScreen) * Math.Cos(val_d)
                pto(0).X = RealToScreenX(pt.x) + 6 * Math.Sin(val_d + Math.PI / 2)
                pto(0).Y = RealToScreenY(pt.y) - 6 * Math.Cos(val_d + Math.PI / 2)
                pto(1).X = RealToScreenX(pt.x) - 14 * Math.Sin(val_d + Math.PI)
                pto(1).Y = RealToScreenY(pt.y) + 14 * Math.Cos(val_d + Math.PI)
                pto(2).X = RealToScreenX(pt.x) - 6 * Math.Sin(val_d + Math.PI / 2)
                pto(2).Y = RealToScreenY(pt.y) + 6 * Math.Cos(val_d + Math.PI / 2)
                pto(3) = pto(0)
                BufferGr.FillPolygon(MyBrushRed, pto)
                BufferGr.DrawPolygon(MyPen, pto)

            ' Only vertices 2 and 7 are marked.
            Case 14
                ' DISEGNO FINESTRA
                cds_x = RealToScreenX(myDis.Vertex(2).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(2).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                cds_x = RealToScreenX(myDis.Vertex(7).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(7).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
            ' Draws the vertices, their mean, a marker at Vertex(1) shifted by Vertex(0), and both
            ' end arrows. Unlike type 8, there are no midpoint circles and no Flag test.
            Case 15
                ' DISEGNO RILIEVO FOTO
                For mybr = 1 To myDis.Num
                    cds_x = RealToScreenX(myDis.Vertex(mybr).x) - 4
                    cds_y = RealToScreenY(myDis.Vertex(mybr).y) - 4
                    BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                    BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                    pt.x = pt.x + myDis.Vertex(mybr).x
                    pt.y = pt.y + myDis.Vertex(mybr).y
                Next
                pt.x = pt.x / myDis.Num
                pt.y = pt.y / myDis.Num
                cds_x = RealToScreenX(pt.x) - 4
                cds_y = RealToScreenY(pt.y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                'aggiunta linea punti - inizio rilievo
                cds_x = RealToScreenX(myDis.Vertex(1).x + myDis.Vertex(0).x) - 4
                cds_y = RealToScreenY(myDis.Vertex(1).y + myDis.Vertex(0).y) - 4
                BufferGr.FillRectangle(MyBrushRed, cds_x, cds_y, 8, 8)
                BufferGr.DrawRectangle(MyPen, cds_x, cds_y, 8, 8)
                ReDim pto(3)
                ' The initial arrow follows the first segment and the final arrow the last one, so
                ' both need Num to be at least 2.
                thp.Azimut(myDis.Vertex(2).x - myDis.Vertex(1).x, myDis.Vertex(2).y - myDis.Vertex(1).y, val_d)
                'Freccia Iniziale
                pt.x = myDis.Vertex(1).x - (10 / FattScreen) * Math.Sin(val_d)
                pt.y = myDis.Vertex(1).y - (10 / FattScreen) * Math.Cos(val_d)
                pto(0).X = RealToScreenX(pt.x) + 6 * Math.Sin(val_d + Math.PI / 2)
                pto(0).Y = RealToScreenY(pt.y) - 6 * Math.Cos(val_d + Math.PI / 2)
                pto(1).X = RealToScreenX(pt.x) + 14 * Math.Sin(val_d + Math.PI)
                pto(1).Y = RealToScreenY(pt.y) - 14 * Math.Cos(val_d + Math.PI)
                pto(2).X = RealToScreenX(pt.x) - 6 * Math.Sin(val_d + Math.PI / 2)
                pto(2).Y = RealToScreenY(pt.y) + 6 * Math.Cos(val_d + Math.PI / 2)
                pto(3) = pto(0)
                BufferGr.FillPolygon(MyBrushRed, pto)
                BufferGr.DrawPolygon(MyPen, pto)

                thp.Azimut(myDis.Vertex(myDis.Num).x - myDis.Vertex(myDis.Num - 1).x, myDis.Vertex(myDis.Num).y - myDis.Vertex(myDis.Num - 1).y, val_d)
                'Freccia Finale
                pt.x = myDis.Vertex(myDis.Num).x + (10 / FattScreen) * Math.Sin(val_d)
                pt.y = myDis.Vertex(myDis.Num).y + (10 / FattScreen) * Math.Cos(val_d)
                pto(0).X = RealToScreenX(pt.x) + 6 * Math.Sin(val_d + Math.PI / 2)
                pto(0).Y = RealToScreenY(pt.y) - 6 * Math.Cos(val_d + Math.PI / 2)
                pto(1).X = RealToScreenX(pt.x) - 14 * Math.Sin(val_d + Math.PI)
                pto(1).Y = RealToScreenY(pt.y) + 14 * Math.Cos(val_d + Math.PI)
                pto(2).X = RealToScreenX(pt.x) - 6 * Math.Sin(val_d + Math.PI / 2)
                pto(2).Y = RealToScreenY(pt.y) + 6 * Math.Cos(val_d + Math.PI / 2)
                pto(3) = pto(0)
                BufferGr.FillPolygon(MyBrushRed, pto)
                BufferGr.DrawPolygon(MyPen, pto)
        End Select

        ' No Case exits early, so this cleanup runs on every normal return, disposing the brush
        ' and pen once each.
        thp = Nothing
        MyBrushRed.Dispose()
        MyPen.Dispose()

    End Sub

End Class
