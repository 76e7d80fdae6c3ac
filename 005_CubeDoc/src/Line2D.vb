Imports Types

''' <summary>
''' Line a*x + b*y + c = 0. From2P leaves (a, b) as a unit normal.
''' </summary>
Public Class Line2D
    Public a As Double
    Public b As Double
    Public c As Double

    Public Sub New()
        Me.a = 0
        Me.b = 0
        Me.c = 0
    End Sub

    Public Sub New(other As Line2D)
        Me.a = other.a
        Me.b = other.b
        Me.c = other.c
    End Sub

    Public Sub New(p1 As co2d, p2 As co2d)
        Me.From2P(p1, p2)
    End Sub

    Public Sub copyFrom(other As Line2D)
        Me.a = other.a
        Me.b = other.b
        Me.c = other.c
    End Sub

    'get the line passing for two points.
    'return: true on success, false if create a degenerate line
    '		(a = b = 0), in this case the line are in any case set to (0, 0, 0).
    Public Function From2P(p1 As co2d, p2 As co2d) As Boolean
        ' Example: p1 = (0,0) and p2 = (2,0) give a = 0, b = 2, length 2, then a = 0, b = 1, c =
        ' 0, that is y = 0.
        Me.a = (p1.y - p2.y)
        Me.b = (p2.x - p1.x)
        Me.c = Math.Sqrt(Me.a * Me.a + Me.b * Me.b)
        If (Me.c <> 0) Then
            Me.a /= Me.c
            Me.b /= Me.c
            Me.c = -(Me.a * p1.x + Me.b * p1.y)
            Return True

        Else
            Me.a = 0
            Me.b = 0
            Me.c = 0
            Return False
        End If
    End Function

    Public Function From2P(p1 As co3d, p2 As co3d) As Boolean
        Me.a = (p1.y - p2.y)
        Me.b = (p2.x - p1.x)
        Me.c = Math.Sqrt(Me.a * Me.a + Me.b * Me.b)
        If (Me.c <> 0) Then
            Me.a /= Me.c
            Me.b /= Me.c
            Me.c = -(Me.a * p1.x + Me.b * p1.y)
            Return True

        Else
            Me.a = 0
            Me.b = 0
            Me.c = 0
            Return False
        End If
    End Function

    'transform this line in a line perpendicular with this line and
    'passing throught 'p' point.
    'return: true
    Public Function PerpendicularFromP(p As co2d) As Boolean
        ' Rotating (a, b) by 90 degrees to (-b, a) keeps its length, so a unit normal stays unit.
        Dim a_val As Double = Me.a
        Me.a = -Me.b
        Me.b = a_val
        Me.c = -(Me.a * p.x + Me.b * p.y)

        Return True
    End Function

    Public Function PerpendicularFromP(p As co3d) As Boolean
        Dim a_val As Double = Me.a
        Me.a = -Me.b
        Me.b = a_val
        Me.c = -(Me.a * p.x + Me.b * p.y)

        Return True
    End Function

    'translate the line in order to pass at 'p' point but maintaining
    'the current angle with X  axis.
    'return: true
    Public Function ShiftToPt(p As co2d) As Boolean
        ' Two perpendicular turns give the normal (-a, -b). That is the same direction with the
        ' sign flipped, now passing through p.
        Dim newLine As Line2D = New Line2D(Me)
        If Not newLine.PerpendicularFromP(p) Then
            Return False

        ElseIf Not newLine.PerpendicularFromP(p) Then
            Return False

        Else
            Me.copyFrom(newLine)
            Return True

        End If
    End Function

    Public Function ShiftToPt(p As co3d) As Boolean
        Dim newLine As Line2D = New Line2D(Me)
        If Not newLine.PerpendicularFromP(p) Then
            Return False

        ElseIf Not newLine.PerpendicularFromP(p) Then
            Return False

        Else
            Me.copyFrom(newLine)
            Return True

        End If
    End Function

    'IMPORTANT:
    'This function, for performance reasons, aims that:
    '"The srcPt isn't been normalized!!!!!!"
    'so (a ^ 2 + b ^ 2 = dist2) != 1.
    'For this reason, the result is always inside this distance.
    'if srcPt is the origin, the result is the origin itself.
    Public Sub ProjectPoint(srcPt As co2d, ByRef dstPt As co2d)
        ' Xtemp holds the source x before dstPt.x is written, and both formulas read it. dstPt.z
        ' is never written. Example: line y = 0 (a = 0, b = 1, c = 0) and src (3,4) give (3,0).
        Dim Xtemp As Double = srcPt.x
        dstPt.x = (Me.b * Me.b) * Xtemp - (Me.a * Me.b) * srcPt.y - (Me.a * Me.c)
        dstPt.y = (Me.a * Me.a) * srcPt.y - (Me.a * Me.b) * Xtemp - (Me.b * Me.c)
    End Sub

    Public Sub ProjectPoint(srcPt As co3d, ByRef dstPt As co3d)
        Dim Xtemp As Double = srcPt.x
        dstPt.x = (Me.b * Me.b) * Xtemp - (Me.a * Me.b) * srcPt.y - (Me.a * Me.c)
        dstPt.y = (Me.a * Me.a) * srcPt.y - (Me.a * Me.b) * Xtemp - (Me.b * Me.c)
    End Sub

    Public Sub ProjectPoint(srcPt As co3d, ByRef dstPt As co2d)
        Dim Xtemp As Double = srcPt.x
        dstPt.x = (Me.b * Me.b) * Xtemp - (Me.a * Me.b) * srcPt.y - (Me.a * Me.c)
        dstPt.y = (Me.a * Me.a) * srcPt.y - (Me.a * Me.b) * Xtemp - (Me.b * Me.c)
    End Sub

    Public Sub ProjectPoint(srcPt As co2d, ByRef dstPt As co3d)
        Dim Xtemp As Double = srcPt.x
        dstPt.x = (Me.b * Me.b) * Xtemp - (Me.a * Me.b) * srcPt.y - (Me.a * Me.c)
        dstPt.y = (Me.a * Me.a) * srcPt.y - (Me.a * Me.b) * Xtemp - (Me.b * Me.c)
    End Sub
End Class
