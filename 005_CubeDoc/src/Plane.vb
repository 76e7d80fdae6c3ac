' Represents a plane as a normal vector and a constant satisfying normal·p = constant, stored in a
' PlaneData object. The builders (fromZ, from3P, fromPtAndNormal, fromOther) set isOk. fromZ and
' from3P also reject degenerate point sets and planes whose normal has |z| ≤ 1e-8, which cannot
' give a height for a given x, y. ZFromXY, Distance and PrjPtOnPlane evaluate the stored data.
' GetPlaneData(False) returns the live object, so changes made through it alter this plane.
Imports Types

Public Class Plane
    ''' <summary>
    ''' Reset describes the horizontal plane z = 0 (normal 0,0,1 and constant 0) with isOk False.
    ''' </summary>
    Public Class PlaneData
        Public isOk As Boolean
        Public normal As co3d = New co3d()
        Public constant As Double

        Public Sub New()
            Reset()
        End Sub

        Public Sub New(other As PlaneData)
            copyFrom(other)
        End Sub

        Public Sub Reset()
            Me.isOk = False
            Me.normal.x = 0
            Me.normal.y = 0
            Me.normal.z = 1
            Me.constant = 0
        End Sub

        Public Function copyFrom(other As PlaneData) As PlaneData
            Me.isOk = other.isOk
            Me.normal = other.normal
            Me.constant = other.constant
            Return Me
        End Function
    End Class

    Protected mData As PlaneData = New PlaneData()

    Public Sub New()
    End Sub

    Public Sub New(z As Double)
        Me.New()
        Me.fromZ(z)
    End Sub

    Public Sub New(other As Plane)
        Me.New()
        Me.fromOther(other)
    End Sub

    Public Sub New(p1 As co3d, p2 As co3d, p3 As co3d)
        Me.New()
        Me.from3P(p1, p2, p3)
    End Sub

    Public Sub New(pts() As co3d)
        Me.New()
        Me.from3P(pts)
    End Sub

    ''' <summary>
    ''' Normal is the cross product (p2-p1)×(p3-p1), scaled to unit length. For example, (0,0,0),
    ''' (1,0,0), (0,1,0) gives (0,0,1). Collinear or coincident points give a zero length and return
    ''' False, and any exception also yields False.
    ''' </summary>
    Protected Shared Function CalcNormalVector(p1 As co3d, p2 As co3d, p3 As co3d, ByRef normal As co3d) As Boolean
        Try
            Dim dx2 As Double = p2.x - p1.x
            Dim dy2 As Double = p2.y - p1.y
            Dim dz2 As Double = p2.z - p1.z
            Dim dx3 As Double = p3.x - p1.x
            Dim dy3 As Double = p3.y - p1.y
            Dim dz3 As Double = p3.z - p1.z
            normal.x = dy2 * dz3 - dz2 * dy3
            normal.y = dz2 * dx3 - dx2 * dz3
            normal.z = dx2 * dy3 - dy2 * dx3
            Dim modN As Double = Math.Sqrt(normal.x ^ 2 + normal.y ^ 2 + normal.z ^ 2)
            If (modN <> 0) Then
                normal.x /= modN
                normal.y /= modN
                normal.z /= modN
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    Protected Shared Function CalcNormalVector(x1 As Double, y1 As Double, z1 As Double,
                                               x2 As Double, y2 As Double, z2 As Double,
                                               x3 As Double, y3 As Double, z3 As Double,
                                               ByRef normal As co3d) As Boolean

        Try
            Dim dx2 As Double = x2 - x1
            Dim dy2 As Double = y2 - y1
            Dim dz2 As Double = z2 - z1
            Dim dx3 As Double = x3 - x1
            Dim dy3 As Double = y3 - y1
            Dim dz3 As Double = z3 - z1
            normal.x = dy2 * dz3 - dz2 * dy3
            normal.y = dz2 * dx3 - dx2 * dz3
            normal.z = dx2 * dy3 - dy2 * dx3
            Dim modN As Double = Math.Sqrt(normal.x ^ 2 + normal.y ^ 2 + normal.z ^ 2)
            If (modN <> 0) Then
                normal.x /= modN
                normal.y /= modN
                normal.z /= modN
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    Public Function IsOk() As Boolean
        Return mData.isOk
    End Function

    ''' <summary>
    ''' True returns an independent PlaneData; False returns the object this plane uses.
    ''' </summary>
    Public Function GetPlaneData(getClone As Boolean) As PlaneData
        If (getClone) Then
            Return New PlaneData(mData)

        Else : Return mData

        End If
    End Function

    Public Sub SetPlaneData(data As PlaneData)
        mData.copyFrom(data)
    End Sub

    Public Sub SetNotOk()
        mData.isOk = False
    End Sub

    Public Function fromOther(other As Plane) As Plane
        mData.copyFrom(other.GetPlaneData(False))
        Return Me
    End Function

    ''' <summary>
    ''' Three points at height z give normal (0,0,1), so the constant equals z. For z = 5, ZFromXY
    ''' then returns 5 everywhere.
    ''' </summary>
    Public Function fromZ(z As Double) As Plane
        mData.isOk = CalcNormalVector(0, 0, z,
                                      1, 0, z,
                                      0, 1, z,
                                      mData.normal)
        If (mData.isOk) Then
            'the plane must not be parallel to z axis
            mData.isOk = (Math.Abs(mData.normal.z) > 0.00000001)

            If (mData.isOk) Then
                mData.constant = mData.normal.z * z
            End If
        End If

        Return Me
    End Function

    ''' <summary>
    ''' The normal is stored without normalising it, and only a zero vector makes isOk False. There
    ''' is no z check, so a vertical plane can be ok. Distance and PrjPtOnPlane give true lengths
    ''' only for a unit normal.
    ''' </summary>
    Public Function fromPtAndNormal(p As co3d, normal As co3d) As Plane
        Me.mData.normal = normal
        Me.mData.constant = p.x * normal.x + p.y * normal.y + p.z * normal.z
        Dim modN As Double = normal.x ^ 2 + normal.y ^ 2 + normal.z ^ 2
        mData.isOk = (modN > 0)
        Return Me
    End Function

    Public Function from3P(p1 As co3d, p2 As co3d, p3 As co3d) As Plane
        mData.isOk = CalcNormalVector(p1, p2, p3, mData.normal)
        If (mData.isOk) Then
            'the plane must not be parallel to z axis
            mData.isOk = (Math.Abs(mData.normal.z) > 0.00000001)

            If (mData.isOk) Then
                ' The constant is taken from p1; the other two points give the same value up to
                ' rounding.
                mData.constant = mData.normal.x * p1.x + mData.normal.y * p1.y + mData.normal.z * p1.z
            End If
        End If

        Return Me
    End Function

    Public Function from3P(pts() As co3d) As Plane
        ' Needs at least three elements and uses only the first three.
        mData.isOk = CalcNormalVector(pts(0), pts(1), pts(2), mData.normal)
        If (mData.isOk) Then
            'the plane must not be parallel to z axis
            mData.isOk = (Math.Abs(mData.normal.z) > 0.00000001)

            If (mData.isOk) Then
                mData.constant = mData.normal.x * pts(0).x + mData.normal.y * pts(0).y + mData.normal.z * pts(0).z
            End If
        End If

        Return Me
    End Function

    Public Function from3P(x1 As Double, y1 As Double, z1 As Double,
                           x2 As Double, y2 As Double, z2 As Double,
                           x3 As Double, y3 As Double, z3 As Double) As Plane

        mData.isOk = CalcNormalVector(x1, y1, z1,
                                      x2, y2, z2,
                                      x3, y3, z3,
                                      mData.normal)
        If (mData.isOk) Then
            'the plane must not be parallel to z axis
            mData.isOk = (Math.Abs(mData.normal.z) > 0.00000001)

            If (mData.isOk) Then
                mData.constant = mData.normal.x * x1 + mData.normal.y * y1 + mData.normal.z * z1
            End If
        End If

        Return Me
    End Function

    ''' <summary>
    ''' Returns constant - normal·p without checking isOk. For the plane z = 5 and a point at z = 7,
    ''' the result is -2: it is negative on the side the normal points to.
    ''' </summary>
    Public Function Distance(p As co3d) As Double
        Dim constant As Double = mData.normal.x * p.x + mData.normal.y * p.y + mData.normal.z * p.z
        Return (mData.constant - constant)
    End Function

    ''' <summary>
    ''' Solves normal·(x, y, z) = constant for z. A plane that is not ok, or has normal.z = 0, gives
    ''' 0 rather than an error.
    ''' </summary>
    Public Function ZFromXY(x As Double, y As Double) As Double
        If (Not mData.isOk Or mData.normal.z = 0) Then
            Return 0
        Else
            Return -(mData.normal.x * x + mData.normal.y * y - mData.constant) / mData.normal.z

        End If
    End Function

    ''' <summary>
    ''' Moves p back along the normal by its signed offset normal·p - constant. For the plane z = 5
    ''' and p = (1,2,7), the offset is 2 and the projection is (1,2,5). A plane that is not ok
    ''' returns p. Callers should use the returned value.
    ''' </summary>
    Public Function PrjPtOnPlane(p As co3d, prj As co3d) As co3d
        If (mData.isOk) Then
            Dim planeQuote As Double = mData.normal.x * p.x + mData.normal.y * p.y + mData.normal.z * p.z - mData.constant
            Dim qX As Double = mData.normal.x * planeQuote
            Dim qY As Double = mData.normal.y * planeQuote
            Dim qZ As Double = mData.normal.z * planeQuote
            prj.x = p.x - qX
            prj.y = p.y - qY
            prj.z = p.z - qZ

        Else
            If Not Object.ReferenceEquals(p, prj) Then
                prj = p
            End If
        End If
        Return prj
    End Function
End Class
