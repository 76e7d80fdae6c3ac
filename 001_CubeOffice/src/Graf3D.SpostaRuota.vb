' Draws previews of a move or a rotation of the selected drawing entities and topographic points
' of the active document onto a Graphics buffer supplied by the caller, while the user drags the
' cursor. Both preview methods fetch the layers, plan entities and point collections from
' var_global.getActiveDocument(). They skip anything that is not both selected and on a visible
' layer, and they work out each trial position in local variables without writing back to the
' document. Every trial coordinate is shifted by the class member OrigVista3D, passed through
' From3Dto2DX/Y and then RealToScreenX3D/Y, and drawn in gray. Points are drawn last through
' DisegnoDinamicoPuntoTopo3D, which creates its own pen.
Imports CubeDoc.Types
Imports CubeDoc.Types.Disegno
Imports CubeDoc.CubeDocument
Imports CubeDoc.CubeLayers
Imports CubeDoc.CubeEntDisPianta
Imports CubeDoc.CubePuntiTopo
Partial Public Class Graf3D
    ''' <summary>
    ''' Draws one topographic point's symbol at the given coordinates with a new 1-pixel solid gray
    ''' pen and disposes that pen afterward, so callers may already have disposed their own pens;
    ''' idxp is passed to DisegnaSimboloPuntoTopo3D unchanged.
    ''' </summary>
    Public Sub DisegnoDinamicoPuntoTopo3D(ByVal idxp As Integer, ByVal CurPosX As Double, ByVal CurPosY As Double, ByVal CurPosZ As Double, ByVal BufferGr As System.Drawing.Graphics, ByVal SoloTesto As Boolean)
        Dim PenPuntoCAD As New Pen(Brushes.Gray)
        PenPuntoCAD.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        PenPuntoCAD.Width = 1

        '---LITTLE BOX
        DisegnaSimboloPuntoTopo3D(idxp, CurPosX, CurPosY, CurPosZ, PenPuntoCAD, BufferGr)
        PenPuntoCAD.Dispose()
    End Sub
    ''' <summary>
    ''' Previews a translation: every selected entity on a visible layer is drawn shifted in all
    ''' three axes by the vector from the first click to the cursor. Dispatch is by del.Tipo, and
    ''' type codes not listed in the Select draw nothing.
    ''' </summary>
    Public Sub DisegnoDinamicoSpostaCAD3D(ByVal BufferGr As System.Drawing.Graphics, ByVal CurPosX As Double, ByVal CurPosY As Double, ByVal CurPosZ As Double, ByVal P1ClickX As Double, ByVal P1ClickY As Double, ByVal P1ClickZ As Double)
        Dim n, y As Integer
        Dim vx, vy, vz As Double

        ' The active document is fetched on each call, so the preview follows whichever document
        ' is active when the buffer is redrawn.
        Dim doc As CubeDoc.CubeDocument = var_global.getActiveDocument()

        Dim ly As CubeDoc.CubeLayers = doc.GetLayers()
        Dim pt As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()
        Dim sp As CubeDoc.CubeEntDisPianta = doc.GetEntDisPianta()


        Dim PenPuntoCAD As New Pen(Brushes.Gray)
        ' Alpha 125 of 255 makes the fill about half transparent, so geometry already in the
        ' buffer stays visible under filled faces.
        Dim MyBrush As New SolidBrush(Color.FromArgb(125, 96, 96, 96))
        Dim NumVertici As Integer
        Dim Punto() As System.Drawing.Point
        ' One path object is reused for every case 7 entity; it is Reset before each use and
        ' disposed after the entity loop.
        Dim GP As New System.Drawing.Drawing2D.GraphicsPath

        PenPuntoCAD.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        PenPuntoCAD.Width = 1


        ' Displacement added to every vertex below. Example: first click (10, 5, 0) and cursor
        ' (13, 9, 0) give (3, 4, 0), so a vertex at (0, 0, 2) is previewed at (3, 4, 2).
        vx = CurPosX - P1ClickX
        vy = CurPosY - P1ClickY
        vz = CurPosZ - P1ClickZ

        '---DISEGNO SPOSTAMENTO VISTA
        Dim del As CubeDoc.Types.Disegno = Nothing

        ' Entity indices are 1-based and run to GetCount inclusive; an empty collection skips the
        ' loop.
        For n = 1 To sp.GetCount
            del = sp.EntDisPiantaByIndex(n)
            ' Both conditions are required, so a selected entity on a hidden layer is not
            ' previewed; And does not short-circuit, so the layer lookup runs even for unselected
            ' entities.
            If (ly.LayerByIndex(del.Layer).visibile = True) And (del.Sel = True) Then

                Select Case del.Tipo
                    ' Two-point segment from Vertex(1) to Vertex(2); Num is not consulted here.
                    Case 1
                        ReDim Punto(1)
                        Punto(0).X = RealToScreenX3D(From3Dto2DX(del.Vertex(1).x + vx - OrigVista3D.x, del.Vertex(1).y + vy - OrigVista3D.y, del.Vertex(1).z + vz - OrigVista3D.z))
                        Punto(0).Y = RealToScreenY3D(From3Dto2DY(del.Vertex(1).x + vx - OrigVista3D.x, del.Vertex(1).y + vy - OrigVista3D.y, del.Vertex(1).z + vz - OrigVista3D.z))
                        Punto(1).X = RealToScreenX3D(From3Dto2DX(del.Vertex(2).x + vx - OrigVista3D.x, del.Vertex(2).y + vy - OrigVista3D.y, del.Vertex(2).z + vz - OrigVista3D.z))
                        Punto(1).Y = RealToScreenY3D(From3Dto2DY(del.Vertex(2).x + vx - OrigVista3D.x, del.Vertex(2).y + vy - OrigVista3D.y, del.Vertex(2).z + vz - OrigVista3D.z))

                        BufferGr.DrawLine(PenPuntoCAD, Punto(0).X, Punto(0).Y, Punto(1).X, Punto(1).Y)
                    ' Full circle: centre in Vertex(1), radius in Vertex(2).x, sampled at 201
                    ' points in the horizontal plane at the centre's z.
                    Case 3
                        ReDim Punto(200)
                        For j As Integer = 0 To 200
                            ' The step 0.0314159… times j spans 0 to 6.283… (one full turn) as j
                            ' goes from 0 to 200, so the last sample coincides with the first; x
                            ' uses Sin and y uses Cos, so j = 0 sits at the centre plus the radius
                            ' along y.
                            Punto(j).X = RealToScreenX3D(From3Dto2DX(del.Vertex(1).x + vx - OrigVista3D.x + del.Vertex(2).x * Math.Sin(0.031415926535897934 * j), del.Vertex(1).y + vy - OrigVista3D.y + del.Vertex(2).x * Math.Cos(0.031415926535897934 * j), del.Vertex(1).z + vz - OrigVista3D.z))
                            Punto(j).Y = RealToScreenY3D(From3Dto2DY(del.Vertex(1).x + vx - OrigVista3D.x + del.Vertex(2).x * Math.Sin(0.031415926535897934 * j), del.Vertex(1).y + vy - OrigVista3D.y + del.Vertex(2).x * Math.Cos(0.031415926535897934 * j), del.Vertex(1).z + vz - OrigVista3D.z))
                        Next
                        ' Drawn only when radius times FattScreen3D lies strictly between 1 and
                        ' 100000; for example radius 0.5 with factor 1 gives 0.5 and the circle is
                        ' skipped, though its samples were already computed.
                        If (del.Vertex(2).x * FattScreen3D > 1 And del.Vertex(2).x * FattScreen3D < 100000) Then
                            BufferGr.DrawPolygon(PenPuntoCAD, Punto)
                        End If
                    ' Arc: same centre and radius layout as case 3, with Vertex(2).y as the start
                    ' angle and Vertex(2).z as the swept angle.
                    Case 4
                        ReDim Punto(200)
                        For j As Integer = 0 To 200
                            ' The angle for sample j is start + sweep·j/200 + 1.5707963… (a
                            ' quarter turn); with start 0 and sweep 3.14159… the samples run from
                            ' a quarter turn to three quarters. DrawLines leaves the arc open.
                            Punto(j).X = RealToScreenX3D(From3Dto2DX(del.Vertex(1).x + vx - OrigVista3D.x + del.Vertex(2).x * Math.Sin(del.Vertex(2).y + del.Vertex(2).z / 200 * j + 1.5707963267948966), del.Vertex(1).y + vy - OrigVista3D.y + del.Vertex(2).x * Math.Cos(del.Vertex(2).y + del.Vertex(2).z / 200 * j + 1.5707963267948966), del.Vertex(1).z + vz - OrigVista3D.z))
                            Punto(j).Y = RealToScreenY3D(From3Dto2DY(del.Vertex(1).x + vx - OrigVista3D.x + del.Vertex(2).x * Math.Sin(del.Vertex(2).y + del.Vertex(2).z / 200 * j + 1.5707963267948966), del.Vertex(1).y + vy - OrigVista3D.y + del.Vertex(2).x * Math.Cos(del.Vertex(2).y + del.Vertex(2).z / 200 * j + 1.5707963267948966), del.Vertex(1).z + vz - OrigVista3D.z))
                        Next
                        If (del.Vertex(2).x * FattScreen3D > 1 And del.Vertex(2).x * FattScreen3D < 100000) Then
                            BufferGr.DrawLines(PenPuntoCAD, Punto)
                        End If
                    ' Single point: marked by a one-pixel diagonal stroke from the projected point
                    ' to one pixel right and down.
                    Case 5
                        ReDim Punto(1)
                        Punto(0).X = RealToScreenX3D(From3Dto2DX(del.Vertex(1).x + vx - OrigVista3D.x, del.Vertex(1).y + vy - OrigVista3D.y, del.Vertex(1).z + vz - OrigVista3D.z))
                        Punto(0).Y = RealToScreenY3D(From3Dto2DY(del.Vertex(1).x + vx - OrigVista3D.x, del.Vertex(1).y + vy - OrigVista3D.y, del.Vertex(1).z + vz - OrigVista3D.z))
                        BufferGr.DrawLine(PenPuntoCAD, Punto(0).X, Punto(0).Y, Punto(0).X + 1, Punto(0).Y + 1)
                    Case 7
                        ' TipoLin chooses between edge outlines (positive) and a filled face (0,
                        ' -1 or -2); any other value draws nothing for this entity.
                        If (del.TipoLin > 0) Then
                            ' Vertices after index Num are read as endpoint pairs, so the loop
                            ' runs from Num+1 to the last array index in steps of 2; for example
                            ' Num 4 with upper bound 10 gives edges (5,6), (7,8) and (9,10).
                            NumVertici = del.Vertex.GetUpperBound(0)

                            PenPuntoCAD.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                            ' Reset clears the figures left by the previous case 7 entity, because
                            ' GP is shared across the loop.
                            GP.Reset()
                            For IndiceLati As Integer = del.Num + 1 To NumVertici Step 2
                                GP.AddLine(RealToScreenX3D(From3Dto2DX(del.Vertex(IndiceLati).x + vx - OrigVista3D.x, del.Vertex(IndiceLati).y + vy - OrigVista3D.y, del.Vertex(IndiceLati).z + vz - OrigVista3D.z)),
                                           RealToScreenY3D(From3Dto2DY(del.Vertex(IndiceLati).x + vx - OrigVista3D.x, del.Vertex(IndiceLati).y + vy - OrigVista3D.y, del.Vertex(IndiceLati).z + vz - OrigVista3D.z)),
                                           RealToScreenX3D(From3Dto2DX(del.Vertex(IndiceLati + 1).x + vx - OrigVista3D.x, del.Vertex(IndiceLati + 1).y + vy - OrigVista3D.y, del.Vertex(IndiceLati + 1).z + vz - OrigVista3D.z)),
                                           RealToScreenY3D(From3Dto2DY(del.Vertex(IndiceLati + 1).x + vx - OrigVista3D.x, del.Vertex(IndiceLati + 1).y + vy - OrigVista3D.y, del.Vertex(IndiceLati + 1).z + vz - OrigVista3D.z)))
                                ' Closing after each AddLine keeps every edge a separate figure,
                                ' so the path does not join consecutive edges into one polyline.
                                GP.CloseFigure()
                            Next
                            BufferGr.DrawPath(PenPuntoCAD, GP)
                        ElseIf (del.TipoLin = 0) _
                            Or (del.TipoLin = -1) _
                            Or (del.TipoLin = -2) Then
                            ' Only the first Num vertices form the face; they are packed into a
                            ' zero-based array and filled with the half-transparent brush, with no
                            ' outline.
                            ReDim Punto(del.Num - 1)
                            For f As Integer = 1 To del.Num
                                Punto(f - 1).X = RealToScreenX3D(From3Dto2DX(del.Vertex(f).x + vx - OrigVista3D.x, del.Vertex(f).y + vy - OrigVista3D.y, del.Vertex(f).z + vz - OrigVista3D.z))
                                Punto(f - 1).Y = RealToScreenY3D(From3Dto2DY(del.Vertex(f).x + vx - OrigVista3D.x, del.Vertex(f).y + vy - OrigVista3D.y, del.Vertex(f).z + vz - OrigVista3D.z))
                            Next
                            BufferGr.FillPolygon(MyBrush, Punto)
                        End If

                    ' Open polyline through vertices 1..Num in order; the last vertex is not
                    ' joined back to the first.
                    Case 6, 8, 13, 15
                        ReDim Punto(del.Num - 1)
                        For f As Integer = 1 To del.Num
                            Punto(f - 1).X = RealToScreenX3D(From3Dto2DX(del.Vertex(f).x + vx - OrigVista3D.x, del.Vertex(f).y + vy - OrigVista3D.y, del.Vertex(f).z + vz - OrigVista3D.z))
                            Punto(f - 1).Y = RealToScreenY3D(From3Dto2DY(del.Vertex(f).x + vx - OrigVista3D.x, del.Vertex(f).y + vy - OrigVista3D.y, del.Vertex(f).z + vz - OrigVista3D.z))
                        Next
                        BufferGr.DrawLines(PenPuntoCAD, Punto)
                    ' Three-vertex outline: the array has four slots and slot 3 repeats slot 0, so
                    ' DrawLines closes the triangle.
                    Case 9
                        ReDim Punto(3)
                        For f As Integer = 1 To 3
                            Punto(f - 1).X = RealToScreenX3D(From3Dto2DX(del.Vertex(f).x + vx - OrigVista3D.x, del.Vertex(f).y + vy - OrigVista3D.y, del.Vertex(f).z + vz - OrigVista3D.z))
                            Punto(f - 1).Y = RealToScreenY3D(From3Dto2DY(del.Vertex(f).x + vx - OrigVista3D.x, del.Vertex(f).y + vy - OrigVista3D.y, del.Vertex(f).z + vz - OrigVista3D.z))
                        Next
                        Punto(3) = Punto(0)
                        BufferGr.DrawLines(PenPuntoCAD, Punto)
                    ' Drawn like case 1: one segment from Vertex(1) to Vertex(2).
                    Case 11
                        ReDim Punto(1)
                        Punto(0).X = RealToScreenX3D(From3Dto2DX(del.Vertex(1).x + vx - OrigVista3D.x, del.Vertex(1).y + vy - OrigVista3D.y, del.Vertex(1).z + vz - OrigVista3D.z))
                        Punto(0).Y = RealToScreenY3D(From3Dto2DY(del.Vertex(1).x + vx - OrigVista3D.x, del.Vertex(1).y + vy - OrigVista3D.y, del.Vertex(1).z + vz - OrigVista3D.z))
                        Punto(1).X = RealToScreenX3D(From3Dto2DX(del.Vertex(2).x + vx - OrigVista3D.x, del.Vertex(2).y + vy - OrigVista3D.y, del.Vertex(2).z + vz - OrigVista3D.z))
                        Punto(1).Y = RealToScreenY3D(From3Dto2DY(del.Vertex(2).x + vx - OrigVista3D.x, del.Vertex(2).y + vy - OrigVista3D.y, del.Vertex(2).z + vz - OrigVista3D.z))
                        BufferGr.DrawLine(PenPuntoCAD, Punto(0).X, Punto(0).Y, Punto(1).X, Punto(1).Y)
                    ' Three independent segments from the pairs (1,2), (3,4) and (5,6); Punto is
                    ' refilled and drawn on each pass.
                    Case 12
                        ReDim Punto(1)
                        For f As Integer = 1 To 6 Step 2
                            Punto(0).X = RealToScreenX3D(From3Dto2DX(del.Vertex(f).x + vx - OrigVista3D.x, del.Vertex(f).y + vy - OrigVista3D.y, del.Vertex(f).z + vz - OrigVista3D.z))
                            Punto(0).Y = RealToScreenY3D(From3Dto2DY(del.Vertex(f).x + vx - OrigVista3D.x, del.Vertex(f).y + vy - OrigVista3D.y, del.Vertex(f).z + vz - OrigVista3D.z))
                            Punto(1).X = RealToScreenX3D(From3Dto2DX(del.Vertex(f + 1).x + vx - OrigVista3D.x, del.Vertex(f + 1).y + vy - OrigVista3D.y, del.Vertex(f + 1).z + vz - OrigVista3D.z))
                            Punto(1).Y = RealToScreenY3D(From3Dto2DY(del.Vertex(f + 1).x + vx - OrigVista3D.x, del.Vertex(f + 1).y + vy - OrigVista3D.y, del.Vertex(f + 1).z + vz - OrigVista3D.z))
                            BufferGr.DrawLine(PenPuntoCAD, Punto(0).X, Punto(0).Y, Punto(1).X, Punto(1).Y)
                        Next
                End Select
            End If
        Next
        ' Released before the point loop, which does not use these objects; the point helper makes
        ' its own pen.
        PenPuntoCAD.Dispose()
        MyBrush.Dispose()
        GP.Dispose()

        ' Topographic points get the same displacement and the same selected-and-visible filter;
        ' the index y is forwarded unchanged to the helper.
        For y = 1 To pt.GetCount
            Dim pto As CubeDoc.CubePuntoTopo = pt.PointByIndex(y)
            If (ly.LayerByIndex(pto.Layer).visibile = True) And (pto.Sel = True) Then
                DisegnoDinamicoPuntoTopo3D(y, pto.Pos.x + vx, pto.Pos.y + vy, pto.Pos.z + vz, BufferGr, False)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Previews a rotation in plan around the first click: selected, visible entities and points
    ''' have x and y turned by the angle gap, while z stays as stored. The reference direction runs
    ''' from the first click to the second click, the current direction from the first click to the
    ''' cursor, and AngOrig is added on top.
    ''' </summary>
    Public Sub DisegnoDinamicoRuotaCAD3D(ByVal BufferGr As System.Drawing.Graphics, ByVal CurPosX As Double, ByVal CurPosY As Double, ByVal CurPosZ As Double, ByVal P1ClickX As Double, ByVal P1ClickY As Double, ByVal P1ClickZ As Double, ByVal P2ClickX As Double, ByVal P2ClickY As Double, ByVal P2ClickZ As Double, ByVal AngOrig As Single)
        Dim n, m As Integer
        Dim i As Short
        Dim DistX, distY, ang, angor, gap As Double
        Dim Pa, Pb As CubeDoc.Types.co3d
        Dim Pc As CubeDoc.Types.co3d
        Dim doc As CubeDoc.CubeDocument = var_global.getActiveDocument()

        Dim ly As CubeDoc.CubeLayers = doc.GetLayers()
        Dim pt As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()
        Dim sp As CubeDoc.CubeEntDisPianta = doc.GetEntDisPianta()

        ' thCAD is used only for Azimut, which fills its third argument, ang, with the direction
        ' of the offset given in the first two.
        Dim thCAD As New CubeOffice.ThpCAD

        Dim PenPuntoCAD As New Pen(Brushes.Gray)
        Dim MyBrush As New SolidBrush(Color.FromArgb(125, 96, 96, 96))
        Dim NumVertici As Int32
        Dim Punto() As System.Drawing.Point

        PenPuntoCAD.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        PenPuntoCAD.Width = 1

        DistX = P2ClickX - P1ClickX
        distY = P2ClickY - P1ClickY
        thCAD.Azimut(DistX, distY, ang)
        angor = ang
        ' DistX and distY are reused: from here they hold the offset from the first click to the
        ' cursor, and later the offset to each vertex.
        DistX = CurPosX - P1ClickX
        distY = CurPosY - P1ClickY
        thCAD.Azimut(DistX, distY, ang)

        ' Rotation angle: current azimuth minus reference azimuth, plus AngOrig. Example:
        ' reference 0.5 rad, current 1.2 rad and AngOrig 0 give gap 0.7 rad; with the cursor back
        ' on the reference direction, gap reduces to AngOrig.
        gap = ang - angor + AngOrig

        '---DISEGNO SPOSTAMENTO VISTA
        Dim del As CubeDoc.Types.Disegno = Nothing

        For n = 1 To sp.GetCount
            del = sp.EntDisPiantaByIndex(n)
            If (ly.LayerByIndex(del.Layer).visibile = True) And (del.Sel = True) Then

                Select Case del.Tipo
                    '--- Linea
                    Case 1, 6, 8, 11, 13, 15
                        ' Vertices 1..Num are drawn as consecutive segments (m, m+1), so Num 2
                        ' gives one segment and Num below 2 gives none; each inner vertex is
                        ' rotated twice, once as an end and once as a start.
                        ReDim Punto(1)
                        For m = 1 To del.Num - 1
                            '---Punto iniziale
                            DistX = del.Vertex(m).x - P1ClickX
                            distY = del.Vertex(m).y - P1ClickY
                            thCAD.Azimut(DistX, distY, ang)
                            ' Each vertex is put in polar form about the first click, with radius
                            ' sqrt(dx²+dy²) and azimuth ang, then rebuilt at ang+gap with Sin for
                            ' x and Cos for y. Example: if Azimut gives 0 for offset (0, 10), gap
                            ' 1.5707963… puts it at offset (10, 0). The same pattern repeats for
                            ' every rotated point below.
                            Pa.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                            Pa.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                            Pa.z = del.Vertex(m).z
                            '---Punto finale
                            DistX = del.Vertex(m + 1).x - P1ClickX
                            distY = del.Vertex(m + 1).y - P1ClickY
                            thCAD.Azimut(DistX, distY, ang)
                            Pb.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                            Pb.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                            Pb.z = del.Vertex(m + 1).z

                            Punto(0).X = RealToScreenX3D(From3Dto2DX(Pa.x - OrigVista3D.x, Pa.y - OrigVista3D.y, Pa.z - OrigVista3D.z))
                            Punto(0).Y = RealToScreenY3D(From3Dto2DY(Pa.x - OrigVista3D.x, Pa.y - OrigVista3D.y, Pa.z - OrigVista3D.z))
                            Punto(1).X = RealToScreenX3D(From3Dto2DX(Pb.x - OrigVista3D.x, Pb.y - OrigVista3D.y, Pb.z - OrigVista3D.z))
                            Punto(1).Y = RealToScreenY3D(From3Dto2DY(Pb.x - OrigVista3D.x, Pb.y - OrigVista3D.y, Pb.z - OrigVista3D.z))

                            BufferGr.DrawLine(PenPuntoCAD, Punto(0).X, Punto(0).Y, Punto(1).X, Punto(1).Y)
                        Next
                    Case 9
                        ReDim Punto(1)
                        For m = 1 To 3

                            ' i is the next vertex index and wraps from 4 back to 1, so the third
                            ' pass draws the closing edge from vertex 3 to vertex 1.
                            i = m + 1
                            If (i = 4) Then
                                i = 1
                            End If
                            '---Punto iniziale
                            DistX = del.Vertex(m).x - P1ClickX
                            distY = del.Vertex(m).y - P1ClickY
                            thCAD.Azimut(DistX, distY, ang)
                            Pa.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                            Pa.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                            Pa.z = del.Vertex(m).z
                            '---Punto finale
                            DistX = del.Vertex(i).x - P1ClickX
                            distY = del.Vertex(i).y - P1ClickY
                            thCAD.Azimut(DistX, distY, ang)
                            Pb.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                            Pb.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                            Pb.z = del.Vertex(i).z

                            Punto(0).X = RealToScreenX3D(From3Dto2DX(Pa.x - OrigVista3D.x, Pa.y - OrigVista3D.y, Pa.z - OrigVista3D.z))
                            Punto(0).Y = RealToScreenY3D(From3Dto2DY(Pa.x - OrigVista3D.x, Pa.y - OrigVista3D.y, Pa.z - OrigVista3D.z))
                            Punto(1).X = RealToScreenX3D(From3Dto2DX(Pb.x - OrigVista3D.x, Pb.y - OrigVista3D.y, Pb.z - OrigVista3D.z))
                            Punto(1).Y = RealToScreenY3D(From3Dto2DY(Pb.x - OrigVista3D.x, Pb.y - OrigVista3D.y, Pb.z - OrigVista3D.z))

                            BufferGr.DrawLine(PenPuntoCAD, Punto(0).X, Punto(0).Y, Punto(1).X, Punto(1).Y)

                        Next
                    Case 7
                        ' Punto holds one edge at a time in the outline branch; the fill branch
                        ' re-dimensions it to Num slots.
                        ReDim Punto(1)
                        If (del.TipoLin > 0) Then
                            NumVertici = del.Vertex.GetUpperBound(0)

                            ' Same endpoint-pair layout as in the move preview, but each rotated
                            ' edge is drawn directly with DrawLine instead of through a path.
                            For IndiceLati As Integer = del.Num + 1 To NumVertici Step 2

                                '---Punto iniziale
                                DistX = del.Vertex(IndiceLati).x - P1ClickX
                                distY = del.Vertex(IndiceLati).y - P1ClickY
                                thCAD.Azimut(DistX, distY, ang)
                                Pa.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                                Pa.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                                Pa.z = del.Vertex(IndiceLati).z
                                '---Punto finale
                                DistX = del.Vertex(IndiceLati + 1).x - P1ClickX
                                distY = del.Vertex(IndiceLati + 1).y - P1ClickY
                                thCAD.Azimut(DistX, distY, ang)
                                Pb.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                                Pb.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                                Pb.z = del.Vertex(IndiceLati + 1).z

                                Punto(0).X = RealToScreenX3D(From3Dto2DX(Pa.x - OrigVista3D.x, Pa.y - OrigVista3D.y, Pa.z - OrigVista3D.z))
                                Punto(0).Y = RealToScreenY3D(From3Dto2DY(Pa.x - OrigVista3D.x, Pa.y - OrigVista3D.y, Pa.z - OrigVista3D.z))
                                Punto(1).X = RealToScreenX3D(From3Dto2DX(Pb.x - OrigVista3D.x, Pb.y - OrigVista3D.y, Pb.z - OrigVista3D.z))
                                Punto(1).Y = RealToScreenY3D(From3Dto2DY(Pb.x - OrigVista3D.x, Pb.y - OrigVista3D.y, Pb.z - OrigVista3D.z))

                                BufferGr.DrawLine(PenPuntoCAD, Punto(0).X, Punto(0).Y, Punto(1).X, Punto(1).Y)
                            Next
                        ElseIf (del.TipoLin = 0) _
                            Or (del.TipoLin = -1) _
                            Or (del.TipoLin = -2) Then

                            ReDim Punto(del.Num - 1)
                            ' Slot f receives vertex f+1, so the zero-based array lines up with
                            ' the 1-based vertex list; Pb serves as scratch space for each rotated
                            ' vertex.
                            For f As Integer = 0 To del.Num - 1

                                '---Punto finale
                                DistX = del.Vertex(f + 1).x - P1ClickX
                                distY = del.Vertex(f + 1).y - P1ClickY
                                thCAD.Azimut(DistX, distY, ang)
                                Pb.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                                Pb.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                                Pb.z = del.Vertex(f + 1).z

                                Punto(f).X = RealToScreenX3D(From3Dto2DX(Pb.x - OrigVista3D.x, Pb.y - OrigVista3D.y, Pb.z - OrigVista3D.z))
                                Punto(f).Y = RealToScreenY3D(From3Dto2DY(Pb.x - OrigVista3D.x, Pb.y - OrigVista3D.y, Pb.z - OrigVista3D.z))
                            Next
                            ' The rotated face is only filled with the half-transparent brush; no
                            ' outline is drawn.
                            BufferGr.FillPolygon(MyBrush, Punto)
                        End If

                    ' Only the centre is rotated, and the full circle is rebuilt around it with
                    ' the stored radius, because turning a complete circle leaves its shape
                    ' unchanged.
                    Case 3
                        '---Punto CENTRO
                        DistX = del.Vertex(1).x - P1ClickX
                        distY = del.Vertex(1).y - P1ClickY
                        thCAD.Azimut(DistX, distY, ang)
                        Pc.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                        Pc.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                        Pc.z = del.Vertex(1).z

                        ReDim Punto(200)
                        For j As Integer = 0 To 200
                            Punto(j).X = RealToScreenX3D(From3Dto2DX(Pc.x - OrigVista3D.x + del.Vertex(2).x * Math.Sin(0.031415926535897934 * j), Pc.y - OrigVista3D.y + del.Vertex(2).x * Math.Cos(0.031415926535897934 * j), Pc.z - OrigVista3D.z))
                            Punto(j).Y = RealToScreenY3D(From3Dto2DY(Pc.x - OrigVista3D.x + del.Vertex(2).x * Math.Sin(0.031415926535897934 * j), Pc.y - OrigVista3D.y + del.Vertex(2).x * Math.Cos(0.031415926535897934 * j), Pc.z - OrigVista3D.z))
                        Next
                        ' Same size guard as in the move preview: the circle is drawn only while
                        ' radius times FattScreen3D is between 1 and 100000.
                        If (del.Vertex(2).x * FattScreen3D > 1 And del.Vertex(2).x * FattScreen3D < 100000) Then
                            BufferGr.DrawPolygon(PenPuntoCAD, Punto)
                        End If
                    ' Single point: rotated like any vertex and marked with a one-pixel diagonal
                    ' stroke.
                    Case 5
                        ReDim Punto(0)
                        DistX = del.Vertex(1).x - P1ClickX
                        distY = del.Vertex(1).y - P1ClickY
                        thCAD.Azimut(DistX, distY, ang)
                        Pa.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                        Pa.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                        Pa.z = del.Vertex(1).z
                        Punto(0).X = RealToScreenX3D(From3Dto2DX(Pa.x - OrigVista3D.x, Pa.y - OrigVista3D.y, Pa.z - OrigVista3D.z))
                        Punto(0).Y = RealToScreenY3D(From3Dto2DY(Pa.x - OrigVista3D.x, Pa.y - OrigVista3D.y, Pa.z - OrigVista3D.z))
                        BufferGr.DrawLine(PenPuntoCAD, Punto(0).X, Punto(0).Y, Punto(0).X + 1, Punto(0).Y + 1)
                    ' Arc: the centre is rotated like a vertex, and the start angle Vertex(2).y is
                    ' advanced by gap so the arc turns with the selection; radius and sweep are
                    ' kept.
                    Case 4
                        '---Punto CENTRO
                        DistX = del.Vertex(1).x - P1ClickX
                        distY = del.Vertex(1).y - P1ClickY
                        thCAD.Azimut(DistX, distY, ang)
                        Pc.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                        Pc.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                        Pc.z = del.Vertex(1).z

                        ang = del.Vertex(2).y + gap
                        ' One wrap step in each direction keeps the start angle within 0 to 2π
                        ' when it is off by at most one turn; Sin and Cos would give the same
                        ' points without it. Example: 6.0 + 0.5 = 6.5 becomes 0.2168….
                        If ang > (2 * Math.PI) Then
                            ang -= 2 * Math.PI
                        End If
                        If ang < 0 Then
                            ang = (2 * Math.PI) + ang
                        End If
                        ReDim Punto(200)
                        For j As Integer = 0 To 200
                            Punto(j).X = RealToScreenX3D(From3Dto2DX(Pc.x - OrigVista3D.x + del.Vertex(2).x * Math.Sin(ang + del.Vertex(2).z / 200 * j + 1.5707963267948966), Pc.y - OrigVista3D.y + del.Vertex(2).x * Math.Cos(ang + del.Vertex(2).z / 200 * j + 1.5707963267948966), Pc.z - OrigVista3D.z))
                            Punto(j).Y = RealToScreenY3D(From3Dto2DY(Pc.x - OrigVista3D.x + del.Vertex(2).x * Math.Sin(ang + del.Vertex(2).z / 200 * j + 1.5707963267948966), Pc.y - OrigVista3D.y + del.Vertex(2).x * Math.Cos(ang + del.Vertex(2).z / 200 * j + 1.5707963267948966), Pc.z - OrigVista3D.z))
                        Next
                        ' Same size guard as case 3; DrawLines leaves the rotated arc open.
                        If (del.Vertex(2).x * FattScreen3D > 1 And del.Vertex(2).x * FattScreen3D < 100000) Then
                            BufferGr.DrawLines(PenPuntoCAD, Punto)
                        End If
                    ' Three separate rotated segments from the vertex pairs (1,2), (3,4) and
                    ' (5,6).
                    Case 12
                        ReDim Punto(1)
                        For m = 1 To 6 Step 2
                            '---Punto iniziale
                            DistX = del.Vertex(m).x - P1ClickX
                            distY = del.Vertex(m).y - P1ClickY
                            thCAD.Azimut(DistX, distY, ang)
                            Pa.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                            Pa.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                            Pa.z = del.Vertex(m).z
                            '---Punto finale
                            DistX = del.Vertex(m + 1).x - P1ClickX
                            distY = del.Vertex(m + 1).y - P1ClickY
                            thCAD.Azimut(DistX, distY, ang)
                            Pb.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                            Pb.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                            Pb.z = del.Vertex(m + 1).z

                            Punto(0).X = RealToScreenX3D(From3Dto2DX(Pa.x - OrigVista3D.x, Pa.y - OrigVista3D.y, Pa.z - OrigVista3D.z))
                            Punto(0).Y = RealToScreenY3D(From3Dto2DY(Pa.x - OrigVista3D.x, Pa.y - OrigVista3D.y, Pa.z - OrigVista3D.z))
                            Punto(1).X = RealToScreenX3D(From3Dto2DX(Pb.x - OrigVista3D.x, Pb.y - OrigVista3D.y, Pb.z - OrigVista3D.z))
                            Punto(1).Y = RealToScreenY3D(From3Dto2DY(Pb.x - OrigVista3D.x, Pb.y - OrigVista3D.y, Pb.z - OrigVista3D.z))

                            BufferGr.DrawLine(PenPuntoCAD, Punto(0).X, Punto(0).Y, Punto(1).X, Punto(1).Y)

                        Next
                End Select
            End If
        Next
        ' Pen and brush are released before the point loop, because the symbol helper draws with
        ' its own pen.
        PenPuntoCAD.Dispose()
        MyBrush.Dispose()
        ' Selected points on visible layers are rotated about the first click in plan, with z
        ' kept, and drawn at their rotated place through the shared point helper.
        For n = 1 To pt.GetCount
            Dim pto As CubeDoc.CubePuntoTopo = pt.PointByIndex(n)
            If (ly.LayerByIndex(pto.Layer).visibile = True) And (pto.Sel = True) Then
                DistX = pto.Pos.x - P1ClickX
                distY = pto.Pos.y - P1ClickY
                thCAD.Azimut(DistX, distY, ang)
                Pa.x = P1ClickX + Math.Sqrt(DistX * DistX + distY * distY) * Math.Sin(ang + gap)
                Pa.y = P1ClickY + Math.Sqrt(DistX * DistX + distY * distY) * Math.Cos(ang + gap)
                Pa.z = pto.Pos.z

                DisegnoDinamicoPuntoTopo3D(n, Pa.x, Pa.y, Pa.z, BufferGr, False)
            End If
        Next
        ' Releases the local reference to the Azimut helper.
        thCAD = Nothing
    End Sub

End Class
