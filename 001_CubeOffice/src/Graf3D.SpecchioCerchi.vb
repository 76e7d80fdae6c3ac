' Draws rubber-band previews and raster images in the 3D view, and finds a slope snap point on a
' polyline. Every drawn point goes through the same chain: subtract OrigVista3D, project with
' From3Dto2DX/From3Dto2DY, then convert to pixels with RealToScreenX3D/RealToScreenY3D. The
' preview methods take the click points and the current cursor position, build the geometry from
' them, and draw it in gray on the supplied buffer. Each method creates its own ThpCAD helper and
' its own pen. It releases them before returning.
Imports CubeDoc
Imports CubeDoc.Types
Imports AppShared

Partial Public Class Graf3D
    ''' <summary>
    ''' Previews every selected entity on a visible layer as ThpCAD.Simmetrico transforms it against
    ''' the line from the click point (P1ClickX, P1ClickY) to the cursor. Simmetrico rewrites only x
    ''' and y. Each vertex keeps its own z, so entities keep their elevation. CurPosZ and P1ClickZ
    ''' are not read.
    ''' </summary>
    Public Sub DisegnoDinamicoSpecchioCAD3D(ByVal BufferGr As Graphics, ByVal CurPosX As Double, ByVal CurPosY As Double, ByVal CurPosZ As Double, ByVal P1ClickX As Double, ByVal P1ClickY As Double, ByVal P1ClickZ As Double)

        Dim doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Layer As CubeDoc.CubeLayers = doc.GetLayers()
        Dim EntDisPianta As CubeDoc.CubeEntDisPianta = doc.GetEntDisPianta()
        Dim DashPen As New Pen(Brushes.Gray)
        ' Alpha 125 of 255 makes the fill for filled type-7 entities about half transparent, so
        ' geometry under it stays visible.
        Dim BrushRiempimento As New SolidBrush(Color.FromArgb(125, 96, 96, 96))
        Dim Dx, Dy As Double
        Dim i, k As Integer
        Dim AngoloDirezione, AngoloDirezioneCursore As Double
        Dim PIniziale As co3d
        Dim PFinale As co3d
        Dim PV() As Drawing.Point
        Dim NVertex As Integer
        Dim ThpCAD As New ThpCAD()
        Dim P1, P2 As co3d

        DashPen.DashStyle = Drawing2D.DashStyle.Solid
        DashPen.Width = 1
        ' Entity and vertex collections are 1-based here, so loops run from 1 to the count. Screen
        ' arrays start at 0, which is why PV(k - 1) is used.
        For i = 1 To EntDisPianta.GetCount()
            With EntDisPianta.EntDisPiantaByIndex(i)
                ' Only entities that are selected and on a visible layer are previewed. Everything
                ' else in the document is skipped.
                If Layer.LayerByIndex(.Layer).visibile And .Sel Then
                    Select Case .Tipo
                        Case 1, 6, 8, 11, 13, 15
                            ' Types 1, 6, 8, 11, 13 and 15 are open polylines of .Num vertices.
                            ' DrawLines joins them in order without closing back to the first
                            ' point.
                            ReDim PV(.Num - 1)
                            For k = 1 To .Num
                                'Nuova Rotazione sulla Vista
                                ThpCAD.Simmetrico(P1ClickX, P1ClickY, CurPosX, CurPosY, .Vertex(k).x, .Vertex(k).y, P1.x, P1.y)
                                ' Z is copied untransformed from the source vertex before
                                ' projecting the transformed x, y.
                                P1.z = .Vertex(k).z
                                PV(k - 1).X = RealToScreenX3D(From3Dto2DX(P1.x - OrigVista3D.x, P1.y - OrigVista3D.y, P1.z - OrigVista3D.z))
                                PV(k - 1).Y = RealToScreenY3D(From3Dto2DY(P1.x - OrigVista3D.x, P1.y - OrigVista3D.y, P1.z - OrigVista3D.z))
                            Next
                            BufferGr.DrawLines(DashPen, PV)
                        Case 9
                            ' Type 9 uses exactly three vertices. The fourth screen point repeats
                            ' the first, so DrawLines closes the triangle.
                            ReDim PV(3)
                            For k = 1 To 3
                                'Nuova Rotazione sulla Vista
                                ThpCAD.Simmetrico(P1ClickX, P1ClickY, CurPosX, CurPosY, .Vertex(k).x, .Vertex(k).y, P1.x, P1.y)
                                P1.z = .Vertex(k).z
                                PV(k - 1).X = RealToScreenX3D(From3Dto2DX(P1.x - OrigVista3D.x, P1.y - OrigVista3D.y, P1.z - OrigVista3D.z))
                                PV(k - 1).Y = RealToScreenY3D(From3Dto2DY(P1.x - OrigVista3D.x, P1.y - OrigVista3D.y, P1.z - OrigVista3D.z))
                            Next
                            PV(3) = PV(0)
                            BufferGr.DrawLines(DashPen, PV)
                        Case 3
                            'Nuova Rotazione sulla Vista
                            ThpCAD.Simmetrico(P1ClickX, P1ClickY, CurPosX, CurPosY, .Vertex(1).x, .Vertex(1).y, P1.x, P1.y)
                            P1.z = .Vertex(1).z
                            ' Type 3 is a circle centred on transformed Vertex(1) with radius
                            ' Vertex(2).x. It is sampled at 201 points with a step of PI/100, so
                            ' k=0..200 covers 0 to 2*PI. For example, k=50 gives angle PI/2: x
                            ' offset = radius, y offset = 0.
                            ReDim PV(200)
                            For k = 0 To 200
                                PV(k).X = RealToScreenX3D(From3Dto2DX(P1.x - OrigVista3D.x + .Vertex(2).x * Math.Sin(Math.PI / 100 * k), P1.y - OrigVista3D.y + .Vertex(2).x * Math.Cos(Math.PI / 100 * k), P1.z - OrigVista3D.z))
                                PV(k).Y = RealToScreenY3D(From3Dto2DY(P1.x - OrigVista3D.x + .Vertex(2).x * Math.Sin(Math.PI / 100 * k), P1.y - OrigVista3D.y + .Vertex(2).x * Math.Cos(Math.PI / 100 * k), P1.z - OrigVista3D.z))
                            Next
                            BufferGr.DrawPolygon(DashPen, PV)
                        Case 5
                            ' Type 5 is a single point, drawn as a one-pixel diagonal stroke so it
                            ' stays visible.
                            ReDim PV(0)
                            ThpCAD.Simmetrico(P1ClickX, P1ClickY, CurPosX, CurPosY, .Vertex(1).x, .Vertex(1).y, P1.x, P1.y)
                            P1.z = .Vertex(1).z
                            PV(0).X = RealToScreenX3D(From3Dto2DX(P1.x - OrigVista3D.x, P1.y - OrigVista3D.y, P1.z - OrigVista3D.z))
                            PV(0).Y = RealToScreenY3D(From3Dto2DY(P1.x - OrigVista3D.x, P1.y - OrigVista3D.y, P1.z - OrigVista3D.z))
                            BufferGr.DrawLine(DashPen, PV(0).X, PV(0).Y, PV(0).X + 1, PV(0).Y + 1)
                        Case 4
                            'Nuova Rotazione sulla Vista
                            ThpCAD.Simmetrico(P1ClickX, P1ClickY, CurPosX, CurPosY, .Vertex(1).x, .Vertex(1).y, P1.x, P1.y)
                            P1.z = .Vertex(1).z
                            ' The second point lies Vertex(2).x away from Vertex(1), at angle
                            ' Vertex(2).y + PI/2, with sin giving the x offset and cos the y
                            ' offset. Both points are then transformed so a direction can be taken
                            ' between them.
                            Dx = .Vertex(1).x + .Vertex(2).x * Math.Sin(.Vertex(2).y + Math.PI / 2)
                            Dy = .Vertex(1).y + .Vertex(2).x * Math.Cos(.Vertex(2).y + Math.PI / 2)
                            ThpCAD.Simmetrico(P1ClickX, P1ClickY, CurPosX, CurPosY, Dx, Dy, P2.x, P2.y)
                            P2.z = .Vertex(1).z
                            Dx = P2.x - P1.x
                            Dy = P2.y - P1.y
                            ThpCAD.Azimut(Dx, Dy, AngoloDirezione)
                            ThpCAD.AzimutToDirez(AngoloDirezione)
                        Case 7
                            'Nuova Rotazione sulla Vista
                            If .TipoLin > 0 Then
                                ' With TipoLin > 0, the vertices after the first .Num (index
                                ' .Num+1 up to the array's upper bound) are read as independent
                                ' pairs. Each pair is drawn as its own segment.
                                NVertex = .Vertex.GetUpperBound(0)
                                ReDim PV(1)
                                For k = .Num + 1 To NVertex Step 2
                                    'Nuova Rotazione sulla Vista
                                    ThpCAD.Simmetrico(P1ClickX, P1ClickY, CurPosX, CurPosY, .Vertex(k).x, .Vertex(k).y, PIniziale.x, PIniziale.y)
                                    ThpCAD.Simmetrico(P1ClickX, P1ClickY, CurPosX, CurPosY, .Vertex(k + 1).x, .Vertex(k + 1).y, PFinale.x, PFinale.y)
                                    PIniziale.z = .Vertex(k).z
                                    PFinale.z = .Vertex(k + 1).z
                                    PV(0).X = RealToScreenX3D(From3Dto2DX(PIniziale.x - OrigVista3D.x, PIniziale.y - OrigVista3D.y, PIniziale.z - OrigVista3D.z))
                                    PV(0).Y = RealToScreenY3D(From3Dto2DY(PIniziale.x - OrigVista3D.x, PIniziale.y - OrigVista3D.y, PIniziale.z - OrigVista3D.z))
                                    PV(1).X = RealToScreenX3D(From3Dto2DX(PFinale.x - OrigVista3D.x, PFinale.y - OrigVista3D.y, PFinale.z - OrigVista3D.z))
                                    PV(1).Y = RealToScreenY3D(From3Dto2DY(PFinale.x - OrigVista3D.x, PFinale.y - OrigVista3D.y, PFinale.z - OrigVista3D.z))
                                    BufferGr.DrawLine(DashPen, PV(0).X, PV(0).Y, PV(1).X, PV(1).Y)
                                Next
                            ElseIf .TipoLin = 0 Or .TipoLin = -1 Or .TipoLin = -2 Then
                                ' With TipoLin 0, -1 or -2, the first .Num vertices form a polygon
                                ' that is filled with the translucent brush instead of outlined.
                                ReDim PV(.Num - 1)
                                For k = 0 To .Num - 1
                                    'Nuova Rotazione sulla Vista
                                    ThpCAD.Simmetrico(P1ClickX, P1ClickY, CurPosX, CurPosY, .Vertex(k + 1).x, .Vertex(k + 1).y, P1.x, P1.y)
                                    P1.z = .Vertex(k + 1).z
                                    PV(k).X = RealToScreenX3D(From3Dto2DX(P1.x - OrigVista3D.x, P1.y - OrigVista3D.y, P1.z - OrigVista3D.z))
                                    PV(k).Y = RealToScreenY3D(From3Dto2DY(P1.x - OrigVista3D.x, P1.y - OrigVista3D.y, P1.z - OrigVista3D.z))
                                Next
                                BufferGr.FillPolygon(BrushRiempimento, PV)
                            End If
                        Case 12
                            ' Type 12 has six vertices, drawn as three separate segments: 1-2, 3-4
                            ' and 5-6.
                            ReDim PV(1)
                            For k = 1 To 6 Step 2
                                'Nuova Rotazione sulla Vista
                                ThpCAD.Simmetrico(P1ClickX, P1ClickY, CurPosX, CurPosY, .Vertex(k).x, .Vertex(k).y, PIniziale.x, PIniziale.y)
                                ThpCAD.Simmetrico(P1ClickX, P1ClickY, CurPosX, CurPosY, .Vertex(k + 1).x, .Vertex(k + 1).y, PFinale.x, PFinale.y)
                                PIniziale.z = .Vertex(k).z
                                PFinale.z = .Vertex(k + 1).z
                                PV(0).X = RealToScreenX3D(From3Dto2DX(PIniziale.x - OrigVista3D.x, PIniziale.y - OrigVista3D.y, PIniziale.z - OrigVista3D.z))
                                PV(0).Y = RealToScreenY3D(From3Dto2DY(PIniziale.x - OrigVista3D.x, PIniziale.y - OrigVista3D.y, PIniziale.z - OrigVista3D.z))
                                PV(1).X = RealToScreenX3D(From3Dto2DX(PFinale.x - OrigVista3D.x, PFinale.y - OrigVista3D.y, PFinale.z - OrigVista3D.z))
                                PV(1).Y = RealToScreenY3D(From3Dto2DY(PFinale.x - OrigVista3D.x, PFinale.y - OrigVista3D.y, PFinale.z - OrigVista3D.z))
                                BufferGr.DrawLine(DashPen, PV(0).X, PV(0).Y, PV(1).X, PV(1).Y)
                            Next
                    End Select
                End If
            End With
        Next i
        ThpCAD = Nothing
        DashPen.Dispose()
        BrushRiempimento.Dispose()
    End Sub
    ''' <summary>
    ''' Previews a circle in the horizontal plane at the first click's z, using 201 projected
    ''' samples. With Tipo 0 the centre is the first click and the cursor sets the radius. Tipo 1
    ''' treats click-to-cursor as a diameter. Tipo 2 uses the circle through both clicks and the
    ''' cursor. Any other Tipo leaves centre and radius at zero.
    ''' </summary>
    Public Sub DisegnaCerchio3D(ByVal BufferGr As Graphics, ByVal CurPosX As Double, ByVal CurPosY As Double, ByVal CurPosZ As Double, ByVal P1ClickX As Double, ByVal P1ClickY As Double, ByVal P1ClickZ As Double, ByVal P2ClickX As Double, ByVal P2ClickY As Double, ByVal P2ClickZ As Double, ByVal Tipo As Short)

        Dim DashPen As New Pen(Brushes.Gray)
        Dim Dx, Dy As Double
        Dim Pv() As Drawing.Point
        Dim i As Integer

        Dim Centro As co3d
        Dim Raggio As Single

        Dim ThpCAD As New ThpCAD

        DashPen.DashStyle = Drawing2D.DashStyle.Solid
        DashPen.Width = 1

        ' Example with first click (0,0) and cursor (6,8): Dx=6 and Dy=8. Tipo 0 gives radius 10;
        ' Tipo 1 gives centre (3,4) and radius 5.
        Dx = CurPosX - P1ClickX
        Dy = CurPosY - P1ClickY
        Select Case Tipo
            Case 0
                Centro.x = P1ClickX
                Centro.y = P1ClickY
                Centro.z = P1ClickZ
                Raggio = Math.Sqrt(Dx * Dx + Dy * Dy)
            Case 1
                Centro.x = P1ClickX + (Dx) / 2
                Centro.y = P1ClickY + (Dy) / 2
                Centro.z = P1ClickZ
                Raggio = Math.Sqrt(Dx * Dx + Dy * Dy) / 2
            Case 2
                'il circ passante x 3 pti è piano e ha dir perpend al piano
                ThpCAD.CerchioPer3Pti(P1ClickX, P1ClickY, P2ClickX, P2ClickY, CurPosX, CurPosY, Centro.x, Centro.y, Raggio)
                ' CerchioPer3Pti only works in x, y, so the circle is placed at the first click's
                ' elevation.
                Centro.z = P1ClickZ
        End Select
        ThpCAD = Nothing
        ' Uses the same sampling as the type-3 circle in the mirror preview: k*PI/100 for
        ' k=0..200, sin for the x offset, cos for the y offset.
        ReDim Pv(200)
        For i = 0 To 200
            Pv(i).X = RealToScreenX3D(From3Dto2DX(Centro.x - OrigVista3D.x + Raggio * Math.Sin(Math.PI / 100 * i), Centro.y - OrigVista3D.y + Raggio * Math.Cos(Math.PI / 100 * i), Centro.z - OrigVista3D.z))
            Pv(i).Y = RealToScreenY3D(From3Dto2DY(Centro.x - OrigVista3D.x + Raggio * Math.Sin(Math.PI / 100 * i), Centro.y - OrigVista3D.y + Raggio * Math.Cos(Math.PI / 100 * i), Centro.z - OrigVista3D.z))
        Next i
        BufferGr.DrawPolygon(DashPen, Pv)
        DashPen.Dispose()
    End Sub
    ''' <summary>
    ''' Previews an arc in the plane at the first click's z, sampled at 201 points from a start
    ''' angle through a sweep angle. Tipo 0 fits the circle through click 1, click 2 and the cursor,
    ''' and sweeps from click 1 to the cursor. Tipo 1 fits it through click 1, the cursor and click
    ''' 2, and sweeps from click 1 to click 2. Other Tipo values leave the radius at zero, which the
    ''' final size test skips.
    ''' </summary>
    Public Sub DisegnaArco3D(ByVal BufferGr As Graphics, ByVal CurPosX As Double, ByVal CurPosY As Double, ByVal CurPosZ As Double, ByVal P1ClickX As Double, ByVal P1ClickY As Double, ByVal P1ClickZ As Double, ByVal P2ClickX As Double, ByVal P2ClickY As Double, ByVal P2ClickZ As Double, ByVal Tipo As Short)

        Dim DashPen As New Pen(Brushes.Gray)
        Dim Dx, Dy As Double
        Dim AngoloIniziale, AngoloTotale As Double
        Dim Pv() As Drawing.Point
        Dim i As Integer

        Dim Centro As co3d
        Dim Raggio As Single

        Dim ThpCAD As New ThpCAD

        DashPen.DashStyle = Drawing2D.DashStyle.Solid
        DashPen.Width = 1
        Select Case Tipo
            Case 0
                'centro x 3 punti
                ThpCAD.CerchioPer3Pti(P1ClickX, P1ClickY, P2ClickX, P2ClickY, CurPosX, CurPosY, Centro.x, Centro.y, Raggio)
                ' A radius of zero or less from CerchioPer3Pti means no usable circle. The method
                ' then frees its objects and returns without drawing.
                If Raggio > 0 Then
                    'Vertice iniziale
                    Dx = P1ClickX - Centro.x
                    Dy = P1ClickY - Centro.y
                    ThpCAD.Azimut(Dx, Dy, AngoloIniziale)
                    ThpCAD.AzimutToDirez(AngoloIniziale)
                    Dx = CurPosX - Centro.x
                    Dy = CurPosY - Centro.y
                    ThpCAD.Azimut(Dx, Dy, AngoloTotale)
                    ThpCAD.AzimutToDirez(AngoloTotale)
                    Centro.z = P1ClickZ
                    ' The sweep is end minus start, wrapped into 0..2*PI. For example, start 1.5
                    ' and end 0.5 give -1, which becomes 2*PI - 1, about 5.283.
                    AngoloTotale = AngoloTotale - AngoloIniziale
                    If AngoloTotale < 0 Then AngoloTotale = 2 * Math.PI + AngoloTotale
                Else
                    ThpCAD = Nothing
                    DashPen.Dispose()
                    Exit Sub
                End If
            Case 1
                ' Same as Tipo 0, but the cursor is passed as the middle point and click 2 is
                ' where the arc ends.
                ThpCAD.CerchioPer3Pti(P1ClickX, P1ClickY, CurPosX, CurPosY, P2ClickX, P2ClickY, Centro.x, Centro.y, Raggio)
                If Raggio > 0 Then
                    Dx = P1ClickX - Centro.x
                    Dy = P1ClickY - Centro.y
                    ThpCAD.Azimut(Dx, Dy, AngoloIniziale)
                    ThpCAD.AzimutToDirez(AngoloIniziale)
                    Dx = P2ClickX - Centro.x
                    Dy = P2ClickY - Centro.y
                    ThpCAD.Azimut(Dx, Dy, AngoloTotale)
                    ThpCAD.AzimutToDirez(AngoloTotale)
                    Centro.z = P1ClickZ
                    AngoloTotale = AngoloTotale - AngoloIniziale
                    If AngoloTotale < 0 Then AngoloTotale = (2 * Math.PI + AngoloTotale)
                Else
                    ThpCAD = Nothing
                    DashPen.Dispose()
                    Exit Sub
                End If
        End Select
        'CONVERSIONE
        ThpCAD = Nothing
        ReDim Pv(200)
        For i = 0 To 200
            ' Sample i lies at start + sweep*i/200, plus PI/2, with sin for x and cos for y, so
            ' i=0 and i=200 are the two arc ends. The same PI/2 offset appears in the type-4 case
            ' of the mirror preview.
            Pv(i).X = RealToScreenX3D(From3Dto2DX(Centro.x - OrigVista3D.x + Raggio * Math.Sin(AngoloIniziale + AngoloTotale / 200 * i + Math.PI / 2), Centro.y - OrigVista3D.y + Raggio * Math.Cos(AngoloIniziale + AngoloTotale / 200 * i + Math.PI / 2), Centro.z - OrigVista3D.z))
            Pv(i).Y = RealToScreenY3D(From3Dto2DY(Centro.x - OrigVista3D.x + Raggio * Math.Sin(AngoloIniziale + AngoloTotale / 200 * i + Math.PI / 2), Centro.y - OrigVista3D.y + Raggio * Math.Cos(AngoloIniziale + AngoloTotale / 200 * i + Math.PI / 2), Centro.z - OrigVista3D.z))
        Next
        ' The arc is drawn only when its radius scaled by FattScreen3D is between 1 and 100000.
        ' This drops arcs that would be sub-pixel or enormous on screen, including the zero-radius
        ' case.
        If Raggio * FattScreen3D > 1 And Raggio * FattScreen3D < 100000 Then BufferGr.DrawLines(DashPen, Pv)
        DashPen.Dispose()
    End Sub
    ''' <summary>
    ''' Finds where a slope of Pend from point (pPx, pPy, pPz) meets the polyline entity idxP. On
    ''' success it returns True and writes the point to pTrX/pTrY/pTrZ; otherwise it returns False
    ''' and leaves them unchanged. Only types 1, 6, 8, 11, 13 and 15 are searched; type 9 passes the
    ''' second check but never gets a hit.
    ''' </summary>
    Public Function OsnapInterPendenza(ByVal idxP As Integer, ByVal Pend As Single, ByVal pPx As Double, ByVal pPy As Double, ByVal pPz As Double, ByVal CurPos As Drawing.Point, ByRef pTrX As Double, ByRef pTrY As Double, ByRef pTrZ As Double) As Boolean
        Dim doc As CubeDoc.CubeDocument
        Dim EntDisPianta As CubeDoc.CubeEntDisPianta
        Dim RaggioPendenza As Single
        Dim K As Short
        Dim x1InterLinea, y1InterLinea, x2InterLinea, y2InterLinea As Double
        Dim ThpCAD As New ThpCAD()
        Dim P1Intercect, P2Intercect As co3d

        EntDisPianta = getActiveDocument().GetEntDisPianta()
        ' A point with x=0 and y=0 is used to mean "not found", so an intersection lying exactly
        ' at that x, y is treated as no intersection.
        P1Intercect.x = 0
        P1Intercect.y = 0
        P1Intercect.z = 0

        P2Intercect.x = 0
        P2Intercect.y = 0
        P2Intercect.z = 0

        With EntDisPianta.EntDisPiantaByIndex(idxP)
            Select Case .Tipo
                Case 1, 6, 8, 11, 13, 15
                    For K = 1 To .Num - 1
                        ' The radius is the horizontal distance at which a slope of Pend percent
                        ' covers the height difference to the segment's start vertex. For example,
                        ' a height difference of 2 with Pend 5 gives 2*100/5 = 40.
                        RaggioPendenza = Math.Abs(((.Vertex(K).z - pPz) * 100) / Pend)
                        ' Each segment K to K+1 is intersected with that circle around (pPx, pPy).
                        ' Return code 1 takes the first point, code 2 the second, and code 3 both.
                        ' A single hit fills P1Intercect first, and later hits overwrite
                        ' P2Intercect, so only the first and last hits survive.
                        If ThpCAD.RealIntersectionLineCircle(.Vertex(K).x, .Vertex(K).y, .Vertex(K + 1).x, .Vertex(K + 1).y, pPx, pPy, RaggioPendenza, x1InterLinea, y1InterLinea, x2InterLinea, y2InterLinea) = 1 Then
                            If P1Intercect.x = 0 And P1Intercect.y = 0 Then
                                P1Intercect.x = x1InterLinea
                                P1Intercect.y = y1InterLinea
                                P1Intercect.z = .Vertex(K).z
                            Else
                                P2Intercect.x = x1InterLinea
                                P2Intercect.y = y1InterLinea
                                P2Intercect.z = .Vertex(K).z
                            End If
                        ElseIf ThpCAD.RealIntersectionLineCircle(.Vertex(K).x, .Vertex(K).y, .Vertex(K + 1).x, .Vertex(K + 1).y, pPx, pPy, RaggioPendenza, x1InterLinea, y1InterLinea, x2InterLinea, y2InterLinea) = 2 Then
                            If P1Intercect.x = 0 And P1Intercect.y = 0 Then
                                P1Intercect.x = x2InterLinea
                                P1Intercect.y = y2InterLinea
                                P1Intercect.z = .Vertex(K).z
                            Else
                                P2Intercect.x = x2InterLinea
                                P2Intercect.y = y2InterLinea
                                P2Intercect.z = .Vertex(K).z
                            End If
                        ElseIf ThpCAD.RealIntersectionLineCircle(.Vertex(K).x, .Vertex(K).y, .Vertex(K + 1).x, .Vertex(K + 1).y, pPx, pPy, RaggioPendenza, x1InterLinea, y1InterLinea, x2InterLinea, y2InterLinea) = 3 Then
                            ' Code 3 replaces both stored points with this segment's pair,
                            ' discarding any hits found on earlier segments.
                            P1Intercect.x = x1InterLinea
                            P1Intercect.y = y1InterLinea
                            P1Intercect.z = .Vertex(K).z
                            P2Intercect.x = x2InterLinea
                            P2Intercect.y = y2InterLinea
                            P2Intercect.z = .Vertex(K).z
                        End If
                    Next K
            End Select
        End With

        ' Each hit takes the z of the start vertex of its segment, not a value interpolated along
        ' the segment or taken from pPz.
        Select Case EntDisPianta.EntDisPiantaByIndex(idxP).Tipo
            Case 1, 6, 8, 9, 11, 13, 15
                ThpCAD = Nothing
                If (Not (P1Intercect.x = 0) Or Not (P1Intercect.y = 0)) And (Not (P2Intercect.x = 0) Or Not (P2Intercect.y = 0)) Then 'Intersecan 2 punti
                    ' When both points exist, each is projected to screen pixels and measured
                    ' against the cursor. The nearer one wins, and a tie goes to P1Intercect.
                    If Math.Sqrt((RealToScreenX3D(From3Dto2DX(P1Intercect.x - OrigVista3D.x, P1Intercect.y - OrigVista3D.y, P1Intercect.z - OrigVista3D.z)) - CurPos.X) ^ 2 + (RealToScreenY3D(From3Dto2DY(P1Intercect.x - OrigVista3D.x, P1Intercect.y - OrigVista3D.y, P1Intercect.z - OrigVista3D.z)) - CurPos.Y) ^ 2) <= Math.Sqrt((RealToScreenX3D(From3Dto2DX(P2Intercect.x - OrigVista3D.x, P2Intercect.y - OrigVista3D.y, P2Intercect.z - OrigVista3D.z)) - CurPos.X) ^ 2 + (RealToScreenY3D(From3Dto2DY(P2Intercect.x - OrigVista3D.x, P2Intercect.y - OrigVista3D.y, P2Intercect.z - OrigVista3D.z)) - CurPos.Y) ^ 2) Then
                        pTrX = P1Intercect.x
                        pTrY = P1Intercect.y
                        pTrZ = P1Intercect.z
                        Return True
                    Else
                        pTrX = P2Intercect.x
                        pTrY = P2Intercect.y
                        pTrZ = P2Intercect.z
                        Return True
                    End If
                ElseIf (Not (P1Intercect.x = 0) Or Not (P1Intercect.y = 0)) And P2Intercect.x = 0 And P2Intercect.y = 0 Then
                    pTrX = P1Intercect.x
                    pTrY = P1Intercect.y
                    pTrZ = P1Intercect.z
                    Return True
                ElseIf (Not (P2Intercect.x = 0) Or Not (P2Intercect.y = 0)) And P1Intercect.x = 0 And P1Intercect.y = 0 Then
                    pTrX = P2Intercect.x
                    pTrY = P2Intercect.y
                    pTrZ = P2Intercect.z
                    Return True
                Else
                    ' No intersection was recorded on any segment.
                    Return False
                End If
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Draws each raster on a visible layer as a flat image at height Elevazione, mapped onto its
    ''' projected footprint. In Fast mode without ZoomRasOn only the outline is drawn. RasterBordo
    ''' adds the outline in every mode.
    ''' </summary>
    Public Sub DisegnaRaster3D(ByVal BufferGraphic As Graphics, ByVal Fast As Boolean, ByVal ZoomRasOn As Boolean, ByVal RasterBordo As Boolean, ByVal Elevazione As Double)
        Dim doc As CubeDoc.CubeDocument
        Dim rec As Rectangle
        Dim imageAttributes1 As New System.Drawing.Imaging.ImageAttributes()
        Dim colormatrix As System.Drawing.Imaging.ColorMatrix
        Dim Composizionecolore As Single()()
        Dim PvRot(2), PvRotTot(3) As Drawing.Point
        Dim MaxIndex As Integer
        Dim red, green, blue As Single
        Dim i As Integer

        Dim Layer As CubeLayers
        Dim EntRaster As CubeEntRaster
        Dim DisegnoRaster_ As RasterImage
        Dim DashPen As New Pen(Brushes.Gray)

        doc = getActiveDocument()
        Layer = doc.GetLayers()
        EntRaster = doc.GetEntRaster()

        MaxIndex = EntRaster.GetCount()

        For i = 1 To MaxIndex
            DisegnoRaster_ = EntRaster.EntRasterByIndex(i)
            ' Rasters on layer 0 or below are never drawn.
            If DisegnoRaster_.Layer > 0 Then
                With Layer.LayerByIndex(DisegnoRaster_.Layer)
                    If .visibile Then
                        ' Any exception while drawing one raster is caught and ignored, so the
                        ' loop moves on to the next raster.
                        Try
                            'Applico prima rotazione e roto-traslazione
                            PvRot(2).X = RealToScreenX3D(From3Dto2DX(DisegnoRaster_.Origine.x - OrigVista3D.x, DisegnoRaster_.Origine.y - OrigVista3D.y, Elevazione - OrigVista3D.z))
                            PvRot(2).Y = RealToScreenY3D(From3Dto2DY(DisegnoRaster_.Origine.x - OrigVista3D.x, DisegnoRaster_.Origine.y - OrigVista3D.y, Elevazione - OrigVista3D.z))
                            PvRot(1).X = RealToScreenX3D(From3Dto2DX(DisegnoRaster_.Origine.x + (DisegnoRaster_.Bmp.Width * DisegnoRaster_.FattScalaX) - OrigVista3D.x, DisegnoRaster_.Origine.y + (DisegnoRaster_.Bmp.Height * DisegnoRaster_.FattScalaY) - OrigVista3D.y, Elevazione - OrigVista3D.z))
                            PvRot(1).Y = RealToScreenY3D(From3Dto2DY(DisegnoRaster_.Origine.x + (DisegnoRaster_.Bmp.Width * DisegnoRaster_.FattScalaX) - OrigVista3D.x, DisegnoRaster_.Origine.y + (DisegnoRaster_.Bmp.Height * DisegnoRaster_.FattScalaY) - OrigVista3D.y, Elevazione - OrigVista3D.z))
                            PvRot(0).X = RealToScreenX3D(From3Dto2DX(DisegnoRaster_.Origine.x - OrigVista3D.x, DisegnoRaster_.Origine.y + (DisegnoRaster_.Bmp.Height * DisegnoRaster_.FattScalaY) - OrigVista3D.y, Elevazione - OrigVista3D.z))
                            PvRot(0).Y = RealToScreenY3D(From3Dto2DY(DisegnoRaster_.Origine.x - OrigVista3D.x, DisegnoRaster_.Origine.y + (DisegnoRaster_.Bmp.Height * DisegnoRaster_.FattScalaY) - OrigVista3D.y, Elevazione - OrigVista3D.z))
                            ' The four outline corners are taken in order around the footprint:
                            ' high-y left, high-y right, low-y right (computed here), and Origine.
                            PvRotTot(0) = PvRot(0)
                            PvRotTot(1) = PvRot(1)
                            PvRotTot(2).X = RealToScreenX3D(From3Dto2DX(DisegnoRaster_.Origine.x + (DisegnoRaster_.Bmp.Width * DisegnoRaster_.FattScalaX) - OrigVista3D.x, DisegnoRaster_.Origine.y - OrigVista3D.y, Elevazione - OrigVista3D.z))
                            PvRotTot(2).Y = RealToScreenY3D(From3Dto2DY(DisegnoRaster_.Origine.x + (DisegnoRaster_.Bmp.Width * DisegnoRaster_.FattScalaX) - OrigVista3D.x, DisegnoRaster_.Origine.y - OrigVista3D.y, Elevazione - OrigVista3D.z))
                            PvRotTot(3) = PvRot(2)

                            ' The source rectangle is the whole bitmap, so the full image is
                            ' stretched over the footprint.
                            rec.X = 0
                            rec.Y = 0
                            rec.Width = DisegnoRaster_.Bmp.Width
                            rec.Height = DisegnoRaster_.Bmp.Height

                            If Not Fast Or ZoomRasOn = True Then
                                'Assegno prima il bordo
                                If DisegnoRaster_.PaletteByLayer Then
                                    red = GlobalColorTable.GlobalColorTable.ColorTable(.colore).R / 255
                                    green = GlobalColorTable.GlobalColorTable.ColorTable(.colore).G / 255
                                    blue = GlobalColorTable.GlobalColorTable.ColorTable(.colore).B / 255
                                    ' In this 5x5 matrix the identity block keeps each channel,
                                    ' and the last row adds the layer colour's R, G and B as
                                    ' fractions of 1. For example, a layer colour of (255,0,0)
                                    ' adds 1 to red, pushing every pixel's red channel to full.
                                    Composizionecolore = New Single()() {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {red, green, blue, 0, 1}}
                                    colormatrix = New System.Drawing.Imaging.ColorMatrix(Composizionecolore)
                                    imageAttributes1.SetColorMatrix(colormatrix)
                                    BufferGraphic.DrawImage(DisegnoRaster_.Bmp, PvRot, rec, GraphicsUnit.Pixel, imageAttributes1)
                                Else
                                    BufferGraphic.DrawImage(DisegnoRaster_.Bmp, PvRot, rec, GraphicsUnit.Pixel)
                                End If
                            Else
                                ' Fast redraws without ZoomRasOn skip the bitmap and draw only the
                                ' footprint outline.
                                BufferGraphic.DrawPolygon(DashPen, PvRotTot)
                            End If
                            If RasterBordo Then
                                BufferGraphic.DrawPolygon(DashPen, PvRotTot)
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End With

            End If
        Next i
        imageAttributes1.Dispose()
        DashPen.Dispose()
    End Sub
End Class
