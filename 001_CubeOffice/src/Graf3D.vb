' Draws two orientation widgets for a 3D view from angles fixed at construction: a shaded
' navigation cube with a compass ring and letters, and a three-axis icon. The constructor turns
' the horizontal and vertical angles, given in grads where 400 is a full turn, into sines and
' cosines. Both drawing methods map every 3D point through From3Dto2DX and From3Dto2DY.
' DisegnaCubo3D rebuilds its geometry on each call, sorts faces far to near, paints them into an
' off-screen bitmap and then copies that bitmap into the caller's buffer. DisegnaIconaAssi3D draws
' straight into the caller's buffer, and neither method disposes the Graphics it receives.
Imports System.Math
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D

Partial Public Class Graf3D

    ''' <summary>
    ''' View origin, copied from the first three constructor arguments.
    ''' </summary>
    Private OrigVista3D As CubeDoc.Types.co3d
    ''' <summary>
    ''' Sine and cosine of the horizontal angle (s1, c1) and of the vertical angle (s2, c2),
    ''' computed once in the constructor; DisegnaCubo3D reads them to place the viewer for its depth
    ''' sort.
    ''' </summary>
    Private s1 As Double
    Private s2 As Double
    Private c1 As Double
    Private c2 As Double
    Private DistPtoVis As Double
    Private FattScreen3D As Double
    ''' <summary>
    ''' Window extents as Int16. FinX3D sets the horizontal placement of the cube bitmap, and FinY3D
    ''' is the base from which projected Y values are subtracted, so a larger projected Y lands
    ''' higher on screen.
    ''' </summary>
    Private FinX3D As Int16
    Private FinY3D As Int16
    Private MinX3D As Double
    Private MinY3D As Double
    ''' <summary>
    ''' Raw vertical angle in grads. DisegnaCubo3D compares it with 100, a right angle, to decide
    ''' whether the compass ring is drawn under the cube or over it.
    ''' </summary>
    Private AngVert As Int16
    ''' <summary>
    ''' Viewer position at distance DistPtoVis, set in the constructor; DisegnaCubo3D builds a local
    ''' copy with the same formula.
    ''' </summary>
    Private v_point As CubeDoc.Types.co3d


    ''' <summary>
    ''' Angles are multiplied by PI / 200 to turn grads into radians, so AngOrizP = 100 gives s1 = 1
    ''' and c1 = 0. Every argument is stored as given, with no range checks.
    ''' </summary>
    Public Sub New(ByVal Orig3DX As Double, ByVal Orig3DY As Double, ByVal Orig3DZ As Double, ByVal AngOrizP As Int16, _
                   ByVal AngVertP As Int16, ByVal DistOssP As Double, ByVal FtSc3D As Double, _
                   ByVal WinX As Int16, ByVal WinY As Int16, ByVal MinX As Double, _
                   ByVal MinY As Double)

        s1 = Sin(AngOrizP * PI / 200) : c1 = Cos(AngOrizP * PI / 200)
        s2 = Sin(AngVertP * PI / 200) : c2 = Cos(AngVertP * PI / 200)
        OrigVista3D.x = Orig3DX : OrigVista3D.y = Orig3DY : OrigVista3D.z = Orig3DZ
        DistPtoVis = DistOssP : FattScreen3D = FtSc3D
        FinX3D = WinX : FinY3D = WinY : MinX3D = MinX : MinY3D = MinY
        AngVert = AngVertP
        ' The horizontal angle swings the viewer around Z, starting on -Y at angle 0, while z uses
        ' only the vertical cosine. With DistOssP = 1000 and both angles 0 the viewer is at (0,
        ' -1000, 1000); at AngVertP = 100, z drops to about 0.
        v_point.x = DistPtoVis * s1
        v_point.y = -DistPtoVis * c1
        v_point.z = DistPtoVis * c2

    End Sub

    ''' <summary>
    ''' All geometry is rebuilt on every call, so calls do not depend on each other; only the angle
    ''' values from the constructor carry over. Index 0 of every array stays unused because faces,
    ''' vertices and strokes are numbered from 1.
    ''' </summary>
    Public Sub DisegnaCubo3D(ByVal BufferGraphic As Drawing.Graphics)

        ' P(1)-P(8) are cube corners at ±45. P(9)-P(12) form a wider square ring at ±63 on the
        ' bottom plane z = -45. P(13)-P(16) anchor the four compass letters on that same plane.
        Dim P(16) As CubeDoc.Types.co3d

        Dim v_point As CubeDoc.Types.co3d
        Dim i, j As Int16
        ' Ten drawable items: six cube faces and four letter entries. Each letter entry has four
        ' identical corners, so its fill has no area and only its strokes show. TempD holds each
        ' item's sort key.
        Dim FacciaCubo(10) As FacciaCubo
        Dim TempD(10) As Double
        Dim VectTxt(10) As VectTxt
        Dim diffx, diffy, diffz As Double
        Dim jj As Int16
        ' Four corners plus a copy of the first make a closed five-point ring. The letter loop
        ' reuses only the first two slots.
        Dim v_screen(4) As Drawing.PointF
        'DEFINIZIONE PENNE
        Dim Pen3DTxt As Drawing.Pen = New Drawing.Pen(System.Drawing.Color.Gray)
        Dim Pen3Dfaccia As Drawing.Pen = New Drawing.Pen(Color.FromArgb(255, 25, 25, 25))
        Dim BrushPoly As Drawing.SolidBrush = New Drawing.SolidBrush(System.Drawing.Color.Green)
        ' Everything is drawn into this 176 x 176 antialiased bitmap first and copied to the
        ' caller's buffer once, at the end.
        Dim TestBmp As New Bitmap(176, 176)
        Dim tmpImageGraphic As Drawing.Graphics = Drawing.Graphics.FromImage(TestBmp)
        tmpImageGraphic.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        tmpImageGraphic.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        tmpImageGraphic.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality




        ' x and yy shift projected points into the bitmap. Screen Y = FinY3D - projY - (FinY3D -
        ' 63) = 63 - projY, so FinY3D cancels out and both axes end up offset by 63 pixels.
        Dim x, yy As Int16
        x = 63
        yy = CShort(FinY3D - 63.0F)
        'DEFINO I VERTICI DEL CUBO
        P(1).x = -10 * 4.5
        P(1).y = -10 * 4.5
        P(1).z = -10 * 4.5
        P(2).x = 10 * 4.5
        P(2).y = -10 * 4.5
        P(2).z = -10 * 4.5
        P(3).x = 10 * 4.5
        P(3).y = 10 * 4.5
        P(3).z = -10 * 4.5
        P(4).x = -10 * 4.5
        P(4).y = 10 * 4.5
        P(4).z = -10 * 4.5
        P(5).x = -10 * 4.5
        P(5).y = -10 * 4.5
        P(5).z = 10 * 4.5
        P(6).x = 10 * 4.5
        P(6).y = -10 * 4.5
        P(6).z = 10 * 4.5
        P(7).x = 10 * 4.5
        P(7).y = 10 * 4.5
        P(7).z = 10 * 4.5
        P(8).x = -10 * 4.5
        P(8).y = 10 * 4.5
        P(8).z = 10 * 4.5
        ' Ring corners at ±63 stay on the z = -45 plane, so the ring frames the cube's bottom face
        ' 18 units outside its edges.
        P(9).x = -62.999998927116394
        P(9).y = -62.999998927116394
        P(9).z = -10 * 4.5
        P(10).x = 62.999998927116394
        P(10).y = -62.999998927116394
        P(10).z = -10 * 4.5
        P(11).x = 62.999998927116394
        P(11).y = 62.999998927116394
        P(11).z = -10 * 4.5
        P(12).x = -62.999998927116394
        P(12).y = 62.999998927116394
        P(12).z = -10 * 4.5

        ' Letter anchors sit 72.45 from the center along +Y, +X, -Y and -X, beyond the ring, which
        ' ends at 63.
        P(13).x = 0
        P(13).y = 72.44999726414683
        P(13).z = -10 * 4.5

        P(14).x = 72.44999726414683
        P(14).y = 0
        P(14).z = -10 * 4.5

        P(15).x = 0
        P(15).y = -72.44999726414683
        P(15).z = -10 * 4.5

        P(16).x = -72.44999726414683
        P(16).y = 0
        P(16).z = -10 * 4.5


        'DEFINIZIONI DELLE 10 FACCE
        'FACCIA N1=SUD
        FacciaCubo(1).v1 = 1
        FacciaCubo(1).v2 = 2
        FacciaCubo(1).v3 = 6
        FacciaCubo(1).v4 = 5
        FacciaCubo(1).baric.x = 10 * 4.5
        FacciaCubo(1).baric.y = 0 * 4.5
        FacciaCubo(1).baric.z = 10 * 4.5
        FacciaCubo(1).Colore = 16
        FacciaCubo(1).Txt = 1

        'FACCIA N2=EST
        FacciaCubo(2).v1 = 2
        FacciaCubo(2).v2 = 3
        FacciaCubo(2).v3 = 7
        FacciaCubo(2).v4 = 6
        FacciaCubo(2).baric.x = 20 * 4.5
        FacciaCubo(2).baric.y = 10 * 4.5
        FacciaCubo(2).baric.z = 10 * 4.5
        FacciaCubo(2).Colore = 92
        FacciaCubo(2).Txt = 2

        'FACCIA N3=NORD
        FacciaCubo(3).v1 = 3
        FacciaCubo(3).v2 = 7
        FacciaCubo(3).v3 = 8
        FacciaCubo(3).v4 = 4
        FacciaCubo(3).baric.x = 10 * 4.5
        FacciaCubo(3).baric.y = 20 * 4.5
        FacciaCubo(3).baric.z = 10 * 4.5
        FacciaCubo(3).Colore = 10
        FacciaCubo(3).Txt = 3


        'FACCIA N4=OVEST
        FacciaCubo(4).v1 = 1
        FacciaCubo(4).v2 = 4
        FacciaCubo(4).v3 = 8
        FacciaCubo(4).v4 = 5
        FacciaCubo(4).baric.x = 0 * 4.5
        FacciaCubo(4).baric.y = 10 * 4.5
        FacciaCubo(4).baric.z = 10 * 4.5
        FacciaCubo(4).Colore = 98
        FacciaCubo(4).Txt = 4

        'FACCIA N5=BOTTOM
        FacciaCubo(5).v1 = 1
        FacciaCubo(5).v2 = 2
        FacciaCubo(5).v3 = 3
        FacciaCubo(5).v4 = 4
        FacciaCubo(5).baric.x = 10 * 4.5
        FacciaCubo(5).baric.y = 10 * 4.5
        FacciaCubo(5).baric.z = 0 * 4.5
        FacciaCubo(5).Colore = 136
        FacciaCubo(5).Txt = 5

        'FACCIA N6=TOP
        FacciaCubo(6).v1 = 5
        FacciaCubo(6).v2 = 6
        FacciaCubo(6).v3 = 7
        FacciaCubo(6).v4 = 8
        FacciaCubo(6).baric.x = 10 * 4.5
        FacciaCubo(6).baric.y = 10 * 4.5
        FacciaCubo(6).baric.z = 20 * 4.5
        FacciaCubo(6).Colore = 130
        FacciaCubo(6).Txt = 6

        'FACCIA N7 SCRITTA NORD    
        FacciaCubo(7).v1 = 13
        FacciaCubo(7).v2 = 13
        FacciaCubo(7).v3 = 13
        FacciaCubo(7).v4 = 13
        FacciaCubo(7).baric = P(13)
        FacciaCubo(7).Colore = 130
        FacciaCubo(7).Txt = 7

        'FACCIA N8 SCRITTA EST    
        FacciaCubo(8).v1 = 14
        FacciaCubo(8).v2 = 14
        FacciaCubo(8).v3 = 14
        FacciaCubo(8).v4 = 14
        FacciaCubo(8).baric = P(14)
        FacciaCubo(8).Colore = 130
        FacciaCubo(8).Txt = 8

        'FACCIA N9 SCRITTA SUD    
        FacciaCubo(9).v1 = 15
        FacciaCubo(9).v2 = 15
        FacciaCubo(9).v3 = 15
        FacciaCubo(9).v4 = 15
        FacciaCubo(9).baric = P(15)
        FacciaCubo(9).Colore = 130
        FacciaCubo(9).Txt = 9

        'FACCIA N10 SCRITTA WEST    
        FacciaCubo(10).v1 = 16
        FacciaCubo(10).v2 = 16
        FacciaCubo(10).v3 = 16
        FacciaCubo(10).v4 = 16
        FacciaCubo(10).baric = P(16)
        FacciaCubo(10).Colore = 130
        FacciaCubo(10).Txt = 10


        'DEFINISCO I SEGMENTI DELLA SCRITTA -Y Suddivisa in 4 sottosegmenti
        ReDim VectTxt(1).Vertex(8)
        ' Strokes lie in the x-z plane at y = -45: three meet at (0, 0), and a short horizontal at
        ' x from -33.75 to -22.5 sits beside them.
        VectTxt(1).nt = 4
        VectTxt(1).Vertex(1).x = 0 * 4.5
        VectTxt(1).Vertex(1).z = 0 * 4.5
        VectTxt(1).Vertex(1).y = -45
        VectTxt(1).Vertex(2).x = -15
        VectTxt(1).Vertex(2).z = 15
        VectTxt(1).Vertex(2).y = -45
        VectTxt(1).Vertex(3).x = 0 * 4.5
        VectTxt(1).Vertex(3).z = 0 * 4.5
        VectTxt(1).Vertex(3).y = -45
        VectTxt(1).Vertex(4).x = 15
        VectTxt(1).Vertex(4).z = 15
        VectTxt(1).Vertex(4).y = -45
        VectTxt(1).Vertex(5).x = 0 * 4.5
        VectTxt(1).Vertex(5).z = 0 * 4.5
        VectTxt(1).Vertex(5).y = -45
        VectTxt(1).Vertex(6).x = 0 * 4.5
        VectTxt(1).Vertex(6).z = -15
        VectTxt(1).Vertex(6).y = -45

        VectTxt(1).Vertex(7).x = -7.5 * 4.5
        VectTxt(1).Vertex(7).z = 0 * 4.5
        VectTxt(1).Vertex(7).y = -45

        VectTxt(1).Vertex(8).x = -5 * 4.5
        VectTxt(1).Vertex(8).z = 0 * 4.5
        VectTxt(1).Vertex(8).y = -45


        'DEFINISCO I SEGMENTI DELLA SCRITTA +X Suddivisa in 4 sottosegmenti
        ReDim VectTxt(2).Vertex(8)
        ' On the x = 45 plane, in y-z: two crossing diagonals, a horizontal from y -33.75 to
        ' -22.5, and a vertical at y -28.125 crossing it.
        VectTxt(2).nt = 4
        VectTxt(2).Vertex(1).x = 45
        VectTxt(2).Vertex(1).z = 15
        VectTxt(2).Vertex(1).y = 15
        VectTxt(2).Vertex(2).x = 45
        VectTxt(2).Vertex(2).z = -15
        VectTxt(2).Vertex(2).y = -15
        VectTxt(2).Vertex(3).x = 45
        VectTxt(2).Vertex(3).z = 15
        VectTxt(2).Vertex(3).y = -15
        VectTxt(2).Vertex(4).x = 45
        VectTxt(2).Vertex(4).z = -15
        VectTxt(2).Vertex(4).y = 15
        VectTxt(2).Vertex(5).x = 45
        VectTxt(2).Vertex(5).z = 0 * 4.5
        VectTxt(2).Vertex(5).y = -7.5 * 4.5
        VectTxt(2).Vertex(6).x = 45
        VectTxt(2).Vertex(6).z = 0 * 4.5
        VectTxt(2).Vertex(6).y = -5 * 4.5
        VectTxt(2).Vertex(7).x = 45
        VectTxt(2).Vertex(7).z = 1.25 * 4.5
        VectTxt(2).Vertex(7).y = -6.25 * 4.5
        VectTxt(2).Vertex(8).x = 45
        VectTxt(2).Vertex(8).z = -1.25 * 4.5
        VectTxt(2).Vertex(8).y = -6.25 * 4.5

        'DEFINISCO I SEGMENTI DELLA SCRITTA +Y Suddivisa in 5 sottosegmenti
        ReDim VectTxt(3).Vertex(10)
        ' Same three-stroke shape as entry 1 but mirrored in x on the y = 45 plane, plus a
        ' crossing pair at x = 28.125 taking the count to five.
        VectTxt(3).nt = 5
        VectTxt(3).Vertex(1).x = 0 * 4.5
        VectTxt(3).Vertex(1).z = 0 * 4.5
        VectTxt(3).Vertex(1).y = 45
        VectTxt(3).Vertex(2).x = 15
        VectTxt(3).Vertex(2).z = 15
        VectTxt(3).Vertex(2).y = 45
        VectTxt(3).Vertex(3).x = 0 * 4.5
        VectTxt(3).Vertex(3).z = 0 * 4.5
        VectTxt(3).Vertex(3).y = 45
        VectTxt(3).Vertex(4).x = -15
        VectTxt(3).Vertex(4).z = 15
        VectTxt(3).Vertex(4).y = 45
        VectTxt(3).Vertex(5).x = 0 * 4.5
        VectTxt(3).Vertex(5).z = 0 * 4.5
        VectTxt(3).Vertex(5).y = 45
        VectTxt(3).Vertex(6).x = 0 * 4.5
        VectTxt(3).Vertex(6).z = -15
        VectTxt(3).Vertex(6).y = 45

        VectTxt(3).Vertex(7).x = 7.5 * 4.5
        VectTxt(3).Vertex(7).z = 0 * 4.5
        VectTxt(3).Vertex(7).y = 45

        VectTxt(3).Vertex(8).x = 5 * 4.5
        VectTxt(3).Vertex(8).z = 0 * 4.5
        VectTxt(3).Vertex(8).y = 45

        'CENTRO
        VectTxt(3).Vertex(9).x = 6.25 * 4.5
        VectTxt(3).Vertex(9).z = 1.25 * 4.5
        VectTxt(3).Vertex(9).y = 45

        VectTxt(3).Vertex(10).x = 6.25 * 4.5
        VectTxt(3).Vertex(10).z = -1.25 * 4.5
        VectTxt(3).Vertex(10).y = 45


        'DEFINISCO I SEGMENTI DELLA SCRITTA -X Suddivisa in 3 sottosegmenti
        ReDim VectTxt(4).Vertex(8)
        ' nt = 3 draws only the crossing diagonals and one horizontal. Slots 7 and 8 keep their
        ' default zero values and are never read.
        VectTxt(4).nt = 3
        VectTxt(4).Vertex(1).x = -45
        VectTxt(4).Vertex(1).z = 15
        VectTxt(4).Vertex(1).y = 15
        VectTxt(4).Vertex(2).x = -45
        VectTxt(4).Vertex(2).z = -15
        VectTxt(4).Vertex(2).y = -15
        VectTxt(4).Vertex(3).x = -45
        VectTxt(4).Vertex(3).z = 15
        VectTxt(4).Vertex(3).y = -15
        VectTxt(4).Vertex(4).x = -45
        VectTxt(4).Vertex(4).z = -15
        VectTxt(4).Vertex(4).y = 15
        VectTxt(4).Vertex(5).x = -45
        VectTxt(4).Vertex(5).z = 0 * 4.5
        VectTxt(4).Vertex(5).y = 7.5 * 4.5
        VectTxt(4).Vertex(6).x = -45
        VectTxt(4).Vertex(6).z = 0 * 4.5
        VectTxt(4).Vertex(6).y = 5 * 4.5


        'DEFINISCO I SEGMENTI DELLA SCRITTA -Z Suddivisa in 4 sottosegmenti
        ReDim VectTxt(5).Vertex(8)
        ' On the z = -45 plane, in x-y: three strokes forming a zigzag across the ±15 square, then
        ' a horizontal from x -33.75 to -22.5.
        VectTxt(5).nt = 4
        VectTxt(5).Vertex(1).z = -45
        VectTxt(5).Vertex(1).x = 15
        VectTxt(5).Vertex(1).y = -15
        VectTxt(5).Vertex(2).z = -45
        VectTxt(5).Vertex(2).x = -15
        VectTxt(5).Vertex(2).y = 15
        VectTxt(5).Vertex(3).z = -45
        VectTxt(5).Vertex(3).x = 15
        VectTxt(5).Vertex(3).y = -15
        VectTxt(5).Vertex(4).z = -45
        VectTxt(5).Vertex(4).x = -15
        VectTxt(5).Vertex(4).y = -15
        VectTxt(5).Vertex(5).z = -45
        VectTxt(5).Vertex(5).x = -15
        VectTxt(5).Vertex(5).y = 15
        VectTxt(5).Vertex(6).z = -45
        VectTxt(5).Vertex(6).x = 15
        VectTxt(5).Vertex(6).y = 15
        VectTxt(5).Vertex(7).z = -45
        VectTxt(5).Vertex(7).x = -7.5 * 4.5
        VectTxt(5).Vertex(7).y = 0 * 4.5
        VectTxt(5).Vertex(8).z = -45
        VectTxt(5).Vertex(8).x = -5 * 4.5
        VectTxt(5).Vertex(8).y = 0 * 4.5


        'DEFINISCO I SEGMENTI DELLA SCRITTA +Z Suddivisa in 5 sottosegmenti
        ReDim VectTxt(6).Vertex(10)
        ' On the z = 45 plane: a three-stroke zigzag, a horizontal from x -33.75 to -22.5, and a
        ' vertical crossing it at x -28.125, for five strokes.
        VectTxt(6).nt = 5
        VectTxt(6).Vertex(1).z = 45
        VectTxt(6).Vertex(1).x = 15
        VectTxt(6).Vertex(1).y = 15
        VectTxt(6).Vertex(2).z = 45
        VectTxt(6).Vertex(2).x = -15
        VectTxt(6).Vertex(2).y = -15
        VectTxt(6).Vertex(3).z = 45
        VectTxt(6).Vertex(3).x = 15
        VectTxt(6).Vertex(3).y = 15
        VectTxt(6).Vertex(4).z = 45
        VectTxt(6).Vertex(4).x = -15
        VectTxt(6).Vertex(4).y = 15
        VectTxt(6).Vertex(5).z = 45
        VectTxt(6).Vertex(5).x = -15
        VectTxt(6).Vertex(5).y = -15
        VectTxt(6).Vertex(6).z = 45
        VectTxt(6).Vertex(6).x = 15
        VectTxt(6).Vertex(6).y = -15
        VectTxt(6).Vertex(7).z = 45
        VectTxt(6).Vertex(7).x = -7.5 * 4.5
        VectTxt(6).Vertex(7).y = 0 * 4.5
        VectTxt(6).Vertex(8).z = 45
        VectTxt(6).Vertex(8).x = -5 * 4.5
        VectTxt(6).Vertex(8).y = 0 * 4.5
        ' CENTRO
        VectTxt(6).Vertex(9).z = 45
        VectTxt(6).Vertex(9).x = -6.25 * 4.5
        VectTxt(6).Vertex(9).y = 1.25 * 4.5
        VectTxt(6).Vertex(10).z = 45
        VectTxt(6).Vertex(10).x = -6.25 * 4.5
        VectTxt(6).Vertex(10).y = -1.25 * 4.5

        'DEFINISCO I SEGMENTI DELLA SCRITTA N Suddivisa in 3 sottosegmenti
        ReDim VectTxt(7).Vertex(6)
        ' Letter strokes lie on z = -45 next to their anchors. Their height is 98.164 - 72.45 =
        ' 25.714, twice the 12.857 half-width used for the side letters.
        VectTxt(7).nt = 3
        VectTxt(7).Vertex(1).z = -45
        VectTxt(7).Vertex(1).x = -2.5 * 4.5
        VectTxt(7).Vertex(1).y = 72.44999726414683
        VectTxt(7).Vertex(2).z = -45
        VectTxt(7).Vertex(2).x = -2.5 * 4.5
        VectTxt(7).Vertex(2).y = 98.16428297843254
        VectTxt(7).Vertex(3).z = -45
        VectTxt(7).Vertex(3).x = -2.5 * 4.5
        VectTxt(7).Vertex(3).y = 98.16428297843254
        VectTxt(7).Vertex(4).z = -45
        VectTxt(7).Vertex(4).x = 2.5 * 4.5
        VectTxt(7).Vertex(4).y = 72.44999726414683
        VectTxt(7).Vertex(5).z = -45
        VectTxt(7).Vertex(5).x = 2.5 * 4.5
        VectTxt(7).Vertex(5).y = 72.44999726414683
        VectTxt(7).Vertex(6).z = -45
        VectTxt(7).Vertex(6).x = 2.5 * 4.5
        VectTxt(7).Vertex(6).y = 98.16428297843254

        'DEFINISCO I SEGMENTI DELLA SCRITTA E Suddivisa in 4 sottosegmenti
        ReDim VectTxt(8).Vertex(8)
        ' Strokes start at the anchor x = 72.45 and reach 22.5 units outward. The middle stroke
        ' stops at 90.45, 4.5 units shorter.
        VectTxt(8).nt = 4
        VectTxt(8).Vertex(1).z = -45
        VectTxt(8).Vertex(1).x = 72.44999726414683
        VectTxt(8).Vertex(1).y = -12.857142857142858
        VectTxt(8).Vertex(2).z = -45
        VectTxt(8).Vertex(2).x = 72.44999726414683
        VectTxt(8).Vertex(2).y = 12.857142857142858
        VectTxt(8).Vertex(3).z = -45
        VectTxt(8).Vertex(3).x = 72.44999726414683
        VectTxt(8).Vertex(3).y = -12.857142857142858
        VectTxt(8).Vertex(4).z = -45
        VectTxt(8).Vertex(4).x = 94.94999726414683
        VectTxt(8).Vertex(4).y = -12.857142857142858
        VectTxt(8).Vertex(5).z = -45
        VectTxt(8).Vertex(5).x = 72.44999726414683
        VectTxt(8).Vertex(5).y = 12.857142857142858
        VectTxt(8).Vertex(6).z = -45
        VectTxt(8).Vertex(6).x = 94.94999726414683
        VectTxt(8).Vertex(6).y = 12.857142857142858
        VectTxt(8).Vertex(7).z = -45
        VectTxt(8).Vertex(7).x = 72.44999726414683
        VectTxt(8).Vertex(7).y = 0 * 4.5
        VectTxt(8).Vertex(8).z = -45
        VectTxt(8).Vertex(8).x = 90.44999726414683
        VectTxt(8).Vertex(8).y = 0 * 4.5


        'DEFINISCO I SEGMENTI DELLA SCRITTA S Suddivisa in 5 sottosegmenti
        ReDim VectTxt(9).Vertex(10)
        ' Ten slots for five strokes, stepping between y = -98.16, -85.31 and -72.45 at x =
        ' ±11.25. Each stroke's end is repeated as the next one's start, because strokes do not
        ' share slots.
        VectTxt(9).nt = 5
        VectTxt(9).Vertex(1).z = -45
        VectTxt(9).Vertex(1).x = -2.5 * 4.5
        VectTxt(9).Vertex(1).y = -98.16428297843254
        VectTxt(9).Vertex(2).z = -45
        VectTxt(9).Vertex(2).x = 2.5 * 4.5
        VectTxt(9).Vertex(2).y = -98.16428297843254
        VectTxt(9).Vertex(3).z = -45
        VectTxt(9).Vertex(3).x = 2.5 * 4.5
        VectTxt(9).Vertex(3).y = -98.16428297843254
        VectTxt(9).Vertex(4).z = -45
        VectTxt(9).Vertex(4).x = 2.5 * 4.5
        VectTxt(9).Vertex(4).y = -85.30714012128969
        VectTxt(9).Vertex(5).z = -45
        VectTxt(9).Vertex(5).x = 2.5 * 4.5
        VectTxt(9).Vertex(5).y = -85.30714012128969
        VectTxt(9).Vertex(6).z = -45
        VectTxt(9).Vertex(6).x = -2.5 * 4.5
        VectTxt(9).Vertex(6).y = -85.30714012128969
        VectTxt(9).Vertex(7).z = -45
        VectTxt(9).Vertex(7).x = -2.5 * 4.5
        VectTxt(9).Vertex(7).y = -85.30714012128969
        VectTxt(9).Vertex(8).z = -45
        VectTxt(9).Vertex(8).x = -2.5 * 4.5
        VectTxt(9).Vertex(8).y = -72.44999726414683
        VectTxt(9).Vertex(9).z = -45
        VectTxt(9).Vertex(9).x = -2.5 * 4.5
        VectTxt(9).Vertex(9).y = -72.44999726414683
        VectTxt(9).Vertex(10).z = -45
        VectTxt(9).Vertex(10).x = 2.5 * 4.5
        VectTxt(9).Vertex(10).y = -72.44999726414683

        'DEFINISCO I SEGMENTI DELLA SCRITTA O Suddivisa in 4 sottosegmenti
        ReDim VectTxt(10).Vertex(8)
        ' Four strokes around the rectangle x -94.95 to -72.45 and y ±12.857, with each corner
        ' stored twice.
        VectTxt(10).nt = 4
        VectTxt(10).Vertex(1).z = -45
        VectTxt(10).Vertex(1).x = -72.44999726414683
        VectTxt(10).Vertex(1).y = -12.857142857142858
        VectTxt(10).Vertex(2).z = -45
        VectTxt(10).Vertex(2).x = -94.94999726414683
        VectTxt(10).Vertex(2).y = -12.857142857142858
        VectTxt(10).Vertex(3).z = -45
        VectTxt(10).Vertex(3).x = -94.94999726414683
        VectTxt(10).Vertex(3).y = -12.857142857142858
        VectTxt(10).Vertex(4).z = -45
        VectTxt(10).Vertex(4).x = -94.94999726414683
        VectTxt(10).Vertex(4).y = 12.857142857142858
        VectTxt(10).Vertex(5).z = -45
        VectTxt(10).Vertex(5).x = -94.94999726414683
        VectTxt(10).Vertex(5).y = 12.857142857142858
        VectTxt(10).Vertex(6).z = -45
        VectTxt(10).Vertex(6).x = -72.44999726414683
        VectTxt(10).Vertex(6).y = 12.857142857142858
        VectTxt(10).Vertex(7).z = -45
        VectTxt(10).Vertex(7).x = -72.44999726414683
        VectTxt(10).Vertex(7).y = 12.857142857142858
        VectTxt(10).Vertex(8).z = -45
        VectTxt(10).Vertex(8).x = -72.44999726414683
        VectTxt(10).Vertex(8).y = -12.857142857142858


        'ORDINAMENTO DELLE FACCE SECONDO DISTANZA      
        v_point.x = DistPtoVis * s1
        v_point.y = -DistPtoVis * c1
        v_point.z = DistPtoVis * c2


        For i = 1 To 10
            diffx = v_point.x - FacciaCubo(i).baric.x
            diffy = v_point.y - FacciaCubo(i).baric.y
            diffz = v_point.z - FacciaCubo(i).baric.z
            ' The distance is negated so that an ascending sort puts the farthest item first,
            ' letting nearer faces paint over farther ones. With DistOssP = 1000 and both angles
            ' 0, face 1's point (45, 0, 45) is about 1383.5 away and face 3's (45, 90, 45) about
            ' 1449.9, so face 3 is painted first.
            TempD(i) = Math.Sqrt(diffx * diffx + diffy * diffy + diffz * diffz) * -1
        Next

        ' Only indices 1 to 10 are sorted, and each FacciaCubo entry moves with its key.
        ' Array.Sort is unstable, so items at equal distance keep no fixed order.
        Array.Sort(TempD, FacciaCubo, 1, 10)


        ' At vertical angles up to 100 grads the ring is drawn before the faces, which then cover
        ' it. Above 100 it is drawn after them at the end and stays on top. Its width-3 pen is
        ' reset to 1 for face outlines.
        If AngVert <= 100 Then
            Pen3DTxt.Width = 3
            v_screen(0).X = From3Dto2DX(P(9).x, P(9).y, P(9).z) + x
            v_screen(0).Y = FinY3D - From3Dto2DY(P(9).x, P(9).y, P(9).z) - yy
            v_screen(1).X = From3Dto2DX(P(10).x, P(10).y, P(10).z) + x
            v_screen(1).Y = FinY3D - From3Dto2DY(P(10).x, P(10).y, P(10).z) - yy
            v_screen(2).X = From3Dto2DX(P(11).x, P(11).y, P(11).z) + x
            v_screen(2).Y = FinY3D - From3Dto2DY(P(11).x, P(11).y, P(11).z) - yy
            v_screen(3).X = From3Dto2DX(P(12).x, P(12).y, P(12).z) + x
            v_screen(3).Y = FinY3D - From3Dto2DY(P(12).x, P(12).y, P(12).z) - yy
            v_screen(4) = v_screen(0)
            tmpImageGraphic.DrawPolygon(Pen3DTxt, v_screen)
        End If
        Pen3DTxt.Width = 1

        ' Items are processed far to near. Each one is filled, outlined in gray, and given its
        ' letter strokes before the next, nearer item paints over it.
        For j = 1 To 10
            v_screen(0).X = From3Dto2DX(P(FacciaCubo(j).v1).x, P(FacciaCubo(j).v1).y, P(FacciaCubo(j).v1).z) + x
            v_screen(0).Y = FinY3D - From3Dto2DY(P(FacciaCubo(j).v1).x, P(FacciaCubo(j).v1).y, P(FacciaCubo(j).v1).z) - yy
            v_screen(1).X = From3Dto2DX(P(FacciaCubo(j).v2).x, P(FacciaCubo(j).v2).y, P(FacciaCubo(j).v2).z) + x
            v_screen(1).Y = FinY3D - From3Dto2DY(P(FacciaCubo(j).v2).x, P(FacciaCubo(j).v2).y, P(FacciaCubo(j).v2).z) - yy
            v_screen(2).X = From3Dto2DX(P(FacciaCubo(j).v3).x, P(FacciaCubo(j).v3).y, P(FacciaCubo(j).v3).z) + x
            v_screen(2).Y = FinY3D - From3Dto2DY(P(FacciaCubo(j).v3).x, P(FacciaCubo(j).v3).y, P(FacciaCubo(j).v3).z) - yy
            v_screen(3).X = From3Dto2DX(P(FacciaCubo(j).v4).x, P(FacciaCubo(j).v4).y, P(FacciaCubo(j).v4).z) + x
            v_screen(3).Y = FinY3D - From3Dto2DY(P(FacciaCubo(j).v4).x, P(FacciaCubo(j).v4).y, P(FacciaCubo(j).v4).z) - yy

            v_screen(4) = v_screen(0)
            ' The fill color is fetched from the shared table on every pass by the face's Colore
            ' index.
            BrushPoly.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(FacciaCubo(j).Colore)
            'definisco il colore delle facce
            tmpImageGraphic.FillPolygon(BrushPoly, v_screen)
            tmpImageGraphic.DrawPolygon(Pen3DTxt, v_screen)
            'DISEGNO DELLE SCRITTE IN 3D            
            'allineamento segmenti

            For jj = 1 To VectTxt(FacciaCubo(j).Txt).nt

                ' Only slots 0 and 1 are overwritten here. Slots 2-4 still hold the face corners,
                ' but DrawLine reads only the two endpoints.
                v_screen(0).X = From3Dto2DX(VectTxt(FacciaCubo(j).Txt).Vertex((jj * 2) - 1).x, VectTxt(FacciaCubo(j).Txt).Vertex((jj * 2) - 1).y, VectTxt(FacciaCubo(j).Txt).Vertex((jj * 2) - 1).z) + x
                v_screen(0).Y = FinY3D - From3Dto2DY(VectTxt(FacciaCubo(j).Txt).Vertex((jj * 2) - 1).x, VectTxt(FacciaCubo(j).Txt).Vertex((jj * 2) - 1).y, VectTxt(FacciaCubo(j).Txt).Vertex((jj * 2) - 1).z) - yy
                v_screen(1).X = From3Dto2DX(VectTxt(FacciaCubo(j).Txt).Vertex(jj * 2).x, VectTxt(FacciaCubo(j).Txt).Vertex(jj * 2).y, VectTxt(FacciaCubo(j).Txt).Vertex(jj * 2).z) + x
                v_screen(1).Y = FinY3D - From3Dto2DY(VectTxt(FacciaCubo(j).Txt).Vertex(jj * 2).x, VectTxt(FacciaCubo(j).Txt).Vertex(jj * 2).y, VectTxt(FacciaCubo(j).Txt).Vertex(jj * 2).z) - yy

                ' The pen color is reset for every stroke from the face's text entry: light for 1,
                ' 4 and 5, dark for 2, 3 and 6, and 2-pixel gray for the compass letters 7-10.
                If FacciaCubo(j).Txt = 1 Or FacciaCubo(j).Txt = 4 Or FacciaCubo(j).Txt = 5 Then
                    Pen3Dfaccia.Color = Color.FromArgb(255, 225, 225, 225)
                    Pen3Dfaccia.Width = 1
                ElseIf FacciaCubo(j).Txt = 2 Or FacciaCubo(j).Txt = 3 Or FacciaCubo(j).Txt = 6 Then
                    Pen3Dfaccia.Color = Color.FromArgb(255, 25, 25, 25)
                    Pen3Dfaccia.Width = 1
                Else
                    Pen3Dfaccia.Color = System.Drawing.Color.Gray
                    Pen3Dfaccia.Width = 2
                End If

                tmpImageGraphic.DrawLine(Pen3Dfaccia, v_screen(0), v_screen(1))
            Next


        Next
        ' This is the other branch of the vertical-angle test, drawing the ring last so it lies
        ' over the cube.
        If AngVert > 100 Then
            Pen3DTxt.Width = 3
            v_screen(0).X = From3Dto2DX(P(9).x, P(9).y, P(9).z) + x
            v_screen(0).Y = FinY3D - From3Dto2DY(P(9).x, P(9).y, P(9).z) - yy
            v_screen(1).X = From3Dto2DX(P(10).x, P(10).y, P(10).z) + x
            v_screen(1).Y = FinY3D - From3Dto2DY(P(10).x, P(10).y, P(10).z) - yy
            v_screen(2).X = From3Dto2DX(P(11).x, P(11).y, P(11).z) + x
            v_screen(2).Y = FinY3D - From3Dto2DY(P(11).x, P(11).y, P(11).z) - yy
            v_screen(3).X = From3Dto2DX(P(12).x, P(12).y, P(12).z) + x
            v_screen(3).Y = FinY3D - From3Dto2DY(P(12).x, P(12).y, P(12).z) - yy
            v_screen(4) = v_screen(0)
            tmpImageGraphic.DrawPolygon(Pen3DTxt, v_screen)
        End If

        ' Pens and brush can go before the copy because DrawImage needs only the bitmap. The
        ' bitmap and its Graphics are disposed after DrawImage has read them.
        Pen3Dfaccia.Dispose()
        Pen3DTxt.Dispose()
        BrushPoly.Dispose()
        ' The bitmap's left edge is at FinX3D - 121 and its top at -5. It therefore reaches FinX3D
        ' + 55 horizontally, and its top five rows fall above the buffer's origin.
        BufferGraphic.DrawImage(TestBmp, FinX3D - 126.0F + 5.0F, -5.0F, 176.0F, 176.0F)
        tmpImageGraphic.Dispose()
        TestBmp.Dispose()
    End Sub


    ''' <summary>
    ''' Each axis is a 2-pixel line from the projected origin to the point 90 units along it: green
    ''' X, red Y, cyan Z. Its label is placed at the tip and raised 8 pixels. Points are shifted 60
    ''' pixels right and measured upward from FinY3D minus 60.
    ''' </summary>
    Public Sub DisegnaIconaAssi3D(ByVal BufferGraphic As Drawing.Graphics)
        'Disegna le icone di riferimento al sistema di rifer

        Dim Pen3DDir As Drawing.Pen = New Drawing.Pen(System.Drawing.Color.Green)
        Dim BrushZero3D As Drawing.SolidBrush = New Drawing.SolidBrush(System.Drawing.Color.Green)
        ' Pen, brush and font are created on each call and disposed at the end. BufferGraphic
        ' belongs to the caller and is left open.
        Dim F As System.Drawing.Font = New Font("Arial", 10)

        Pen3DDir.DashStyle = Drawing2D.DashStyle.Solid
        Pen3DDir.Width = 2
        'DISEGNO X
        Pen3DDir.Color = Drawing.Color.Green

        ' Convert.ToInt32 rounds half to even, so a projected 12.5 lands on pixel 12. The cube
        ' method keeps fractional PointF coordinates instead.
        BufferGraphic.DrawLine(Pen3DDir, Convert.ToInt32(From3Dto2DX(0, 0, 0) + 60), Convert.ToInt32(FinY3D - From3Dto2DY(0, 0, 0) - 60), Convert.ToInt32(From3Dto2DX(20 * 4.5, 0, 0) + 60), Convert.ToInt32(FinY3D - From3Dto2DY(20 * 4.5, 0, 0) - 60))
        BrushZero3D.Color = Drawing.Color.Green

        ' SistCat False selects the X, Y and Z labels; otherwise the same three tips are labeled
        ' E, N and Q.
        If SistCat = False Then
            BufferGraphic.DrawString("X", F, BrushZero3D, Convert.ToInt32(From3Dto2DX(20 * 4.5, 0, 0) + 60), Convert.ToInt32(FinY3D - From3Dto2DY(20 * 4.5, 0, 0) - 60) - 8)
        Else
            BufferGraphic.DrawString("E", F, BrushZero3D, Convert.ToInt32(From3Dto2DX(20 * 4.5, 0, 0) + 60), Convert.ToInt32(FinY3D - From3Dto2DY(20 * 4.5, 0, 0) - 60) - 8)
        End If

        'DISEGNO Y
        Pen3DDir.Color = Drawing.Color.Red

        ' The Y axis repeats the X-axis pattern, with the tip at (0, 90, 0).
        BufferGraphic.DrawLine(Pen3DDir, Convert.ToInt32(From3Dto2DX(0, 0, 0) + 60), Convert.ToInt32(FinY3D - From3Dto2DY(0, 0, 0) - 60), Convert.ToInt32(From3Dto2DX(0, 20 * 4.5, 0) + 60), Convert.ToInt32(FinY3D - From3Dto2DY(0, 20 * 4.5, 0) - 60))
        BrushZero3D.Color = Drawing.Color.Red

        If SistCat = False Then

            BufferGraphic.DrawString("Y", F, BrushZero3D, Convert.ToInt32(From3Dto2DX(0, 20 * 4.5, 0) + 60), Convert.ToInt32(FinY3D - From3Dto2DY(0, 20 * 4.5, 0) - 60) - 8)

        Else
            BufferGraphic.DrawString("N", F, BrushZero3D, Convert.ToInt32(From3Dto2DX(0, 20 * 4.5, 0) + 60), Convert.ToInt32(FinY3D - From3Dto2DY(0, 20 * 4.5, 0) - 60) - 8)

        End If

        'DISEGNO Z
        Pen3DDir.Color = Drawing.Color.Cyan

        ' The Z axis ends at (0, 0, 90), so its screen direction depends entirely on the vertical
        ' angle's effect in the projection.
        BufferGraphic.DrawLine(Pen3DDir, Convert.ToInt32(From3Dto2DX(0, 0, 0) + 60), Convert.ToInt32(FinY3D - From3Dto2DY(0, 0, 0) - 60), Convert.ToInt32(From3Dto2DX(0, 0, 20 * 4.5) + 60), Convert.ToInt32(FinY3D - From3Dto2DY(0, 0, 20 * 4.5) - 60))
        BrushZero3D.Color = Drawing.Color.Cyan
        If SistCat = False Then

            BufferGraphic.DrawString("Z", F, BrushZero3D, Convert.ToInt32(From3Dto2DX(0, 0, 20 * 4.5) + 60), Convert.ToInt32(FinY3D - From3Dto2DY(0, 0, 20 * 4.5) - 60) - 8)
        Else

            BufferGraphic.DrawString("Q", F, BrushZero3D, Convert.ToInt32(From3Dto2DX(0, 0, 20 * 4.5) + 60), Convert.ToInt32(FinY3D - From3Dto2DY(0, 0, 20 * 4.5) - 60) - 8)
        End If

        ' Disposal releases the GDI handles created above; BufferGraphic stays with the caller.
        Pen3DDir.Dispose()
        F.Dispose()
        BrushZero3D.Dispose()
    End Sub

End Class
