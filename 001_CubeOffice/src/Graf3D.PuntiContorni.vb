' Draws topographic points and contours into a 3D view buffer, and holds the projection and
' screen-mapping helpers they use. Each world coordinate first has OrigVista3D subtracted.
' From3Dto2DX/From3Dto2DY then apply a perspective projection driven by DistPtoVis and the shared
' s1, c1, s2, c2 factors. RealToScreenX3D/RealToScreenY3D map the result to pixels through
' FattScreen3D, MinX3D, MinY3D and FinY3D, so those fields must be set before any drawing call.
' The remaining helpers clip segments against the screen rectangle, hit-test a point, average
' vertices, reorder MappaDTM by distance, draw line-type patterns and compute a bounding
' rectangle.
Imports System
Imports System.Drawing
Imports System.Drawing.Brushes
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Math
Imports System.Array
Imports System.IO.MemoryStream
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports System.DateTime
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox

Imports AppShared.GlobalColorTable

Partial Public Class Graf3D

    ''' <summary>
    ''' Pairs a floating-point screen position with a color.
    ''' </summary>
    Private Structure NuvOutGraf

        Dim Pos As PointF
        Dim Colore As Color

    End Structure

    ''' <summary>
    ''' Holds four Short vertex indices, a 3D centroid in baric, and Short Colore and Txt values.
    ''' </summary>
    Private Structure FacciaCubo

        Dim v1 As Short
        Dim v2 As Short
        Dim v3 As Short
        Dim v4 As Short
        Dim baric As CubeDoc.Types.co3d
        Dim Colore As Short
        Dim Txt As Short

    End Structure

    ''' <summary>
    ''' Holds a Short count nt together with an array of 3D vertices.
    ''' </summary>
    Private Structure VectTxt
        Dim nt As Short
        Dim Vertex() As CubeDoc.Types.co3d
    End Structure


#Region " DATI PER LE VISTE 3D "

#End Region

    ''' <summary>
    ''' Renders point idxP in one of two modes. In normal mode, colors come from the point or its
    ''' layer, and the symbol and the offset label obey the layer flags. In reconstruction mode
    ''' (PtModoRil True), it draws a red marker and a translucent label box, using the Arial font of
    ''' size PtDimEtic. Every GDI object created here is disposed at the end.
    ''' </summary>
    Public Sub UpgradeBufferPuntoTopo3D(ByVal BufferGraphic As Graphics, ByVal idxP As Integer, ByVal Sfondo As System.Drawing.Color, ByVal PtDimEtic As Short, ByVal PtModoRil As Boolean)
        'FUNZIONE GIà ABBAMNZA GENERALIZZATA PER LO SCREEN 3D
        Dim cad As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = cad.GetLayers()
        Dim Pts As CubeDoc.CubePuntiTopo = cad.GetPuntiTopo()
        Dim etic As String
        Dim ppt(0) As Point
        ' The starting color is replaced at once with DarkBlue. In reconstruction mode that
        ' DarkBlue outlines the label box; in normal mode the point or layer color replaces it.
        Dim p As New Pen(GlobalColorTable.ColorTable(6))
        Dim FontEtic As Font
        Dim sz As SizeF
        Dim BrushSfondo As New SolidBrush(Sfondo)
        Dim BrushTesto As New SolidBrush(GlobalColorTable.ColorTable(6))
        Dim hh As Single

        p.Width = 1 'larghezza della penna usata per disegnare i simboli
        ' This Arial font is the one used in reconstruction mode; normal mode disposes it and
        ' builds one from the point's own font and height.
        FontEtic = New Font("Arial", PtDimEtic, FontStyle.Regular)

        p.Color = Drawing.Color.DarkBlue
        ReDim ppt(0)

        If Not PtModoRil Then
            Dim pt As CubeDoc.CubePuntoTopo = Pts.PointByIndex(idxP) ' ritrovamento dell'informazione topologica

            Dim lr As CubeDoc.Types.Layer = Lay.LayerByIndex(CInt(pt.Layer)) ' ritrovamento del layer nel quale il punto vive
            If pt.ColoreTxt = -1 Then ' Se il colore del testo è -1 allora uso il colore del LAYER
                BrushTesto.Color = GlobalColorTable.ColorTable(CInt(lr.colore))
            Else ' Se il colore del testo è impostato nel punto (e' diverso da -1) allora uso quello 
                BrushTesto.Color = GlobalColorTable.ColorTable(CInt(pt.ColoreTxt))
            End If

            If pt.ColoreSimb = -1 Then ' Se il colore del simbolo è -1 allora uso il colore del LAYER
                p.Color = GlobalColorTable.ColorTable(CInt(lr.colore))
            Else ' Se il colore del simbolo è impostato nel punto (e' diverso da -1) allora uso quello 
                p.Color = GlobalColorTable.ColorTable(CInt(pt.ColoreSimb))
            End If

            ' Symbol and name visibility follow the point's own layer.
            If lr.SimbOFF = False Then
                DisegnaSimboloPuntoTopo3D(idxP, pt.Pos.x, pt.Pos.y, pt.Pos.z, p, BufferGraphic)
            End If

            If lr.NomiOFF = False Then
                ppt = New Point(0) {}
                ' OffsetX and OffsetY shift the label anchor in world x and y before projection; z
                ' gets no offset, so the label stays at the point's height.
                ppt(0).X = RealToScreenX3D(From3Dto2DX(pt.Pos.x + pt.OffsetX - OrigVista3D.x, pt.Pos.y + pt.OffsetY - OrigVista3D.y, pt.Pos.z - OrigVista3D.z))
                ppt(0).Y = RealToScreenY3D(From3Dto2DY(pt.Pos.x + pt.OffsetX - OrigVista3D.x, pt.Pos.y + pt.OffsetY - OrigVista3D.y, pt.Pos.z - OrigVista3D.z))

                ' Worked example: HFont 2000, CharFact 1, FattScreen3D 4 gives 2000/1000*1*4/2 =
                ' 4, which passes the threshold below, so the name is drawn at size 4.
                hh = pt.HFont / 1000 * CharFact * FattScreen3D / 2 'Dimensione del font del nome in mm
                '!!!!!ATTENZIONE!!!!! Come attuale fattore di conversione ho usato il fattore usato in grafUtil(2DEDIT) 
                'e non il fattore usato nello schermo 3D(4 dovrebbe essere anzichè 1000)
                'perchè usare tale fattore avrebbe provocato l'invisibilità dei nomi perchè troppo piccoli
                If hh > 2 Then 'Visulizo il nome solo se alto almeno 2 mm
                    FontEtic.Dispose()
                    FontEtic = New Font(pt.NomeFont, hh, FontStyle.Regular)

                    ' The replacements run in sequence on the growing result. If a substituted
                    ' value such as pt.Nome itself contains a later token like "[codice]", that
                    ' token gets replaced too. Coordinates use dec_coord decimals, and the sqm
                    ' values use dec_scarti.
                    etic = pt.Etichetta.Replace("[nome]", pt.Nome).Replace("[descrizione]", pt.Descrizione).Replace("[codice]", pt.Code) _
                            .Replace("[coordx]", MyOutFormat(pt.Pos.x, dec_coord, 0)).Replace("[coordy]", MyOutFormat(pt.Pos.y, dec_coord, 0)).Replace("[quota]", MyOutFormat(pt.Pos.z, dec_coord, 0)).Replace("[layer]", lr.Nome) _
                            .Replace("[sqmx]", MyOutFormat(pt.sqmX, dec_scarti, 0)).Replace("[sqmy]", MyOutFormat(pt.sqmY, dec_scarti, 0)).Replace("[sqmz]", MyOutFormat(pt.sqmZ, dec_scarti, 0))

                    sz = BufferGraphic.MeasureString(etic, FontEtic) 'trova le dimensioni della stringa pronta a essere disegnata
                    ' The background box is sized from the whole multi-line string and filled
                    ' before any text, so the lines are drawn over a cleared area.
                    BufferGraphic.FillRectangle(BrushSfondo, ppt(0).X, ppt(0).Y, sz.Width, sz.Height)
                    ' estrai returns the number of pieces; the loop then reads the pieces from
                    ' StrEstr, starting at index 0.
                    Dim righe As Integer = estrai(ControlChars.CrLf, etic)

                    For w As Integer = 1 To righe
                        ' A blank line is skipped without advancing Y, so empty lines leave no
                        ' vertical gap.
                        If StrEstr(w - 1).Trim = "" Then Continue For
                        BufferGraphic.DrawString(StrEstr(w - 1), FontEtic, BrushTesto, ppt(0))
                        ' Point.Y is an Integer, so the Single sum is rounded on assignment: with
                        ' Y 100 and hh 4, the result is 105.2, stored as 105.
                        ppt(0).Y = ppt(0).Y + (hh * 1.3)
                    Next
                End If
            End If
        Else

            'Modalità ricostruzione punti----------------------------------------------------------------------------------'

            Dim pt As CubeDoc.CubePuntoTopo = Pts.PointByIndex(idxP) ' ritrovamento dell'informazione topologica

            Dim lr As CubeDoc.Types.Layer = Lay.LayerByIndex(CInt(pt.Layer)) ' ritrovamento del layer nel quale il punto vive

            ' In this mode the label is always built, with no minimum-height check and no offsets,
            ' and it is measured with the fixed PtDimEtic font.
            etic = pt.Etichetta.Replace("[nome]", pt.Nome).Replace("[descrizione]", pt.Descrizione).Replace("[codice]", pt.Code) _
                   .Replace("[coordx]", MyOutFormat(pt.Pos.x, dec_coord, 0)).Replace("[coordy]", MyOutFormat(pt.Pos.y, dec_coord, 0)).Replace("[quota]", MyOutFormat(pt.Pos.z, dec_coord, 0)).Replace("[layer]", lr.Nome) _
                   .Replace("[sqmx]", MyOutFormat(pt.sqmX, dec_scarti, 0)).Replace("[sqmy]", MyOutFormat(pt.sqmY, dec_scarti, 0)).Replace("[sqmz]", MyOutFormat(pt.sqmZ, dec_scarti, 0))

            sz = BufferGraphic.MeasureString(etic, FontEtic) 'trova le dimensioni della stringa pronta a essere disegnata

            ppt(0).X = RealToScreenX3D(From3Dto2DX(pt.Pos.x - OrigVista3D.x, pt.Pos.y - OrigVista3D.y, pt.Pos.z - OrigVista3D.z))
            ppt(0).Y = RealToScreenY3D(From3Dto2DY(pt.Pos.x - OrigVista3D.x, pt.Pos.y - OrigVista3D.y, pt.Pos.z - OrigVista3D.z))

            ' Alpha 160 out of 255 keeps the layer-colored label box partly transparent over the
            ' view.
            BrushTesto.Color = Color.FromArgb(160, GlobalColorTable.ColorTable(lr.colore).R, _
                                                  GlobalColorTable.ColorTable(lr.colore).G, _
                                                  GlobalColorTable.ColorTable(lr.colore).B)

            ' This 6x6 red square is centered on the projected point, from -3 to +3 pixels on each
            ' axis.
            BufferGraphic.FillRectangle(Brushes.Red, ppt(0).X - 3, ppt(0).Y - 3, 6, 6)

            If lr.NomiOFF = False Then
                ' The box starts at +3,+3, the marker's lower-right corner, so the label does not
                ' cover the marker.
                BufferGraphic.FillRectangle(BrushTesto, ppt(0).X + 3, ppt(0).Y + 3, sz.Width, sz.Height)
                BufferGraphic.DrawRectangle(p, ppt(0).X + 3, ppt(0).Y + 3, sz.Width, sz.Height)
                BufferGraphic.DrawString(etic, FontEtic, System.Drawing.Brushes.Black, ppt(0).X + 3, ppt(0).Y + 3)
            End If

        End If

        BrushTesto.Dispose()
        FontEtic.Dispose()
        BrushSfondo.Dispose()
        p.Dispose()

    End Sub

    ''' <summary>
    ''' Draws contour idxC as segments between consecutive 1-based vertices, each styled by its
    ''' ColTl code, with a 6x6 square on each segment's start vertex. When Tipo is 3 to 6, it then
    ''' fills the whole vertex ring with a translucent color.
    ''' </summary>
    Public Sub UpgradeBufferContorno3D(ByVal BufferGraphic As Graphics, ByVal idxC As Integer)
        Dim cad As CubeDoc.CubeDocument = getActiveDocument()
        Dim cont As CubeDoc.CubeContorni = cad.GetContorni()
        Dim br As New SolidBrush(Color.FromArgb(64, Drawing.Color.White))
        Dim p As New Pen(GlobalColorTable.ColorTable(6))

        p.Width = 1 'larghezza della penna usata per disegnare i simboli

        Dim k As CubeDoc.Contorno = cont.ContornoByIndex(idxC)
        ' NumV-1 segments are drawn, with no closing segment from the last vertex back to the
        ' first. For NumV 4 the segments are 1-2, 2-3 and 3-4, and vertex 4 gets no square. With
        ' NumV of 1 or less, nothing is drawn here.
        For i1 As Short = 1 To CShort(k.NumV - 1)
            ' Codes 1-3 are solid; 4-6 use 8-on/8-off dashes; 7-9 use 3-on/8-off dashes. Within
            ' each group the colors are table color 7, red and lime. Code 10 is solid blue, 11 is
            ' solid magenta, and anything else is solid table color 7. Each case sets DashStyle
            ' explicitly because the same pen is reused across segments.
            Select Case k.ColTl(i1)
                Case 1
                    p.Color = GlobalColorTable.ColorTable(7)
                    p.DashStyle = Drawing2D.DashStyle.Solid
                Case 2
                    p.Color = Drawing.Color.Red
                    p.DashStyle = Drawing2D.DashStyle.Solid
                Case 3
                    p.Color = Drawing.Color.Lime
                    p.DashStyle = Drawing2D.DashStyle.Solid
                Case 4
                    p.Color = GlobalColorTable.ColorTable(7)
                    p.DashStyle = Drawing2D.DashStyle.Custom
                    p.DashPattern = New Single() {8, 8}
                Case 5
                    p.Color = Drawing.Color.Red
                    p.DashStyle = Drawing2D.DashStyle.Custom
                    p.DashPattern = New Single() {8, 8}
                Case 6
                    p.Color = Drawing.Color.Lime
                    p.DashStyle = Drawing2D.DashStyle.Custom
                    p.DashPattern = New Single() {8, 8}
                Case 7
                    p.Color = GlobalColorTable.ColorTable(7)
                    p.DashStyle = Drawing2D.DashStyle.Custom
                    p.DashPattern = New Single() {3, 8}
                Case 8
                    p.Color = Drawing.Color.Red
                    p.DashStyle = Drawing2D.DashStyle.Custom
                    p.DashPattern = New Single() {3, 8}
                Case 9
                    p.Color = Drawing.Color.Lime
                    p.DashStyle = Drawing2D.DashStyle.Custom
                    p.DashPattern = New Single() {3, 8}
                Case 10
                    p.Color = Drawing.Color.Blue
                    p.DashStyle = Drawing2D.DashStyle.Solid
                Case 11
                    p.Color = Drawing.Color.Magenta
                    p.DashStyle = Drawing2D.DashStyle.Solid
                Case Else
                    p.Color = GlobalColorTable.ColorTable(7)
                    p.DashStyle = Drawing2D.DashStyle.Solid
            End Select
            BufferGraphic.DrawLine(p, RealToScreenX3D(From3Dto2DX(k.vertex(i1).x - OrigVista3D.x, k.vertex(i1).y - OrigVista3D.y, k.vertex(i1).z - OrigVista3D.z)), _
                                      RealToScreenY3D(From3Dto2DY(k.vertex(i1).x - OrigVista3D.x, k.vertex(i1).y - OrigVista3D.y, k.vertex(i1).z - OrigVista3D.z)), _
                                      RealToScreenX3D(From3Dto2DX(k.vertex(i1 + 1).x - OrigVista3D.x, k.vertex(i1 + 1).y - OrigVista3D.y, k.vertex(i1 + 1).z - OrigVista3D.z)), _
                                      RealToScreenY3D(From3Dto2DY(k.vertex(i1 + 1).x - OrigVista3D.x, k.vertex(i1 + 1).y - OrigVista3D.y, k.vertex(i1 + 1).z - OrigVista3D.z)))

            ' The square marks the start vertex of the current segment, drawn in that segment's
            ' pen.
            BufferGraphic.DrawRectangle(p, RealToScreenX3D(From3Dto2DX(k.vertex(i1).x - OrigVista3D.x, k.vertex(i1).y - OrigVista3D.y, k.vertex(i1).z - OrigVista3D.z)) - 3, _
                                           RealToScreenY3D(From3Dto2DY(k.vertex(i1).x - OrigVista3D.x, k.vertex(i1).y - OrigVista3D.y, k.vertex(i1).z - OrigVista3D.z)) - 3, 6, 6)
        Next i1

        ' For Tipo 3, 4, 5 and 6, the fill uses all NumV vertices (array indices 0..NumV-1).
        ' FillPolygon closes the ring itself. The fill is drawn after the outlines, so it covers
        ' them at alpha 128. The four blocks differ only in color: orange, white, gray and cyan.
        If k.Tipo = 3 Then
            Dim contorno(k.NumV - 1) As Point

            For i1 As Short = 1 To k.NumV
                contorno(i1 - 1).X = CInt(RealToScreenX3D(From3Dto2DX(k.vertex(i1).x - OrigVista3D.x, k.vertex(i1).y - OrigVista3D.y, k.vertex(i1).z - OrigVista3D.z)))
                contorno(i1 - 1).Y = CInt(RealToScreenY3D(From3Dto2DY(k.vertex(i1).x - OrigVista3D.x, k.vertex(i1).y - OrigVista3D.y, k.vertex(i1).z - OrigVista3D.z)))
            Next
            ' The initial white brush is disposed before being replaced, so only one brush is live
            ' when the final Dispose runs.
            br.Dispose()
            br = New SolidBrush(Color.FromArgb(128, Drawing.Color.Orange))
            BufferGraphic.FillPolygon(br, contorno)
        End If

        If k.Tipo = 4 Then
            Dim contorno(k.NumV - 1) As Point

            For i1 As Short = 1 To k.NumV
                contorno(i1 - 1).X = CInt(RealToScreenX3D(From3Dto2DX(k.vertex(i1).x - OrigVista3D.x, k.vertex(i1).y - OrigVista3D.y, k.vertex(i1).z - OrigVista3D.z)))
                contorno(i1 - 1).Y = CInt(RealToScreenY3D(From3Dto2DY(k.vertex(i1).x - OrigVista3D.x, k.vertex(i1).y - OrigVista3D.y, k.vertex(i1).z - OrigVista3D.z)))
            Next
            br.Dispose()
            br = New SolidBrush(Color.FromArgb(128, Drawing.Color.White))
            BufferGraphic.FillPolygon(br, contorno)
        End If

        If k.Tipo = 5 Then
            Dim contorno(k.NumV - 1) As Point

            For i1 As Short = 1 To k.NumV
                contorno(i1 - 1).X = CInt(RealToScreenX3D(From3Dto2DX(k.vertex(i1).x - OrigVista3D.x, k.vertex(i1).y - OrigVista3D.y, k.vertex(i1).z - OrigVista3D.z)))
                contorno(i1 - 1).Y = CInt(RealToScreenY3D(From3Dto2DY(k.vertex(i1).x - OrigVista3D.x, k.vertex(i1).y - OrigVista3D.y, k.vertex(i1).z - OrigVista3D.z)))
            Next
            br.Dispose()
            br = New SolidBrush(Color.FromArgb(128, Drawing.Color.Gray))
            BufferGraphic.FillPolygon(br, contorno)
        End If

        If k.Tipo = 6 Then
            Dim contorno(k.NumV - 1) As Point

            For i1 As Short = 1 To k.NumV
                contorno(i1 - 1).X = CInt(RealToScreenX3D(From3Dto2DX(k.vertex(i1).x - OrigVista3D.x, k.vertex(i1).y - OrigVista3D.y, k.vertex(i1).z - OrigVista3D.z)))
                contorno(i1 - 1).Y = CInt(RealToScreenY3D(From3Dto2DY(k.vertex(i1).x - OrigVista3D.x, k.vertex(i1).y - OrigVista3D.y, k.vertex(i1).z - OrigVista3D.z)))
            Next
            br.Dispose()
            br = New SolidBrush(Color.FromArgb(128, Drawing.Color.Cyan))
            BufferGraphic.FillPolygon(br, contorno)
        End If

        p.Dispose()
        br.Dispose()

    End Sub

    ''' <summary>
    ''' Reorders MappaDTM entries 1..UBound, leaving index 0 in place, by their 2D centroid's
    ''' distance from v_point. Each key is 1000/distance, and an ascending sort puts the farthest
    ''' entries first. Example: distances 10 and 50 give keys 100 and 20, so the entry at distance
    ''' 50 comes first. A zero distance gives positive infinity and sorts last.
    ''' </summary>
    Private Sub SortMappa(ByVal v_point As CubeDoc.Types.co3d)
        Dim res(UBound(MappaDTM)) As Double

        For i As Integer = 1 To UBound(MappaDTM)
            Dim cdg As CubeDoc.Types.co2d
            cdg.x = 0
            cdg.y = 0
            For j As Short = 1 To MappaDTM(i).NumV
                ' The centroid is taken relative to OrigVista3D, and v_point is compared in that
                ' same frame.
                cdg.x = cdg.x + MappaDTM(i).Vertex(j).x - OrigVista3D.x
                cdg.y = cdg.y + MappaDTM(i).Vertex(j).y - OrigVista3D.y
            Next
            cdg.x = cdg.x / MappaDTM(i).NumV
            cdg.y = cdg.y / MappaDTM(i).NumV
            'qui ordina la mappa
            Dim Dx As Double = v_point.x - cdg.x
            Dim Dy As Double = v_point.y - cdg.y
            res(i) = 1000 / Math.Sqrt(Dx * Dx + Dy * Dy)

        Next
        ' The overload sorts keys and items together, starting at index 1 with length UBound,
        ' which covers exactly the elements that were scored.
        Array.Sort(res, MappaDTM, 1, UBound(MappaDTM))

        res = Nothing
    End Sub

    ''' <summary>
    ''' Perspective projection of a view-relative point. The numerator rotates x and y by the s1/c1
    ''' pair, and the denominator adds depth from the s2/c2 tilt plus 2*DistPtoVis. Example with
    ''' s1=0, c1=1, s2=0, c2=1, DistPtoVis 100 and point (10,0,0): 100*10/200 = 5. A zero
    ''' denominator gives an infinite Double.
    ''' </summary>
    Private Function From3Dto2DX(ByVal cpX As Double, ByVal cpY As Double, ByVal cpZ As Double) As Double

        '        X---|
        '        Xh  |
        '         ! /H
        '         !/
        '         +
        From3Dto2DX = DistPtoVis * (cpY * s1 + cpX * c1) / (cpY * c1 * s2 - cpX * s1 * s2 - cpZ * c2 + DistPtoVis * 2)

    End Function

    ''' <summary>
    ''' Uses the same denominator as From3Dto2DX; both must change together, or X and Y would be
    ''' scaled by different depths.
    ''' </summary>
    Private Function From3Dto2DY(ByVal cpX As Double, ByVal cpY As Double, ByVal cpZ As Double) As Double

        From3Dto2DY = DistPtoVis * (cpY * c1 * c2 - cpX * s1 * c2 + cpZ * s2) / (cpY * c1 * s2 - cpX * s1 * s2 - cpZ * c2 + DistPtoVis * 2)

    End Function

    ''' <summary>
    ''' Equivalent to (CoordX - MinX3D)*FattScreen3D + 4, so MinX3D lands 4 pixels from the left
    ''' edge. Example: FattScreen3D 2, MinX3D -10, CoordX 0 gives 24.
    ''' </summary>
    Private Function RealToScreenX3D(ByVal CoordX As Double) As Single

        RealToScreenX3D = CoordX * FattScreen3D - (MinX3D * FattScreen3D - 4)

    End Function

    Private Function RealToScreenY3D(ByVal CoordY As Double) As Single

        ' The Y axis is flipped: MinY3D maps to FinY3D - 4, and larger values move up the screen.
        RealToScreenY3D = FinY3D - (CoordY * FattScreen3D - (MinY3D * FattScreen3D - 4))

    End Function

    ''' <summary>
    ''' Decides whether the segment from (xpar,Ypar) to (Xfin,Yfin) can be skipped. It is hidden
    ''' when both ends lie beyond the same side of the rectangle 0..FinX3D by 0..FinY3D. It is
    ''' visible when both ends are inside. Otherwise it is visible only if it crosses one of the
    ''' four edges.
    ''' </summary>
    Private Function OutOfScreen3D(ByVal xpar As Single, ByVal Ypar As Single, ByVal Xfin As Single, ByVal Yfin As Single) As Boolean

        ' In VB, And binds tighter than Or, so this reads as four "both ends beyond the same side"
        ' tests joined by Or.
        If xpar < 0 And Xfin < 0 Or Ypar < 0 And Yfin < 0 Or xpar > FinX3D And Xfin > FinX3D Or Ypar > FinY3D And Yfin > FinY3D Then

            OutOfScreen3D = True

        ElseIf xpar < 0 Or xpar > FinX3D Or Xfin < 0 Or Xfin > FinX3D Or Ypar < 0 Or Ypar > FinY3D Or Yfin < 0 Or Yfin > FinY3D Then

            ' The four calls trace the screen border clockwise: top, right, bottom, left. A
            ' segment parallel to an edge never counts as crossing that edge.
            If Not ScreenIntersection(xpar, Ypar, Xfin, Yfin, 0, 0, FinX3D, 0) And _
                   Not ScreenIntersection(xpar, Ypar, Xfin, Yfin, FinX3D, 0, FinX3D, FinY3D) And _
                   Not ScreenIntersection(xpar, Ypar, Xfin, Yfin, FinX3D, FinY3D, 0, FinY3D) And _
                   Not ScreenIntersection(xpar, Ypar, Xfin, Yfin, 0, FinY3D, 0, 0) Then

                OutOfScreen3D = True
            Else : OutOfScreen3D = False

            End If

        Else : OutOfScreen3D = False

        End If

    End Function

    ''' <summary>
    ''' Solves p1 + t*(p2-p1) = p3 + u*(p4-p3). lambda1 is u, the position along the second segment,
    ''' and lambda2 is t, along the first; both in 0..1 means they meet, endpoints included.
    ''' Example: (5,-5)-(5,5) against (0,0)-(100,0) gives det 1000, lambda1 0.05 and lambda2 0.5, so
    ''' True.
    ''' </summary>
    Private Function ScreenIntersection(ByVal xp1 As Single, ByVal yp1 As Single, ByVal xp2 As Single, ByVal yp2 As Single, ByVal xp3 As Single, ByVal yp3 As Single, ByVal xp4 As Single, ByVal yp4 As Single) As Boolean

        Dim dx1, dy1, dx2, dy2, det, lambda1, lambda2 As Single

        dx1 = xp2 - xp1
        dy1 = yp2 - yp1
        dx2 = xp4 - xp3
        dy2 = yp4 - yp3

        det = dx2 * dy1 - dy2 * dx1

        ' Parallel or collinear segments give det 0 and return False, even when they overlap.
        If det = 0 Then

            ScreenIntersection = False
            Exit Function

        End If

        lambda1 = (dx1 * (yp3 - yp1) + dy1 * (xp1 - xp3)) / det
        ' This denominator equals -det, which is the sign needed for the parameter along the first
        ' segment.
        lambda2 = (dx2 * (yp1 - yp3) + dy2 * (xp3 - xp1)) / (dx1 * dy2 - dy1 * dx2)

        If lambda1 >= 0 And lambda1 <= 1 And lambda2 >= 0 And lambda2 <= 1 Then

            ScreenIntersection = True

        Else
            ScreenIntersection = False
        End If

    End Function

    ''' <summary>
    ''' Hit test on already projected 2D coordinates. It returns True when the pixel position falls
    ''' inside the square of half-side dim_sa around (ScreenX, ScreenY), bounds inclusive. For
    ''' example, dim_sa 3 gives a 7-pixel window.
    ''' </summary>
    Private Function SiPuntoSel3D(ByVal RealX As Double, ByVal RealY As Double, _
                                ByVal ScreenX As Single, ByVal ScreenY As Single, _
                                ByVal dim_sa As Short) As Boolean


        If RealToScreenX3D(RealX) >= ScreenX - dim_sa And RealToScreenX3D(RealX) <= ScreenX + dim_sa And _
           RealToScreenY3D(RealY) >= ScreenY - dim_sa And RealToScreenY3D(RealY) <= ScreenY + dim_sa Then

            SiPuntoSel3D = True
        Else
            SiPuntoSel3D = False
        End If

    End Function

    ''' <summary>
    ''' Copies the three components of p3D into the caller's variables.
    ''' </summary>
    Private Sub MemPunto3D(ByRef p1X As Double, ByRef p1Y As Double, ByRef p1Z As Double, ByVal p3D As CubeDoc.Types.co3d)

        p1X = p3D.x
        p1Y = p3D.y
        p1Z = p3D.z

    End Sub

    ''' <summary>
    ''' Arithmetic mean of vertices 1..Num. With Num 0 each sum is 0 and each division gives NaN.
    ''' BaricZ is optional, so callers needing only the 2D center can omit it.
    ''' </summary>
    Private Sub BaricPoliline3D(ByVal EntCad As CubeDoc.Types.Disegno, ByRef BaricX As Double, ByRef BaricY As Double, Optional ByRef BaricZ As Double = 0)
        'calcolo del baricentro in 3D

        BaricX = 0
        BaricY = 0
        BaricZ = 0

        For i As Integer = 1 To EntCad.Num
            BaricX = BaricX + EntCad.Vertex(i).x
            BaricY = BaricY + EntCad.Vertex(i).y
            BaricZ = BaricZ + EntCad.Vertex(i).z
        Next i

        BaricX = BaricX / EntCad.Num
        BaricY = BaricY / EntCad.Num
        BaricZ = BaricZ / EntCad.Num

    End Sub

    ''' <summary>
    ''' Draws one repetition of line type idLine at ptoLin, which is already in projected 2D, so
    ''' only the screen mapping is applied. Pattern is read in groups of four: start x, start y, end
    ''' x, end y. Each point is rotated by az, scaled by ScalaTL and added to ptoLin. Example: az 0,
    ''' scale 2, group (0,0,1,0) gives a segment from ptoLin to ptoLin.x + 2.
    ''' </summary>
    Private Sub DisegnaMotivoLinea(ByVal ptoLin As CubeDoc.Types.co2d, ByVal idLine As Short, _
    ByVal ScalaTL As Single, ByVal az As Double, ByVal gr As Graphics, ByVal Penna As Pen)

        Dim TabLin As CubeDoc.CubeLineTable = getActiveDocument().GetLineTable()
        Dim i1 As Short

        Dim pathCAD As New Drawing2D.GraphicsPath()

        Dim x2dIni, y2dIni, x2dFin, y2dFin As Single
        Dim utl As New ThpCAD()

        utl.AzimutToDirez(az)

        Dim lt As CubeDoc.Types.TipoLinea = TabLin.LineTypeByIndex(idLine)

        ' Step 4 reads Pattern(i1+3), so Pattern must hold a multiple of four values.
        For i1 = 0 To lt.Pattern.GetUpperBound(0) Step 4

            x2dIni = RealToScreenX3D(ptoLin.x + lt.Pattern(i1) * Cos(az) * ScalaTL + lt.Pattern(i1 + 1) * Sin(az) * ScalaTL)
            y2dIni = RealToScreenY3D(ptoLin.y - lt.Pattern(i1) * Sin(az) * ScalaTL + lt.Pattern(i1 + 1) * Cos(az) * ScalaTL)
            x2dFin = RealToScreenX3D(ptoLin.x + lt.Pattern(i1 + 2) * Cos(az) * ScalaTL + lt.Pattern(i1 + 3) * Sin(az) * ScalaTL)
            y2dFin = RealToScreenY3D(ptoLin.y - lt.Pattern(i1 + 2) * Sin(az) * ScalaTL + lt.Pattern(i1 + 3) * Cos(az) * ScalaTL)

            pathCAD.AddLine(x2dIni, y2dIni, x2dFin, y2dFin)
            ' CloseFigure starts a new subpath for each dash, so consecutive dashes are not joined
            ' into one connected line.
            pathCAD.CloseFigure()

        Next i1

        gr.DrawPath(Penna, pathCAD)

        pathCAD.Dispose()

    End Sub

    ''' <summary>
    ''' Bounding rectangle of the points, converted to Integer. Width and height come from the
    ''' rounded difference, not from rounded corners. Example: (1.2,3) and (4.7,8) give X 1, Y 3,
    ''' width CInt(3.5) = 4 and height 5. The array needs at least one element.
    ''' </summary>
    Private Function RettangoloPoli(ByVal ArrayPoint() As PointF) As Rectangle

        Dim prec As Integer
        Dim minx As Single = ArrayPoint(0).X
        Dim miny As Single
        Dim maxx As Single = ArrayPoint(0).X
        Dim maxy As Single = ArrayPoint(0).Y
        miny = ArrayPoint(0).Y

        For prec = 1 To ArrayPoint.GetUpperBound(0)
            If ArrayPoint(prec).X < minx Then minx = ArrayPoint(prec).X
            If ArrayPoint(prec).X > maxx Then maxx = ArrayPoint(prec).X
            If ArrayPoint(prec).Y < miny Then miny = ArrayPoint(prec).Y
            If ArrayPoint(prec).Y > maxy Then maxy = ArrayPoint(prec).Y
        Next

        RettangoloPoli.X = CInt(minx)
        RettangoloPoli.Y = CInt(miny)
        RettangoloPoli.Width = CInt(maxx - minx)
        RettangoloPoli.Height = CInt(maxy - miny)

        ' A single point, or points sharing an X or Y, would give zero size; forcing 1 keeps the
        ' rectangle non-empty.
        If RettangoloPoli.Width = 0 Then RettangoloPoli.Width = 1
        If RettangoloPoli.Height = 0 Then RettangoloPoli.Height = 1

    End Function

End Class
