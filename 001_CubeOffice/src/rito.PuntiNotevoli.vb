' Draws selection feedback for entities of the CAD plan on the form's graphics buffers.
' PuntiNotevoliEnt marks an entity's notable points with 8×8 grip squares chosen by its Tipo code.
' EvidenziaDin traces one entity of the active document into BufferGraphicTemp, and
' EvidenziaRaster frames a raster image with a dotted rectangle. All three convert real
' coordinates to pixels through RealToScreenX/RealToScreenY and scale real lengths by FattScreen.
' Each creates and disposes its own pens and brushes on every call, and Vertex(0) is read as an
' offset or parameter, never drawn as a point.
Imports System.Math
Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic.DateAndTime

Imports CubeDoc
Imports CubeDoc.Types

Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm


#Region "DECLARATIONS"


#End Region
#Region "SUBs CAD grafica geometrica"


    ''' <summary>
    ''' Marks the notable points of EntCad on BufferGr, picking which Vertex entries to use from the
    ''' entity's Tipo code; a Tipo missing from the Select draws nothing.
    ''' </summary>
    Private Sub PuntiNotevoliEnt(ByVal EntCad As Disegno, ByVal BufferGr As Graphics)
        Dim xq As Single, yq As Single
        Dim i As System.Int32, k As Short
        Dim P2d As co2d
        Dim Azi2 As Double

        ' Every grip uses the same look: filled with this opaque dark blue brush and outlined with
        ' the solid gray pen, both disposed at the end of the Sub.
        Dim myBrush As New SolidBrush(Color.FromArgb(255, 0, 0, 128))
        Dim myPen As New Pen(Color.Gray)
        myPen.DashStyle = Drawing2D.DashStyle.Solid

        ' Only one Case runs per call, so the P2d sums used by the averaging cases always start
        ' from the value P2d has on entry to the Sub.
        k = EntCad.Tipo
        Select Case k

            Case 1

                'LINEA

                ' Punto I
                xq = RealToScreenX(EntCad.Vertex(1).x) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y) - 4


                ' The square is 8 pixels wide and starts 4 pixels left of and above the screen
                ' point, so it is centred on it; every grip below repeats this pattern.
                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' Punto II
                xq = RealToScreenX(EntCad.Vertex(2).x) - 4
                yq = RealToScreenY(EntCad.Vertex(2).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' Punto medio
                xq = RealToScreenX((EntCad.Vertex(1).x + EntCad.Vertex(2).x) / 2) - 4
                ' The midpoint is averaged in real coordinates before conversion, e.g. vertices
                ' (2,4) and (6,8) give a grip at (4,6).
                yq = RealToScreenY((EntCad.Vertex(1).y + EntCad.Vertex(2).y) / 2) - 4

                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

            ' Same three grips as a line, plus one extra grip placed from the offset stored in
            ' Vertex(0).
            Case 11

                ' Punto I
                xq = RealToScreenX(EntCad.Vertex(1).x) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' Punto II
                xq = RealToScreenX(EntCad.Vertex(2).x) - 4
                yq = RealToScreenY(EntCad.Vertex(2).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' Punto medio
                xq = RealToScreenX((EntCad.Vertex(1).x + EntCad.Vertex(2).x) / 2) - 4
                yq = RealToScreenY((EntCad.Vertex(1).y + EntCad.Vertex(2).y) / 2) - 4

                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' azimut del tratto
                fCAD.Azimut(EntCad.Vertex(2).x - EntCad.Vertex(1).x, EntCad.Vertex(2).y - EntCad.Vertex(1).y, Azi2)


                ' The segment's azimuth decides the extra grip: for Azi2 in [0, π) it sits at
                ' Vertex(2) shifted by +Vertex(0), otherwise at Vertex(1) shifted by −Vertex(0).
                If Azi2 >= 0 And Azi2 < Math.PI Then
                    xq = RealToScreenX(EntCad.Vertex(2).x + EntCad.Vertex(0).x) - 4
                    yq = RealToScreenY(EntCad.Vertex(2).y + EntCad.Vertex(0).y) - 4

                Else
                    xq = RealToScreenX(EntCad.Vertex(1).x - EntCad.Vertex(0).x) - 4
                    yq = RealToScreenY(EntCad.Vertex(1).y - EntCad.Vertex(0).y) - 4


                End If

                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)



            ' Centre grip, then four grips one Vertex(2).x away from it: above, right, below and
            ' left; all four use the same Vertex(2).x, so they lie on a circle of that radius.
            Case 3

                'ELLISSE

                'centro
                xq = RealToScreenX(EntCad.Vertex(1).x) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                'asse MAggiore
                xq = RealToScreenX(EntCad.Vertex(1).x) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(2).x) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                'asse MAggiore
                xq = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(2).x) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                'asse minore
                xq = RealToScreenX(EntCad.Vertex(1).x) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y - EntCad.Vertex(2).x) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                'asse minore
                xq = RealToScreenX(EntCad.Vertex(1).x - EntCad.Vertex(2).x) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)


            Case 4

                'ARCO

                'centro
                xq = RealToScreenX(EntCad.Vertex(1).x) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)


                ' Vertex(2) holds radius in x, start angle in y and sweep in z, all in radians.
                ' Sin(a+π/2)=cos a and Cos(a+π/2)=−sin a, so the grip is at (cx + r·cos a, cy −
                ' r·sin a); with a=0 it lands at (cx+r, cy), with a=π/2 at (cx, cy−r).
                xq = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(2).x * Sin(EntCad.Vertex(2).y + Math.PI / 2)) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(2).x * Cos(EntCad.Vertex(2).y + Math.PI / 2)) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' End-of-arc grip: the same formula with the angle advanced by the sweep
                ' Vertex(2).z.
                xq = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(2).x * Sin(EntCad.Vertex(2).y + EntCad.Vertex(2).z + Math.PI / 2)) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(2).x * Cos(EntCad.Vertex(2).y + EntCad.Vertex(2).z + Math.PI / 2)) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' Mid-arc grip at start plus half the sweep, e.g. start 0 and sweep π give the
                ' point at angle π/2.
                xq = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(2).x * Sin(EntCad.Vertex(2).y + EntCad.Vertex(2).z / 2 + Math.PI / 2)) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(2).x * Cos(EntCad.Vertex(2).y + EntCad.Vertex(2).z / 2 + Math.PI / 2)) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)


            Case 5

                'NUMERI E TESTI

                'estremo I
                xq = RealToScreenX(EntCad.Vertex(1).x) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

            ' One grip per vertex 1..Num plus one at the plain average of those vertices; Num must
            ' be at least 1 for the division below.
            Case 6, 7, 8

                'PLINEE SPLINE POLIGONI

                For i = 1 To EntCad.Num

                    xq = RealToScreenX(EntCad.Vertex(i).x) - 4
                    yq = RealToScreenY(EntCad.Vertex(i).y) - 4


                    BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                    BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)


                    ' P2d is only a running sum here and becomes the average after the loop.
                    P2d.x = P2d.x + EntCad.Vertex(i).x
                    P2d.y = P2d.y + EntCad.Vertex(i).y

                Next

                ' Example: vertices (0,0), (4,0), (4,4) sum to (8,4); divided by Num=3 the grip
                ' lands at (2.667,1.333).
                P2d.x = P2d.x / EntCad.Num
                P2d.y = P2d.y / EntCad.Num

                ' baricentro
                xq = RealToScreenX(P2d.x) - 4
                yq = RealToScreenY(P2d.y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

            Case 9

                'RETTANGOLI

                'vertici
                For i = 1 To 3

                    xq = RealToScreenX(EntCad.Vertex(i).x) - 4
                    yq = RealToScreenY(EntCad.Vertex(i).y) - 4


                    BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                    BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)


                    P2d.x = P2d.x + EntCad.Vertex(i).x
                    P2d.y = P2d.y + EntCad.Vertex(i).y

                Next

                ' The sums built in the loop are overwritten here by the explicit average of
                ' vertices 1–3, e.g. (0,0), (4,0), (4,2) give (2.667,0.667).
                P2d.x = (EntCad.Vertex(1).x + EntCad.Vertex(2).x + EntCad.Vertex(3).x) / 3
                P2d.y = (EntCad.Vertex(1).y + EntCad.Vertex(2).y + EntCad.Vertex(3).y) / 3

                'centro
                xq = RealToScreenX(P2d.x) - 4
                yq = RealToScreenY(P2d.y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

            Case 10

                'BLOCKNOTES

                'centro
                xq = RealToScreenX(EntCad.Vertex(1).x) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' vertice 
                xq = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(0).x * 0.5 * Sin(EntCad.Vertex(2).y + Math.PI / 2)) - 4
                ' With the x line above, the grip lies half of Vertex(0).x from Vertex(1) at angle
                ' Vertex(2).y, using the same sin/cos convention as the arc, e.g. width 10 and
                ' angle 0 put it 5 units to the right.
                yq = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(0).x * 0.5 * Cos(EntCad.Vertex(2).y + Math.PI / 2)) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

            ' Grips at the fixed indices 1, 2, 7, 8 and 9 only; the other Vertex entries of this
            ' type get no grip.
            Case 12

                'FRECCE

                ' Estremo I
                xq = RealToScreenX(EntCad.Vertex(1).x) - 4
                yq = RealToScreenY(EntCad.Vertex(1).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' Fine Asse 
                xq = RealToScreenX(EntCad.Vertex(2).x) - 4
                yq = RealToScreenY(EntCad.Vertex(2).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' faccia inclinata II
                xq = RealToScreenX(EntCad.Vertex(7).x) - 4
                yq = RealToScreenY(EntCad.Vertex(7).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' faccia inclinata III
                xq = RealToScreenX(EntCad.Vertex(8).x) - 4
                yq = RealToScreenY(EntCad.Vertex(8).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' zona piena 
                xq = RealToScreenX(EntCad.Vertex(9).x) - 4
                yq = RealToScreenY(EntCad.Vertex(9).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)


            Case 13

                'PLGs

                For i = 1 To EntCad.Num

                    xq = RealToScreenX(EntCad.Vertex(i).x) - 4
                    yq = RealToScreenY(EntCad.Vertex(i).y) - 4


                    BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                    BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)


                    P2d.x = P2d.x + EntCad.Vertex(i).x
                    P2d.y = P2d.y + EntCad.Vertex(i).y

                Next

                P2d.x = P2d.x / EntCad.Num
                P2d.y = P2d.y / EntCad.Num

                ' baricentro
                xq = RealToScreenX(P2d.x) - 4
                yq = RealToScreenY(P2d.y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' bisettrice interna all'ultimo vertice orientata verso l'esterno
                fCAD.Azimut(EntCad.Vertex(EntCad.Num).x - EntCad.Vertex(EntCad.Num - 1).x, EntCad.Vertex(EntCad.Num).y - EntCad.Vertex(EntCad.Num - 1).y, Azi2)


                ' The direction comes from the last segment, Vertex(Num−1) to Vertex(Num), so Num
                ' must be at least 2 or Vertex(0) is read as a point. Azi2 in [0, π) puts the grip
                ' at the last vertex plus Vertex(0).
                If Azi2 >= 0 And Azi2 < Math.PI Then
                    xq = RealToScreenX(EntCad.Vertex(EntCad.Num).x + EntCad.Vertex(0).x) - 4
                    yq = RealToScreenY(EntCad.Vertex(EntCad.Num).y + EntCad.Vertex(0).y) - 4

                Else
                    ' Otherwise the grip is taken from the first vertex minus Vertex(0), not from
                    ' the last vertex.
                    xq = RealToScreenX(EntCad.Vertex(1).x - EntCad.Vertex(0).x) - 4
                    yq = RealToScreenY(EntCad.Vertex(1).y - EntCad.Vertex(0).y) - 4


                End If

                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

            ' Only Vertex(2) and Vertex(7) get grips for this type.
            Case 14

                'MISURE LINEARI

                'estremo I
                xq = RealToScreenX(EntCad.Vertex(2).x) - 4
                yq = RealToScreenY(EntCad.Vertex(2).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                'estremo II
                xq = RealToScreenX(EntCad.Vertex(7).x) - 4
                yq = RealToScreenY(EntCad.Vertex(7).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

            Case 15

                'POLILINEA
                For i = 1 To EntCad.Num

                    xq = RealToScreenX(EntCad.Vertex(i).x) - 4
                    yq = RealToScreenY(EntCad.Vertex(i).y) - 4


                    BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                    BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)


                    P2d.x = P2d.x + EntCad.Vertex(i).x
                    P2d.y = P2d.y + EntCad.Vertex(i).y

                Next

                P2d.x = P2d.x / EntCad.Num
                P2d.y = P2d.y / EntCad.Num

                ' baricentro
                xq = RealToScreenX(P2d.x) - 4
                yq = RealToScreenY(P2d.y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)

                ' spessore del tratto
                xq = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(0).x) - 4
                ' Extra grip at the first vertex shifted by the Vertex(0) offset, whatever the
                ' azimuth.
                yq = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(0).y) - 4


                BufferGr.FillRectangle(myBrush, xq, yq, 8, 8)
                BufferGr.DrawRectangle(myPen, xq, yq, 8, 8)


        End Select

        ' Disposed here on the normal path; an exception thrown above skips this.
        myBrush.Dispose()
        myPen.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a dotted 3-pixel frame in PicCADPianta's background colour around raster idImg of the
    ''' active document, sized from its bitmap and scale factors.
    ''' </summary>
    Private Sub EvidenziaRaster(ByVal idImg As Short, ByVal BufferGr As Graphics)

        Dim CubeImg As RasterImage
        Dim DestRect As Rectangle
        Dim DestPoint(2) As PointF

        ' idImg must be a valid index; the lookup result is used with no check.
        CubeImg = getActiveDocument.GetEntRaster.EntRasterByIndex(idImg)

        Dim MyPen = New Pen(PicCADPianta.BackColor)

        MyPen.Width = 3
        MyPen.DashStyle = Drawing2D.DashStyle.Dot

        ' disegna il quadrato per evidenziare il raster

        DestRect.X = RealToScreenX(CubeImg.Origine.x)
        ' The top is taken at Origine.y plus the image height in real units, so Origine is the
        ' lower-left corner and the rectangle is anchored at its upper-left on screen.
        DestRect.Y = RealToScreenY(CubeImg.Origine.y + CubeImg.Bmp.Height * CubeImg.FattScalaY)
        ' Bitmap pixels become real units through FattScalaX and screen pixels through FattScreen,
        ' e.g. 200 px × 0.5 × 2 = 200 screen pixels; Rectangle stores the results as whole
        ' numbers.
        DestRect.Width = CubeImg.Bmp.Width * CubeImg.FattScalaX * FattScreen
        DestRect.Height = CubeImg.Bmp.Height * CubeImg.FattScalaY * FattScreen

        BufferGr.DrawRectangle(MyPen, DestRect)

        MyPen.Dispose()

    End Sub

    ''' <summary>
    ''' Traces entity Snap_i of the active document into BufferGraphicTemp, not into a passed
    ''' Graphics, and does so only while ThpFinCAD equals CAD_PIANTA.
    ''' </summary>
    Private Sub EvidenziaDin(ByVal Snap_i As Integer)

        Dim n As Integer
        Dim P() As Point
        Dim MyPen = New Pen(PicCADPianta.BackColor)
        Dim myPen2 = New Pen(Color.Gray)

        ' The entity collection is fetched even when the mode check below skips drawing.
        Dim CalqDoc As CubeEntDisPianta = getActiveDocument().GetEntDisPianta()
        Dim CubeEnt As Disegno
        Dim VertT(4) As co2d

        MyPen.Width = 3
        MyPen.DashStyle = Drawing2D.DashStyle.Dot

        myPen2.Width = 1
        myPen2.DashStyle = Drawing2D.DashStyle.Dot

        ' In any other mode nothing is drawn, but both pens are still disposed.
        If (ThpFinCAD = CAD_PIANTA) Then
            Try

                CubeEnt = CalqDoc.EntDisPiantaByIndex(Snap_i)

                ' Each entity type is traced from the same Vertex layout PuntiNotevoliEnt reads;
                ' types not listed are skipped.
                Select Case (CubeEnt.Tipo)

                    Case 1, 11
                        ' LINE 
                        BufferGraphicTemp.DrawLine(MyPen, RealToScreenX(CubeEnt.Vertex(1).x), RealToScreenY(CubeEnt.Vertex(1).y), RealToScreenX(CubeEnt.Vertex(2).x), RealToScreenY(CubeEnt.Vertex(2).y))

                    Case 3

                        ' ELLISPE
                        If (CubeEnt.Vertex(2).x * FattScreen > 3) Then
                            ' The guard above skips circles smaller than 3 screen pixels in
                            ' radius. The bounding box starts at real (cx − r, cy + r), its
                            ' upper-left on screen, and is 2r·FattScreen pixels on each side.
                            BufferGraphicTemp.DrawEllipse(MyPen, RealToScreenX(CubeEnt.Vertex(1).x - CubeEnt.Vertex(2).x), RealToScreenY(CubeEnt.Vertex(1).y + CubeEnt.Vertex(2).x), Convert.ToSingle(CubeEnt.Vertex(2).x * 2 * FattScreen), Convert.ToSingle(CubeEnt.Vertex(2).x * 2 * FattScreen))
                        End If

                    Case 4

                        ' ARCO
                        If (CubeEnt.Vertex(2).x * FattScreen > 3) Then
                            ' DrawArc wants degrees, so the stored start Vertex(2).y and sweep
                            ' Vertex(2).z are converted from radians, e.g. π/2 becomes 90.
                            BufferGraphicTemp.DrawArc(MyPen, RealToScreenX(CubeEnt.Vertex(1).x - CubeEnt.Vertex(2).x), RealToScreenY(CubeEnt.Vertex(1).y + CubeEnt.Vertex(2).x), Convert.ToSingle(CubeEnt.Vertex(2).x * 2 * FattScreen), Convert.ToSingle(CubeEnt.Vertex(2).x * 2 * FattScreen), Convert.ToSingle(CubeEnt.Vertex(2).y * 180 / Math.PI), Convert.ToSingle(CubeEnt.Vertex(2).z * 180 / Math.PI))

                        End If

                    ' Text has no outline here; a one-pixel diagonal stroke is drawn at its anchor
                    ' point.
                    Case 5

                        '  NUMERO E TESTO
                        BufferGraphicTemp.DrawLine(MyPen, RealToScreenX(CubeEnt.Vertex(1).x), RealToScreenY(CubeEnt.Vertex(1).y), RealToScreenX(CubeEnt.Vertex(1).x) + 1, RealToScreenY(CubeEnt.Vertex(1).y) + 1)

                    Case 6

                        ' curve spezzate
                        ReDim P(CubeEnt.Num - 1)
                        ' Vertices 1..Num go to the zero-based array P at index n−1.
                        For n = 1 To CubeEnt.Num
                            P(n - 1).X = RealToScreenX(CubeEnt.Vertex(n).x)
                            P(n - 1).Y = RealToScreenY(CubeEnt.Vertex(n).y)
                        Next n
                        If (CubeEnt.Flag = 0) Then
                            ' Flag 0 gives an open cardinal spline whose tension is read from
                            ' Vertex(0).x.
                            BufferGraphicTemp.DrawCurve(MyPen, P, CubeEnt.Vertex(0).x)
                        Else
                            ' Any other Flag drops the last point before drawing a closed curve,
                            ' since DrawClosedCurve adds the segment back to the first point
                            ' itself.
                            ReDim Preserve P(P.GetUpperBound(0) - 1)

                            BufferGraphicTemp.DrawClosedCurve(MyPen, P, CubeEnt.Vertex(0).x, FillMode.Alternate)
                        End If

                    ' These types are traced as an open chain through vertices 1..Num; no segment
                    ' joins the last vertex back to the first.
                    Case 7, 8, 13, 14, 15

                        ' POLILINEA, SPLINE, POLIGONO, MISURELINEARI, STAMPE
                        ReDim P(CubeEnt.Num - 1)
                        For n = 1 To CubeEnt.Num
                            P(n - 1).X = RealToScreenX(CubeEnt.Vertex(n).x)
                            P(n - 1).Y = RealToScreenY(CubeEnt.Vertex(n).y)
                        Next n
                        BufferGraphicTemp.DrawLines(MyPen, P)

                    Case 9
                        ' RETTANGOLO
                        ReDim P(3)
                        For n = 1 To 3
                            P(n - 1).X = RealToScreenX(CubeEnt.Vertex(n).x)
                            P(n - 1).Y = RealToScreenY(CubeEnt.Vertex(n).y)
                        Next n
                        ' Only three corners are stored, so copying the first into P(3) closes the
                        ' outline through them.
                        P(3) = P(0)
                        BufferGraphicTemp.DrawLines(MyPen, P)

                    ' The note is outlined with the four corners RettangoloTesto puts in
                    ' VertT(1)..VertT(4), closed by repeating the first and drawn with the thin
                    ' gray pen.
                    Case 10
                        ' BLOCKNOTES
                        RettangoloTesto(CubeEnt, VertT)
                        ReDim P(4)
                        For n = 1 To 4
                            P(n - 1).X = RealToScreenX(VertT(n).x)
                            P(n - 1).Y = RealToScreenY(VertT(n).y)
                        Next n
                        P(4) = P(0)
                        BufferGraphicTemp.DrawLines(myPen2, P)

                    Case 12

                        ' SELLA
                        For n = 1 To 6 Step 2

                            ' Draws separate segments for the vertex pairs (1,2), (3,4) and (5,6).
                            BufferGraphicTemp.DrawLine(MyPen, RealToScreenX(CubeEnt.Vertex(n).x), RealToScreenY(CubeEnt.Vertex(n).y), RealToScreenX(CubeEnt.Vertex(n + 1).x), RealToScreenY(CubeEnt.Vertex(n + 1).y))

                        Next n

                End Select

            Catch ex As Exception

                ' Any exception while reading or drawing the entity is shown in an error box built
                ' from ex.Message and loaded messages 475 and 458, instead of being raised to the
                ' caller.
                MessageBox.Show(ex.Message + ControlChars.NewLine + MsgLoader.GetMsg(475), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

        ' Reached on every path, since the Try above catches all exceptions.
        MyPen.Dispose()
        myPen2.Dispose()

    End Sub

#End Region

End Class
