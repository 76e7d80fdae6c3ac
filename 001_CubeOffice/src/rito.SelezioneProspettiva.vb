' Highlights drawing entities in the 3D perspective view of the `rito` form: every selected
' entity, the single entity under the dynamic snap, and the marker for the active object snap.
' Each 3D point goes through the same chain. It is shifted by `OrigineVista3D`, projected with
' `From3Dto2DX`/`From3Dto2DY` using `DistPtoVis` and the sine and cosine of the view angles, then
' turned into pixels by `RealToScreenX3D`/`RealToScreenY3D`. The view fields (`AngOriz`,
' `AngVert`, `DistPtoVis`, `OrigineVista3D`) are shared form state and must already describe the
' current view before any of these methods runs. Entities come from the active document's
' `CubeEntDisPianta` collection by 1-based index, and their `Tipo` code chooses how their vertices
' are drawn.
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Dichiarazione Variabili..."

#End Region

#Region "Disegno in 3D evidenziando le entità selezionate..."
    ''' <summary>
    ''' Draws every entity whose `Sel` flag is set over `BufferGr`, then, for certain layouts,
    ''' copies `BufferBitmap3D` to the 3D picture box so the result becomes visible.
    ''' </summary>
    Private Sub EvidenziaSelezione3D(ByVal BufferGr As System.Drawing.Graphics)

        Dim MyActiveDoc As CubeDocument
        MyActiveDoc = var_global.getActiveDocument()

        '"prelevo" i layers...
        Dim d As CubeLayers
        d = MyActiveDoc.GetLayers()

        '"prelevo" i punti...
        Dim Pti As CubePuntiTopo
        Pti = MyActiveDoc.GetPuntiTopo()

        '"prelevo" le tipologie di linea
        Dim Lin As CubeLineTable
        Lin = MyActiveDoc.GetLineTable()

        '"prelevo" le entità di disegno in pianta memorizzate sull'attuale documento...
        Dim eg As CubeEntDisPianta
        eg = MyActiveDoc.GetEntDisPianta()

        Dim penn, HiddenPen As Pen
        Dim PolylinePoints() As Point

        'calcolo dati per "rotazioni" in 3D...
        Dim SinOf As Double = Math.Sin((AngOriz * Math.PI / 200))
        ' Multiplying by π/200 converts gon (400 per full turn) to radians; for example `AngOriz`
        ' = 100 gives π/2, so `SinOf` = 1 and `CosOf` = 0. These four values are passed unchanged
        ' to every projection call below.
        Dim CosOf As Double = Math.Cos((AngOriz * Math.PI / 200))
        Dim SinBe As Double = Math.Sin((AngVert * Math.PI / 200))
        Dim CosBe As Double = Math.Cos((AngVert * Math.PI / 200))

        '---valorizzo la classe rotazione 3D... 
        Dim classe_rot_3D As Graf3D
        ' Built from the same view fields as the inline projection, and used only to draw the
        ' notable-point symbols of each highlighted entity; it is released after the loop.
        classe_rot_3D = New Graf3D(OrigineVista3D.x, OrigineVista3D.y, OrigineVista3D.z, AngOriz, AngVert, DistPtoVis, FattScreen3D, FinX3D, FinY3D, MinX3D, MinY3D)
        '---
        penn = New Pen(PicCAD3D.BackColor)
        ' The pen uses the picture box's background colour, so a wide dashed stroke over an
        ' already drawn entity cuts gaps into it; that broken look is what marks the entity as
        ' selected.
        penn.Width = 5
        penn.DashStyle = Drawing2D.DashStyle.Dash
        HiddenPen = New Pen(System.Drawing.Color.Gray)
        HiddenPen.Width = 1
        HiddenPen.DashStyle = Drawing2D.DashStyle.Dot

        '---Disegno tutte le entità grafiche memorizzate nella tabella SQLite corrente...
        For i As Integer = 1 To eg.GetCount()

            Dim sel As Disegno
            ' Entities are numbered from 1 to `GetCount()`, so index 0 is never read.
            sel = eg.EntDisPiantaByIndex(i)

            If sel.Sel Then 'se le priprietà dell'entità selezionata è "vera", la disegno...
                ' The Try sits inside the loop, so an entity that fails to draw shows a message
                ' and the loop moves on to the next one; several bad entities mean several message
                ' boxes.
                Try
                    Select Case sel.Tipo
                        Case 1, 11 'disegno il segmento...

                            ' A segment uses only `Vertex(1)` and `Vertex(2)`; each end is made
                            ' relative to the view origin, projected, then scaled to screen
                            ' pixels.
                            BufferGr.DrawLine(penn, RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(1).x - OrigineVista3D.x, sel.Vertex(1).y - OrigineVista3D.y, sel.Vertex(1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(1).x - OrigineVista3D.x, sel.Vertex(1).y - OrigineVista3D.y, sel.Vertex(1).z - OrigineVista3D.z)), RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(2).x - OrigineVista3D.x, sel.Vertex(2).y - OrigineVista3D.y, sel.Vertex(2).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(2).x - OrigineVista3D.x, sel.Vertex(2).y - OrigineVista3D.y, sel.Vertex(2).z - OrigineVista3D.z)))

                        Case 3 'disegno la circonferenza...

                            ' The circle is sampled at 401 points, j = 0..400, and (π/200)·j
                            ' sweeps 0 to 2π, so the last point repeats the first.
                            ReDim PolylinePoints(400)
                            For j As Integer = 0 To 400
                                ' The centre is `Vertex(1)` and the radius is `Vertex(2).x`; the
                                ' circle lies in the horizontal plane at the centre's z. With j =
                                ' 100 the angle is π/2, so the point is offset by (+r, 0); with j
                                ' = 0 it is offset by (0, +r).
                                PolylinePoints(j).X = CType(RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(1).x - OrigineVista3D.x + (sel.Vertex(2).x * Math.Sin((Math.PI / 200) * j)), sel.Vertex(1).y - OrigineVista3D.y + (sel.Vertex(2).x * Math.Cos((Math.PI / 200) * j)), sel.Vertex(1).z - OrigineVista3D.z)), Int32)
                                PolylinePoints(j).Y = CType(RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(1).x - OrigineVista3D.x + (sel.Vertex(2).x * Math.Sin((Math.PI / 200) * j)), sel.Vertex(1).y - OrigineVista3D.y + (sel.Vertex(2).x * Math.Cos((Math.PI / 200) * j)), sel.Vertex(1).z - OrigineVista3D.z)), Int32)
                            Next
                            ' `DrawPolygon` closes the outline back to the first point.
                            BufferGr.DrawPolygon(penn, PolylinePoints)

                        Case 4 'disegno l'arco ellittico...

                            ReDim PolylinePoints(400)
                            For j As Integer = 0 To 400
                                ' The arc starts at angle `Vertex(2).y` and spans `Vertex(2).z`,
                                ' both in radians because they go straight into `Math.Sin`, with
                                ' each of the 400 steps adding span/400. The added π/2 makes the
                                ' offset (r·cos a, −r·sin a). With start 0 and span π: j = 0 gives
                                ' (cx+r, cy), j = 200 gives (cx, cy−r) and j = 400 gives (cx−r,
                                ' cy).
                                PolylinePoints(j).X = CType(RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(1).x - OrigineVista3D.x + (sel.Vertex(2).x * Math.Sin(sel.Vertex(2).y + ((sel.Vertex(2).z / 400) * j) + (Math.PI / 2))), sel.Vertex(1).y - OrigineVista3D.y + (sel.Vertex(2).x * Math.Cos(sel.Vertex(2).y + ((sel.Vertex(2).z / 400) * j) + (Math.PI / 2))), sel.Vertex(1).z - OrigineVista3D.z)), Int32)
                                PolylinePoints(j).Y = CType(RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(1).x - OrigineVista3D.x + (sel.Vertex(2).x * Math.Sin(sel.Vertex(2).y + ((sel.Vertex(2).z / 400) * j) + (Math.PI / 2))), sel.Vertex(1).y - OrigineVista3D.y + (sel.Vertex(2).x * Math.Cos(sel.Vertex(2).y + ((sel.Vertex(2).z / 400) * j) + (Math.PI / 2))), sel.Vertex(1).z - OrigineVista3D.z)), Int32)
                            Next
                            ' An arc is left open, so `DrawLines` is used instead of
                            ' `DrawPolygon`.
                            BufferGr.DrawLines(penn, PolylinePoints)

                        Case 7 'polilinea 3D...

                            ' A `TipoLin` of 0, -1 or -2 makes the polyline a hatched filled area,
                            ' and a positive `TipoLin` draws its outline; any value below -2 draws
                            ' nothing for this entity.
                            If sel.TipoLin = 0 Or sel.TipoLin = -1 Or sel.TipoLin = -2 Then
                                ' Sizing the array to Num−1 gives Num slots; the vertices are
                                ' 1-based, so vertex r goes into slot r−1.
                                ReDim PolylinePoints(sel.Num - 1)
                                For r As Integer = 1 To sel.Num
                                    PolylinePoints(r - 1).X = CType(RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(r).x - OrigineVista3D.x, sel.Vertex(r).y - OrigineVista3D.y, sel.Vertex(r).z - OrigineVista3D.z)), Int32)
                                    PolylinePoints(r - 1).Y = CType(RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(r).x - OrigineVista3D.x, sel.Vertex(r).y - OrigineVista3D.y, sel.Vertex(r).z - OrigineVista3D.z)), Int32)
                                Next

                                ' A gray cross hatch over an almost fully transparent white (alpha
                                ' 1) marks the area while leaving the drawing underneath visible.
                                Dim hbrush As New System.Drawing.Drawing2D.HatchBrush(Drawing2D.HatchStyle.Cross, _
                                                                                      System.Drawing.Color.Gray, _
                                                                                      System.Drawing.Color.FromArgb(1, 255, 255, 255))

                                BufferGr.FillPolygon(hbrush, PolylinePoints)
                                ' The brush is created and disposed for each filled polyline, so
                                ' no GDI handle outlives the entity.
                                hbrush.Dispose()

                            ElseIf sel.TipoLin > 0 Then

                                ReDim PolylinePoints(sel.Num - 1)
                                For r As Integer = 1 To sel.Num
                                    PolylinePoints(r - 1).X = CType(RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(r).x - OrigineVista3D.x, sel.Vertex(r).y - OrigineVista3D.y, sel.Vertex(r).z - OrigineVista3D.z)), Int32)
                                    PolylinePoints(r - 1).Y = CType(RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(r).x - OrigineVista3D.x, sel.Vertex(r).y - OrigineVista3D.y, sel.Vertex(r).z - OrigineVista3D.z)), Int32)
                                Next

                                BufferGr.DrawLines(penn, PolylinePoints)

                            End If

                        ' These types are drawn one edge at a time, so each edge can be skipped
                        ' when `OutOfScreen3D` reports it as off screen.
                        Case 6, 8, 13, 14, 15

                            ' Only two slots are needed: slot 0 holds the current vertex and slot
                            ' 1 holds the next one, both rewritten on each pass.
                            ReDim PolylinePoints(1)
                            For s As Integer = 1 To sel.Num
                                PolylinePoints(0).X = CType(RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(s).x - OrigineVista3D.x, sel.Vertex(s).y - OrigineVista3D.y, sel.Vertex(s).z - OrigineVista3D.z)), Int32)
                                PolylinePoints(0).Y = CType(RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(s).x - OrigineVista3D.x, sel.Vertex(s).y - OrigineVista3D.y, sel.Vertex(s).z - OrigineVista3D.z)), Int32)

                                ' The last vertex has no successor, so it draws nothing; an entity
                                ' with `Num` = 1 produces no lines at all.
                                If s < sel.Num Then
                                    PolylinePoints(1).X = CType(RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(s + 1).x - OrigineVista3D.x, sel.Vertex(s + 1).y - OrigineVista3D.y, sel.Vertex(s + 1).z - OrigineVista3D.z)), Int32)
                                    PolylinePoints(1).Y = CType(RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(s + 1).x - OrigineVista3D.x, sel.Vertex(s + 1).y - OrigineVista3D.y, sel.Vertex(s + 1).z - OrigineVista3D.z)), Int32)
                                    ' The edge is drawn only when `OutOfScreen3D` returns False
                                    ' for its two projected ends.
                                    If Not (OutOfScreen3D(PolylinePoints(0).X, PolylinePoints(0).Y, PolylinePoints(1).X, PolylinePoints(1).Y, True)) Then BufferGr.DrawLine(penn, PolylinePoints(0).X, PolylinePoints(0).Y, PolylinePoints(1).X, PolylinePoints(1).Y)
                                End If

                            Next

                        Case 9 '---Disegno rectangolo...

                            ' Three stored vertices are projected into slots 0 to 2, and slot 3
                            ' receives a copy of slot 0. `DrawLines` then joins `Vertex(1)`,
                            ' `Vertex(2)` and `Vertex(3)` and closes back to `Vertex(1)`.
                            ReDim PolylinePoints(3)
                            For j As Integer = 1 To 3
                                PolylinePoints(j - 1).X = CType(RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(j).x - OrigineVista3D.x, sel.Vertex(j).y - OrigineVista3D.y, sel.Vertex(j).z - OrigineVista3D.z)), Int32)
                                PolylinePoints(j - 1).Y = CType(RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(j).x - OrigineVista3D.x, sel.Vertex(j).y - OrigineVista3D.y, sel.Vertex(j).z - OrigineVista3D.z)), Int32)
                            Next
                            PolylinePoints(3) = PolylinePoints(0)
                            BufferGr.DrawLines(penn, PolylinePoints)

                        Case 12 '---Disegno la quotatura lineare

                            ' t takes the values 1, 3 and 5, giving the segments 1–2, 3–4 and 5–6,
                            ' so a linear dimension needs six vertices.
                            For t As Integer = 1 To 5 Step 2
                                BufferGr.DrawLine(penn, RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(t).x - OrigineVista3D.x, sel.Vertex(t).y - OrigineVista3D.y, sel.Vertex(t).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(t).x - OrigineVista3D.x, sel.Vertex(t).y - OrigineVista3D.y, sel.Vertex(t).z - OrigineVista3D.z)), RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(t + 1).x - OrigineVista3D.x, sel.Vertex(t + 1).y - OrigineVista3D.y, sel.Vertex(t + 1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, sel.Vertex(t + 1).x - OrigineVista3D.x, sel.Vertex(t + 1).y - OrigineVista3D.y, sel.Vertex(t + 1).z - OrigineVista3D.z)))
                            Next

                    End Select

                    '---Disegno i simboli relativi ai "pti notevoli" di tutte le entità
                    '   di disegno presenti (anche non ev.)...
                    If VarCmdP = "" Then classe_rot_3D.PuntiNotevoliEnt3D(i, BufferGr)

                Catch ex As System.Exception
                    ' The message combines the exception text with message 475 and uses message
                    ' 458 as the caption.
                    MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(475), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If '---SE TROVO UN'ENTITA' SELEZIONATA la evidenzio!

        Next '---PROSSIMA ENTITA...

        ' The pens are disposed only after the loop, because every entity reuses them.
        penn.Dispose()
        HiddenPen.Dispose()

        ' Drops the reference to the helper built for this pass; a new one is built on the next
        ' call.
        classe_rot_3D = Nothing

        '---GESTIONE DELL'EVIDENZIAZIONE IN 3D SULLA RIVISITAZIONE!!!
        If LayoutFin = 4 Or (LayoutFin = 5 And (var_global.ThpFinCAD = CAD_PIANTA)) Then
            ' The copy happens for layout 4, or for layout 5 while in plan view (`ThpFinCAD =
            ' CAD_PIANTA`), and only if the bitmap exists. The Graphics from `CreateGraphics` is
            ' disposed by `Using` once the image has been drawn at the control's origin.
            If Not (BufferBitmap3D Is Nothing) Then
                Using g As System.Drawing.Graphics = PicCAD3D.CreateGraphics()
                    g.DrawImage(BufferBitmap3D, 0, 0)
                End Using
            End If
        End If

    End Sub
