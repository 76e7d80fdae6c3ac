Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Imports CubeDoc

Partial Public Class Graf3D


    ''' <summary>
    ''' Draws the symbol of point idxp into BufferGraphic with Penna, centred at PosPtoX, PosPtoY,
    ''' PosPtoZ. The stored point supplies only Simbolo, DimSimb, RotSimb and, above 100, VertSimb;
    ''' the position comes from the three parameters.
    ''' </summary>
    Public Sub DisegnaSimboloPuntoTopo3D(ByVal idxp As Integer, ByVal PosPtoX As Double, ByVal PosPtoY As Double, ByVal PosPtoZ As Double, ByVal Penna As Pen, ByVal BufferGraphic As Graphics)
        ' Par holds the active document only for this call. It is a local, so every call looks the
        ' document up again through var_global.
        Dim Par As CubeDoc.CubeDocument
        ' maxvert is assigned and read only in the Case Else branch. There it holds the upper
        ' bound of VertSimb and limits the pairing loop.
        Dim maxvert As Integer
        ' k is shared by every branch. It is the vertex index of the 101-point circle loops, the
        ' pair index of the DrawLine loops, and the custom-vertex index of the Case Else loop.
        ' Each branch sets it before use, so no value carries over between branches.
        Dim k As Integer
        ' PtTopoTemp is the one point whose symbol settings drive every branch. Simbolo is read
        ' once by the Select, and each branch then reads DimSimb and RotSimb from it for every
        ' vertex it builds.
        Dim PtTopoTemp As CubeDoc.CubePuntoTopo
        ' PtTopo is the point collection of the active document. It is used here only to resolve
        ' idxp through PointByIndex.
        Dim PtTopo As CubeDoc.CubePuntiTopo
        ' Symbol data always comes from the active document, so idxp must be an index into that
        ' document's points.
        Par = var_global.getActiveDocument
        Par.GetLayers()
        ' The collection comes from the same Par object whose layers were requested just above.
        ' The index lookup therefore resolves against the active document's point list.
        PtTopo = Par.GetPuntiTopo
        ' This sets the width on the caller's pen, so every symbol is drawn 1 wide whatever the
        ' caller chose. The pen keeps this width after the call returns.
        Penna.Width = 1.0F
        ' Only this lookup depends on idxp. From here on the method works with the returned object
        ' and the three position parameters.
        PtTopoTemp = PtTopo.PointByIndex(idxp)
        'Attribuisce alle variabili locali temporanee le coordinate del punto attuale
        'modificate in accordo con le coordinate del punto origine

        Select Case PtTopoTemp.Simbolo
            ' Draws a cross of two arms, each DimSimb long, through the point: one along RotSimb
            ' and one at right angles to it.
            Case 1
                ' Visual Basic array bounds are upper bounds, so pts(3) has four elements, 0 to 3,
                ' one per arm end. Each starts as (0, 0), and all four are filled before anything
                ' is drawn.
                Dim pts(3) As System.Drawing.Point

                ' Offsets are (DimSimb/2·sin RotSimb, DimSimb/2·cos RotSimb). RotSimb is in
                ' radians: 0 points the arm along +Y, and growing values turn it toward +X. With
                ' DimSimb 2 and RotSimb π/2, this arm runs from (X−1, Y) to (X+1, Y) and the next
                ' pair runs from (X, Y+1) to (X, Y−1). Each world point is taken relative to
                ' OrigVista3D before projection, and every vertex keeps PosPtoZ, so the symbol
                ' lies flat at the point's elevation.
                pts(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                ' The screen Y of the same vertex repeats the whole world-point expression, passed
                ' through From3Dto2DY and RealToScreenY3D. The X and Y lines of a vertex must
                ' carry identical offsets, or the vertex is split between two different world
                ' points.
                pts(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The plus sign puts pts(1) opposite pts(0) across the point. With DimSimb 2 and
                ' RotSimb 0, sin is 0 and cos is 1, so pts(0) is at (X, Y−1) and pts(1) at (X,
                ' Y+1). That is one arm 2 long along +Y.
                pts(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                ' Screen Y of pts(1), built from the same offsets as the X line above.
                pts(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' Adding π/2 turns the second arm by a right angle, since sin(θ+π/2) = cos θ and
                ' cos(θ+π/2) = −sin θ. With DimSimb 2 and RotSimb 0 this puts pts(2) at (X−1, Y).
                pts(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                ' Screen Y of pts(2). The angle here must also carry the + π/2, or the two arms
                ' collapse onto one line.
                pts(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' pts(3) is the far end of the perpendicular arm. With DimSimb 2 and RotSimb 0 it
                ' lies at (X+1, Y), so the two arms form a plus sign.
                pts(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                ' With RotSimb π/4 and DimSimb 2, the perpendicular arm runs from about (X−0.71,
                ' Y+0.71) to (X+0.71, Y−0.71). It stays at right angles to the first arm, which
                ' runs from (X−0.71, Y−0.71) to (X+0.71, Y+0.71).
                pts(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' Step 2 pairs the points as (0,1) and (2,3), giving two separate arms rather than
                ' one path through all four points.
                For k = 0 To 3 Step 2
                    ' Each pass draws one separate segment. pts(k + 1) reaches at most pts(3),
                    ' which stays inside the four-element array.
                    BufferGraphic.DrawLine(Penna, pts(k), pts(k + 1))
                Next
            ' Draws a circle of diameter DimSimb as a 101-point polygon.
            Case 2
                ' An upper bound of 100 gives 101 points: 100 steps of π/50 around the full turn,
                ' plus the repeated start point.
                Dim pts(100) As System.Drawing.Point

                ' k runs from 0 to 100 in steps of π/50, so the last point repeats the first at
                ' 2π. For example, k = 25 lands at (X + DimSimb/2, Y). RotSimb is not used because
                ' a circle does not show it.
                For k = 0 To 100
                    ' Math.PI is a Double, so π/50 × k is computed in Double even though 50.0F is
                    ' a Single literal. At k = 50 the angle is π, where sin is 0 and cos is −1.
                    ' That vertex lands at (X, Y − DimSimb/2), opposite the k = 0 vertex at (X, Y
                    ' + DimSimb/2).
                    pts(k).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 50.0F * k)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 50.0F * k)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                    ' The Y projection repeats the same angle and radius. A change to the radius
                    ' must be made in both lines and in the size test below.
                    pts(k).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 50.0F * k)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 50.0F * k)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                Next
                ' The circle is skipped when DimSimb/2 times FattScreen3D is 0.1 or less, or
                ' 100000 or more. With DimSimb 0.002 and FattScreen3D 50 the product is 0.05 and
                ' nothing is drawn. The 101 vertices are still computed. Only the circle cases
                ' carry this test; lines and polylines are always drawn.
                If PtTopoTemp.DimSimb / 2.0F * FattScreen3D > 0.1F And PtTopoTemp.DimSimb / 2.0F * FattScreen3D < 100000.0F Then BufferGraphic.DrawPolygon(Penna, pts)
            ' Draws a triangle whose three corners lie DimSimb/2 from the point, 120° apart, with
            ' the first corner in the RotSimb direction.
            Case 3
                ' Four points hold the three corners plus the first corner again.
                Dim pts(3) As System.Drawing.Point
                ' First corner: with DimSimb 2 and RotSimb 0 it lies at (X, Y+1), one half-size
                ' straight along the RotSimb direction.
                pts(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                ' With RotSimb π the first corner flips to (X, Y−1) for DimSimb 2, so the whole
                ' triangle points the other way.
                pts(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The second corner is turned 2π/3 (120°) from the first. With DimSimb 2 and
                ' RotSimb 0, sin is about 0.866 and cos is −0.5, so the corner sits at (X+0.866,
                ' Y−0.5).
                pts(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The third corner is at 4π/3. With the same values it lies at (X−0.866, Y−0.5).
                ' The base between the last two corners is about 1.732 long, which is √3 ×
                ' DimSimb/2, the length of every side.
                pts(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' DrawLines does not close a figure, so the first vertex is recomputed here to
                ' close the triangle.
                pts(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                ' This Y line repeats the first corner's expression, so pts(3) ends up identical
                ' to pts(0).
                pts(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' Four points with the last equal to the first give three segments, which form a
                ' closed triangle.
                BufferGraphic.DrawLines(Penna, pts)

            ' Draws a square of side DimSimb whose sides run along and across the RotSimb
            ' direction.
            Case 4
                ' Five points: four corners and a copy of the first, because DrawLines only joins
                ' consecutive points.
                Dim pts(4) As System.Drawing.Point

                ' "^" binds tighter than "/", so CSng(1 / 2 ^ 0.5) is 1/√2 ≈ 0.7071 and the
                ' corners lie DimSimb/√2 from the centre, which gives a side of exactly DimSimb.
                ' With DimSimb 2 and RotSimb 0 the corners are (−1,−1), (−1,+1), (+1,+1) and
                ' (+1,−1) around the point. The leading minus sign only moves the start corner by
                ' 180°, which a square does not show.
                pts(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                ' In Visual Basic "^" always returns a Double. So 2.0 ^ 0.5 here and 2 ^ 0.5 on
                ' the other lines give the same factor after CSng.
                pts(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2.0 ^ 0.5) * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2.0 ^ 0.5) * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' Corners step by π/2 around the point, at π/4, 3π/4, 5π/4 and 7π/4 from RotSimb.
                ' With DimSimb 2 and RotSimb 0 this corner is at (X−1, Y+1).
                pts(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' This corner is opposite pts(0) across the point. With the same values it lies at
                ' (X+1, Y+1).
                pts(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The last corner is at (X+1, Y−1) for DimSimb 2 and RotSimb 0. Consecutive
                ' corners differ in one coordinate only, so with RotSimb 0 every side runs along X
                ' or Y.
                pts(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' pts(4) copies the first corner so that DrawLines closes the square.
                pts(4) = pts(0)
                ' Five points give four segments, which close the square.
                BufferGraphic.DrawLines(Penna, pts)
            ' Draws the Case 2 circle plus the Case 1 cross. The arms have half-length DimSimb/2,
            ' equal to the radius, so their ends touch the circle.
            Case 5
                ' This array belongs only to this Case block, so it does not clash with the pts
                ' arrays declared in the other branches.
                Dim pts(100) As System.Drawing.Point

                ' The same 101-point circle of radius DimSimb/2 as in Case 2, built with the same
                ' π/50 step.
                For k = 0 To 100
                    pts(k).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 50.0F * k)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 50.0F * k)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                    pts(k).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 50.0F * k)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 50.0F * k)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                Next
                ' The size test covers the circle only. The cross below is drawn either way, so
                ' when the circle is skipped the symbol shows as a bare cross.
                If PtTopoTemp.DimSimb / 2.0F * FattScreen3D > 0.1F And PtTopoTemp.DimSimb / 2.0F * FattScreen3D < 100000.0F Then BufferGraphic.DrawPolygon(Penna, pts)

                ' pts1 holds the two arm pairs in the same order as Case 1: (0,1) along RotSimb
                ' and (2,3) across it.
                Dim pts1(3) As System.Drawing.Point

                ' This arm end points against the RotSimb direction. With DimSimb 2 and RotSimb 0
                ' it sits at (X, Y−1), the same place as the circle's k = 50 vertex.
                pts1(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts1(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                ' With DimSimb 2 and RotSimb 0 this end is at (X, Y+1), the circle's k = 0 vertex.
                pts1(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts1(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' With the same values this end is at (X+1, Y), the same place as the circle's k =
                ' 25 vertex.
                pts1(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The arms are drawn after the circle, so in the buffer they lie on top of it.
                For k = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, pts1(k), pts1(k + 1))
                Next
            ' Draws the Case 4 square plus the Case 1 cross. The square's sides lie DimSimb/2 from
            ' the centre across the RotSimb and RotSimb+π/2 directions, so the arm ends meet the
            ' midpoints of the sides.
            Case 6
                ' The square array follows the Case 4 layout: four corners plus a closing copy.
                Dim pts(4) As System.Drawing.Point

                ' With DimSimb 2 and RotSimb 0 the corners come out as in Case 4, at (X±1, Y±1),
                ' so each side is 2 long.
                pts(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2.0 ^ 0.5) * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2.0 ^ 0.5) * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The closing copy is taken only after all four corners are set, because pts(0)
                ' must already hold its final value.
                pts(4) = pts(0)
                ' The square is drawn before the cross is built. The order only decides which
                ' lines lie on top.
                BufferGraphic.DrawLines(Penna, pts)
                ' pts1 is a separate array, so filling it does not touch the square's points.
                Dim pts1(3) As System.Drawing.Point

                ' With DimSimb 2 and RotSimb 0 this end is at (X, Y−1), the midpoint of the side
                ' from (X−1, Y−1) to (X+1, Y−1).
                pts1(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts1(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' With the same values this end is at (X−1, Y), the midpoint of the left side.
                pts1(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' This end is at (X+1, Y), the midpoint of the right side.
                pts1(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The two arms are drawn as separate segments from the pairs of pts1.
                For k = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, pts1(k), pts1(k + 1))
                Next
            ' Draws the Case 3 triangle plus the Case 1 cross. Both reach DimSimb/2 along RotSimb,
            ' so the +RotSimb arm ends on the triangle's first corner.
            Case 7
                ' Triangle corners: four points, with the last closing the figure as in Case 3.
                Dim pts(3) As System.Drawing.Point
                ' Arm ends for the cross, laid out as in Case 1.
                Dim pts1(3) As System.Drawing.Point
                ' This first corner is the same world point as pts1(1) below. Both are the
                ' position plus DimSimb/2 in the RotSimb direction.
                pts(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' Second corner at RotSimb + 2π/3. With DimSimb 2 and RotSimb 0 it lies at
                ' (X+0.866, Y−0.5).
                pts(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The triangle is drawn first. Each side is √3 × DimSimb/2, about 1.73 for DimSimb
                ' 2.
                BufferGraphic.DrawLines(Penna, pts)

                ' This arm end points away from the first corner. With DimSimb 2 and RotSimb 0 it
                ' is at (X, Y−1), below the triangle's base at Y−0.5, so the arm crosses the base
                ' and sticks out by 0.5.
                pts1(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' Same world point as the triangle's first corner, so this arm end and that corner
                ' coincide on screen.
                pts1(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The perpendicular arm runs from (X−1, Y) to (X+1, Y) for DimSimb 2 and RotSimb
                ' 0. At that height the triangle is only about ±0.577 wide, so both ends stick out
                ' past its sides.
                pts1(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts1(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The two arms are drawn after the triangle, as separate segments.
                For k = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, pts1(k), pts1(k + 1))
                Next
            ' Draws four segments through the point at RotSimb, +π/4, +π/2 and +3π/4, each DimSimb
            ' long, giving an eight-ray star.
            Case 8
                ' Eight points: four pairs of opposite ends.
                Dim pts(7) As System.Drawing.Point

                ' Pair 0–1 is the RotSimb arm, built as in Case 1.
                pts(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' Pair 2–3 is at RotSimb + π/2. With DimSimb 2 and RotSimb 0 it runs from (X−1, Y)
                ' to (X+1, Y).
                pts(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' Pair 4–5 is at RotSimb + π/4. With DimSimb 2 and RotSimb 0 its ends are at about
                ' (X−0.71, Y−0.71) and (X+0.71, Y+0.71), so each end lies 1 from the point, like
                ' the other pairs.
                pts(4).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(4).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(5).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(5).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' Pair 6–7 is at RotSimb + 3π/4. With the same values its ends are at about
                ' (X−0.71, Y+0.71) and (X+0.71, Y−0.71).
                pts(6).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(6).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(7).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(7).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' Step 2 draws (0,1), (2,3), (4,5) and (6,7), so the points must stay in pairs of
                ' opposite ends.
                For k = 0 To 7 Step 2
                    ' Each pass draws one segment through the point, four in all.
                    BufferGraphic.DrawLine(Penna, pts(k), pts(k + 1))
                Next
            ' Draws the Case 2 circle with the Case 8 star inscribed, so every ray ends on the
            ' circle.
            Case 9
                ' The same outer circle of radius DimSimb/2 as in Case 2.
                Dim pts(100) As System.Drawing.Point

                For k = 0 To 100
                    pts(k).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 50.0F * k)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 50.0F * k)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                    pts(k).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 50.0F * k)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 50.0F * k)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                Next
                ' Only the circle is tested for size. The star below is drawn either way.
                If PtTopoTemp.DimSimb / 2.0F * FattScreen3D > 0.1F And PtTopoTemp.DimSimb / 2.0F * FattScreen3D < 100000.0F Then BufferGraphic.DrawPolygon(Penna, pts)

                ' pts1 holds the eight star ends in the Case 8 order, so the step-2 loop below
                ' pairs opposite ends.
                Dim pts1(7) As System.Drawing.Point

                pts1(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts1(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts1(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts1(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' With DimSimb 2 and RotSimb 0 this end is at about (X−0.71, Y−0.71). Its distance
                ' from the point is 1, the circle's radius, so the diagonal rays also touch the
                ' circle.
                pts1(4).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(4).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts1(5).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(5).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The last pair is at RotSimb + 3π/4. Its ends lie on the circle halfway between
                ' the RotSimb + π/2 ray and the RotSimb + π ray.
                pts1(6).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(6).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts1(7).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(7).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The four star segments are drawn over the circle.
                For k = 0 To 7 Step 2
                    BufferGraphic.DrawLine(Penna, pts1(k), pts1(k + 1))
                Next
            ' All four corners lie DimSimb/2 from the point on two perpendicular diagonals, so the
            ' square they span has side DimSimb/√2 ≈ 0.71·DimSimb. The order 0, 1, 2, 3 crosses
            ' the centre twice. With DimSimb 2 and RotSimb 0 the path goes (−0.71,−0.71) →
            ' (0.71,0.71) → (0.71,−0.71) → (−0.71,0.71) and back. The result is two diagonals
            ' joined by two sides parallel to the RotSimb direction.
            Case 10
                ' Five points: the four ends of two diagonals, plus the closing copy.
                Dim pts(4) As System.Drawing.Point
                ' pts(0) and pts(1) are opposite ends along RotSimb + π/4, so the first segment
                ' passes through the point.
                pts(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 4.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 4.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 4.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 4.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 4.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 4.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 4.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 4.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' pts(2) takes the plus sign and pts(3) the minus sign. That choice decides which
                ' sides join the diagonals. With DimSimb 2 and RotSimb 0, the step pts(1)→pts(2)
                ' runs from (0.71, 0.71) to (0.71, −0.71), parallel to the RotSimb direction.
                pts(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 3.0F * Math.PI / 4.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 3.0F * Math.PI / 4.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 3.0F * Math.PI / 4.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 3.0F * Math.PI / 4.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' pts(3) is the minus end of the second diagonal, at about (X−0.71, Y+0.71) for
                ' the same values, so the step pts(2)→pts(3) crosses the centre.
                pts(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 3.0F * Math.PI / 4.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 3.0F * Math.PI / 4.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 3.0F * Math.PI / 4.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 3.0F * Math.PI / 4.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' pts(4) repeats pts(0) so that the path returns to its start.
                pts(4) = pts(0)
                For k = 0 To 7 Step 2
                    ' Each DrawLines call draws the four segments 0→1→2→3→4.
                    BufferGraphic.DrawLines(Penna, pts)
                Next
            ' Draws a circle of radius DimSimb/4 with a cross of half-length DimSimb/2. The arms
            ' stick out past the circle by a length equal to its radius.
            Case 11
                ' Circle array for a radius of DimSimb/4.
                Dim pts(100) As System.Drawing.Point

                For k = 0 To 100
                    ' The radius here is DimSimb/4. With DimSimb 2, the k = 25 vertex lands at
                    ' (X+0.5, Y).
                    pts(k).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 4.0F * Math.Sin(Math.PI / 50.0F * k)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 4.0F * Math.Cos(Math.PI / 50.0F * k)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                    pts(k).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 4.0F * Math.Sin(Math.PI / 50.0F * k)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 4.0F * Math.Cos(Math.PI / 50.0F * k)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                Next
                ' The size test uses DimSimb/4 to match the smaller radius drawn here.
                If PtTopoTemp.DimSimb / 4.0F * FattScreen3D > 0.1F And PtTopoTemp.DimSimb / 4.0F * FattScreen3D < 100000.0F Then BufferGraphic.DrawPolygon(Penna, pts)

                ' Cross array, laid out as in Case 1.
                Dim pts1(3) As System.Drawing.Point

                ' The arm half-length is DimSimb/2, twice the circle's radius. With DimSimb 2 this
                ' end is at (X, Y−1), while the circle only reaches Y−0.5.
                pts1(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts1(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts1(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts1(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts1(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The arms are drawn whether or not the small circle passed its size test.
                For k = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, pts1(k), pts1(k + 1))
                Next
            ' Draws a square of side DimSimb/2 with a cross of half-length DimSimb/2. The arms run
            ' through the square and reach twice as far from the centre as its sides.
            Case 12
                ' Square array: four corners plus the closing copy.
                Dim pts(4) As System.Drawing.Point
                ' pts30 holds the cross ends, laid out like pts1 in Case 5.
                Dim pts30(3) As System.Drawing.Point

                ' In Visual Basic "/" always divides in floating point, so (1 / 2) is 0.5, not 0.
                ' The half-diagonal is DimSimb × 0.5 × 0.7071. With DimSimb 2 the corners sit at
                ' ±0.5, giving a square of side 1, half the Case 4 square.
                pts(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                ' This Y line writes 2.0 ^ 0.5 where the X line writes 2 ^ 0.5. Both give the same
                ' Double, so the corner is one world point.
                pts(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2.0 ^ 0.5) * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2.0 ^ 0.5) * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' With DimSimb 2 and RotSimb 0 this corner is at (X−0.5, Y+0.5).
                pts(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The closing copy makes DrawLines return to the first corner.
                pts(4) = pts(0)
                ' The small square is drawn before the cross.
                BufferGraphic.DrawLines(Penna, pts)

                ' With DimSimb 2 and RotSimb 0 this arm end is at (X, Y−1), while the square's
                ' side sits at Y−0.5. Each arm therefore sticks out 0.5 beyond the square.
                pts30(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts30(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts30(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts30(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts30(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts30(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts30(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts30(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + Math.PI / 2.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The two arm segments are drawn over the square.
                For k = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, pts30(k), pts30(k + 1))
                Next

            ' Draws two concentric circles of radius DimSimb/2 and DimSimb/4.
            Case 13
                ' One array serves both circles, one after the other.
                Dim pts(100) As System.Drawing.Point

                For k = 0 To 100
                    ' Outer circle, radius DimSimb/2.
                    pts(k).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 50.0F * k)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 50.0F * k)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                    pts(k).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(Math.PI / 50.0F * k)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(Math.PI / 50.0F * k)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                Next
                ' The outer circle must be drawn here, before the next loop overwrites pts.
                If PtTopoTemp.DimSimb / 2.0F * FattScreen3D > 0.1F And PtTopoTemp.DimSimb / 2.0F * FattScreen3D < 100000.0F Then BufferGraphic.DrawPolygon(Penna, pts)
                ' The same array is refilled for the inner circle at radius DimSimb/4. Every slot
                ' is overwritten, so nothing of the outer circle remains.
                For k = 0 To 100
                    ' Inner radius DimSimb/4. With DimSimb 2 the k = 0 vertex lands at (X, Y+0.5).
                    pts(k).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 4.0F * Math.Sin(Math.PI / 50.0F * k)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 4.0F * Math.Cos(Math.PI / 50.0F * k)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                    pts(k).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 4.0F * Math.Sin(Math.PI / 50.0F * k)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 4.0F * Math.Cos(Math.PI / 50.0F * k)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                Next
                ' The inner and outer circles are tested separately. With DimSimb/2·FattScreen3D
                ' at 0.15, the outer circle is drawn and the inner one, at 0.075, is not.
                If PtTopoTemp.DimSimb / 4.0F * FattScreen3D > 0.1F And PtTopoTemp.DimSimb / 4.0F * FattScreen3D < 100000.0F Then BufferGraphic.DrawPolygon(Penna, pts)

            ' Draws two concentric squares with the same orientation, of side DimSimb and
            ' DimSimb/2. The pts array is reused for the inner one.
            Case 14
                ' One array serves both squares, one after the other.
                Dim pts(4) As System.Drawing.Point

                ' Outer corner with the full factor. With DimSimb 2 and RotSimb 0 it is at (X−1,
                ' Y−1).
                pts(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Sin(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * CSng(1 / 2 ^ 0.5) * Math.Cos(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(4) = pts(0)
                ' The outer square must be drawn here, before its corners are overwritten below.
                BufferGraphic.DrawLines(Penna, pts)

                ' Inner corners carry the extra (1/2) factor. With DimSimb 2 and RotSimb 0 this
                ' corner is at (X−0.5, Y−0.5), halfway along the line from the point to the outer
                ' corner.
                pts(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(3.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(5.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Sin(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY - PtTopoTemp.DimSimb * (1 / 2) * CSng(1 / 2 ^ 0.5) * Math.Cos(7.0F * Math.PI / 4.0F + PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' System.Drawing.Point is a structure, so pts(4) kept its own copy of the outer
                ' pts(0). Without resetting it, the inner square would be closed by a line back to
                ' the outer corner.
                pts(4) = pts(0)
                ' Draws the inner square from the refilled array.
                BufferGraphic.DrawLines(Penna, pts)

            ' Draws two concentric triangles with the same orientation, with corners at DimSimb/2
            ' and DimSimb/4 from the point.
            Case 15
                ' Outer triangle: three corners plus the closing repeat.
                Dim pts(3) As System.Drawing.Point
                ' The inner triangle has its own array, so the outer points stay as they were.
                Dim pts04(3) As System.Drawing.Point
                ' With DimSimb 2 and RotSimb 0 the outer first corner is at (X, Y+1).
                pts(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 2.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 2.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' The outer triangle is drawn before the inner one.
                BufferGraphic.DrawLines(Penna, pts)
                ' Inner corners use DimSimb/4. With DimSimb 2 and RotSimb 0 this corner is at (X,
                ' Y+0.5), halfway toward the outer first corner. So the inner triangle has half
                ' the side length, about 0.866.
                pts04(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 4.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 4.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts04(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 4.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 4.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' With the same values the second inner corner is at about (X+0.433, Y−0.25).
                pts04(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 4.0F * Math.Sin(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 4.0F * Math.Cos(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts04(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 4.0F * Math.Sin(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 4.0F * Math.Cos(PtTopoTemp.RotSimb + 2.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts04(2).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 4.0F * Math.Sin(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 4.0F * Math.Cos(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts04(2).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 4.0F * Math.Sin(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 4.0F * Math.Cos(PtTopoTemp.RotSimb + 4.0F * Math.PI / 3.0F)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                pts04(3).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.DimSimb / 4.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 4.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                pts04(3).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.DimSimb / 4.0F * Math.Sin(PtTopoTemp.RotSimb)) - OrigVista3D.x, (PosPtoY + PtTopoTemp.DimSimb / 4.0F * Math.Cos(PtTopoTemp.RotSimb)) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))

                ' pts04(3) repeats pts04(0), which closes the inner triangle.
                BufferGraphic.DrawLines(Penna, pts04)


            ' Only Simbolo 1 to 15 and values above 100 draw anything. A value of 0, 16 to 100 or
            ' a negative value leaves the buffer untouched.
            Case Else

                ' Symbols above 100 carry their own geometry in VertSimb instead of a fixed shape.
                If PtTopoTemp.Simbolo > 100 Then
                    ' Two points are reused for every pair in the loop. Each pass overwrites both
                    ' before it draws.
                    Dim pts(1) As System.Drawing.Point
                    ' VertSimb must be assigned for every Simbolo above 100, because GetUpperBound
                    ' on Nothing throws before anything is drawn.
                    maxvert = PtTopoTemp.VertSimb.GetUpperBound(0)
                    ' Vertices are read as independent pairs (1,2), (3,4) and so on, and each pair
                    ' becomes one segment. Index 0 is never drawn, and the list is not a connected
                    ' polyline. With an upper bound of 5, vertex 5 has no partner and is ignored.
                    ' With an upper bound below 2 the loop does not run.
                    k = 2
                    ' With an upper bound of 4 the loop runs for k = 2 and k = 4, drawing (1,2)
                    ' and (3,4), and stops at k = 6.
                    Do While k <= maxvert
                        ' Custom vertices are in symbol units. Each one is scaled by the full
                        ' DimSimb and then turned by RotSimb as X' = X·cos + Y·sin, Y' = −X·sin +
                        ' Y·cos. This matches the built-in symbols, where the RotSimb direction is
                        ' (sin, cos). With DimSimb 2 and RotSimb π/2, vertex (0, 0.5) lands at
                        ' (PosPtoX + 1, PosPtoY), the same place as the end of the Case 1 arm, and
                        ' vertex (0.5, 0) lands at (PosPtoX, PosPtoY − 1).
                        pts(0).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.VertSimb(k - 1).X * Math.Cos(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb + PtTopoTemp.VertSimb(k - 1).Y * Math.Sin(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb) - OrigVista3D.x, (PosPtoY - PtTopoTemp.VertSimb(k - 1).X * Math.Sin(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb + PtTopoTemp.VertSimb(k - 1).Y * Math.Cos(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                        ' Screen Y of vertex k−1, with the same rotated and scaled offsets as the
                        ' X line above.
                        pts(0).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.VertSimb(k - 1).X * Math.Cos(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb + PtTopoTemp.VertSimb(k - 1).Y * Math.Sin(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb) - OrigVista3D.x, (PosPtoY - PtTopoTemp.VertSimb(k - 1).X * Math.Sin(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb + PtTopoTemp.VertSimb(k - 1).Y * Math.Cos(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                        ' The second end of the pair comes from VertSimb(k). A VertSimb coordinate
                        ' of ±0.5 reaches the same distance as the built-in shapes' DimSimb/2.
                        pts(1).X = RealToScreenX3D(From3Dto2DX((PosPtoX + PtTopoTemp.VertSimb(k).X * Math.Cos(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb + PtTopoTemp.VertSimb(k).Y * Math.Sin(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb) - OrigVista3D.x, (PosPtoY - PtTopoTemp.VertSimb(k).X * Math.Sin(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb + PtTopoTemp.VertSimb(k).Y * Math.Cos(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                        ' Screen Y of vertex k. Its offsets must match the X line, or the segment
                        ' end is split between two world points.
                        pts(1).Y = RealToScreenY3D(From3Dto2DY((PosPtoX + PtTopoTemp.VertSimb(k).X * Math.Cos(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb + PtTopoTemp.VertSimb(k).Y * Math.Sin(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb) - OrigVista3D.x, (PosPtoY - PtTopoTemp.VertSimb(k).X * Math.Sin(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb + PtTopoTemp.VertSimb(k).Y * Math.Cos(PtTopoTemp.RotSimb) * PtTopoTemp.DimSimb) - OrigVista3D.y, PosPtoZ - OrigVista3D.z))
                        ' Each pair is projected and drawn on its own. Consecutive pairs share no
                        ' vertex unless VertSimb repeats it.
                        BufferGraphic.DrawLine(Penna, pts(0), pts(1))
                        ' The step of 2 keeps the pairs apart. A step of 1 would chain consecutive
                        ' vertices into one line.
                        k = k + 2
                    Loop
                End If

        End Select
    End Sub

End Class
