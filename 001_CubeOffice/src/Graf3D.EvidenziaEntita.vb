' Draws and hit-tests the notable points of one drawing entity of the active document in the 3D
' view, using the entity's Tipo to decide which points count: endpoints and midpoint, a single
' vertex, every vertex plus a mean point, or three vertices plus their centroid. Each point is
' taken relative to OrigVista3D, projected to 2D with From3Dto2DX/From3Dto2DY, then mapped to
' pixels with RealToScreenX3D/RealToScreenY3D. PuntiNotevoliEnt3D paints a marker on all such
' points. EvidenziaPuntoNotevoliEnt paints a larger red square over only the first point that
' SiPuntoSel3D accepts for the given cursor position. The highlight is 10 pixels against an
' 8-pixel marker, so if it is drawn after the markers into the same buffer it covers the marker.
Imports CubeDoc.Types
Imports CubeADriver

Partial Public Class Graf3D
#Region "rendering 3D"


#End Region


    ''' <summary>
    ''' Does nothing unless the entity at idEnt has Sel set. It checks candidate points in a fixed
    ''' order and draws only the first one SiPuntoSel3D accepts, then returns. Vertices are
    ''' therefore tested before midpoints and centroids, and a vertex wins when both lie under the
    ''' cursor. The brush is disposed on each early exit and once more at the end, for the case
    ''' where no point matched or Tipo is not listed.
    ''' </summary>
    Public Sub EvidenziaPuntoNotevoliEnt(ByVal idEnt As Integer, ByVal cdsx As Single, ByVal cdsy As Single, ByVal BufferGr As Graphics)
        Dim ent As CubeDoc.Types.Disegno
        Dim cc As CubeDoc.Types.co2d()
        Dim co As CubeDoc.Types.co3d
        Dim i As Integer
        Dim pennelloPunto As SolidBrush
        Dim lw As Short
        Dim e As ThpCAD

        ent = var_global.getActiveDocument.GetEntDisPianta.EntDisPiantaByIndex(idEnt)
        If ent.Sel Then
            ' Only indexes 1 to 3 are used below, and the upper bound of 7 leaves room for them.
            ReDim cc(7)
            pennelloPunto = New SolidBrush(Color.FromArgb(255, 250, 0, 0))
            e = New ThpCAD
            ' The value from the dim_sa setting goes to every SiPuntoSel3D call as its last
            ' argument, together with the cursor coordinates cdsx/cdsy.
            lw = My.Settings.dim_sa
            Select Case ent.Tipo
                Case 1, 11
                    cc(1).x = From3Dto2DX(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)
                    cc(1).y = From3Dto2DY(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)
                    cc(2).x = From3Dto2DX(ent.Vertex(2).x - Me.OrigVista3D.x, ent.Vertex(2).y - Me.OrigVista3D.y, ent.Vertex(2).z - Me.OrigVista3D.z)
                    cc(2).y = From3Dto2DY(ent.Vertex(2).x - Me.OrigVista3D.x, ent.Vertex(2).y - Me.OrigVista3D.y, ent.Vertex(2).z - Me.OrigVista3D.z)
                    ' The midpoint is averaged from the two projected endpoints in 2D, not in 3D.
                    ' For example, cc(1)=(0,0) and cc(2)=(10,4) give cc(3)=(5,2).
                    cc(3).x = (cc(1).x + cc(2).x) / 2
                    cc(3).y = (cc(1).y + cc(2).y) / 2

                    ' The order is endpoint 1, endpoint 2, then midpoint, so the midpoint is
                    ' reported only when neither endpoint is accepted.
                    For i = 1 To 3
                        If SiPuntoSel3D(cc(i).x, cc(i).y, cdsx, cdsy, lw) Then
                            ' The rectangle starts 5 pixels left of and above the projected point
                            ' and is 10 pixels wide, so it is centred on the point.
                            BufferGr.FillRectangle(pennelloPunto, RealToScreenX3D(cc(i).x) - 5, RealToScreenY3D(cc(i).y) - 5, 10, 10)
                            pennelloPunto.Dispose()
                            Exit Sub
                        End If
                    Next


                ' Tipo 3, 4 and 5 have the same body: only Vertex(1) is projected and tested.
                Case 3
                    cc(1).x = From3Dto2DX(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)
                    cc(1).y = From3Dto2DY(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)
                    If SiPuntoSel3D(cc(1).x, cc(1).y, cdsx, cdsy, lw) Then
                        BufferGr.FillRectangle(pennelloPunto, RealToScreenX3D(cc(1).x) - 5, RealToScreenY3D(cc(1).y) - 5, 10, 10)
                        pennelloPunto.Dispose()
                        Exit Sub
                    End If

                Case 4
                    cc(1).x = From3Dto2DX(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)
                    cc(1).y = From3Dto2DY(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)
                    If SiPuntoSel3D(cc(1).x, cc(1).y, cdsx, cdsy, lw) Then
                        BufferGr.FillRectangle(pennelloPunto, RealToScreenX3D(cc(1).x) - 5, RealToScreenY3D(cc(1).y) - 5, 10, 10)
                        pennelloPunto.Dispose()
                        Exit Sub
                    End If
                Case 5
                    cc(1).x = From3Dto2DX(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)
                    cc(1).y = From3Dto2DY(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)
                    If SiPuntoSel3D(cc(1).x, cc(1).y, cdsx, cdsy, lw) Then
                        BufferGr.FillRectangle(pennelloPunto, RealToScreenX3D(cc(1).x) - 5, RealToScreenY3D(cc(1).y) - 5, 10, 10)
                        pennelloPunto.Dispose()
                        Exit Sub
                    End If
                Case 6, 7, 8, 13, 15
                    ' The loop runs over Vertex(1) to Vertex(Num) and reuses slot cc(1) for each
                    ' one. The first vertex accepted ends the method.
                    For i = 1 To ent.Num
                        cc(1).x = From3Dto2DX(ent.Vertex(i).x - Me.OrigVista3D.x, ent.Vertex(i).y - Me.OrigVista3D.y, ent.Vertex(i).z - Me.OrigVista3D.z)
                        cc(1).y = From3Dto2DY(ent.Vertex(i).x - Me.OrigVista3D.x, ent.Vertex(i).y - Me.OrigVista3D.y, ent.Vertex(i).z - Me.OrigVista3D.z)
                        If SiPuntoSel3D(cc(1).x, cc(1).y, cdsx, cdsy, lw) Then
                            BufferGr.FillRectangle(pennelloPunto, RealToScreenX3D(cc(1).x) - 5, RealToScreenY3D(cc(1).y) - 5, 10, 10)
                            pennelloPunto.Dispose()
                            Exit Sub
                        End If
                    Next

                    ' The components of co are handed to BaricPoliline3D, and whatever co holds
                    ' afterwards is projected and tested as the last candidate for this entity.
                    Call BaricPoliline3D(ent, co.x, co.y, co.z)
                    cc(1).x = From3Dto2DX(co.x - Me.OrigVista3D.x, co.y - Me.OrigVista3D.y, co.z - Me.OrigVista3D.z)
                    cc(1).y = From3Dto2DY(co.x - Me.OrigVista3D.x, co.y - Me.OrigVista3D.y, co.z - Me.OrigVista3D.z)

                    If SiPuntoSel3D(cc(1).x, cc(1).y, cdsx, cdsy, lw) Then
                        BufferGr.FillRectangle(pennelloPunto, RealToScreenX3D(cc(1).x) - 5, RealToScreenY3D(cc(1).y) - 5, 10, 10)
                        pennelloPunto.Dispose()
                        Exit Sub
                    End If


                Case 9
                    For i = 1 To 3
                        cc(1).x = From3Dto2DX(ent.Vertex(i).x - Me.OrigVista3D.x, ent.Vertex(i).y - Me.OrigVista3D.y, ent.Vertex(i).z - Me.OrigVista3D.z)
                        cc(1).y = From3Dto2DY(ent.Vertex(i).x - Me.OrigVista3D.x, ent.Vertex(i).y - Me.OrigVista3D.y, ent.Vertex(i).z - Me.OrigVista3D.z)
                        If SiPuntoSel3D(cc(1).x, cc(1).y, cdsx, cdsy, lw) Then
                            BufferGr.FillRectangle(pennelloPunto, RealToScreenX3D(cc(1).x) - 5, RealToScreenY3D(cc(1).y) - 5, 10, 10)
                            pennelloPunto.Dispose()
                            Exit Sub
                        End If
                    Next

                    ' The centroid is the plain mean of the three vertices in 3D. For example,
                    ' (0,0,0), (3,0,0) and (0,3,0) give (1,1,0). It is tested only after all three
                    ' vertices have failed.
                    co.x = (ent.Vertex(1).x + ent.Vertex(2).x + ent.Vertex(3).x) / 3
                    co.y = (ent.Vertex(1).y + ent.Vertex(2).y + ent.Vertex(3).y) / 3
                    co.z = (ent.Vertex(1).z + ent.Vertex(2).z + ent.Vertex(3).z) / 3

                    cc(1).x = From3Dto2DX(co.x - Me.OrigVista3D.x, co.y - Me.OrigVista3D.y, co.z - Me.OrigVista3D.z)
                    cc(1).y = From3Dto2DY(co.x - Me.OrigVista3D.x, co.y - Me.OrigVista3D.y, co.z - Me.OrigVista3D.z)

                    If SiPuntoSel3D(cc(1).x, cc(1).y, cdsx, cdsy, lw) Then
                        BufferGr.FillRectangle(pennelloPunto, RealToScreenX3D(cc(1).x) - 5, RealToScreenY3D(cc(1).y) - 5, 10, 10)
                        pennelloPunto.Dispose()
                        Exit Sub
                    End If

            End Select
            pennelloPunto.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the highlight method, this one ignores Sel and draws every notable point of the
    ''' entity at idx, with no cursor test. Each marker is an 8x8 square filled dark blue and
    ''' outlined in gray. Tipo values not listed in the Select draw nothing, and both drawing
    ''' objects are disposed at the end.
    ''' </summary>
    Public Sub PuntiNotevoliEnt3D(ByVal idx As Integer, ByVal BufferGr As Graphics)
        Dim ent As CubeDoc.Types.Disegno
        Dim i As Integer
        Dim co As CubeDoc.Types.co3d
        Dim doc As CubeDoc.CubeDocument
        Dim lay As CubeDoc.CubeLayers
        Dim entDis As CubeDoc.CubeEntDisPianta

        Dim pennelloPunto As SolidBrush
        Dim pennellino As Pen
        Dim sx, sy As Single
        doc = var_global.getActiveDocument
        lay = doc.GetLayers
        entDis = doc.GetEntDisPianta
        pennelloPunto = New SolidBrush(Color.FromArgb(255, 0, 0, 128))
        pennellino = New Pen(Color.Gray)
        pennellino.DashStyle = Drawing2D.DashStyle.Solid
        ent = entDis.EntDisPiantaByIndex(idx)

        Select Case ent.Tipo
            Case 1, 11
                ' Subtracting 4 after the screen mapping places the top-left corner so the 8-pixel
                ' square is centred on the point.
                sx = RealToScreenX3D(From3Dto2DX(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)) - 4
                sy = RealToScreenY3D(From3Dto2DY(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)) - 4
                BufferGr.FillRectangle(pennelloPunto, sx, sy, 8, 8)
                BufferGr.DrawRectangle(pennellino, sx, sy, 8, 8)
                sx = RealToScreenX3D(From3Dto2DX(ent.Vertex(2).x - Me.OrigVista3D.x, ent.Vertex(2).y - Me.OrigVista3D.y, ent.Vertex(2).z - Me.OrigVista3D.z)) - 4
                sy = RealToScreenY3D(From3Dto2DY(ent.Vertex(2).x - Me.OrigVista3D.x, ent.Vertex(2).y - Me.OrigVista3D.y, ent.Vertex(2).z - Me.OrigVista3D.z)) - 4
                BufferGr.FillRectangle(pennelloPunto, sx, sy, 8, 8)
                BufferGr.DrawRectangle(pennellino, sx, sy, 8, 8)
                ' Here the midpoint is averaged in 3D before projection, whereas the highlight
                ' method averages the projected endpoints.
                sx = RealToScreenX3D(From3Dto2DX((ent.Vertex(1).x + ent.Vertex(2).x) / 2 - Me.OrigVista3D.x, (ent.Vertex(1).y + ent.Vertex(2).y) / 2 - Me.OrigVista3D.y, (ent.Vertex(1).z + ent.Vertex(2).z) / 2 - Me.OrigVista3D.z)) - 4
                sy = RealToScreenY3D(From3Dto2DY((ent.Vertex(1).x + ent.Vertex(2).x) / 2 - Me.OrigVista3D.x, (ent.Vertex(1).y + ent.Vertex(2).y) / 2 - Me.OrigVista3D.y, (ent.Vertex(1).z + ent.Vertex(2).z) / 2 - Me.OrigVista3D.z)) - 4
                BufferGr.FillRectangle(pennelloPunto, sx, sy, 8, 8)
                BufferGr.DrawRectangle(pennellino, sx, sy, 8, 8)
            Case 3
                sx = RealToScreenX3D(From3Dto2DX(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)) - 4
                sy = RealToScreenY3D(From3Dto2DY(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)) - 4
                BufferGr.FillRectangle(pennelloPunto, sx, sy, 8, 8)
                BufferGr.DrawRectangle(pennellino, sx, sy, 8, 8)
            Case 4
                sx = RealToScreenX3D(From3Dto2DX(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)) - 4
                sy = RealToScreenY3D(From3Dto2DY(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)) - 4
                BufferGr.FillRectangle(pennelloPunto, sx, sy, 8, 8)
                BufferGr.DrawRectangle(pennellino, sx, sy, 8, 8)
            Case 5
                sx = RealToScreenX3D(From3Dto2DX(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)) - 4
                sy = RealToScreenY3D(From3Dto2DY(ent.Vertex(1).x - Me.OrigVista3D.x, ent.Vertex(1).y - Me.OrigVista3D.y, ent.Vertex(1).z - Me.OrigVista3D.z)) - 4
                BufferGr.FillRectangle(pennelloPunto, sx, sy, 8, 8)
                BufferGr.DrawRectangle(pennellino, sx, sy, 8, 8)
            ' Each vertex gets a marker while its coordinates are added into co, which starts at
            ' zero as a fresh local structure. Dividing the totals by Num afterwards gives the
            ' arithmetic mean of the vertices, and that point receives one more marker.
            Case 6, 7, 8, 13, 15
                For i = 1 To ent.Num
                    sx = RealToScreenX3D(From3Dto2DX(ent.Vertex(i).x - Me.OrigVista3D.x, ent.Vertex(i).y - Me.OrigVista3D.y, ent.Vertex(i).z - Me.OrigVista3D.z)) - 4
                    sy = RealToScreenY3D(From3Dto2DY(ent.Vertex(i).x - Me.OrigVista3D.x, ent.Vertex(i).y - Me.OrigVista3D.y, ent.Vertex(i).z - Me.OrigVista3D.z)) - 4
                    BufferGr.FillRectangle(pennelloPunto, sx, sy, 8, 8)
                    BufferGr.DrawRectangle(pennellino, sx, sy, 8, 8)
                    co.x = co.x + ent.Vertex(i).x
                    co.y = co.y + ent.Vertex(i).y
                    co.z = co.z + ent.Vertex(i).z
                Next
                ' For example, Num=4 with vertices (0,0,0), (4,0,0), (4,2,0) and (0,2,0) sums to
                ' (8,4,0), and dividing by 4 gives (2,1,0).
                co.x = co.x / ent.Num
                co.y = co.y / ent.Num
                co.z = co.z / ent.Num
                sx = RealToScreenX3D(From3Dto2DX(co.x - Me.OrigVista3D.x, co.y - Me.OrigVista3D.y, co.z - Me.OrigVista3D.z)) - 4
                sy = RealToScreenY3D(From3Dto2DY(co.x - Me.OrigVista3D.x, co.y - Me.OrigVista3D.y, co.z - Me.OrigVista3D.z)) - 4
                BufferGr.FillRectangle(pennelloPunto, sx, sy, 8, 8)
                BufferGr.DrawRectangle(pennellino, sx, sy, 8, 8)
            ' A triangle always uses exactly Vertex(1) to Vertex(3), whatever Num holds. The
            ' summed coordinates are divided by 3 to get the centroid, which matches the point the
            ' highlight method tests.
            Case 9
                For i = 1 To 3
                    sx = RealToScreenX3D(From3Dto2DX(ent.Vertex(i).x - Me.OrigVista3D.x, ent.Vertex(i).y - Me.OrigVista3D.y, ent.Vertex(i).z - Me.OrigVista3D.z)) - 4
                    sy = RealToScreenY3D(From3Dto2DY(ent.Vertex(i).x - Me.OrigVista3D.x, ent.Vertex(i).y - Me.OrigVista3D.y, ent.Vertex(i).z - Me.OrigVista3D.z)) - 4
                    BufferGr.FillRectangle(pennelloPunto, sx, sy, 8, 8)
                    BufferGr.DrawRectangle(pennellino, sx, sy, 8, 8)
                    co.x = co.x + ent.Vertex(i).x
                    co.y = co.y + ent.Vertex(i).y
                    co.z = co.z + ent.Vertex(i).z
                Next
                co.x = co.x / 3
                co.y = co.y / 3
                co.z = co.z / 3
                sx = RealToScreenX3D(From3Dto2DX(co.x - Me.OrigVista3D.x, co.y - Me.OrigVista3D.y, co.z - Me.OrigVista3D.z)) - 4
                sy = RealToScreenY3D(From3Dto2DY(co.x - Me.OrigVista3D.x, co.y - Me.OrigVista3D.y, co.z - Me.OrigVista3D.z)) - 4
                BufferGr.FillRectangle(pennelloPunto, sx, sy, 8, 8)
                BufferGr.DrawRectangle(pennellino, sx, sy, 8, 8)
        End Select
        pennelloPunto.Dispose()
        pennellino.Dispose()
    End Sub

End Class