#End Region

#Region "Evidenzio entità che attraversa lo snap dinamico..."
    ''' <summary>
    ''' Highlights the single entity at index `Snap_i` on `var_global.BufferGraphicTemp`, whether or
    ''' not it is selected. It draws no notable points and does not copy a buffer to screen. Nothing
    ''' is drawn unless `ThpFinCAD` is `CAD_3D`, but the pens are still created and disposed.
    ''' </summary>
    Private Sub EvidenziaDin3D(ByVal Snap_i As Integer)
        Dim MyActiveDoc As CubeDocument
        MyActiveDoc = var_global.getActiveDocument()

        '"prelevo" i layers...
        Dim d As CubeLayers
        d = MyActiveDoc.GetLayers()

        '"prelevo" i punti...
        Dim Pti As CubePuntiTopo
        Pti = MyActiveDoc.GetPuntiTopo()

        '"prelevo" le tipologie di linea
        Dim Lin As CubeLineTable
        Lin = MyActiveDoc.GetLineTable()

        '"prelevo" le entità di disegno in pianta memorizzate sull'attuale documento...
        Dim eg As CubeEntDisPianta
        eg = MyActiveDoc.GetEntDisPianta()

        Dim penn, HiddenPen As Pen
        Dim PolylinePoints() As Point

        '---PREPARO I DATI DELL'ASSONOMETRIA
        'calcolo dati per "rotazioni" in 3D...
        Dim SinOf As Double = Math.Sin((AngOriz * Math.PI / 200))
        Dim CosOf As Double = Math.Cos((AngOriz * Math.PI / 200))
        Dim SinBe As Double = Math.Sin((AngVert * Math.PI / 200))
        Dim CosBe As Double = Math.Cos((AngVert * Math.PI / 200))

        ' A thinner 3-pixel dotted stroke in the background colour tells this hover highlight
        ' apart from the 5-pixel dashed one used for selection.
        penn = New Pen(PicCAD3D.BackColor)
        penn.Width = 3
        penn.DashStyle = Drawing2D.DashStyle.Dot
        HiddenPen = New Pen(System.Drawing.Color.Gray)
        HiddenPen.Width = 1
        HiddenPen.DashStyle = Drawing2D.DashStyle.Dot

        '---Disegno tutte le entità grafiche memorizzate nella tabella SQLite corrente...
        If var_global.ThpFinCAD = CAD_3D Then

            Try

                Dim snap_ent As Disegno
                ' `Snap_i` must be a valid 1-based entity index; any error from fetching or
                ' drawing the entity is caught below.
                snap_ent = eg.EntDisPiantaByIndex(Snap_i)

                Select Case snap_ent.Tipo
                    Case 1, 11 'disegno il segmento...

                        var_global.BufferGraphicTemp.DrawLine(penn, RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(1).x - OrigineVista3D.x, snap_ent.Vertex(1).y - OrigineVista3D.y, snap_ent.Vertex(1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(1).x - OrigineVista3D.x, snap_ent.Vertex(1).y - OrigineVista3D.y, snap_ent.Vertex(1).z - OrigineVista3D.z)), RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(2).x - OrigineVista3D.x, snap_ent.Vertex(2).y - OrigineVista3D.y, snap_ent.Vertex(2).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(2).x - OrigineVista3D.x, snap_ent.Vertex(2).y - OrigineVista3D.y, snap_ent.Vertex(2).z - OrigineVista3D.z)))

                    Case 3 'disegno la circonferenza...

                        ReDim PolylinePoints(400)
                        For j As Integer = 0 To 400
                            ' Same circle sampling as in the selection highlight: centre
                            ' `Vertex(1)`, radius `Vertex(2).x`, and 401 points over 0 to 2π.
                            PolylinePoints(j).X = CType(RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(1).x - OrigineVista3D.x + (snap_ent.Vertex(2).x * Math.Sin((Math.PI / 200) * j)), snap_ent.Vertex(1).y - OrigineVista3D.y + (snap_ent.Vertex(2).x * Math.Cos((Math.PI / 200) * j)), snap_ent.Vertex(1).z - OrigineVista3D.z)), Int32)
                            PolylinePoints(j).Y = CType(RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(1).x - OrigineVista3D.x + (snap_ent.Vertex(2).x * Math.Sin((Math.PI / 200) * j)), snap_ent.Vertex(1).y - OrigineVista3D.y + (snap_ent.Vertex(2).x * Math.Cos((Math.PI / 200) * j)), snap_ent.Vertex(1).z - OrigineVista3D.z)), Int32)
                        Next
                        var_global.BufferGraphicTemp.DrawPolygon(penn, PolylinePoints)

                    Case 4 'disegno l'arco ellittico...

                        ReDim PolylinePoints(400)
                        For j As Integer = 0 To 400
                            ' Same arc rule as in the selection highlight: start `Vertex(2).y`,
                            ' span `Vertex(2).z`, in 400 steps.
                            PolylinePoints(j).X = CType(RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(1).x - OrigineVista3D.x + (snap_ent.Vertex(2).x * Math.Sin(snap_ent.Vertex(2).y + ((snap_ent.Vertex(2).z / 400) * j) + (Math.PI / 2))), snap_ent.Vertex(1).y - OrigineVista3D.y + (snap_ent.Vertex(2).x * Math.Cos(snap_ent.Vertex(2).y + ((snap_ent.Vertex(2).z / 400) * j) + (Math.PI / 2))), snap_ent.Vertex(1).z - OrigineVista3D.z)), Int32)
                            PolylinePoints(j).Y = CType(RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(1).x - OrigineVista3D.x + (snap_ent.Vertex(2).x * Math.Sin(snap_ent.Vertex(2).y + ((snap_ent.Vertex(2).z / 400) * j) + (Math.PI / 2))), snap_ent.Vertex(1).y - OrigineVista3D.y + (snap_ent.Vertex(2).x * Math.Cos(snap_ent.Vertex(2).y + ((snap_ent.Vertex(2).z / 400) * j) + (Math.PI / 2))), snap_ent.Vertex(1).z - OrigineVista3D.z)), Int32)
                        Next
                        var_global.BufferGraphicTemp.DrawLines(penn, PolylinePoints)

                    ' Unlike the selection highlight, every polyline-like type, including 7, is
                    ' drawn as one open polyline through all `Num` vertices, with no `TipoLin`
                    ' branch and no off-screen test.
                    Case 6, 7, 8, 13, 14, 15 'ridisegno le polilinee
                        ReDim PolylinePoints(snap_ent.Num - 1)
                        For S As Integer = 1 To snap_ent.Num
                            PolylinePoints(S - 1).X = CType(RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(S).x - OrigineVista3D.x, snap_ent.Vertex(S).y - OrigineVista3D.y, snap_ent.Vertex(S).z - OrigineVista3D.z)), Int32)
                            PolylinePoints(S - 1).Y = CType(RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(S).x - OrigineVista3D.x, snap_ent.Vertex(S).y - OrigineVista3D.y, snap_ent.Vertex(S).z - OrigineVista3D.z)), Int32)
                        Next
                        var_global.BufferGraphicTemp.DrawLines(penn, PolylinePoints)

                    Case 9 '---Disegno rectangolo...

                        ReDim PolylinePoints(3)
                        For j As Integer = 1 To 3
                            PolylinePoints(j - 1).X = CType(RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(j).x - OrigineVista3D.x, snap_ent.Vertex(j).y - OrigineVista3D.y, snap_ent.Vertex(j).z - OrigineVista3D.z)), Int32)
                            PolylinePoints(j - 1).Y = CType(RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(j).x - OrigineVista3D.x, snap_ent.Vertex(j).y - OrigineVista3D.y, snap_ent.Vertex(j).z - OrigineVista3D.z)), Int32)
                        Next
                        ' As with selection, the outline joins the first three vertices and closes
                        ' back to the first.
                        PolylinePoints(3) = PolylinePoints(0)
                        var_global.BufferGraphicTemp.DrawLines(penn, PolylinePoints)

                    Case 12 '---Disegno la quotatura lineare

                        ' Draws the three segments 1–2, 3–4 and 5–6 of a linear dimension.
                        For t As Integer = 1 To 5 Step 2
                            var_global.BufferGraphicTemp.DrawLine(penn, RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(t).x - OrigineVista3D.x, snap_ent.Vertex(t).y - OrigineVista3D.y, snap_ent.Vertex(t).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(t).x - OrigineVista3D.x, snap_ent.Vertex(t).y - OrigineVista3D.y, snap_ent.Vertex(t).z - OrigineVista3D.z)), RealToScreenX3D(From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(t + 1).x - OrigineVista3D.x, snap_ent.Vertex(t + 1).y - OrigineVista3D.y, snap_ent.Vertex(t + 1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, snap_ent.Vertex(t + 1).x - OrigineVista3D.x, snap_ent.Vertex(t + 1).y - OrigineVista3D.y, snap_ent.Vertex(t + 1).z - OrigineVista3D.z)))
                        Next

                End Select

            Catch ex As System.Exception
                ' Shows the same message and caption pair as the selection highlight.
                MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(475), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

        penn.Dispose()
        HiddenPen.Dispose()

    End Sub

    ''' <summary>
    ''' This draws the marker for snap type TipoSnap, centred on the projected screen position of
    ''' PtoCur, with a gray label beside it. Types with no Case, such as 6, 7, 9, 10, 11 and 13,
    ''' draw nothing. There is no Catch here, so drawing errors reach the caller.
    ''' </summary>
    Private Sub DisegnaSimboloSnap3D(ByVal TipoSnap As Short, ByVal PtoCur As co3d, ByVal BufferGr As System.Drawing.Graphics)

        ' The pen starts as Nothing so the Finally block can tell whether it was ever created; the
        ' font is created before the Try, so it always exists when Finally disposes it.
        Dim pen_snap As System.Drawing.Pen = Nothing
        Dim font As New System.Drawing.Font("Arial", 9)
        Try

        '---PREPARO I DATI DELL'ASSONOMETRIA
        'calcolo dati per "rotazioni" in 3D...
        Dim SinOf As Double = Math.Sin((AngOriz * Math.PI / 200))
        Dim CosOf As Double = Math.Cos((AngOriz * Math.PI / 200))
        Dim SinBe As Double = Math.Sin((AngVert * Math.PI / 200))
        Dim CosBe As Double = Math.Cos((AngVert * Math.PI / 200))

        Dim PuntoSnap As co2d

        'converto le coordinate del punto in proiezione 3D, con le coordinate globali (nel 3D), le uso per disegnare.

        PuntoSnap.x = From3Dto2DX(DistPtoVis, SinOf, SinBe, CosOf, CosBe, PtoCur.x - OrigineVista3D.x, PtoCur.y - OrigineVista3D.y, PtoCur.z - OrigineVista3D.z)
        ' The point is projected once into real view coordinates; each drawing call below converts
        ' it to pixels with `RealToScreenX3D`/`RealToScreenY3D`.
        PuntoSnap.y = From3Dto2DY(DistPtoVis, SinOf, SinBe, CosOf, CosBe, PtoCur.x - OrigineVista3D.x, PtoCur.y - OrigineVista3D.y, PtoCur.z - OrigineVista3D.z)

        ' Every marker uses colour 40 of the shared colour table at a width of 2.
        pen_snap = New Pen(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(40))
        pen_snap.Width = 2
        pen_snap.DashStyle = Drawing2D.DashStyle.Solid

        Select Case TipoSnap

            ' With `DimSimbOsnap` = 10 and the point at pixel (200,100), the square spans 195–205
            ' by 95–105 and the label starts at (210,85). Every case places its label at this same
            ' offset.
            Case 1 ' "ENDPOINT -- PUNTO ESTREMO DI QUALUSIASI SEGMENTO..."

                '---disegno un quadratino in prossimita' dell'entità...
                BufferGr.DrawRectangle(pen_snap, RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) - DimSimbOsnap / 2, _
                                                DimSimbOsnap, DimSimbOsnap)
                '---scrivo il testo del tipo di osnap attivo...
                BufferGr.DrawString(MsgLoader.GetMsg(1870), font, System.Drawing.Brushes.Gray, RealToScreenX3D(PuntoSnap.x) + DimSimbOsnap, RealToScreenY3D(PuntoSnap.y) - (DimSimbOsnap * 1.5))

            ' A circle of diameter `DimSimbOsnap` with a horizontal and a vertical stroke through
            ' the point.
            Case 2 'CENTER -- PUNTO CENTRALE DI CIRCONFERENZE ED ARCHI ELLITTICI/ELLITTICO...
                '---disegno una circonferenzina + una crocetta in prossimita' dell'entità...
                BufferGr.DrawEllipse(pen_snap, RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) - DimSimbOsnap / 2, _
                                                    DimSimbOsnap, DimSimbOsnap)
                '---disegno la crocetta...
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y), _
                                            RealToScreenX3D(PuntoSnap.x) + DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y))
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y) + DimSimbOsnap / 2, _
                                            RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y) - DimSimbOsnap / 2)
                '---scrivo il testo del tipo di osnap attivo...
                BufferGr.DrawString(MsgLoader.GetMsg(476), font, System.Drawing.Brushes.Gray, RealToScreenX3D(PuntoSnap.x) + DimSimbOsnap, RealToScreenY3D(PuntoSnap.y) - (DimSimbOsnap * 1.5))

            ' Screen Y grows downward, so these three lines form a triangle with its apex half a
            ' symbol above the point and its base half a symbol below.
            Case 3 'MEDIO TRA IN FUNZIONE DI SELEZIONE FORHA CHIUSA... 'MIDDLE PUNTO MEDIO TRA 2 (DOPO "CHIUSURA FURBA"...)(applicato)

                '---disegno un triangolo in prossimita' dell'entità...
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y) - (DimSimbOsnap / 2), _
                                                    RealToScreenX3D(PuntoSnap.x) + (DimSimbOsnap / 2), RealToScreenY3D(PuntoSnap.y) + (DimSimbOsnap / 2))
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x) + (DimSimbOsnap / 2), RealToScreenY3D(PuntoSnap.y) + (DimSimbOsnap / 2), _
                                                    RealToScreenX3D(PuntoSnap.x) - (DimSimbOsnap / 2), RealToScreenY3D(PuntoSnap.y) + (DimSimbOsnap / 2))
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x) - (DimSimbOsnap / 2), RealToScreenY3D(PuntoSnap.y) + (DimSimbOsnap / 2), _
                                                    RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y) - (DimSimbOsnap / 2))
                '---scrivo il testo del tipo di osnap attivo...
                BufferGr.DrawString(MsgLoader.GetMsg(477), font, System.Drawing.Brushes.Gray, RealToScreenX3D(PuntoSnap.x) + DimSimbOsnap, RealToScreenY3D(PuntoSnap.y) - (DimSimbOsnap * 1.5))

            ' Draws the same circle as type 14; only the label text differs.
            Case 4 'PUNTO -- DISEGNA UNA CROCETTA 'NODE -- PUNTO (applicato)
                '---disegno una circonferenzina + una crocetta in prossimita' dell'entità...
                BufferGr.DrawEllipse(pen_snap, RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) - DimSimbOsnap / 2, _
                                                    DimSimbOsnap, DimSimbOsnap)
                '---scrivo il testo del tipo di osnap attivo...
                BufferGr.DrawString(MsgLoader.GetMsg(478), font, System.Drawing.Brushes.Gray, RealToScreenX3D(PuntoSnap.x) + DimSimbOsnap, RealToScreenY3D(PuntoSnap.y) - (DimSimbOsnap * 1.5))

            ' A diamond with half-diagonal `Convert.ToInt16(DimSimbOsnap / 1.5)`, so 10 gives
            ' 6.67, rounded to 7. The four lines run left, bottom, right, top and back to left.
            Case 5 ' "INTERSECT -- PUNTO DI INTERSEZIONE SUL ORIGINAL DISPLAY 2D..."

                '---disegno una crocetta + una X in prossimita' dell'entità...
                'disegno la crocetta...
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x) - Convert.ToInt16(DimSimbOsnap / 1.5), RealToScreenY3D(PuntoSnap.y), _
                                            RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y) + Convert.ToInt16(DimSimbOsnap / 1.5))
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y) + Convert.ToInt16(DimSimbOsnap / 1.5), _
                                            RealToScreenX3D(PuntoSnap.x) + Convert.ToInt16(DimSimbOsnap / 1.5), RealToScreenY3D(PuntoSnap.y))
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x) + Convert.ToInt16(DimSimbOsnap / 1.5), RealToScreenY3D(PuntoSnap.y), _
                                            RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y) - Convert.ToInt16(DimSimbOsnap / 1.5))
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y) - Convert.ToInt16(DimSimbOsnap / 1.5), _
                                            RealToScreenX3D(PuntoSnap.x) - Convert.ToInt16(DimSimbOsnap / 1.5), RealToScreenY3D(PuntoSnap.y))
                'scrivo il testo del tipo di osnap attivo...
                BufferGr.DrawString(MsgLoader.GetMsg(479), font, System.Drawing.Brushes.Gray, RealToScreenX3D(PuntoSnap.x) + DimSimbOsnap, RealToScreenY3D(PuntoSnap.y) - (DimSimbOsnap * 1.5))

            ' Draws the left and bottom edges of the square, plus a line from the left midpoint to
            ' the point and one from the point down to the bottom edge, giving a corner with a
            ' small inner square.
            Case 8 'PERPENDICOLAR -- PUNTO PERPENDICOLARE DOPO PRIMO CLICK... 'QUADRO CON MANIGLIETTA ORIZONTALE... '(applicato)

                '---disegno un 'quadro' con una manigliettina 
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) - DimSimbOsnap / 2, _
                                            RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) + DimSimbOsnap / 2)
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) + DimSimbOsnap / 2, _
                                            RealToScreenX3D(PuntoSnap.x) + DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) + DimSimbOsnap / 2)
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y), _
                                            RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y))
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y), _
                                            RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y) + DimSimbOsnap / 2)
                'scrivo il testo del tipo di osnap attivo...
                BufferGr.DrawString(MsgLoader.GetMsg(482), font, System.Drawing.Brushes.Gray, RealToScreenX3D(PuntoSnap.x) + DimSimbOsnap, RealToScreenY3D(PuntoSnap.y) - (DimSimbOsnap * 1.5))

            ' The same corner glyph as type 8, with an extra diagonal from the point to the
            ' square's top-right corner.
            Case 12 'TANGENT -- PUNTO TANGENTE DOPO IL PRIMO CLICK... 'QUADRO CON MANIGLIETTA INCLINATA... '(applicato)
                '---disegno un 'quadro' con una manigliettina 
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) - DimSimbOsnap / 2, _
                                                                    RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) + DimSimbOsnap / 2)
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) + DimSimbOsnap / 2, _
                                                          RealToScreenX3D(PuntoSnap.x) + DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) + DimSimbOsnap / 2)
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y), _
                                                          RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y))
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y), _
                                                         RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y) + DimSimbOsnap / 2)
                BufferGr.DrawLine(pen_snap, RealToScreenX3D(PuntoSnap.x), RealToScreenY3D(PuntoSnap.y), _
                                          RealToScreenX3D(PuntoSnap.x) + DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) - DimSimbOsnap / 2)
                '---scrivo il testo del tipo di osnap attivo...
                BufferGr.DrawString(MsgLoader.GetMsg(486) _
                                    , font, System.Drawing.Brushes.Gray, RealToScreenX3D(PuntoSnap.x) + DimSimbOsnap, RealToScreenY3D(PuntoSnap.y) - (DimSimbOsnap * 1.5))

            ' A plain circle like type 4, labelled with message 488.
            Case 14 'CENTER DI PERIMETRO(no function for Topografia)(no tracking!)
                '---disegno una circonferenzina + una crocetta in prossimita' dell'entità...
                BufferGr.DrawEllipse(pen_snap, RealToScreenX3D(PuntoSnap.x) - DimSimbOsnap / 2, RealToScreenY3D(PuntoSnap.y) - DimSimbOsnap / 2, _
                                                    DimSimbOsnap, DimSimbOsnap)
                '---scrivo il testo del tipo di osnap attivo...
                BufferGr.DrawString(MsgLoader.GetMsg(488), font, System.Drawing.Brushes.Gray, RealToScreenX3D(PuntoSnap.x) + DimSimbOsnap, RealToScreenY3D(PuntoSnap.y) - (DimSimbOsnap * 1.5))

        End Select

        Finally
            ' Finally releases the font and pen whether drawing completes or throws.
            font.Dispose()
            If pen_snap IsNot Nothing Then pen_snap.Dispose()
        End Try

    End Sub

#End Region

End Class
