' Plane and spatial geometry helpers for the drawing: world-to-screen mapping, clipping of screen
' coordinates to ±16500, line, segment and circle intersections, projections, reflection across an
' axis, a circle through three points, ellipse sampling, a regression line, squaring of polyline
' corners, and searches for unused block numbers. Many routines return their results through ByRef
' arguments and report degenerate input with values such as a (0,0) intersection, radius 0 or
' 1.0E+30 coefficients instead of raising errors. Azimut sets the shared angle convention
' (clockwise from +Y, in [0, 2π)) used by PointOnSegment and ProiectionPointOnLine. intersection
' is reused by Intersection3D and the projections, and PointOnSegment filters the results of
' RealIntersectionLineCircle and ProiectionPointOnSegment.
Imports CubeDoc

Public Class ThpCAD
    ''' <summary>
    ''' Works out as (CoordX - MinX) * FattScreen + 4, so MinX lands 4 pixels in from the left edge;
    ''' e.g. FattScreen 2, MinX 10, CoordX 15 gives 30 - (20 - 4) = 14.
    ''' </summary>
    Public Function RealToScreenX(ByVal CoordX As Double) As Single
        RealToScreenX = (CoordX * FattScreen) - ((MinX * FattScreen) - 4)
    End Function

    ''' <summary>
    ''' Same scaling and 4-pixel margin as RealToScreenX, but subtracted from FinY so that Y grows
    ''' upward in world units and downward on screen.
    ''' </summary>
    Public Function RealToScreenY(ByVal CoordY As Double) As Single
        RealToScreenY = FinY - ((CoordY * FattScreen) - ((MinY * FattScreen) - 4))
    End Function

    ''' <summary>
    ''' Clamps each endpoint coordinate to ±16500 in place, sliding the other coordinate along the
    ''' original line so the segment keeps its direction, and returns False if any coordinate is
    ''' still out of range after both passes.
    ''' </summary>
    Public Function DrawClipLine(ByRef Xpar As Single, ByRef Ypar As Single, ByRef Xfin As Single, ByRef Yfin As Single) As Boolean
        Dim X1L As Single
        Dim Y1L As Single
        Dim M As Double
        Dim MInv As Double
        Dim DimPixelPerSegno As Integer

        ' Original start point is kept because Xpar and Ypar are overwritten below, and every
        ' recomputed coordinate, including those of the end point, is measured from this unclipped
        ' start.
        X1L = Xpar
        Y1L = Ypar
        ' A vertical segment gets slope 1.0E+30 and a horizontal one an inverse slope of 1.0E+30,
        ' so the later products behave like very steep or very flat lines instead of dividing by
        ' zero.
        M = 1.0E+30
        If Xfin - Xpar = 0 Then
            M = 1.0E+30
        Else
            M = (Yfin - Ypar) / (Xfin - Xpar)
        End If
        MInv = 1.0E+30
        If M = 0 Then
            MInv = 1.0E+30
        Else
            MInv = 1 / M
        End If
        DimPixelPerSegno = 16500

        'clip su x
        DimPixelPerSegno = 16500
        Dim SegnoX As Integer
        SegnoX = Math.Sign(Xpar)
        If Math.Abs(Xpar) > 16500 Then
            Xpar = DimPixelPerSegno * SegnoX
            Ypar = (((Xpar - X1L) * M) + Y1L)
        End If
        ' Sign is taken from Ypar after the X clip, so a start point pushed onto X = ±16500 is
        ' then clamped on Y toward the side its new Y lies on.
        SegnoX = Math.Sign(Ypar)

        'clip su y
        DimPixelPerSegno = 16500
        If Math.Abs(Ypar) > 16500 Then
            Ypar = DimPixelPerSegno * SegnoX
            Xpar = (((Ypar - Y1L) * MInv) + X1L)
        End If
        ' End point goes through the same X-then-Y clamping, again measured from the saved start
        ' (X1L, Y1L), not from the clipped start.
        SegnoX = Math.Sign(Xfin)

        'clip su x
        DimPixelPerSegno = 16500
        If Math.Abs(Xfin) > 16500 Then
            Xfin = DimPixelPerSegno * SegnoX
            Yfin = (((Xfin - X1L) * M) + Y1L)
        End If
        SegnoX = Math.Sign(Yfin)

        'clip su y
        DimPixelPerSegno = 16500
        If Math.Abs(Yfin) > 16500 Then
            Yfin = DimPixelPerSegno * SegnoX
            Xfin = (((Yfin - Y1L) * MInv) + X1L)
        End If


        ' A Y clamp can push X back past the limit for steep lines, which is why the check is
        ' repeated on all four values; e.g. start (20000, 0) to end (0, 0) clamps to (16500, 0)
        ' and returns True.
        If Math.Abs(Xpar) > 16500 Or Math.Abs(Ypar) > 16500 Or Math.Abs(Xfin) > 16500 Or Math.Abs(Yfin) > 16500 Then
            DrawClipLine = False
        Else
            DrawClipLine = True
        End If
    End Function

    ''' <summary>
    ''' Intersects the two infinite lines through (p1,p2) and (p3,p4) with the determinant form;
    ''' e.g. (0,0)-(2,2) and (0,2)-(2,0) give det 8 and a crossing at (1,1).
    ''' </summary>
    Public Sub intersection(ByVal xp1 As Double, ByVal yp1 As Double, ByVal xp2 As Double, ByVal yp2 As Double, ByVal xp3 As Double, ByVal yp3 As Double, ByVal xp4 As Double, ByVal yp4 As Double, ByRef Xint As Double, ByRef Yint As Double)
        'dichiarazioni variabili
        Dim det As Double
        det = (yp2 - yp1) * (xp4 - xp3) - (yp4 - yp3) * (xp2 - xp1)
        ' Lines that are parallel, or nearly so within Teta, return (0,0), which callers such as
        ' Intersection3D treat as meaning no crossing.
        If Math.Abs(det) < Teta Then
            Xint = 0
            Yint = 0
            Exit Sub
        End If
        Yint = (((yp2 - yp1) * ((yp3 * xp4) - (yp4 * xp3))) - ((yp4 - yp3) * ((yp1 * xp2) - (yp2 * xp1)))) _
          / det
        Xint = (((xp2 - xp1) * ((yp3 * xp4) - (yp4 * xp3))) - ((xp4 - xp3) * ((yp1 * xp2) - (yp2 * xp1)))) _
          / det
    End Sub

    ''' <summary>
    ''' Finds the plan intersection, then assigns a Z by interpolating each segment along its plan
    ''' length from its first point and averaging the two; e.g. (0,0,0)-(2,2,4) against
    ''' (0,2,10)-(2,0,10) crosses at (1,1) with Z (2 + 10) / 2 = 6.
    ''' </summary>
    Public Sub Intersection3D(ByVal xp1 As Double, ByVal yp1 As Double, ByVal zp1 As Double, ByVal xp2 As Double, ByVal yp2 As Double, ByVal zp2 As Double, ByVal xp3 As Double, ByVal yp3 As Double, ByVal zp3 As Double, ByVal xp4 As Double, ByVal yp4 As Double, ByVal zp4 As Double, ByRef Xint As Double, ByRef Yint As Double, ByRef Zint As Double)
        Call intersection(xp1, yp1, xp2, yp2, xp3, yp3, xp4, yp4, Xint, Yint)
        ' The (0,0) result of intersection is read as no crossing, so a crossing that lies exactly
        ' at the origin also yields Z 0.
        If Xint = 0 And Yint = 0 Then
            Zint = 0
            Exit Sub
        End If
        Dim Dbase As Double
        ' Distance is unsigned, so a crossing on the line extension before xp1 gets the same Z
        ' offset as one the same distance after it; a zero-length segment contributes its own
        ' start Z.
        Dbase = Math.Sqrt(((Xint - xp1) ^ 2) + ((Yint - yp1) ^ 2))
        Dim Dtotale As Double
        Dtotale = Math.Sqrt(((xp2 - xp1) ^ 2) + ((yp2 - yp1) ^ 2))
        Dim DeltaZ As Double
        DeltaZ = zp2 - zp1
        Dim DeltaPartenza As Double
        If Dtotale <> 0 Then
            DeltaPartenza = DeltaZ * Dbase / Dtotale
        Else
            DeltaPartenza = 0
        End If
        Zint = zp1 + DeltaPartenza

        'calcolo valore della z: media fra le quote interpolate sui due segmenti
        Dbase = Math.Sqrt(((Xint - xp3) ^ 2) + ((Yint - yp3) ^ 2))
        Dtotale = Math.Sqrt(((xp4 - xp3) ^ 2) + ((yp4 - yp3) ^ 2))
        DeltaZ = zp4 - zp3
        If Dtotale <> 0 Then
            DeltaPartenza = DeltaZ * Dbase / Dtotale
        Else
            DeltaPartenza = 0
        End If
        Zint = (Zint + zp3 + DeltaPartenza) / 2
    End Sub

    ''' <summary>
    ''' Parametric test on the two closed segments: mub is the position along (X1,Y1)-(X2,Y2) and
    ''' mua along (X3,Y3)-(X4,Y4), both 0 at the start and 1 at the end; endpoints count as
    ''' touching.
    ''' </summary>
    Public Function real_intersection(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal X3 As Double, ByVal Y3 As Double, ByVal X4 As Double, ByVal Y4 As Double, ByRef xInt As Double, ByRef yInt As Double) As Boolean
        'dico se l'intersezione c'è , è singola e all'interno dei due segmenti
        Dim dx21, dy21, dx43, dy43, denom, nume_a, nume_b, mua, mub As Double

        dx21 = X2 - X1
        dy21 = Y2 - Y1
        dx43 = X4 - X3
        dy43 = Y4 - Y3

        denom = dx43 * dy21 - dy43 * dx21
        nume_a = dx21 * (Y3 - Y1) + dy21 * (X1 - X3)
        nume_b = dx43 * (Y1 - Y3) + dy43 * (X3 - X1)

        ' Parallel or collinear segments return False without writing xInt and yInt, which keep
        ' whatever the caller passed.
        If denom = 0 Then
            'rette parallele
            Return False
        End If

        mua = nume_a / denom
        ' Dividing by the negated denominator gives the parameter on the first segment; e.g.
        ' (0,0)-(2,2) against (0,2)-(2,0) gives denom 8, mua 4/8 and mub -4/-8, both 0.5, so the
        ' point is (1,1).
        mub = nume_b / (dy43 * dx21 - dx43 * dy21)

        If mua >= 0 And mua <= 1 And mub >= 0 And mub <= 1 Then
            xInt = X1 + mub * dx21
            yInt = Y1 + mub * dy21
            Return True
        Else
            xInt = 0
            yInt = 0
            Return False
        End If
    End Function
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'funzione che mi dice se il punto e all'interno del segmento 1=si
    Private Function PointOnSegment(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal xp As Double, ByVal yp As Double) As Boolean
        Dim AzRetta As Double
        Dim AzPto As Double
        Dim Dx As Double
        Dim Dy As Double
        Dx = X2 - X1
        Dy = Y2 - Y1
        ' Test is angular, not a distance: the point must lie within Teta radians of the segment
        ' azimuth as seen from (X1,Y1), with a wrap check around 2π, and no farther from X1 than
        ' the segment is long.
        Call Azimut(Dx, Dy, AzRetta)
        'calcolo lunge della retta
        Dim DistRetta As Double
        DistRetta = Math.Sqrt(Dx * Dx + Dy * Dy)
        'calcolo se l'angolo del punto dalla retta è quello dei punti della retta(x2-x1,y2-y1)
        Dx = xp - X1
        Dy = yp - Y1
        Call Azimut(Dx, Dy, AzPto)
        ' A point exactly on (X1,Y1) has azimuth 0, so it passes only when the segment itself
        ' points within Teta of +Y; a point behind the start differs by about π and is rejected.
        If Math.Abs(AzRetta - AzPto) > Teta And 2 * Math.PI - Math.Abs(AzRetta - AzPto) > Teta Then
            'il punto non e sull'asse della retta
            PointOnSegment = False
            Exit Function
        End If

        If (Math.Sqrt(Dx * Dx + Dy * Dy)) > DistRetta Then
            'esterno alla retta
            PointOnSegment = False
            Exit Function
        End If

        PointOnSegment = True
    End Function

    ''' <summary>
    ''' Return code 0 means no intersection on the segment, 1 only the first point, 2 only the
    ''' second, 3 both; int1 and int2 are filled with the crossings of the infinite line whenever
    ''' any exist, even if they lie outside the segment.
    ''' </summary>
    Public Function RealIntersectionLineCircle(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal xc As Double, ByVal yc As Double, ByVal radius As Double, ByRef int1x As Double, ByRef int1y As Double, ByRef int2x As Double, ByRef int2y As Double) As Short
        'restituisce il numero di poiti di intersezione che sono sul segmento effettivo
        'funzione generica di intersezione linea cerchio
        If Not intersection_line_circle(X1, Y1, X2, Y2, xc, yc, radius, int1x, int1y, int2x, int2y) Then
            'no points of intersection
            RealIntersectionLineCircle = 0
            Exit Function
        Else
            'line and cerchio meet qualcosa
            If PointOnSegment(X1, Y1, X2, Y2, int1x, int1y) Then
                If PointOnSegment(X1, Y1, X2, Y2, int2x, int2y) Then
                    'both int1 e int2
                    RealIntersectionLineCircle = 3
                    Exit Function
                Else
                    'only int1
                    RealIntersectionLineCircle = 1
                    Exit Function
                End If
            Else
                'if not the int1 point maybe the int2
                If PointOnSegment(X1, Y1, X2, Y2, int2x, int2y) Then
                    RealIntersectionLineCircle = 2
                    Exit Function
                Else
                    RealIntersectionLineCircle = 0
                End If
            End If


        End If

    End Function

    ''' <summary>
    ''' Substitutes y = m(x - X1) + Y1 into the circle equation and solves the quadratic in x; the
    ''' line is infinite, and a tangent gives two equal points; e.g. (-5,0)-(5,0) with centre (0,0)
    ''' and radius 2 gives a = 1, b = 0, c = -4, det 16, so points (2,0) and (-2,0).
    ''' </summary>
    Public Function intersection_line_circle(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal xc As Double, ByVal yc As Double, ByVal radius As Double, ByRef int1x As Double, ByRef int1y As Double, ByRef int2x As Double, ByRef int2y As Double) As Boolean
        'dichiarazioni variabili
        Dim a, b, c, det, m As Double
        'line and cerchio
        'check for intersection (quadratic formula)
        If (X2 - X1) <> 0 Then
            m = (Y2 - Y1) / (X2 - X1)
        Else
            ' A vertical line has no slope, so x is fixed at X1 and y = yc ± √(r² - d²), where d
            ' is the horizontal distance from the centre.
            int1x = X1
            int2x = X1
            det = xc - X1
            If Math.Abs(det) > radius Then
                'no intersection
                intersection_line_circle = False
                Exit Function
            End If
            det = Math.Sqrt((radius ^ 2) - (det ^ 2))
            int1y = yc + det
            int2y = yc - det
            intersection_line_circle = True
            Exit Function
        End If

        a = 1 + m ^ 2
        b = -2 * xc - (m ^ 2) * 2 * X1 + 2 * m * Y1 - 2 * yc * m
        c = xc ^ 2 + (m ^ 2) * (X1 ^ 2) + Y1 ^ 2 - 2 * m * X1 * Y1 + yc ^ 2 + 2 * yc * m * X1 - 2 * yc * Y1 - radius ^ 2
        det = b ^ 2 - 4 * a * c
        If (det < 0) Then
            ' no intersection
            intersection_line_circle = False

        Else

            ' there is an intersection - find it
            int1x = (-b + Math.Sqrt(det)) / (2 * a)
            int1y = m * (int1x - X1) + Y1
            int2x = (-b - Math.Sqrt(det)) / (2 * a)
            int2y = m * (int2x - X1) + Y1
            intersection_line_circle = True
        End If

    End Function

    ''' <summary>
    ''' Builds a second point 100 units from (xpp, ypp) at the segment azimuth plus a quarter turn,
    ''' i.e. perpendicular to the segment, and intersects that line with the infinite segment line
    ''' to get the foot of the perpendicular.
    ''' </summary>
    Public Sub ProiectionPointOnLine(ByVal xp1 As Double, ByVal yp1 As Double, ByVal xp2 As Double, ByVal yp2 As Double, ByVal xpp As Double, ByVal ypp As Double, ByRef Xint As Double, ByRef Yint As Double)
        Dim Angolo As Double
        Dim Dx As Double
        Dim Dy As Double
        Dim xp3 As Double
        Dim yp3 As Double
        Dx = xp2 - xp1
        Dy = yp2 - yp1
        Call Azimut(Dx, Dy, Angolo)
        Angolo = Angolo + Math.PI / 2
        ' Sin goes with X and Cos with Y because Azimut measures angles clockwise from +Y.
        xp3 = xpp + 100 * Math.Sin(Angolo)
        yp3 = ypp + 100 * Math.Cos(Angolo)
        'chiamo funzione intersezione
        Call intersection(xp1, yp1, xp2, yp2, xpp, ypp, xp3, yp3, Xint, Yint)
    End Sub

    ''' <summary>
    ''' True only when the foot lies within the segment by PointOnSegment's angle and length test;
    ''' Xint and Yint are written either way, and a zero-length segment yields (0,0) from
    ''' intersection.
    ''' </summary>
    Public Function ProiectionPointOnSegment(ByVal xp1 As Double, ByVal yp1 As Double, ByVal xp2 As Double, ByVal yp2 As Double, ByVal xpp As Double, ByVal ypp As Double, ByRef Xint As Double, ByRef Yint As Double) As Boolean
        ProiectionPointOnLine(xp1, yp1, xp2, yp2, xpp, ypp, Xint, Yint)
        ProiectionPointOnSegment = PointOnSegment(xp1, yp1, xp2, yp2, Xint, Yint)

    End Function

    ''' <summary>
    ''' Angle of the vector clockwise from +Y in [0, 2π): (1,0) gives π/2, (0,-1) gives π, (-1,1)
    ''' gives atan(-1) + 2π = 7π/4, and the zero vector gives 0.
    ''' </summary>
    Public Sub Azimut(ByVal dx As Double, ByVal dy As Double, ByRef az As Double)
        'calcola un vettori rispetto all'assoluto (asse x/y su foglio)
        If dy = 0 Then
            If dx > 0 Then
                az = Math.PI / 2
            End If
            If dx < 0 Then
                az = Math.PI + Math.PI / 2
            End If
            If dx = 0 Then az = 0
            Exit Sub
        End If
        ' Atan alone covers only the upper half-plane; adding π for dy < 0 and then 2π for
        ' negatives fixes the quadrant.
        az = Math.Atan(dx / dy)
        If dy < 0 Then az = az + Math.PI
        If az < 0 Then az = az + 2 * Math.PI
    End Sub

    ''' <summary>
    ''' Turns an angle back by a quarter turn, wrapping into [0, 2π); e.g. 0 becomes 3π/2 and π/2
    ''' becomes 0.
    ''' </summary>
    Public Sub AzimutToDirez(ByRef angolo As Double)
        angolo = angolo - Math.PI / 2
        If angolo < 0 Then
            angolo = 2 * Math.PI + angolo
        End If

    End Sub

    ''' <summary>
    ''' Reflects (p1X, p1Y) across the line through the two axis points: first the foot of the
    ''' perpendicular, then the point the same distance beyond it; e.g. axis (0,0)-(1,1) and point
    ''' (1,0) give foot (0.5, 0.5) and result (0,1).
    ''' </summary>
    Public Sub Simmetrico(ByVal asse1X As Double, ByVal asse1Y As Double, ByVal asse2X As Double, ByVal asse2Y As Double, ByVal p1X As Double, ByVal p1Y As Double, ByRef simmX As Double, ByRef simmY As Double)
        'trova il punto simmetrico rispetto all asse
        Dim mProiezione As Double
        Dim m As Double
        ' A vertical axis uses a very large finite slope so the formulas stay finite; simmY is
        ' then taken straight from p1Y below.
        If asse2X - asse1X <> 0 Then
            m = (asse2Y - asse1Y) / (asse2X - asse1X)
        Else
            m = 9000000000000000
        End If

        mProiezione = -m
        If asse2Y - asse1Y <> 0 Then
            ' Foot X is (p1X + m·p1Y + m²·asse1X - m·asse1Y) / (1 + m²), written here with
            ' mProiezione = -m; e.g. axis y = 2x and point (1,0) give 1/5 = 0.2 and Y 0.4.
            simmX = (p1X - p1Y * mProiezione - (asse1X * mProiezione * m) + (asse1Y * mProiezione)) / (1 - (m * mProiezione))
        End If
        If asse2Y - asse1Y = 0 Then
            simmX = p1X
        End If
        If asse2X - asse1X <> 0 Then
            simmY = simmX * m - (asse1X * m) + asse1Y
        End If
        If asse2X - asse1X = 0 Then
            simmY = p1Y
        End If
        ' Doubling the offset from the point to the foot gives the mirror image; if both axis
        ' points coincide, the point comes back unchanged.
        simmX = simmX + (simmX - p1X)
        simmY = simmY + (simmY - p1Y)

    End Sub

    ''' <summary>
    ''' Returns the lowest block number from BlkStart up to 32760 not used by any plan entity with
    ''' Tipo &gt; 0, or 0 if all are taken; each candidate scans every entity, so cost grows with
    ''' entities times candidates.
    ''' </summary>
    Public Function FreeBlock(ByVal dove As Integer, Optional ByVal BlkStart As Integer = 1) As Short
        ' AGGIUNTA 22/02/2011 per diagramma sezioni incaricato

        Dim Doc As CubeDocument = getActiveDocument()
        Dim EntCad As CubeEntDisPianta = Doc.GetEntDisPianta
        ' A start at or above the upper limit wraps back to 1, so the search still runs over a
        ' valid range.
        If BlkStart >= 32760 Then BlkStart = 1
        Dim idx As Int32
        Dim NTot As Int32 = EntCad.GetCount
        For ix As Int16 = BlkStart To 32760
            For idx = 1 To NTot
                Dim tmpe As Types.Disegno = EntCad.EntDisPiantaByIndex(idx)
                If tmpe.Tipo > 0 And tmpe.NumBlocco = ix Then
                    GoTo vai_prossimo
                End If
            Next
            Return ix
vai_prossimo:
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Same search over EntProgSez instead of the document's plan entities, from index 1 to the
    ''' upper bound, and it counts every element whatever its Tipo.
    ''' </summary>
    Public Function FreeBlockSez(Optional ByVal BlkStart As Integer = 1) As Short
        ' solo per la finestra Sezioni
        If BlkStart >= 32760 Then BlkStart = 1
        Dim idx As Int32
        Dim NTot As Int32 = EntProgSez.GetUpperBound(0)
        For ix As Int16 = BlkStart To 32760
            For idx = 1 To NTot
                If EntProgSez(idx).NumBlocco = ix Then
                    GoTo vai_prossimo
                End If
            Next
            Return ix
vai_prossimo:
        Next
        Return 0
    End Function

    Public Function IndexLayerSel() As Short
        'restituisce il numero di layer selezionato tramite frm sel_layer

        frm_selLayer.ShowDialog()
        ' Convert.ToInt16 throws if the dialog leaves a label text that is not a whole number in
        ' Short range.
        Dim risultato As Short = Convert.ToInt16(frm_selLayer.lbl_layer_sel.Text)
        frm_selLayer.Close()
        frm_selLayer.Dispose()
        rito.ExternalCommand(myCommands.CmpLayer, 0)
        Return risultato

    End Function

    'restituisce le coordinate del centro
    Public Sub CerchioPer3Pti(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal X3 As Double, ByVal Y3 As Double, ByRef xct As Double, ByRef yct As Double, ByRef radius As Double)
        Dim deltax1 As Double
        Dim deltax2 As Double
        Dim deltay1 As Double
        Dim deltay2 As Double
        Dim ex1 As Double
        Dim ex2 As Double
        Dim mtdxct As Double
        deltax1 = X1 - X2
        deltay1 = Y1 - Y2
        deltax2 = X2 - X3
        deltay2 = Y2 - Y3
        ex1 = (X1 * X1) - (X2 * X2)
        Dim ey1, ey2 As Double

        ey1 = (Y1 * Y1) - (Y2 * Y2)
        ex2 = (X2 * X2) - (X3 * X3)
        ey2 = (Y2 * Y2) - (Y3 * Y3)
        ' Twice the cross product of the two chords; zero means the three points are collinear (or
        ' two coincide), in which case only radius is set, to 0, and the centre outputs are left
        ' as passed.
        mtdxct = (2 * ((deltax1 * deltay2) - (deltay1 * deltax2)))
        Dim deltaxy12, deltaxy23 As Double
        If mtdxct <> 0 Then
            deltaxy12 = (deltay2 * (ex1 + ey1)) - (deltay1 * (ex2 + ey2))
            deltaxy23 = (deltax1 * (ex2 + ey2)) - (deltax2 * (ex1 + ey1))
            ' Centre from the intersection of the perpendicular bisectors; e.g. (0,0), (2,0),
            ' (0,2) give mtdxct 8, both numerators 8, so centre (1,1) and radius √2.
            xct = deltaxy12 / mtdxct
            yct = deltaxy23 / mtdxct
            radius = Math.Sqrt(((X1 - xct) ^ 2) + ((Y1 - yct) ^ 2))
            Exit Sub
        End If
        radius = 0
    End Sub

    Public Function PuntiCoincidenti(ByVal p1X As Double, ByVal p1Y As Double, ByVal p2X As Double, ByVal p2Y As Double) As Boolean
        ' Each axis is tested on its own against Teta, so the tolerance region is a square, not a
        ' circle, and the bounds themselves count as distinct.
        If Math.Abs(p2X - p1X) < Teta And Math.Abs(p2Y - p1Y) < Teta Then
            PuntiCoincidenti = True
        Else
            PuntiCoincidenti = False
        End If
    End Function

    ''' <summary>
    ''' Produces 61 points in elements 1 to 61 (element 0 stays 0), the last equal to the first, so
    ''' the outline closes; sb is the semi-axis along local X and sa the one along local Y.
    ''' </summary>
    Public Sub CalcolaPuntiEllisse(ByVal sa As Double, ByVal sb As Double, ByVal rot As Double, ByVal ct_x As Double, ByVal ct_y As Double, ByRef ArrayPtiX() As Double, ByRef ArrayPtiY() As Double)
        If sa <= 0 Or sb <= 0 Then Exit Sub

        Dim Lin1, Lin2 As Single
        ' Step of π/30 gives 31 points from 0 to π on the upper half and 30 back on the lower
        ' half.
        Lin1 = Math.PI / 30
        'One more for the conversion to IDL arrays
        ReDim ArrayPtiX(61)
        ReDim ArrayPtiY(61)
        'This first loop calculates the coordinates around
        'the axis from 0 to 180. The second loop inverts the Y
        'coordinate to generate the bottom half.
        Dim aa, bb As Double
        Dim ix As Short
        Dim nc As Short = 0
        ix = 0
        Do While ix <= 30
            aa = sb * Math.Cos(ix * Lin1)
            ' sa/sb·√(sb² - aa²) equals sa·|sin θ|; e.g. sa 1, sb 2 at θ = π/2 gives aa ≈ 0 and bb
            ' = 1, so the point is (0, 1) before rotation.
            bb = sa / sb * Math.Sqrt(sb * sb - aa * aa)
            nc = nc + 1
            ArrayPtiX(nc) = aa
            ArrayPtiY(nc) = bb
            ix += 1
        Loop
        ix = 29
        Do While ix >= 0
            aa = sb * Math.Cos(ix * Lin1)
            bb = -sa / sb * Math.Sqrt(sb * sb - aa * aa)
            nc = nc + 1
            ArrayPtiX(nc) = aa
            ArrayPtiY(nc) = bb
            ix -= 1
        Loop
        ' Rotates each local point clockwise by rot (x' = x·cos + y·sin, y' = -x·sin + y·cos) and
        ' shifts it to the centre.
        Lin1 = Math.Sin(rot)
        Lin2 = Math.Cos(rot)
        ix = 1
        Do While ix <= 61
            aa = ct_x + ArrayPtiX(ix) * Lin2 + ArrayPtiY(ix) * Lin1
            bb = ct_y - ArrayPtiX(ix) * Lin1 + ArrayPtiY(ix) * Lin2
            ArrayPtiX(ix) = aa
            ArrayPtiY(ix) = bb
            ix += 1
        Loop
    End Sub

    ''' <summary>
    ''' Least-squares line y = m + b1·x through the selected topographic points that have a
    ''' non-empty name; here m is the intercept and b1 the slope, returned as the two points at x =
    ''' 0 and x = 100.
    ''' </summary>
    Public Function CalcolaRettaRegressione(ByRef v1X As Double, ByRef v1Y As Double, ByRef v2X As Double, ByRef v2Y As Double) As Boolean
        Dim Doc As CubeDocument = getActiveDocument()
        Doc.GetLayers()
        Dim PtiTopo As CubePuntiTopo = Doc.GetPuntiTopo
        Dim A, B, C, D, denom As Double
        Dim i As Integer
        Dim np As Integer = 0
        A = 0 : C = 0 : B = 0 : D = 0


        ' A = Σx², B = Σxy, C = Σx, D = Σy over the qualifying points, with np their count.
        For i = 1 To PtiTopo.GetCount
            With PtiTopo.PointByIndex(i)
                If .Nome <> "" And .Sel Then
                    np += 1
                    A += .Pos.x * .Pos.x
                    B += .Pos.x * .Pos.y
                    C += .Pos.x
                    D += .Pos.y
                End If
            End With
        Next

        'valori con determinate somme ok
        'calcolo denominatore
        denom = (C ^ 2 - np * A)
        'calcolo valore parametri della retta

        Dim m, b1 As Double
        ' Fewer than two points, or all with the same x (denom 0), give False and leave the
        ' outputs untouched; e.g. (0,1), (1,3), (2,5) give denom -6, m = 1 and b1 = 2, so the
        ' points are (0,1) and (100,201).
        If denom <> 0 And np > 1 Then
            m = (C * B - A * D) / (C ^ 2 - np * A)
            b1 = (C * D - np * B) / (C ^ 2 - np * A)
        Else
            Return False
        End If
        'retta y=m+c*x
        'v1x arbitrario
        v1X = 0
        v1Y = m + b1 * v1X
        'v2x arbitrario
        v2X = 100
        v2Y = m + b1 * v2X

        Return True
    End Function

    ''' <summary>
    ''' Orthogonal projection onto the plane z = c1·x + c2·y + c3, the coefficient form Piano3Pti
    ''' produces; (c1, c2, -1) is the normal and Uz is how far to move along it; e.g. c1 = c2 = 0,
    ''' c3 = 5 and point (1,2,9) give Uz = 4 and (1,2,5).
    ''' </summary>
    Public Sub ProiectionPointOnPlane(ByVal c1 As Double, ByVal c2 As Double, ByVal c3 As Double, ByVal Xp As Double, ByVal Yp As Double, ByVal Zp As Double, ByRef Xpro As Double, ByRef Ypro As Double, ByRef Zpro As Double)
        Dim Uz As Double
        'piano generico z=ax+by+c   c1*x+c2*y+c3*z+c4=0

        Uz = (-c1 * Xp - c2 * Yp + Zp - c3) / (c1 * c1 + c2 * c2 + 1) 'formula generale unita vettoriale su z
        Xpro = c1 * Uz + Xp
        Ypro = c2 * Uz + Yp
        Zpro = -Uz + Zp
    End Sub

    ''' <summary>
    ''' Iteratively squares the corners of a vertex chain: elements 1 and the last stay fixed,
    ''' element 0 is not read, and each inner vertex moves halfway toward the right-angle corner
    ''' built from its neighbours; needs upper bounds of at least 3 and equal.
    ''' </summary>
    Public Function OrtogonalizzaVertici(ByRef ArrayVertexX() As Double, ByRef ArrayVertexY() As Double, ByVal Flag As Short, ByVal Tolleranza As Single) As Boolean
        Dim i As Integer
        Dim DeltaX1 As Double
        Dim DeltaY1 As Double
        Dim DeltaX2 As Double
        Dim DeltaY2 As Double

        Dim M1 As Double
        Dim M2 As Double

        Dim xp4 As Double
        Dim yp4 As Double

        Dim m0 As Double

        Dim CntW As Short
        Dim Cambiato As Boolean
        If ArrayVertexX.GetUpperBound(0) < 3 Or ArrayVertexY.GetUpperBound(0) < 3 Or ArrayVertexX.GetUpperBound(0) <> ArrayVertexY.GetUpperBound(0) Then
            Return False
        End If

        ' Passes repeat until one full pass moves no vertex farther than Tolleranza, giving up
        ' with False after 5000 passes; arrays are changed in place even when False is returned.
        Do
            CntW += 1 ' se supera al 5000 ciclo do signofica che non bastano i 5000 ciclio (vuoldire che è una polcrinea strana)
            If CntW > 5000 Then
                Return False
            End If
            Cambiato = True
            'faccio girare tutto il ciclo
            For i = 2 To ArrayVertexX.GetUpperBound(0) - 1
                ' Vertices are updated in the same pass, so vertex i is measured against the
                ' already-moved vertex i - 1.
                DeltaX1 = ArrayVertexX(i) - ArrayVertexX(i - 1)
                DeltaY1 = ArrayVertexY(i) - ArrayVertexY(i - 1)

                DeltaX2 = ArrayVertexX(i + 1) - ArrayVertexX(i)
                DeltaY2 = ArrayVertexY(i + 1) - ArrayVertexY(i)
                ' M1 is run over rise (dx/dy) for the incoming side and M2 rise over run for the
                ' outgoing side, so a perpendicular pair has equal magnitude and opposite sign.
                If DeltaY1 <> 0 Then
                    M1 = DeltaX1 / DeltaY1
                Else
                    M1 = 9000000000
                End If
                If DeltaX2 <> 0 Then
                    M2 = DeltaY2 / DeltaX2
                Else
                    M2 = 9000000000
                End If


                ' Both ratios get the same magnitude, M2 with the sign opposite to M1's, so the
                ' two sides come out perpendicular (M2 = -M1) before the corner is computed.
                m0 = (Math.Abs(M1) + Math.Abs(M2)) / 2
                M1 = Math.Sign(M1) * m0
                M2 = -Math.Sign(M1) * m0
                If (M1 * M2) - 1 <> 0 Then
                    yp4 = ((ArrayVertexX(i + 1) * M2) + (ArrayVertexY(i - 1) * M1 * M2) - (ArrayVertexX(i - 1) * M2) - ArrayVertexY(i + 1)) / ((M1 * M2) - 1)
                Else
                    Return False
                End If

                ' Corner is where the line from vertex i-1 with direction (M1, 1) meets the line
                ' through vertex i+1 with slope M2; e.g. collinear (0,0), (1,1), (2,2) give corner
                ' (2,2), so the middle vertex moves to (1.5, 1.5).
                xp4 = ((yp4 * M1) - (ArrayVertexY(i - 1) * M1) + ArrayVertexX(i - 1))
                DeltaX1 = ArrayVertexX(i) - xp4
                DeltaY1 = ArrayVertexY(i) - yp4
                ' The distance to the corner is measured before averaging, so convergence means
                ' every proposed move in the pass was within Tolleranza.
                If Math.Sqrt(DeltaX1 * DeltaX1 + DeltaY1 * DeltaY1) > Tolleranza Then Cambiato = False
                If Math.Sqrt(DeltaX1 * DeltaX1 + DeltaY1 * DeltaY1) > 1.0E+20 Then
                    Return False
                End If
                ArrayVertexX(i) = (ArrayVertexX(i) + xp4) / 2
                ArrayVertexY(i) = (ArrayVertexY(i) + yp4) / 2
            Next i
        Loop While Not Cambiato

        Return True
    End Function

