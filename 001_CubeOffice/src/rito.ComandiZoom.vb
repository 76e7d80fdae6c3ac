' Handles the zoom commands and the 3D-view drawing helpers of the main form. Each zoom command
' works the same way: it sets the extents (Min/Max) and scale factor (FattScreen…) of the active
' view (plan CAD_PIANTA, view 2 using the …Sez fields, or CAD_3D) and then calls
' RigeneraGrafica(False) to repaint. Multi-step commands move through VarCmdS. When a command
' finishes or is dropped, it restores the saved VarCmdP, VarCmdS, VarCmdOpDef and prompt from the
' …Mem fields and clears CmdTrasp. The 3D helpers turn AngOriz/AngVert into sines and cosines,
' project world points relative to OrigineVista3D with From3Dto2DX/Y, and map them to pixels with
' RealToScreenX3D/Y3D.
Imports CADDrawModule.DrawModule
Imports CADGeometria
Imports OfficeInterface

Imports ArchPunti.ArchPunti
Imports System.Data.SQLite
Imports CubeADriver.CADAuto
Imports CadEditor.ThEditor

Imports CompEdit1_0
Imports AppShared.GlobalColorTable
Imports USBConnection

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Hit test. Returns True when the 3D screen mapping of RealX/RealY falls inside a square of
    ''' half-side dim_sa pixels centred on the screen point, with both edges counted as inside. For
    ''' example, with dim_sa = 4 and ScreenX = 100, the mapped X must lie between 96 and 104.
    ''' </summary>
    Private Function SiPuntoSel3D(ByVal RealX As Double, ByVal RealY As Double, _
                           ByVal ScreenX As Single, ByVal ScreenY As Single) As Boolean

        ' VB's And does not short-circuit, so all four comparisons are always evaluated, and each
        ' mapping function runs twice.
        If RealToScreenX3D(RealX) >= ScreenX - dim_sa _
            And RealToScreenX3D(RealX) <= ScreenX + dim_sa _
            And RealToScreenY3D(RealY) >= ScreenY - dim_sa _
            And RealToScreenY3D(RealY) <= ScreenY + dim_sa Then
            SiPuntoSel3D = True
        Else
            SiPuntoSel3D = False
        End If

    End Function

    ''' <summary>
    ''' Paints every raster of the active document whose layer is visible, as a flat image projected
    ''' into the 3D view. s1/c1 and s2/c2 are the sine and cosine of the horizontal and vertical
    ''' view angles, which the caller prepares. GraphRect holds the three points that
    ''' DrawImage(Point[]) needs: upper-left, upper-right and lower-left of the destination
    ''' parallelogram. GraphRectBordo holds the four outline corners.
    ''' </summary>
    Private Sub DisegnaRaster3D(ByVal BufferGraphic As Graphics, ByVal Fast As Boolean, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double)
        Dim pRasterImage As CubeDoc.Types.RasterImage
        Dim DocAtt As CubeDoc.CubeDocument
        Dim Pto4Rect As Rectangle
        Dim defPen As Pen = New Pen(Brushes.Gray)
        Dim GraphRect(2) As Point
        Dim GraphRectBordo(3) As Point
        DocAtt = getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = DocAtt.GetLayers()

        Dim curLayer As CubeDoc.Types.Layer

        Dim CountRast As Integer
        Dim EntRasters As CubeDoc.CubeEntRaster = DocAtt.GetEntRaster
        Dim iRast As Integer
        Dim rosso As Single
        Dim verde As Single
        Dim blu As Single
        Dim attr As System.Drawing.Imaging.ImageAttributes = New System.Drawing.Imaging.ImageAttributes()
        Dim cm As System.Drawing.Imaging.ColorMatrix

        ' Rasters are read with 1-based indexes, from 1 to GetCount.
        CountRast = EntRasters.GetCount
        For iRast = 1 To CountRast
            pRasterImage = EntRasters.EntRasterByIndex(iRast)
            ' A raster on layer 0 or below is never drawn, and its layer is not looked up.
            If pRasterImage.Layer > 0 Then
                curLayer = layers.LayerByIndex(pRasterImage.Layer)
                If curLayer.visibile Then
                    ' Any exception while projecting or drawing one raster is swallowed. That
                    ' raster is skipped and the loop goes on with the next one.
                    Try
                        'point at origine
                        GraphRect(2).X = CInt(RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, (pRasterImage.Origine.x - OrigineVista3D.x), (pRasterImage.Origine.y - OrigineVista3D.y), (Elevazione - OrigineVista3D.z))))
                        GraphRect(2).Y = CInt(RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, (pRasterImage.Origine.x - OrigineVista3D.x), (pRasterImage.Origine.y - OrigineVista3D.y), (Elevazione - OrigineVista3D.z))))

                        'top right
                        GraphRect(1).X = CInt(RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, (pRasterImage.Origine.x + (pRasterImage.Bmp.Width * pRasterImage.FattScalaX) - OrigineVista3D.x), (pRasterImage.Origine.y + (pRasterImage.Bmp.Height * pRasterImage.FattScalaY)) - OrigineVista3D.y, (Elevazione - OrigineVista3D.z))))
                        GraphRect(1).Y = CInt(RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, (pRasterImage.Origine.x + pRasterImage.Bmp.Width * pRasterImage.FattScalaX - OrigineVista3D.x), (pRasterImage.Origine.y + (pRasterImage.Bmp.Height * pRasterImage.FattScalaY)) - OrigineVista3D.y, (Elevazione - OrigineVista3D.z))))


                        'top left
                        GraphRect(0).X = CInt(RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, pRasterImage.Origine.x - OrigineVista3D.x, (pRasterImage.Origine.y + (pRasterImage.Bmp.Height * pRasterImage.FattScalaY)) - OrigineVista3D.y, (Elevazione - OrigineVista3D.z))))
                        GraphRect(0).Y = CInt(RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, pRasterImage.Origine.x - OrigineVista3D.x, (pRasterImage.Origine.y + (pRasterImage.Bmp.Height * pRasterImage.FattScalaY)) - OrigineVista3D.y, (Elevazione - OrigineVista3D.z))))

                        ' The outline runs top-left, top-right, bottom-right, bottom-left, so
                        ' DrawPolygon closes it back to the start.
                        GraphRectBordo(0) = GraphRect(0)
                        GraphRectBordo(1) = GraphRect(1)

                        GraphRectBordo(2).X = CInt(RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, (pRasterImage.Origine.x + pRasterImage.Bmp.Width * pRasterImage.FattScalaX) - OrigineVista3D.x, (pRasterImage.Origine.y - OrigineVista3D.y), (Elevazione - OrigineVista3D.z))))
                        GraphRectBordo(2).Y = CInt(RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, (pRasterImage.Origine.x + pRasterImage.Bmp.Width * pRasterImage.FattScalaX) - OrigineVista3D.x, (pRasterImage.Origine.y - OrigineVista3D.y), (Elevazione - OrigineVista3D.z))))

                        GraphRectBordo(3) = GraphRect(2)



                        ' The source rectangle is always the whole bitmap, in pixels.
                        Pto4Rect.X = 0
                        Pto4Rect.Y = 0
                        Pto4Rect.Width = pRasterImage.Bmp.Width
                        Pto4Rect.Height = pRasterImage.Bmp.Height

                        ' The full image is drawn unless Fast is set and ZoomRasON is off. In that
                        ' fast case only the gray outline is drawn.
                        If (Not Fast) Or (ZoomRasON) Then
                            'immagine normale
                            If pRasterImage.PaletteByLayer Then
                                rosso = GlobalColorTable.ColorTable(curLayer.colore).R / 255
                                verde = GlobalColorTable.ColorTable(curLayer.colore).G / 255
                                blu = GlobalColorTable.ColorTable(curLayer.colore).B / 255
                                ' The identity matrix with a last row of (rosso, verde, blu, 0, 1)
                                ' adds the layer colour to every pixel, and each channel is
                                ' clamped at 1. A black pixel therefore takes the layer colour,
                                ' for example (255,128,0) becomes (1, 0.502, 0), while a white
                                ' pixel stays white.
                                cm = New System.Drawing.Imaging.ColorMatrix(New Single()() _
                                             {New Single() {1, 0, 0, 0, 0}, _
                                             New Single() {0, 1, 0, 0, 0}, _
                                             New Single() {0, 0, 1, 0, 0}, _
                                             New Single() {0, 0, 0, 1, 0}, _
                                             New Single() {rosso, verde, blu, 0, 1}})
                                ' The single ImageAttributes object is reused for every raster.
                                ' Each paletted raster overwrites the matrix, and unpaletted
                                ' rasters use the overload without attributes.
                                attr.SetColorMatrix(cm)
                                BufferGraphic.DrawImage(pRasterImage.Bmp, GraphRect, Pto4Rect, GraphicsUnit.Pixel, attr)
                            Else
                                BufferGraphic.DrawImage(pRasterImage.Bmp, GraphRect, Pto4Rect, GraphicsUnit.Pixel)
                            End If
                        Else
                            'immagine veloce
                            BufferGraphic.DrawPolygon(defPen, GraphRectBordo)
                        End If
                        ' This outline is added on top of the other drawing. In fast mode it is
                        ' therefore drawn a second time over the same polygon.
                        If RasterBordo Then BufferGraphic.DrawPolygon(defPen, GraphRectBordo)
                    Catch ex As Exception
                    End Try

                End If
            End If
        Next

        ' The pen and attributes are disposed only after the loop. The per-raster Try keeps a
        ' failing raster from skipping this step.
        attr.Dispose()
        defPen.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a gray rubber-band preview of one entity, shifted by the offset from P1Click to the
    ''' mouse position and projected into the 3D view. Tipo selects the shape. Line, circle, arc,
    ''' polyline and dimension shapes are outlined with a 1-pixel pen. Discs and solid hatches are
    ''' filled with a half-transparent gray brush (alpha 125). Unlisted types draw nothing.
    ''' </summary>
    Private Sub DisegnoDinamicoSingolaEnt3D(ByVal EntCAD As CubeDoc.Types.Disegno, ByVal gr As Graphics, ByVal mouseX As Double, ByVal mouseY As Double, ByVal mouseZ As Double)
        Dim myPen As Pen
        Dim cx, cy, cz As Double

        Dim GraphVertex() As Point
        Dim Semitr As Integer
        Dim ii As Integer
        Dim s1 As Double
        Dim c1 As Double
        Dim s2 As Double
        Dim c2 As Double

        Dim HBrushDisk As SolidBrush

        ' The angles are in gradians, with 200 units equal to π. AngOriz = 100 gives a quarter
        ' turn, so s1 = 1 and c1 = 0.
        s1 = Math.Sin(AngOriz * Math.PI / 200)
        c1 = Math.Cos(AngOriz * Math.PI / 200)
        s2 = Math.Sin(AngVert * Math.PI / 200)
        c2 = Math.Cos(AngVert * Math.PI / 200)

        myPen = New Pen(Brushes.Gray)
        myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        myPen.Width = 1
        HBrushDisk = New SolidBrush(Color.FromArgb(125, 96, 96, 96))


        ' Every vertex is shifted by this displacement vector before projection, so the preview
        ' follows the mouse.
        cx = mouseX - P1Click.x
        cy = mouseY - P1Click.y
        cz = mouseZ - P1Click.z


        Select Case EntCAD.Tipo


            ' A line uses only vertices 1 and 2.
            Case 1, 11 'Line
                gr.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(1).x - OrigineVista3D.x + cx), (EntCAD.Vertex(1).y - OrigineVista3D.y + cy), (EntCAD.Vertex(1).z - OrigineVista3D.z + cz))), _
                                                                                      RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(1).x - OrigineVista3D.x + cx), (EntCAD.Vertex(1).y - OrigineVista3D.y + cy), (EntCAD.Vertex(1).z - OrigineVista3D.z + cz))), _
                                                                                      RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(2).x - OrigineVista3D.x + cx), (EntCAD.Vertex(2).y - OrigineVista3D.y + cy), (EntCAD.Vertex(2).z - OrigineVista3D.z + cz))), _
                                                                                      RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(2).x - OrigineVista3D.x + cx), (EntCAD.Vertex(2).y - OrigineVista3D.y + cy), (EntCAD.Vertex(2).z - OrigineVista3D.z + cz))))

            ' For a circle, Vertex(1) is the centre and Vertex(2).x the radius. There are 201
            ' samples with a step of π/100, running from 0 to 2π, so the last point meets the
            ' first. Sin is used for x and cos for y, so the ring starts straight up from the
            ' centre. It is drawn in the plane of the centre's z.
            Case 3 'circle
                Dim ppo(200) As Point
                For Semitr = 0 To 200
                    ppo(Semitr).X = CInt(RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, EntCAD.Vertex(1).x + cx - OrigineVista3D.x + (EntCAD.Vertex(2).x * Math.Sin(0.031415926535897934 * Semitr)), EntCAD.Vertex(1).y + cy - OrigineVista3D.y + (EntCAD.Vertex(2).x * Math.Cos(0.031415926535897934 * Semitr)), EntCAD.Vertex(1).z + cz - OrigineVista3D.z)))
                    ppo(Semitr).Y = CInt(RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, EntCAD.Vertex(1).x + cx - OrigineVista3D.x + (EntCAD.Vertex(2).x * Math.Sin(0.031415926535897934 * Semitr)), EntCAD.Vertex(1).y + cy - OrigineVista3D.y + (EntCAD.Vertex(2).x * Math.Cos(0.031415926535897934 * Semitr)), EntCAD.Vertex(1).z + cz - OrigineVista3D.z)))

                Next
                ' The circle is drawn only when its radius in pixels, radius × FattScreen3D, is
                ' between 1 and 100000. For example, radius 2 at a factor of 0.4 gives 0.8 and is
                ' skipped.
                If ((EntCAD.Vertex(2).x * FattScreen3D) > 1) And ((EntCAD.Vertex(2).x * FattScreen3D) < 100000) Then gr.DrawPolygon(myPen, ppo)

            ' For an arc, Vertex(2).y is the start angle and Vertex(2).z the sweep, both in
            ' radians, split into 200 steps. Adding π/2 swaps the functions, so x = r·cos(a) and y
            ' = −r·sin(a). The ends are not joined, because DrawLines is used.
            Case 4 'Arc
                Dim ppo(200) As Point

                For Semitr = 0 To 200
                    ppo(Semitr).X = CInt(RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, EntCAD.Vertex(1).x + cx - OrigineVista3D.x + (EntCAD.Vertex(2).x * Math.Sin(EntCAD.Vertex(2).y + (EntCAD.Vertex(2).z / 200) * Semitr + 1.5707963267948966)), EntCAD.Vertex(1).y + cy - OrigineVista3D.y + (EntCAD.Vertex(2).x * Math.Cos(EntCAD.Vertex(2).y + (EntCAD.Vertex(2).z / 200) * Semitr + 1.5707963267948966)), EntCAD.Vertex(1).z + cz - OrigineVista3D.z)))
                    ppo(Semitr).Y = CInt(RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, EntCAD.Vertex(1).x + cx - OrigineVista3D.x + (EntCAD.Vertex(2).x * Math.Sin(EntCAD.Vertex(2).y + (EntCAD.Vertex(2).z / 200) * Semitr + 1.5707963267948966)), EntCAD.Vertex(1).y + cy - OrigineVista3D.y + (EntCAD.Vertex(2).x * Math.Cos(EntCAD.Vertex(2).y + (EntCAD.Vertex(2).z / 200) * Semitr + 1.5707963267948966)), EntCAD.Vertex(1).z + cz - OrigineVista3D.z)))
                Next
                If (EntCAD.Vertex(2).x * FattScreen3D) > 1 And (EntCAD.Vertex(2).x * FattScreen3D) < 100000 Then gr.DrawLines(myPen, ppo)


            ' A disc is shown only as a 2×2-pixel filled square at the projected Vertex(1).
            Case 5 'DIsco
                gr.FillRectangle(HBrushDisk, RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(1).x - OrigineVista3D.x + cx), (EntCAD.Vertex(1).y - OrigineVista3D.y + cy), (EntCAD.Vertex(1).z - OrigineVista3D.z + cz))), _
                                                                                    RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(1).x - OrigineVista3D.x + cx), (EntCAD.Vertex(1).y - OrigineVista3D.y + cy), (EntCAD.Vertex(1).z - OrigineVista3D.z + cz))), 2, 2)

            ' These types are drawn as an open chain through vertices 1..Num, copied into a
            ' 0-based array. The last point is not joined to the first. DrawLines needs at least
            ' two points.
            Case 6, 8, 13, 15 'polyline, polygon, hyperlink just lines
                ReDim GraphVertex(EntCAD.Num - 1)
                For ii = 1 To EntCAD.Num
                    GraphVertex(ii - 1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(ii).x - OrigineVista3D.x + cx), (EntCAD.Vertex(ii).y - OrigineVista3D.y + cy), (EntCAD.Vertex(ii).z - OrigineVista3D.z + cz)))
                    GraphVertex(ii - 1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(ii).x - OrigineVista3D.x + cx), (EntCAD.Vertex(ii).y - OrigineVista3D.y + cy), (EntCAD.Vertex(ii).z - OrigineVista3D.z + cz)))
                Next ii

                gr.DrawLines(myPen, GraphVertex)

            ' A hatch with TipoLin > 0 keeps its pattern segments after the Num boundary vertices,
            ' as start/end pairs. Each pair from Num+1 up to the upper bound is drawn as one line.
            Case 7 'hatch
                If EntCAD.TipoLin > 0 Then
                    For ii = EntCAD.Num + 1 To EntCAD.Vertex.GetUpperBound(0) Step 2
                        gr.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(ii).x - OrigineVista3D.x + cx), (EntCAD.Vertex(ii).y - OrigineVista3D.y + cy), (EntCAD.Vertex(ii).z - OrigineVista3D.z + cz))), _
                                                                                            RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(ii).x - OrigineVista3D.x + cx), (EntCAD.Vertex(ii).y - OrigineVista3D.y + cy), (EntCAD.Vertex(ii).z - OrigineVista3D.z + cz))), _
                                                                                            RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(ii + 1).x - OrigineVista3D.x + cx), (EntCAD.Vertex(ii + 1).y - OrigineVista3D.y + cy), (EntCAD.Vertex(ii + 1).z - OrigineVista3D.z + cz))), _
                                                                                            RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(ii + 1).x - OrigineVista3D.x + cx), (EntCAD.Vertex(ii + 1).y - OrigineVista3D.y + cy), (EntCAD.Vertex(ii + 1).z - OrigineVista3D.z + cz))))

                    Next
                ElseIf EntCAD.TipoLin = 0 Or EntCAD.TipoLin = -1 Or EntCAD.TipoLin = -2 Then
                    ReDim GraphVertex(EntCAD.Num - 1)
                    For ii = 1 To EntCAD.Num
                        GraphVertex(ii - 1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(ii).x - OrigineVista3D.x + cx), (EntCAD.Vertex(ii).y - OrigineVista3D.y + cy), (EntCAD.Vertex(ii).z - OrigineVista3D.z + cz)))
                        GraphVertex(ii - 1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(ii).x - OrigineVista3D.x + cx), (EntCAD.Vertex(ii).y - OrigineVista3D.y + cy), (EntCAD.Vertex(ii).z - OrigineVista3D.z + cz)))

                    Next ii
                    gr.FillPolygon(HBrushDisk, GraphVertex)

                End If

            ' A linear dimension previews only its first three vertices. The fourth point repeats
            ' the first, which closes them into a triangle.
            Case 9 'Linear Quotation
                ReDim GraphVertex(3)
                For ii = 1 To 3
                    GraphVertex(ii - 1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(ii).x - OrigineVista3D.x + cx), (EntCAD.Vertex(ii).y - OrigineVista3D.y + cy), (EntCAD.Vertex(ii).z - OrigineVista3D.z + cz)))
                    GraphVertex(ii - 1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, (EntCAD.Vertex(ii).x - OrigineVista3D.x + cx), (EntCAD.Vertex(ii).y - OrigineVista3D.y + cy), (EntCAD.Vertex(ii).z - OrigineVista3D.z + cz)))
                Next
                GraphVertex(3) = GraphVertex(0)

                gr.DrawLines(myPen, GraphVertex)


        End Select


        ' Both GDI objects are created on every call, so they are released here.
        myPen.Dispose()
        HBrushDisk.Dispose()

    End Sub
    ''' <summary>
    ''' Ends dynamic pan when the command equals message 1380. Only when ThpFinCAD = CAD_PIANTA is the view
    ''' redrawn and the saved command, prompt and cursor restored. PanDin is cleared whatever the
    ''' view.
    ''' </summary>
    Private Sub PanDinamico(ByVal StriCmd As String)
        If StriCmd = MsgLoader.GetMsg(1380) Then

            If ThpFinCAD = CAD_PIANTA Then
                RigeneraGrafica(False)
                Me.LblIstruz.Text = IstruzMem
                VarCmdP = VarCmdPMem
                VarCmdS = VarCmdSMem
                VarCmdOpDef = VarCmdOpDefMem
                CmdTrasp = False
                ' A new cursor is built from the embedded sel_norm resource each time the pan
                ' ends.
                Me.PicCADPianta.Cursor = New Cursor(New System.IO.MemoryStream(My.Resources.sel_norm))

            End If

            PanDin = False
        End If

    End Sub

    ''' <summary>
    ''' Zoom window. Step 1 (VarCmdS = 1) stores the first corner in PZoom and asks for the second.
    ''' Step 2 orders the two corners into the active view's Min/Max extents. It then picks the
    ''' smaller of the two axis scales, so the whole window fits within the view size minus 10
    ''' pixels. The command state is then restored and the view regenerated.
    ''' </summary>
    Private Sub ZoomFinestra(ByVal StriCmd As String)
        Dim co As CubeDoc.Types.co3d
        Dim sog As Short
        If VarCmdS = 1 Then
            Dim gradi As Double = 0
            Dim imm As String = ""
            ' If the input cannot be parsed as coordinates, nothing changes, and the command waits
            ' in the same step for new input.
            If EstraiCoordinate(StriCmd, co, sog, gradi, imm) Then
                PZoom.x = co.x
                PZoom.y = co.y
                PZoom.z = co.z
                Me.LblIstruz.Text = MsgLoader.GetMsg(431)

                VarCmdS = 2
            End If
        ElseIf VarCmdS = 2 Then 'secondo punto
            Dim gradi As Double = 0
            Dim imm As String = ""
            If EstraiCoordinate(StriCmd, co, sog, gradi, imm) Then

                If ThpFinCAD = CAD_PIANTA Then
                    ' A window narrower than Teta in either axis drops the zoom and restores the
                    ' command state. This also keeps the scale division below from dividing by
                    ' zero.
                    If Math.Abs(co.x - PZoom.x) < Teta Or Math.Abs(co.y - PZoom.y) < Teta Then
                        RigeneraGrafica(False)
                        Me.LblIstruz.Text = IstruzMem
                        VarCmdP = VarCmdPMem
                        VarCmdS = VarCmdSMem
                        VarCmdOpDef = VarCmdOpDefMem
                        CmdTrasp = False
                        Exit Sub
                    End If

                    If (co.x < PZoom.x) Then
                        MinX = co.x
                        MaxX = PZoom.x
                    Else
                        MaxX = co.x
                        MinX = PZoom.x
                    End If

                    If (co.y < PZoom.y) Then
                        MinY = co.y
                        MaxY = PZoom.y
                    Else
                        MaxY = co.y
                        MinY = PZoom.y
                    End If

                    ' For example, FinX = 810, FinY = 610 and a window 100 wide by 50 high give
                    ' 800/100 = 8 and 600/50 = 12. Since 8 < 12, FattScreen = 8, and the width
                    ' fills the view.
                    If ((FinX - 10) / (MaxX - MinX)) >= ((FinY - 10) / (MaxY - MinY)) Then
                        FattScreen = ((FinY - 10) / (MaxY - MinY))
                    Else
                        FattScreen = ((FinX - 10) / (MaxX - MinX))
                    End If
                ElseIf ThpFinCAD = 2 Then
                    If Math.Abs(co.x - PZoom.x) < Teta Or Math.Abs(co.y - PZoom.y) < Teta Then
                        RigeneraGrafica(False)
                        Me.LblIstruz.Text = IstruzMem
                        VarCmdP = VarCmdPMem
                        VarCmdS = VarCmdSMem
                        VarCmdOpDef = VarCmdOpDefMem
                        CmdTrasp = False
                        Exit Sub
                    End If

                    If (co.x < PZoom.x) Then
                        MinXSez = co.x
                        MaxXSez = PZoom.x
                    Else
                        MaxXSez = co.x
                        MinXSez = PZoom.x
                    End If

                    If (co.y < PZoom.y) Then
                        MinYSez = co.y
                        MaxYSez = PZoom.y
                    Else
                        MaxYSez = co.y
                        MinYSez = PZoom.y
                    End If

                    If ((FinXSez - 10) / (MaxXSez - MinXSez)) >= ((FinYSez - 10) / (MaxYSez - MinYSez)) Then
                        FattScreenSez = ((FinYSez - 10) / (MaxYSez - MinYSez))
                    Else
                        FattScreenSez = ((FinXSez - 10) / (MaxXSez - MinXSez))
                    End If
                ElseIf ThpFinCAD = CAD_3D Then

                    ' In 3D, both corners are first made relative to OrigineVista3D, in x and y
                    ' only. PZoom itself is changed in place. The corners are not run through
                    ' From3Dto2DX/Y.
                    PZoom.x = PZoom.x - OrigineVista3D.x
                    PZoom.y = PZoom.y - OrigineVista3D.y
                    co.x = co.x - OrigineVista3D.x
                    co.y = co.y - OrigineVista3D.y

                    If Math.Abs(co.x - PZoom.x) < Teta Or Math.Abs(co.y - PZoom.y) < Teta Then
                        RigeneraGrafica(False)
                        Me.LblIstruz.Text = IstruzMem
                        VarCmdP = VarCmdPMem
                        VarCmdS = VarCmdSMem
                        VarCmdOpDef = VarCmdOpDefMem
                        CmdTrasp = False
                        Exit Sub
                    End If

                    If (co.x < PZoom.x) Then 'setta le coord estreme
                        MinX3D = co.x
                        MaxX3D = PZoom.x
                    Else
                        MaxX3D = co.x
                        MinX3D = PZoom.x
                    End If

                    If (co.y < PZoom.y) Then 'setta le coord estreme
                        MinY3D = co.y
                        MaxY3D = PZoom.y
                    Else
                        MaxY3D = co.y
                        MinY3D = PZoom.y
                    End If

                    If ((FinX3D - 10) / (MaxX3D - MinX3D)) >= ((FinY3D - 10) / (MaxY3D - MinY3D)) Then
                        FattScreen3D = ((FinY3D - 10) / (MaxY3D - MinY3D))
                    Else
                        FattScreen3D = ((FinX3D - 10) / (MaxX3D - MinX3D))
                    End If

                End If
                ' This shared ending restores the saved command state for all three view types,
                ' and for any other ThpFinCAD value it does so without changing the extents.
                Me.LblIstruz.Text = IstruzMem
                VarCmdP = VarCmdPMem
                VarCmdS = VarCmdSMem
                VarCmdOpDef = VarCmdOpDefMem
                CmdTrasp = False
                RigeneraGrafica(False)

                'Fine della sequenza di comandi dell'OP_ZOOM.
            End If
        End If
    End Sub
    ''' <summary>
    ''' Zooms to the topographic point whose name matches the typed text, ignoring case and
    ''' surrounding spaces. The scan runs in index order, the first match wins, and the method then
    ''' exits. If no point matches, nothing is changed and the command state stays as it is. Only
    ''' VarCmdS = 1 does anything.
    ''' </summary>
    Private Sub ZoomPuntoTopo(ByVal StriCmd As String)

        Dim DocAtt As CubeDoc.CubeDocument = getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = DocAtt.GetLayers()
        Dim puntoTopo As CubeDoc.CubePuntoTopo

        Dim pCubePuntiTopo As CubeDoc.CubePuntiTopo = DocAtt.GetPuntiTopo
        Dim cpt As Integer
        Dim i As Integer
        If VarCmdS = 1 Then
            cpt = pCubePuntiTopo.GetCount
            For i = 1 To cpt
                puntoTopo = pCubePuntiTopo.PointByIndex(i)
                ' Points without a name (Nothing) are skipped before the comparison.
                If Not IsNothing(puntoTopo.Nome) Then
                    If String.Compare(puntoTopo.Nome, StriCmd.Trim, True) = 0 Then
                        If ThpFinCAD = CAD_PIANTA Then
                            ' In plan, the window is the point ± (3 × DimSimb + 1). With DimSimb =
                            ' 2 at x = 100, that is 93 to 107 on each axis, and the smaller axis
                            ' scale is then chosen as in ZoomFinestra.
                            MinX = puntoTopo.Pos.x - (puntoTopo.DimSimb * 3) - 1
                            MaxX = puntoTopo.Pos.x + (puntoTopo.DimSimb * 3) + 1
                            MinY = puntoTopo.Pos.y - (puntoTopo.DimSimb * 3) - 1
                            MaxY = puntoTopo.Pos.y + (puntoTopo.DimSimb * 3) + 1

                            If ((FinX - 10) / (MaxX - MinX)) >= ((FinY - 10) / (MaxY - MinY)) Then
                                FattScreen = ((FinY - 10) / (MaxY - MinY))
                            Else
                                FattScreen = ((FinX - 10) / (MaxX - MinX))
                            End If
                        ElseIf ThpFinCAD = CAD_3D Then

                            Dim s1 As Double = Math.Sin(AngOriz * Math.PI / 200)
                            Dim c1 As Double = Math.Cos(AngOriz * Math.PI / 200)
                            Dim s2 As Double = Math.Sin(AngVert * Math.PI / 200)
                            Dim c2 As Double = Math.Cos(AngVert * Math.PI / 200)

                            ' In 3D, the window is the projected position ± DimSimb, with no extra
                            ' margin. The sine and cosine values are computed here in gradians, as
                            ' in the drawing routines.
                            MinX3D = From3Dto2DX(DistPtoVis, s1, s2, c1, c2, puntoTopo.Pos.x - OrigineVista3D.x, puntoTopo.Pos.y - OrigineVista3D.y, puntoTopo.Pos.z - OrigineVista3D.z) - (puntoTopo.DimSimb)
                            MaxX3D = From3Dto2DX(DistPtoVis, s1, s2, c1, c2, puntoTopo.Pos.x - OrigineVista3D.x, puntoTopo.Pos.y - OrigineVista3D.y, puntoTopo.Pos.z - OrigineVista3D.z) + (puntoTopo.DimSimb)
                            MinY3D = From3Dto2DY(DistPtoVis, s1, s2, c1, c2, puntoTopo.Pos.x - OrigineVista3D.x, puntoTopo.Pos.y - OrigineVista3D.y, puntoTopo.Pos.z - OrigineVista3D.z) - (puntoTopo.DimSimb)
                            MaxY3D = From3Dto2DY(DistPtoVis, s1, s2, c1, c2, puntoTopo.Pos.x - OrigineVista3D.x, puntoTopo.Pos.y - OrigineVista3D.y, puntoTopo.Pos.z - OrigineVista3D.z) + (puntoTopo.DimSimb)

                            If ((FinX3D - 10) / (MaxX3D - MinX3D)) >= ((FinY3D - 10) / (MaxY3D - MinY3D)) Then
                                FattScreen3D = ((FinY3D - 10) / (MaxY3D - MinY3D))
                            Else
                                FattScreen3D = ((FinX3D - 10) / (MaxX3D - MinX3D))
                            End If

                        End If
                        ' The view is regenerated and the command state restored for any view
                        ' type. The extents change only in plan or 3D.
                        RigeneraGrafica(False)
                        Me.LblIstruz.Text = IstruzMem
                        VarCmdP = VarCmdPMem
                        VarCmdS = VarCmdSMem
                        VarCmdOpDef = VarCmdOpDefMem
                        CmdTrasp = False
                        Exit Sub

                    End If

                End If
            Next i


        End If

    End Sub
    ''' <summary>
    ''' Centres the view on a point, with a half-size of 4 × CharFact. In plan this is a square 8 ×
    ''' CharFact wide, so with CharFact = 2.5 the window is 20 units wide around cx, cy.
    ''' </summary>
    Private Sub ZoomSuCoordinate(ByVal cx As Double, ByVal cy As Double, ByVal cz As Double)

        If ThpFinCAD = CAD_PIANTA Then
            MinX = cx - (4 * CharFact)
            MaxX = cx + (4 * CharFact)
            MinY = cy - (4 * CharFact)
            MaxY = cy + (4 * CharFact)

            If ((FinX - 10) / (MaxX - MinX)) >= ((FinY - 10) / (MaxY - MinY)) Then
                FattScreen = ((FinY - 10) / (MaxY - MinY))
            Else
                FattScreen = ((FinX - 10) / (MaxX - MinX))
            End If
        ElseIf ThpFinCAD = CAD_3D Then

            Dim s1 As Double = Math.Sin(AngOriz * Math.PI / 200)
            Dim c1 As Double = Math.Cos(AngOriz * Math.PI / 200)
            Dim s2 As Double = Math.Sin(AngVert * Math.PI / 200)
            Dim c2 As Double = Math.Cos(AngVert * Math.PI / 200)

            ' In 3D, the half-size is also multiplied by FattScreen, which is the plan-view
            ' factor, and the window is placed around the projected point.
            MinX3D = From3Dto2DX(DistPtoVis, s1, s2, c1, c2, cx - OrigineVista3D.x, cy - OrigineVista3D.y, cz - OrigineVista3D.z) - (4 * CharFact * FattScreen)
            MaxX3D = From3Dto2DX(DistPtoVis, s1, s2, c1, c2, cx - OrigineVista3D.x, cy - OrigineVista3D.y, cz - OrigineVista3D.z) + (4 * CharFact * FattScreen)
            MinY3D = From3Dto2DY(DistPtoVis, s1, s2, c1, c2, cx - OrigineVista3D.x, cy - OrigineVista3D.y, cz - OrigineVista3D.z) - (4 * CharFact * FattScreen)
            MaxY3D = From3Dto2DY(DistPtoVis, s1, s2, c1, c2, cx - OrigineVista3D.x, cy - OrigineVista3D.y, cz - OrigineVista3D.z) + (4 * CharFact * FattScreen)

            If ((FinX3D - 10) / (MaxX3D - MinX3D)) >= ((FinY3D - 10) / (MaxY3D - MinY3D)) Then
                FattScreen3D = ((FinY3D - 10) / (MaxY3D - MinY3D))
            Else
                FattScreen3D = ((FinX3D - 10) / (MaxX3D - MinX3D))
            End If

        End If
        ' The view is always regenerated, even when ThpFinCAD is neither plan nor 3D. This method
        ' does not restore the command state.
        RigeneraGrafica(False)
    End Sub

End Class
