' Draws the plan view of the CAD document into off-screen graphics buffers: dimension-line end
' marks, line-type patterns repeated along polylines, text fonts, and a highlight over selected
' entities. Every coordinate goes through RealToScreenX/RealToScreenY, so all of it depends on the
' current view scale FattScreen and offset. The per-entity buffer updates are thin wrappers that
' hand the form's state (background colour, screen line widths, point-label settings) to a new
' GrafPianta helper. EvidenziaSelezione2D paints over what has already been drawn, so it must run
' after the entities are in the buffer, and in some layouts it copies the buffer to the picture
' box itself.
Imports System.Math
Imports System.Windows.Forms.ToolStripItem
Imports Microsoft.VisualBasic.FileIO
Imports CubeDoc
Imports CubeDoc.Types



Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "AGGIORNAMENTO BUFFER"
    '----------------------------------
    '
    ' AGGIORNAMENTO BUFFER
    '
    '----------------------------------

    Friend Sub DisegnaTerminazioniQuotatura(ByVal EntCAD As Disegno, ByVal BrushGen As SolidBrush, ByVal Penna As Pen, ByVal BufferGraphic As Graphics)
        ' TipoLin picks the end-mark style. Vertex(1) and Vertex(2) are the two ends of the
        ' dimension line, and Vertex(0).z is the size of the mark in real units. Any other TipoLin
        ' value draws nothing.
        Select Case EntCAD.TipoLin
            Case 1 'asta con sbarretta verticale
                Dim Pto(2) As Point
                Pto(0).X = CInt(RealToScreenX(EntCAD.Vertex(1).x))
                Pto(0).Y = CInt(RealToScreenY(EntCAD.Vertex(1).y))
                ' Az is the direction from end 1 towards end 2. The code moves a distance d along
                ' it as (d·Sin Az, d·Cos Az), so Sin goes with x and Cos with y throughout.
                Dim dx, dy, Az As Double
                dx = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
                dy = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
                fCAD.Azimut(dx, dy, Az)
                ' The two base corners of the triangle lie at distance Vertex(0).z from the tip,
                ' rotated by the fixed offset either side of Az. The tip is therefore on the
                ' endpoint and the mark opens towards the other end.
                Pto(1).X = CInt(RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Sin(Az - 0.26166701316833496)))
                Pto(1).Y = CInt(RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Cos(Az - 0.26166701316833496)))
                Pto(2).X = CInt(RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Sin(Az + 0.26166701316833496)))
                Pto(2).Y = CInt(RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Cos(Az + 0.26166701316833496)))
                BufferGraphic.FillPolygon(BrushGen, Pto)
                ' Turning Az by PI points the second mark back towards end 1. The wrap keeps the
                ' angle at or below 2·PI.
                Az += PI
                If Az > 2 * PI Then Az -= 2 * PI
                Pto(0).X = CInt(RealToScreenX(EntCAD.Vertex(2).x))
                Pto(0).Y = CInt(RealToScreenY(EntCAD.Vertex(2).y))
                ' The order of the two base corners is swapped relative to the first triangle.
                ' Both triangles are then mirror images across the line, and the fill does not
                ' depend on vertex order.
                Pto(1).X = CInt(RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Sin(Az + 0.26166701316833496)))
                Pto(1).Y = CInt(RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Cos(Az + 0.26166701316833496)))
                Pto(2).X = CInt(RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Sin(Az - 0.26166701316833496)))
                Pto(2).Y = CInt(RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Cos(Az - 0.26166701316833496)))
                BufferGraphic.FillPolygon(BrushGen, Pto)
            Case 2  'cerchietti
                ' The bounding box is offset by half the mark size on both axes so the circle is
                ' centred on the endpoint. The diameter Vertex(0).z is converted to pixels by
                ' FattScreen.
                BufferGraphic.FillEllipse(BrushGen, RealToScreenX(EntCAD.Vertex(1).x - EntCAD.Vertex(0).z / 2), RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z / 2), CSng(EntCAD.Vertex(0).z * FattScreen), CSng(EntCAD.Vertex(0).z * FattScreen))
                BufferGraphic.FillEllipse(BrushGen, RealToScreenX(EntCAD.Vertex(2).x - EntCAD.Vertex(0).z / 2), RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z / 2), CSng(EntCAD.Vertex(0).z * FattScreen), CSng(EntCAD.Vertex(0).z * FattScreen))
            Case 3  'asta con sbarretta verticale disegnata a penna
                Dim Pto(2) As Point
                Pto(0).X = CInt(RealToScreenX(EntCAD.Vertex(1).x))
                Pto(0).Y = CInt(RealToScreenY(EntCAD.Vertex(1).y))
                Dim dx, dy, Az As Double
                dx = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
                dy = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
                fCAD.Azimut(dx, dy, Az)
                Pto(1).X = CInt(RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Sin(Az - 0.26166701316833496)))
                Pto(1).Y = CInt(RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Cos(Az - 0.26166701316833496)))
                Pto(2).X = CInt(RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Sin(Az + 0.26166701316833496)))
                Pto(2).Y = CInt(RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Cos(Az + 0.26166701316833496)))
                ' This is the same triangle geometry as case 1, outlined with the pen instead of
                ' filled.
                BufferGraphic.DrawPolygon(Penna, Pto)
                Az += PI
                If Az > 2 * PI Then Az -= 2 * PI
                Pto(0).X = CInt(RealToScreenX(EntCAD.Vertex(2).x))
                Pto(0).Y = CInt(RealToScreenY(EntCAD.Vertex(2).y))
                Pto(1).X = CInt(RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Sin(Az + 0.26166701316833496)))
                Pto(1).Y = CInt(RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Cos(Az + 0.26166701316833496)))
                Pto(2).X = CInt(RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Sin(Az - 0.26166701316833496)))
                Pto(2).Y = CInt(RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Cos(Az - 0.26166701316833496)))
                BufferGraphic.DrawPolygon(Penna, Pto)
            Case 4  'cerchietti disegnati a penna
                ' This is the same centring as case 2, drawn as outlines.
                BufferGraphic.DrawEllipse(Penna, RealToScreenX(EntCAD.Vertex(1).x - EntCAD.Vertex(0).z / 2), RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z / 2), CSng(EntCAD.Vertex(0).z * FattScreen), CSng(EntCAD.Vertex(0).z * FattScreen))
                BufferGraphic.DrawEllipse(Penna, RealToScreenX(EntCAD.Vertex(2).x - EntCAD.Vertex(0).z / 2), RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z / 2), CSng(EntCAD.Vertex(0).z * FattScreen), CSng(EntCAD.Vertex(0).z * FattScreen))
            Case 5  'frecce aperte disegnate a penna
                Dim Pto(2) As Point
                Pto(0).X = CInt(RealToScreenX(EntCAD.Vertex(1).x))
                Pto(0).Y = CInt(RealToScreenY(EntCAD.Vertex(1).y))
                Dim dx, dy, Az As Double
                dx = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
                dy = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
                fCAD.Azimut(dx, dy, Az)
                Pto(1).X = CInt(RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Sin(Az - 0.26166701316833496)))
                Pto(1).Y = CInt(RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Cos(Az - 0.26166701316833496)))
                Pto(2).X = CInt(RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z * Sin(Az + 0.26166701316833496)))
                Pto(2).Y = CInt(RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z * Cos(Az + 0.26166701316833496)))
                ' Only the two sides meeting at the tip are drawn, which leaves the arrow open at
                ' its base.
                BufferGraphic.DrawLine(Penna, Pto(0), Pto(1))
                BufferGraphic.DrawLine(Penna, Pto(0), Pto(2))
                Az += PI
                If Az > 2 * PI Then Az -= 2 * PI
                Pto(0).X = CInt(RealToScreenX(EntCAD.Vertex(2).x))
                Pto(0).Y = CInt(RealToScreenY(EntCAD.Vertex(2).y))
                Pto(1).X = CInt(RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Sin(Az + 0.26166701316833496)))
                Pto(1).Y = CInt(RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Cos(Az + 0.26166701316833496)))
                Pto(2).X = CInt(RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z * Sin(Az - 0.26166701316833496)))
                Pto(2).Y = CInt(RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z * Cos(Az - 0.26166701316833496)))
                BufferGraphic.DrawLine(Penna, Pto(0), Pto(1))
                BufferGraphic.DrawLine(Penna, Pto(0), Pto(2))
            Case 6  'asta con sbarretta verticale disegnata a penna solo X
                Dim Pto(1) As Point
                Dim dx, dy, Az As Double
                dx = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
                dy = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
                fCAD.Azimut(dx, dy, Az)
                ' Each end gets one slash of total length Vertex(0).z, centred on the endpoint and
                ' turned PI/4 from the line direction. Both ends use the same angle, so the two
                ' slashes are parallel.
                Pto(0).X = CInt(RealToScreenX(EntCAD.Vertex(1).x + EntCAD.Vertex(0).z / 2 * Sin(Az - PI / 4)))
                Pto(0).Y = CInt(RealToScreenY(EntCAD.Vertex(1).y + EntCAD.Vertex(0).z / 2 * Cos(Az - PI / 4)))
                Pto(1).X = CInt(RealToScreenX(EntCAD.Vertex(1).x - EntCAD.Vertex(0).z / 2 * Sin(Az - PI / 4)))
                Pto(1).Y = CInt(RealToScreenY(EntCAD.Vertex(1).y - EntCAD.Vertex(0).z / 2 * Cos(Az - PI / 4)))
                BufferGraphic.DrawLine(Penna, Pto(0), Pto(1))
                Pto(0).X = CInt(RealToScreenX(EntCAD.Vertex(2).x + EntCAD.Vertex(0).z / 2 * Sin(Az - PI / 4)))
                Pto(0).Y = CInt(RealToScreenY(EntCAD.Vertex(2).y + EntCAD.Vertex(0).z / 2 * Cos(Az - PI / 4)))
                Pto(1).X = CInt(RealToScreenX(EntCAD.Vertex(2).x - EntCAD.Vertex(0).z / 2 * Sin(Az - PI / 4)))
                Pto(1).Y = CInt(RealToScreenY(EntCAD.Vertex(2).y - EntCAD.Vertex(0).z / 2 * Cos(Az - PI / 4)))
                BufferGraphic.DrawLine(Penna, Pto(0), Pto(1))
        End Select
    End Sub

    'disegna una polilinea ripetendo il motivo del tipo di linea lungo ogni segmento
    Friend Sub DisegnaLineeConMotivo(ByVal BufferGraphic As Graphics, ByVal EntCad As Disegno, ByVal Penna As Pen, ByVal idLine As Short)
        ' The layer supplies the pattern repeat length (LineTypeScale), and the line table
        ' supplies how the leftover at each segment end is finished (TipoRacc).
        Dim Doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = Doc.GetLayers
        Dim TabLinee As CubeLineTable = Doc.GetLineTable
        Dim LayerEnt As Layer = Layers.LayerByIndex(EntCad.Layer)
        Dim TipoLin As TipoLinea = TabLinee.LineTypeByIndex(idLine)
        Dim i As Integer
        Dim dx, dy, Az As Double
        Dim Lung, Dist As Double
        Dim PtMotivo As co2d
        ' Each pair of consecutive vertices is handled as its own segment. The pattern restarts at
        ' the start of every segment instead of continuing around corners.
        For i = 1 To EntCad.Num - 1
            dx = EntCad.Vertex(i + 1).x - EntCad.Vertex(i).x
            dy = EntCad.Vertex(i + 1).y - EntCad.Vertex(i).y
            fCAD.Azimut(dx, dy, Az)
            Lung = Sqrt(dx * dx + dy * dy)
            ' One pattern is placed every LineTypeScale, as long as a whole pattern still fits.
            ' Once the loop ends, Dist holds the next start position. Example: Lung=10 and scale 3
            ' give patterns at 0, 3 and 6, and Dist ends at 9, leaving 1 unit to finish.
            For Dist = 0 To Lung - LayerEnt.LineTypeScale Step LayerEnt.LineTypeScale
                PtMotivo.x = EntCad.Vertex(i).x + Dist * Sin(Az)
                PtMotivo.y = EntCad.Vertex(i).y + Dist * Cos(Az)
                DisegnaMotivoLinea(PtMotivo, idLine, LayerEnt.LineTypeScale, Az, BufferGraphic, Penna, 1, 0)
            Next
            ' The finish only happens when the remaining length Lung−Dist exceeds Teta. Otherwise
            ' the repeated patterns already reach the segment end.
            Select Case TipoLin.TipoRacc
                Case 1  'motivo finale allineato alla fine del segmento
                    If Lung - Dist > Teta Then
                        ' The last pattern is placed so it ends exactly at the segment end,
                        ' overlapping the previous one. With Lung=10 and scale 3 it starts at 7.
                        PtMotivo.x = EntCad.Vertex(i).x + (Lung - LayerEnt.LineTypeScale) * Sin(Az)
                        PtMotivo.y = EntCad.Vertex(i).y + (Lung - LayerEnt.LineTypeScale) * Cos(Az)
                        DisegnaMotivoLinea(PtMotivo, idLine, LayerEnt.LineTypeScale, Az, BufferGraphic, Penna, 1, 0)
                    End If
                Case 2  'tratto continuo fino alla fine del segmento
                    If Lung - Dist > Teta Then
                        ' The gap is closed with a plain line from Dist to Lung, which is 9 to 10
                        ' in the example.
                        BufferGraphic.DrawLine(Penna, RealToScreenX(EntCad.Vertex(i).x + Dist * Sin(Az)), RealToScreenY(EntCad.Vertex(i).y + Dist * Cos(Az)), RealToScreenX(EntCad.Vertex(i).x + Lung * Sin(Az)), RealToScreenY(EntCad.Vertex(i).y + Lung * Cos(Az)))
                    End If
                Case 3  'motivo finale posto alla fine del segmento
                    If Lung - Dist > Teta Then
                        ' One more pattern is started at the segment end itself, at 10 in the
                        ' example, so it extends past the vertex.
                        PtMotivo.x = EntCad.Vertex(i).x + Lung * Sin(Az)
                        PtMotivo.y = EntCad.Vertex(i).y + Lung * Cos(Az)
                        DisegnaMotivoLinea(PtMotivo, idLine, LayerEnt.LineTypeScale, Az, BufferGraphic, Penna, 1, 0)
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The style comes from three 0/1 switches: Spessore gives bold, TipoLin gives underline and
    ''' Flag gives italic. Each of the eight combinations has its own branch. If any switch holds
    ''' another value, FontGen is left as it was passed in.
    ''' </summary>
    Friend Sub ImpostaFont(ByRef FontGen As Font, ByVal EntCAD As Disegno, ByVal FontDim As Single)
        'flag=0 disattivato
        If EntCAD.Spessore = 0 And EntCAD.TipoLin = 0 And EntCAD.Flag = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Regular)
            Exit Sub
        End If
        If EntCAD.Spessore = 1 And EntCAD.TipoLin = 1 And EntCAD.Flag = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline)
            Exit Sub
        End If
        If EntCAD.Spessore = 0 And EntCAD.TipoLin = 1 And EntCAD.Flag = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Italic Or FontStyle.Underline)
            Exit Sub
        End If
        If EntCAD.Spessore = 1 And EntCAD.TipoLin = 0 And EntCAD.Flag = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold Or FontStyle.Italic)
            Exit Sub
        End If
        If EntCAD.Spessore = 1 And EntCAD.TipoLin = 1 And EntCAD.Flag = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold Or FontStyle.Underline)
            Exit Sub
        End If
        If EntCAD.Spessore = 0 And EntCAD.TipoLin = 0 And EntCAD.Flag = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Italic)
            Exit Sub
        End If
        If EntCAD.Spessore = 1 And EntCAD.TipoLin = 0 And EntCAD.Flag = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold)
            Exit Sub
        End If
        If EntCAD.Spessore = 0 And EntCAD.TipoLin = 1 And EntCAD.Flag = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Underline)
        End If
    End Sub

#End Region
#Region "grafica vettoriale"

    ''' <summary>
    ''' A missing buffer makes this a no-op, so callers may invoke it before the buffer exists.
    ''' </summary>
    Private Sub UpgradeBuffer2D(ByVal idxE As Integer, ByVal BufferGr As Graphics)
        If BufferGr Is Nothing Then Exit Sub
        Dim GrPianta As New GrafPianta
        GrPianta.UpgradeBuffer2D(idxE, BufferGr, SpessoriVideo, PicCADPianta.BackColor, TriangleFill)
    End Sub

    ''' <summary>
    ''' These forward to GrafPianta with the plan buffer, the form background and the point label
    ''' size and survey mode.
    ''' </summary>
    Private Sub UpgradeBufferPuntoTopo2D(ByVal idxP As Integer)
        Dim GrPianta As New GrafPianta()
        GrPianta.UpgradeBufferPuntoTopo2D(BufferGraphicPianta, idxP, PicCADPianta.BackColor, PtDimEtic, PtModoRil)
    End Sub

    ''' <summary>
    ''' Only the contour index and the plan buffer are passed on.
    ''' </summary>
    Private Sub UpgradeBufferContorno2D(ByVal idxC As Integer)
        Dim GrPianta As New GrafPianta
        GrPianta.UpgradeBufferContorno2D(BufferGraphicPianta, idxC)
    End Sub

    'evidenzia le entità disegnate sul BufferGr con tratto più marcato e colore piu chiaro maggiore
    Private Sub EvidenziaSelezione2D(ByVal BufferGr As Graphics)
        ' Each selected entity is drawn over with a 5-pixel dashed pen in the picture box
        ' background colour. This cuts gaps into the existing drawing, so the highlight only shows
        ' where the entity was already drawn underneath.
        Dim EntCAD As CubeEntDisPianta
        EntCAD = getActiveDocument.GetEntDisPianta
        Dim PennaSel, pennamis As Pen
        Dim PuntiQuota(4) As co2d
        Dim Pt() As Point
        Dim FontPunti As New Font("Arial", DimFontTB, FontStyle.Regular)
        Dim Xt0, Yp0, Xt1, Yp1 As Single
        Dim GrPianta As New GrafPianta
        PennaSel = New Pen(PicCADPianta.BackColor)
        PennaSel.Width = 5
        PennaSel.DashStyle = Drawing2D.DashStyle.Dash
        pennamis = New Pen(Color.Gray)
        pennamis.Width = 1
        pennamis.DashStyle = Drawing2D.DashStyle.Dot
        ' Entity indices start at 1 and run to GetCount inclusive.
        For i = 1 To EntCAD.GetCount
            Dim CurrEnt As Disegno = EntCAD.EntDisPiantaByIndex(i)
            If CurrEnt.Sel Then
                ' An error on one entity is reported in a message box and the loop moves on to the
                ' next selected entity.
                Try
                    Select Case CurrEnt.Tipo
                        Case 1, 11
                            Xt0 = RealToScreenX(CurrEnt.Vertex(1).x)
                            Yp0 = RealToScreenY(CurrEnt.Vertex(1).y)
                            Xt1 = RealToScreenX(CurrEnt.Vertex(2).x)
                            Yp1 = RealToScreenY(CurrEnt.Vertex(2).y)
                            If Not OutOfScreen(Xt0, Yp0, Xt1, Yp1, True) Then
                                ' Length labels are added only for plain lines, and only in step 3
                                ' of the raster georeferencing command.
                                If VarCmdP = "rastergeoallin" And (CurrEnt.Tipo = 1) And VarCmdS = 3 Then
                                    GrPianta.LunghezzaLineeGeoref(i, fCAD, DimFontTB, BufferGr)
                                End If
                                BufferGr.DrawLine(PennaSel, Xt0, Yp0, Xt1, Yp1)
                            End If
                        Case 3
                            ' Vertex(1) is the centre and Vertex(2).x the radius. Circles whose
                            ' radius is 3 pixels or less on screen are not highlighted.
                            If CurrEnt.Vertex(2).x * FattScreen > 3 Then
                                BufferGr.DrawEllipse(PennaSel, RealToScreenX(CurrEnt.Vertex(1).x - CurrEnt.Vertex(2).x), RealToScreenY(CurrEnt.Vertex(1).y + CurrEnt.Vertex(2).x), CSng(CurrEnt.Vertex(2).x * 2 * FattScreen), CSng(CurrEnt.Vertex(2).x * 2 * FattScreen))
                            End If
                        Case 4
                            If CurrEnt.Vertex(2).x * FattScreen > 3 Then
                                ' The arc's start angle Vertex(2).y and sweep Vertex(2).z are
                                ' stored in radians and converted to the degrees DrawArc expects.
                                BufferGr.DrawArc(PennaSel, RealToScreenX(CurrEnt.Vertex(1).x - CurrEnt.Vertex(2).x), RealToScreenY(CurrEnt.Vertex(1).y + CurrEnt.Vertex(2).x), CSng(CurrEnt.Vertex(2).x * 2 * FattScreen), CSng(CurrEnt.Vertex(2).x * 2 * FattScreen), CSng(CurrEnt.Vertex(2).y * 180 / PI), CSng(CurrEnt.Vertex(2).z * 180 / PI))
                            End If
                        Case 5
                            ' A point is marked by a one-pixel diagonal stroke at its position.
                            BufferGr.DrawLine(PennaSel, RealToScreenX(CurrEnt.Vertex(1).x), RealToScreenY(CurrEnt.Vertex(1).y), RealToScreenX(CurrEnt.Vertex(1).x) + 1, RealToScreenY(CurrEnt.Vertex(1).y) + 1)
                        Case 6
                            ' The spline's vertices are 1..Num, and Vertex(0).x holds the curve
                            ' tension.
                            ReDim Pt(CurrEnt.Num - 1)
                            For j = 1 To CurrEnt.Num
                                Pt(j - 1).X = CInt(RealToScreenX(CurrEnt.Vertex(j).x))
                                Pt(j - 1).Y = CInt(RealToScreenY(CurrEnt.Vertex(j).y))
                            Next
                            If CurrEnt.Flag = 0 Then
                                BufferGr.DrawCurve(PennaSel, Pt, CSng(CurrEnt.Vertex(0).x))
                            Else
                                ' For a closed spline the last vertex is dropped before drawing,
                                ' because DrawClosedCurve joins the ends itself.
                                ReDim Preserve Pt(Pt.GetUpperBound(0) - 1)
                                BufferGr.DrawClosedCurve(PennaSel, Pt, CSng(CurrEnt.Vertex(0).x), Drawing2D.FillMode.Alternate)
                            End If
                        Case 7
                            ' Solid or special fills, TipoLin 0, −1 or −2, get a grey cross hatch
                            ' over a nearly transparent background, so the original fill stays
                            ' visible.
                            If CurrEnt.TipoLin = 0 Or CurrEnt.TipoLin = -1 Or (CurrEnt.TipoLin = -2) Then
                                ReDim Pt(CurrEnt.Num - 1)
                                For j = 1 To CurrEnt.Num
                                    Pt(j - 1).X = CInt(RealToScreenX(CurrEnt.Vertex(j).x))
                                    Pt(j - 1).Y = CInt(RealToScreenY(CurrEnt.Vertex(j).y))
                                Next
                                Dim hb As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))
                                BufferGr.FillPolygon(hb, Pt)
                                hb.Dispose()
                            ElseIf CurrEnt.TipoLin > 0 Then
                                ' When TipoLin is positive, the hatch segments are stored after
                                ' the Num outline vertices as start/end pairs. Each step of 2
                                ' draws one of them.
                                For j = CurrEnt.Num + 1 To CurrEnt.Vertex.GetUpperBound(0) Step 2
                                    BufferGr.DrawLine(PennaSel, RealToScreenX(CurrEnt.Vertex(j).x), RealToScreenY(CurrEnt.Vertex(j).y), RealToScreenX(CurrEnt.Vertex(j + 1).x), RealToScreenY(CurrEnt.Vertex(j + 1).y))
                                Next
                            End If
                        Case 8, 15
                            ' The vertex number is written next to every vertex, including the
                            ' last one, which has no segment after it.
                            For j = 1 To CurrEnt.Num
                                Xt0 = RealToScreenX(CurrEnt.Vertex(j).x)
                                Yp0 = RealToScreenY(CurrEnt.Vertex(j).y)
                                If j < CurrEnt.Num Then
                                    Xt1 = RealToScreenX(CurrEnt.Vertex(j + 1).x)
                                    Yp1 = RealToScreenY(CurrEnt.Vertex(j + 1).y)
                                    If Not OutOfScreen(Xt0, Yp0, Xt1, Yp1, True) Then
                                        BufferGr.DrawLine(PennaSel, Xt0, Yp0, Xt1, Yp1)
                                    End If
                                End If
                                BufferGr.DrawString((j.ToString.Trim), FontPunti, Brushes.Gray, Xt0 + 5, Yp0 + 2)
                            Next
                        Case 13, 14  'buffer3d
                            For j = 1 To CurrEnt.Num - 1
                                Xt0 = RealToScreenX(CurrEnt.Vertex(j).x)
                                Yp0 = RealToScreenY(CurrEnt.Vertex(j).y)
                                Xt1 = RealToScreenX(CurrEnt.Vertex(j + 1).x)
                                Yp1 = RealToScreenY(CurrEnt.Vertex(j + 1).y)
                                If Not OutOfScreen(Xt0, Yp0, Xt1, Yp1, True) Then
                                    BufferGr.DrawLine(PennaSel, Xt0, Yp0, Xt1, Yp1)
                                End If
                            Next
                        ' The triangle's edges 1→2 and 2→3 are drawn in the loop.
                        Case 9  'buffer3d
                            'contorni
                            For j = 1 To 2
                                Xt0 = RealToScreenX(CurrEnt.Vertex(j).x)
                                Yp0 = RealToScreenY(CurrEnt.Vertex(j).y)
                                Xt1 = RealToScreenX(CurrEnt.Vertex(j + 1).x)
                                Yp1 = RealToScreenY(CurrEnt.Vertex(j + 1).y)
                                If Not OutOfScreen(Xt0, Yp0, Xt1, Yp1, True) Then
                                    BufferGr.DrawLine(PennaSel, Xt0, Yp0, Xt1, Yp1)
                                End If
                            Next
                            ' After the loop, Xt1/Yp1 still hold vertex 3, so only the start point
                            ' needs recomputing to close the triangle with edge 3→1.
                            Xt0 = RealToScreenX(CurrEnt.Vertex(1).x)
                            Yp0 = RealToScreenY(CurrEnt.Vertex(1).y)
                            If Not OutOfScreen(Xt0, Yp0, Xt1, Yp1, True) Then
                                BufferGr.DrawLine(PennaSel, Xt0, Yp0, Xt1, Yp1)
                            End If
                        Case 10
                            ' RettangoloTesto fills PuntiQuota(1..4) with the text's corner
                            ' points. The fifth screen point repeats the first so DrawLines closes
                            ' the frame, drawn with the dotted grey pen instead of the dash.
                            RettangoloTesto(CurrEnt, PuntiQuota)
                            ReDim Pt(4)
                            For j = 1 To 4
                                Pt(j - 1).X = CInt(RealToScreenX(PuntiQuota(j).x))
                                Pt(j - 1).Y = CInt(RealToScreenY(PuntiQuota(j).y))
                            Next
                            Pt(4) = Pt(0)
                            BufferGr.DrawLines(pennamis, Pt)
                        Case 12
                            ' Three separate segments are drawn from the vertex pairs (1,2), (3,4)
                            ' and (5,6).
                            For j = 1 To 6 Step 2
                                BufferGr.DrawLine(PennaSel, RealToScreenX(CurrEnt.Vertex(j).x), RealToScreenY(CurrEnt.Vertex(j).y), RealToScreenX(CurrEnt.Vertex(j + 1).x), RealToScreenY(CurrEnt.Vertex(j + 1).y))
                            Next
                    End Select
                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(475), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                ' Notable points are added only when no command is active, so they do not clutter
                ' a command in progress.
                If VarCmdP = "" Then
                    GrPianta.PuntiNotevoliEnt(i, BufferGr)
                End If
            End If
        Next
        GrPianta = Nothing
        PennaSel.Dispose()
        pennamis.Dispose()
        FontPunti.Dispose()
        ' In layout 4, and in layout 5 with the 3D view, the buffer bitmap is copied straight onto
        ' the plan picture box.
        If LayoutFin = 4 Or (LayoutFin = 5 And ThpFinCAD = CAD_3D) Then
            If Not (BufferBitmapPianta Is Nothing) Then
                Using grPic As Graphics = PicCADPianta.CreateGraphics
                    grPic.DrawImage(BufferBitmapPianta, 0, 0)
                End Using
            End If
        End If
    End Sub
#End Region

End Class