#Region "Funzioni interne"

    ''' <summary>
    ''' Solves c1 and c2 by Cramer's rule on the differences from P1 and then c3 from P1; e.g.
    ''' (0,0,1), (1,0,3), (0,1,4) give c1 = 2, c2 = 3, c3 = 1, i.e. z = 2x + 3y + 1.
    ''' </summary>
    Private Sub Piano3Pti(ByVal P1x As Double, ByVal P1y As Double, ByVal P1z As Double, ByVal P2x As Double, ByVal P2y As Double, ByVal P2z As Double, ByVal P3x As Double, ByVal P3y As Double, ByVal P3z As Double, ByRef c1 As Double, ByRef c2 As Double, ByRef c3 As Double)
        'restituisce i coefficienti di un piano generico passante per 3 punti c1x+c2y+c3=z
        Dim A1, A2 As Double
        A1 = (P3z - P1z) * (P2y - P1y) - (P2z - P1z) * (P3y - P1y)
        A2 = (P3x - P1x) * (P2y - P1y) - (P2x - P1x) * (P3y - P1y)
        ' A zero denominator, for points collinear in plan, ends early with one coefficient
        ' 1.0E+30 and the others 0.
        If A2 <> 0 Then
            c1 = A1 / A2
        Else
            c1 = 1.0E+30
            c2 = 0
            c3 = 0
            Exit Sub
        End If
        A1 = (P3z - P1z) * (P2x - P1x) - (P2z - P1z) * (P3x - P1x)
        A2 = (P3y - P1y) * (P2x - P1x) - (P2y - P1y) * (P3x - P1x)
        If A2 <> 0 Then
            c2 = A1 / A2
        Else
            c1 = 0
            c2 = 1.0E+30
            c3 = 0
            Exit Sub
        End If
        c3 = P1z - c1 * P1x - c2 * P1y

    End Sub

#End Region

End Class
