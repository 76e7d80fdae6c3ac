' Draws the terrain and contour layers of the perspective 3D view into an off-screen Graphics
' buffer: regular-grid DEM surfaces, DTM polygon maps, and contour polylines with vertex markers
' and tinted faces. Each method takes world points and subtracts the observer origin OrigVista3D.
' It then projects them with From3Dto2DX/Y, maps them to screen with RealToScreenX3D/Y, and uses
' OutOfScreen3D to drop geometry outside the view. The data come from shared state: var_global
' holds the DEMs, the DTM map and the active document's layers and contours, and class-level
' values such as OrigVista3D and AngVert hold the view. Brushes and pens come from the caller and
' are recoloured as items are drawn, so after a call they keep the settings of the last item
' drawn.
#Region "Imports"

Imports System.Math
Imports System.Drawing.Drawing2D
Imports ArchPunti

#End Region

Partial Public Class Graf3D

#Region "Variabili a livello di classe"

    ' Punto di vista dell'osservatore espresso in coordinate cartesiane tridimensionali 

#End Region

    ''' <summary>
    ''' Goes through the DEMs in var_global.ThpDEM and, for each one that is visible and loaded,
    ''' fills one projected quadrilateral per sampled grid cell. Each cell is tinted by height
    ''' through a colour ramp built for that DEM. Cells are painted column by column, then row by
    ''' row, with no depth sorting, so a later cell covers an earlier one where they overlap on
    ''' screen.
    ''' </summary>
    Public Sub DisegnaDEM3D(ByVal BufferGraphic As Graphics, ByVal BrushGen As SolidBrush, ByVal Fast As Boolean)
        ' Procedura per il disegno di un rilievo tridimensionale basato su griglia regolare
        ' effettuato con scansione prospettica dell'osservatore

        Dim DocLayers = var_global.getActiveDocument().GetLayers()

        ' Four corners of the current grid cell, in the order (col,row), (col+1,row),
        ' (col+1,row+1), (col,row+1), so that FillPolygon traces them around the cell's edge.
        Dim PuntoProiettato(3) As PointF
        Dim sDismIstogramma As New MappeTerr
        Dim SequenzaDegradeColor() As Color
        Dim LunghezzaColore As Single
        ' Record is the index into the colour ramp; Sow is the sampling step used along both grid
        ' axes.
        Dim Record As Short
        Dim Sow As Short
        Dim StepX As Integer

        ' The Try wraps the whole DEM loop, so an exception on any cell stops drawing for the rest
        ' of that DEM and for every DEM after it. Overflows end the pass silently, while other
        ' errors show a message.
        Try
            Dim jj As Short
            ' Index 0 of ThpDEM is never visited; DEMs are numbered from 1.
            For jj = 1 To UBound(var_global.ThpDEM)
                ' The ramp is rebuilt for each DEM because it depends on that DEM's transparency
                ' Trasp. It is requested with 1280 entries, which covers the indices 256 to 1279
                ' computed further down.
                SequenzaDegradeColor = sDismIstogramma.TabellaColori(1280, var_global.ThpDEM(jj).Trasp)
                ' Both the layer's visibility in the active document and the Caricato flag must be
                ' true; otherwise the DEM is skipped entirely.
                If DocLayers.LayerByIndex(var_global.ThpDEM(jj).Layer).visibile And var_global.ThpDEM(jj).Caricato Then
                    ' Aggiornamento dello Step di campionamento solo nella modalità "fast"
                    If Fast Then
                        ' In fast mode the step doubles each time the point count doubles past
                        ' 100000. For example, a 500 by 500 grid has 250000 points, which falls in
                        ' the 200000 to 400000 band, so Sow = 4 and only every fourth column and
                        ' row is visited. Above 6400000 points the step stays at 128.
                        If (var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne) <= 100000 Then
                            Sow = 1
                        ElseIf ((var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne) > 100000 And (var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne <= 200000)) Then
                            Sow = 2
                        ElseIf ((var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne) > 200000 And (var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne <= 400000)) Then
                            Sow = 4
                        ElseIf ((var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne) > 400000 And (var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne <= 800000)) Then
                            Sow = 8
                        ElseIf ((var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne) > 800000 And (var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne <= 1600000)) Then
                            Sow = 16
                        ElseIf ((var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne) > 1600000 And (var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne <= 3200000)) Then
                            Sow = 32
                        ElseIf ((var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne) > 3200000 And (var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne <= 6400000)) Then
                            Sow = 64
                        ElseIf ((var_global.ThpDEM(jj).NRighe * var_global.ThpDEM(jj).NColonne) > 6400000) Then
                            Sow = 128
                        End If
                    Else
                        ' Full-quality drawing visits every cell.
                        Sow = 1
                    End If
                    ' Height range used to normalise colours. It is zero when the DEM is flat, a
                    ' case the colour formula below handles.
                    LunghezzaColore = var_global.ThpDEM(jj).quotaMAX - var_global.ThpDEM(jj).quotaMIN
                    ' The loops stop one short of NColonne and NRighe because each cell also reads
                    ' the next column and row of quotaM, which is indexed 1-based as (column,
                    ' row).
                    For StepX = 1 To (var_global.ThpDEM(jj).NColonne - 1) Step Sow
                        For StepY As Integer = 1 To (var_global.ThpDEM(jj).NRighe - 1) Step Sow
                            ' Grid index 1 lies at Origine, so column StepX sits at Origine.x +
                            ' (StepX - 1) * magliaX and the next column at Origine.x + StepX *
                            ' magliaX. Rows follow the same rule on y. Every corner is shifted by
                            ' OrigVista3D before projection so that coordinates are relative to
                            ' the observer.
                            PuntoProiettato(0).X = RealToScreenX3D(From3Dto2DX((var_global.ThpDEM(jj).Origine.x + (StepX - 1) * var_global.ThpDEM(jj).magliaX) - OrigVista3D.x, (var_global.ThpDEM(jj).Origine.y + (StepY - 1) * var_global.ThpDEM(jj).magliaY) - OrigVista3D.y, var_global.ThpDEM(jj).quotaM(StepX, StepY) - OrigVista3D.z))
                            PuntoProiettato(0).Y = RealToScreenY3D(From3Dto2DY((var_global.ThpDEM(jj).Origine.x + (StepX - 1) * var_global.ThpDEM(jj).magliaX) - OrigVista3D.x, (var_global.ThpDEM(jj).Origine.y + (StepY - 1) * var_global.ThpDEM(jj).magliaY) - OrigVista3D.y, var_global.ThpDEM(jj).quotaM(StepX, StepY) - OrigVista3D.z))
                            PuntoProiettato(1).X = RealToScreenX3D(From3Dto2DX((var_global.ThpDEM(jj).Origine.x + StepX * var_global.ThpDEM(jj).magliaX) - OrigVista3D.x, (var_global.ThpDEM(jj).Origine.y + (StepY - 1) * var_global.ThpDEM(jj).magliaY) - OrigVista3D.y, var_global.ThpDEM(jj).quotaM(StepX + 1, StepY) - OrigVista3D.z))
                            PuntoProiettato(1).Y = RealToScreenY3D(From3Dto2DY((var_global.ThpDEM(jj).Origine.x + StepX * var_global.ThpDEM(jj).magliaX) - OrigVista3D.x, (var_global.ThpDEM(jj).Origine.y + (StepY - 1) * var_global.ThpDEM(jj).magliaY) - OrigVista3D.y, var_global.ThpDEM(jj).quotaM(StepX + 1, StepY) - OrigVista3D.z))
                            PuntoProiettato(2).X = RealToScreenX3D(From3Dto2DX((var_global.ThpDEM(jj).Origine.x + StepX * var_global.ThpDEM(jj).magliaX) - OrigVista3D.x, (var_global.ThpDEM(jj).Origine.y + StepY * var_global.ThpDEM(jj).magliaY) - OrigVista3D.y, var_global.ThpDEM(jj).quotaM(StepX + 1, StepY + 1) - OrigVista3D.z))
                            PuntoProiettato(2).Y = RealToScreenY3D(From3Dto2DY((var_global.ThpDEM(jj).Origine.x + StepX * var_global.ThpDEM(jj).magliaX) - OrigVista3D.x, (var_global.ThpDEM(jj).Origine.y + StepY * var_global.ThpDEM(jj).magliaY) - OrigVista3D.y, var_global.ThpDEM(jj).quotaM(StepX + 1, StepY + 1) - OrigVista3D.z))
                            PuntoProiettato(3).X = RealToScreenX3D(From3Dto2DX((var_global.ThpDEM(jj).Origine.x + (StepX - 1) * var_global.ThpDEM(jj).magliaX) - OrigVista3D.x, (var_global.ThpDEM(jj).Origine.y + StepY * var_global.ThpDEM(jj).magliaY) - OrigVista3D.y, var_global.ThpDEM(jj).quotaM(StepX, StepY + 1) - OrigVista3D.z))
                            PuntoProiettato(3).Y = RealToScreenY3D(From3Dto2DY((var_global.ThpDEM(jj).Origine.x + (StepX - 1) * var_global.ThpDEM(jj).magliaX) - OrigVista3D.x, (var_global.ThpDEM(jj).Origine.y + StepY * var_global.ThpDEM(jj).magliaY) - OrigVista3D.y, var_global.ThpDEM(jj).quotaM(StepX, StepY + 1) - OrigVista3D.z))
                            ' Culling tests only the cell's diagonal from corner 0 to corner 2
                            ' against the screen; the other two corners play no part in the
                            ' decision.
                            If OutOfScreen3D(PuntoProiettato(0).X, PuntoProiettato(0).Y, PuntoProiettato(2).X, PuntoProiettato(2).Y) = False Then
                                ' The index runs from 256 at quotaMIN to 1279 at quotaMAX. For
                                ' example, a height 40% of the way up the range gives
                                ' 1023*0.4+256 = 665.2, rounded to 665. If quotaMAX equals
                                ' quotaMIN the range is zero and index 256 is used.
                                Record = CShort(If(LunghezzaColore = 0, 256, System.Convert.ToInt16(1023 * (var_global.ThpDEM(jj).quotaM(StepX, StepY) - var_global.ThpDEM(jj).quotaMIN) / LunghezzaColore) + 256))
                                ' The colour comes from the height of corner 0 alone, so each cell
                                ' is filled with a single flat colour.
                                BrushGen.Color = SequenzaDegradeColor(Record)
                                BufferGraphic.FillPolygon(BrushGen, PuntoProiettato)
                            End If
                        Next
                    Next
                End If
            Next
            sDismIstogramma = Nothing
        Catch ex As OverflowException
            ' Eccezione lanciata se uno dei parametri passati ai calcoli precedenti  
            '  non è nell'intervallo pervisto per i diversi tipi di dati.
            sDismIstogramma = Nothing
        Catch ex As System.Exception
            ' Shows the exception text followed by a localised message from MsgLoader, under a
            ' caption that is also loaded from MsgLoader.
            MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(471), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            sDismIstogramma = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Draws the DTM map polygons from var_global.MappaDTM in two passes after SortMappa has
    ''' ordered them. The polygons are split by their Sotto flag, so the vertical view angle AngVert
    ''' decides which group is painted first and which group is painted over it.
    ''' </summary>
    Public Sub DisegnaMappaDTM(ByVal MinX_V3D As Double, ByVal MaxX_V3D As Double, ByVal MinY_V3D As Double, ByVal MaxY_V3D As Double, ByVal BrushGen As SolidBrush, ByVal BufferGraphic As Graphics)
        Dim PuntoProiettato() As PointF
        Dim Trovato As Boolean

        ' Ordinamento e definizione visibilità codice poligono
        SortMappa(v_point)

        ' Disegno dei poligoni della prima fila del DTM
        Dim cont1 As Integer
        ' First pass: when AngVert is from 0 up to but not including 100, the polygons flagged
        ' Sotto are drawn; when AngVert is from 100 to 200, the unflagged ones are drawn. For
        ' example, AngVert = 150 draws the non-Sotto polygons here and leaves the Sotto ones for
        ' the second pass, which covers them. When AngVert is outside 0 to 200, neither pass draws
        ' anything.
        For cont1 = 1 To UBound(var_global.MappaDTM)
            If (var_global.MappaDTM(cont1).Sotto And AngVert >= 0 And AngVert < 100) Or (Not (var_global.MappaDTM(cont1).Sotto) And AngVert >= 100 And AngVert <= 200) Then
                ' Vertices are stored 1-based in Vertex(1..NumV) and copied into a 0-based screen
                ' array of the same length.
                ReDim PuntoProiettato(0 To var_global.MappaDTM(cont1).NumV - 1)
                Trovato = False
                For NV As Integer = 1 To var_global.MappaDTM(cont1).NumV
                    PuntoProiettato(NV - 1).X = RealToScreenX3D(From3Dto2DX(var_global.MappaDTM(cont1).Vertex(NV).x - OrigVista3D.x, var_global.MappaDTM(cont1).Vertex(NV).y - OrigVista3D.y, var_global.MappaDTM(cont1).Vertex(NV).z - OrigVista3D.z))
                    PuntoProiettato(NV - 1).Y = RealToScreenY3D(From3Dto2DY(var_global.MappaDTM(cont1).Vertex(NV).x - OrigVista3D.x, var_global.MappaDTM(cont1).Vertex(NV).y - OrigVista3D.y, var_global.MappaDTM(cont1).Vertex(NV).z - OrigVista3D.z))
                    If NV > 1 Then
                        ' A polygon is kept if any edge between consecutive vertices is not off
                        ' screen. The closing edge from the last vertex back to the first is not
                        ' tested, and a polygon with a single vertex has no edge, so it is never
                        ' drawn.
                        If OutOfScreen3D(PuntoProiettato(NV - 2).X, PuntoProiettato(NV - 2).Y, PuntoProiettato(NV - 1).X, PuntoProiettato(NV - 1).Y) = False Then Trovato = True
                    End If
                Next

                If Trovato = True Then ' Solo nel caso in cui almeno una coppia di parte punti proiettati è visibile in esecuzione ulteriore
                    ' Each polygon carries its own flat colour, which is set on the shared brush
                    ' just before filling.
                    BrushGen.Color = var_global.MappaDTM(cont1).Colore
                    BufferGraphic.FillPolygon(BrushGen, PuntoProiettato)
                End If
            End If
        Next cont1

        ' Disegno dei poligoni della seconda fila del DTM
        Dim cont2 As Integer
        ' Second pass: for AngVert in 0 to 200 its condition is the exact complement of the first
        ' pass, so each polygon is drawn once and this group lands on top.
        For cont2 = 1 To UBound(var_global.MappaDTM)
            If (Not (var_global.MappaDTM(cont2).Sotto) And AngVert >= 0 And AngVert < 100) Or (var_global.MappaDTM(cont2).Sotto And AngVert >= 100 And AngVert <= 200) Then
                ReDim PuntoProiettato(0 To var_global.MappaDTM(cont2).NumV - 1)
                Trovato = False
                For NV As Integer = 1 To var_global.MappaDTM(cont2).NumV
                    PuntoProiettato(NV - 1).X = RealToScreenX3D(From3Dto2DX(var_global.MappaDTM(cont2).Vertex(NV).x - OrigVista3D.x, var_global.MappaDTM(cont2).Vertex(NV).y - OrigVista3D.y, var_global.MappaDTM(cont2).Vertex(NV).z - OrigVista3D.z))
                    PuntoProiettato(NV - 1).Y = RealToScreenY3D(From3Dto2DY(var_global.MappaDTM(cont2).Vertex(NV).x - OrigVista3D.x, var_global.MappaDTM(cont2).Vertex(NV).y - OrigVista3D.y, var_global.MappaDTM(cont2).Vertex(NV).z - OrigVista3D.z))
                    If NV > 1 Then
                        If OutOfScreen3D(PuntoProiettato(NV - 2).X, PuntoProiettato(NV - 2).Y, PuntoProiettato(NV - 1).X, PuntoProiettato(NV - 1).Y) = False Then Trovato = True
                    End If
                Next

                If Trovato = True Then ' Solo nel caso in cui almeno una coppia di parte punti proiettati è visibile in esecuzione ulteriore
                    BrushGen.Color = var_global.MappaDTM(cont2).Colore
                    BufferGraphic.FillPolygon(BrushGen, PuntoProiettato)
                End If
            End If
        Next cont2

    End Sub

    ''' <summary>
    ''' Draws each contour of the active document as line segments, with a square marker at the
    ''' start of each segment. Selected contours are overdrawn with PennaSel, and types 3 to 6 also
    ''' get a half-transparent fill of the whole outline.
    ''' </summary>
    Public Sub DisegnaContorni(ByVal BufferGraphic As Graphics, ByVal BrushGen As SolidBrush, ByVal BrushFaccia As SolidBrush, ByVal Penna As Pen, ByVal PennaSel As Pen)
        ' Procedura per la visualizzazione dei contorni nella grafica prospettica
        Dim CurrentDocument = var_global.getActiveDocument()
        Dim DocLayers = CurrentDocument.GetLayers()
        Dim DocCont = CurrentDocument.GetContorni()
        Dim X1Screen, Y1Screen, X2Screen, Y2Screen As Single
        Dim NCont, NP As Integer
        Dim Vertici() As Point

        ' Contours are indexed from 1 to GetCount.
        For NCont = 1 To DocCont.GetCount
            Dim Cont = DocCont.ContornoByIndex(NCont)

            ' A contour is skipped when its layer is hidden, when Tipo is zero or negative, or
            ' when it has no vertex array.
            If DocLayers.LayerByIndex(Cont.layer).visibile And Cont.Tipo > 0 And (IsNothing(Cont.vertex) = False) Then
                ' Controllo se il layer del contorno corrente è visibile
                ' Disegno dei vertici
                For NP = 1 To (Cont.NumV - 1)
                    ' Segment NP joins vertex NP to vertex NP+1, so NumV vertices give NumV - 1
                    ' segments and the outline is not closed back to vertex 1. ColTl(NP) selects
                    ' the pen for that segment. Codes 1 to 3, 4 to 6 and 7 to 9 each cycle through
                    ' ColorTable(7), red and lime. The three groups are solid, 8-on/8-off dashes
                    ' and 3-on/8-off dots. Code 10 is blue, code 11 magenta, and any other code is
                    ' solid ColorTable(7).
                    Select Case Cont.ColTl(NP)
                        Case 1
                            Penna.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                            ' DashStyle is set again for every segment, so a custom pattern from
                            ' the previous segment does not carry over to a solid one on the
                            ' shared pen.
                            Penna.DashStyle = DashStyle.Solid
                        Case 2
                            Penna.Color = Color.Red
                            Penna.DashStyle = DashStyle.Solid
                        Case 3
                            Penna.Color = Color.Lime
                            Penna.DashStyle = DashStyle.Solid
                        Case 4
                            Penna.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                            Penna.DashStyle = DashStyle.Custom
                            Penna.DashPattern = New Single() {8, 8}
                        Case 5
                            Penna.Color = Color.Red
                            Penna.DashStyle = DashStyle.Custom
                            Penna.DashPattern = New Single() {8, 8}
                        Case 6
                            Penna.Color = Color.Lime
                            Penna.DashStyle = DashStyle.Custom
                            Penna.DashPattern = New Single() {8, 8}
                        Case 7
                            Penna.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                            Penna.DashStyle = DashStyle.Custom
                            Penna.DashPattern = New Single() {3, 8}
                        Case 8
                            Penna.Color = Color.Red
                            Penna.DashStyle = DashStyle.Custom
                            Penna.DashPattern = New Single() {3, 8}
                        Case 9
                            Penna.Color = Color.Lime
                            Penna.DashStyle = DashStyle.Custom
                            Penna.DashPattern = New Single() {3, 8}
                        Case 10
                            Penna.Color = Color.Blue
                            Penna.DashStyle = DashStyle.Solid
                        Case 11
                            Penna.Color = Color.Magenta
                            Penna.DashStyle = DashStyle.Solid
                        Case Else
                            Penna.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                            Penna.DashStyle = DashStyle.Solid
                    End Select

                    ' Both endpoints go through the same observer shift and projection used for
                    ' DEM and DTM vertices.
                    X1Screen = RealToScreenX3D(From3Dto2DX(Cont.vertex(NP).x - OrigVista3D.x, Cont.vertex(NP).y - OrigVista3D.y, Cont.vertex(NP).z - OrigVista3D.z))
                    Y1Screen = RealToScreenY3D(From3Dto2DY(Cont.vertex(NP).x - OrigVista3D.x, Cont.vertex(NP).y - OrigVista3D.y, Cont.vertex(NP).z - OrigVista3D.z))
                    X2Screen = RealToScreenX3D(From3Dto2DX(Cont.vertex(NP + 1).x - OrigVista3D.x, Cont.vertex(NP + 1).y - OrigVista3D.y, Cont.vertex(NP + 1).z - OrigVista3D.z))
                    Y2Screen = RealToScreenY3D(From3Dto2DY(Cont.vertex(NP + 1).x - OrigVista3D.x, Cont.vertex(NP + 1).y - OrigVista3D.y, Cont.vertex(NP + 1).z - OrigVista3D.z))

                    ' A segment and its marker are drawn only when OutOfScreen3D reports that the
                    ' segment is not off screen.
                    If OutOfScreen3D(X1Screen, Y1Screen, X2Screen, Y2Screen) = False Then
                        BufferGraphic.DrawLine(Penna, X1Screen, Y1Screen, X2Screen, Y2Screen)
                        ' The 6 by 6 square starts 3 pixels left of and above the projected start
                        ' vertex, so it is centred on that vertex. The last vertex of a contour
                        ' gets no marker because it never starts a segment.
                        BufferGraphic.DrawRectangle(Penna, RealToScreenX3D(From3Dto2DX(Cont.vertex(NP).x - OrigVista3D.x, Cont.vertex(NP).y - OrigVista3D.y, Cont.vertex(NP).z - OrigVista3D.z)) - 3, RealToScreenY3D(From3Dto2DY(Cont.vertex(NP).x - OrigVista3D.x, Cont.vertex(NP).y - OrigVista3D.y, Cont.vertex(NP).z - OrigVista3D.z)) - 3, 6, 6)

                        ' The selection pen is drawn after the normal pen, so the highlight lies
                        ' on top of the segment.
                        If Cont.Sel = True Then BufferGraphic.DrawLine(PennaSel, X1Screen, Y1Screen, X2Screen, Y2Screen)
                    End If

                Next NP

                ' Type 3 faces are filled orange with alpha 128 (half transparent) after the
                ' edges, so the fill tints both the background and the edge lines beneath it. The
                ' points are rounded to Integer by CInt, unlike the fractional coordinates used
                ' for the lines, and the fill is not culled with OutOfScreen3D.
                If Cont.Tipo = 3 Then
                    ReDim Vertici(0 To Cont.NumV - 1)
                    For nv As Integer = 1 To Cont.NumV
                        Vertici(nv - 1).X = CInt(RealToScreenX3D(From3Dto2DX(Cont.vertex(nv).x - OrigVista3D.x, Cont.vertex(nv).y - OrigVista3D.y, Cont.vertex(nv).z - OrigVista3D.z)))
                        Vertici(nv - 1).Y = CInt(RealToScreenY3D(From3Dto2DY(Cont.vertex(nv).x - OrigVista3D.x, Cont.vertex(nv).y - OrigVista3D.y, Cont.vertex(nv).z - OrigVista3D.z)))
                    Next

                    ' FromArgb keeps orange's red, green and blue values and replaces its alpha
                    ' with 128.
                    BrushFaccia.Color = Color.FromArgb(128, Color.Orange)
                    BufferGraphic.FillPolygon(BrushFaccia, Vertici)
                End If

                ' Type 4 uses the same all-vertex fill with half-transparent white.
                If Cont.Tipo = 4 Then
                    ReDim Vertici(0 To Cont.NumV - 1)
                    For nv As Integer = 1 To Cont.NumV
                        Vertici(nv - 1).X = CInt(RealToScreenX3D(From3Dto2DX(Cont.vertex(nv).x - OrigVista3D.x, Cont.vertex(nv).y - OrigVista3D.y, Cont.vertex(nv).z - OrigVista3D.z)))
                        Vertici(nv - 1).Y = CInt(RealToScreenY3D(From3Dto2DY(Cont.vertex(nv).x - OrigVista3D.x, Cont.vertex(nv).y - OrigVista3D.y, Cont.vertex(nv).z - OrigVista3D.z)))
                    Next

                    BrushFaccia.Color = Color.FromArgb(128, Color.White)
                    BufferGraphic.FillPolygon(BrushFaccia, Vertici)
                End If

                ' Type 5 uses the same fill with half-transparent gray.
                If Cont.Tipo = 5 Then
                    ReDim Vertici(0 To Cont.NumV - 1)
                    For nv As Integer = 1 To Cont.NumV
                        Vertici(nv - 1).X = CInt(RealToScreenX3D(From3Dto2DX(Cont.vertex(nv).x - OrigVista3D.x, Cont.vertex(nv).y - OrigVista3D.y, Cont.vertex(nv).z - OrigVista3D.z)))
                        Vertici(nv - 1).Y = CInt(RealToScreenY3D(From3Dto2DY(Cont.vertex(nv).x - OrigVista3D.x, Cont.vertex(nv).y - OrigVista3D.y, Cont.vertex(nv).z - OrigVista3D.z)))
                    Next

                    BrushFaccia.Color = Color.FromArgb(128, Color.Gray)
                    BufferGraphic.FillPolygon(BrushFaccia, Vertici)
                End If

                ' Type 6 uses the same fill with half-transparent cyan. Because these checks are
                ' separate If blocks, a contour gets at most one fill, chosen by its single Tipo
                ' value.
                If Cont.Tipo = 6 Then
                    ReDim Vertici(0 To Cont.NumV - 1)
                    For nv As Integer = 1 To Cont.NumV
                        Vertici(nv - 1).X = CInt(RealToScreenX3D(From3Dto2DX(Cont.vertex(nv).x - OrigVista3D.x, Cont.vertex(nv).y - OrigVista3D.y, Cont.vertex(nv).z - OrigVista3D.z)))
                        Vertici(nv - 1).Y = CInt(RealToScreenY3D(From3Dto2DY(Cont.vertex(nv).x - OrigVista3D.x, Cont.vertex(nv).y - OrigVista3D.y, Cont.vertex(nv).z - OrigVista3D.z)))
                    Next

                    BrushFaccia.Color = Color.FromArgb(128, Color.Cyan)
                    BufferGraphic.FillPolygon(BrushFaccia, Vertici)
                End If
            End If
        Next NCont
    End Sub

End Class
