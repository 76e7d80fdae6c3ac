' Fits a planar mapping from source points to destination points, using weighted point couples
' that callers add, read and remove before calling Solve. Solve picks the model from the couple
' count: one couple gives a translation, two give a rotation plus uniform scale, and three or more
' give a weighted least-squares affine fit about the two clouds' barycenters, solved with
' Math.NET. The result is cached in mSolution, which Solve, Add and GetAndRemoveAt reset to
' Nothing, so GetSolutionParameters and GetSolutionMapper are meaningful only after a successful
' Solve. The shared error helpers then measure the residuals of any mapper against a list of
' couples.
Option Strict On
Option Explicit On 

Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics.LinearAlgebra

Public Class CubeAffineRemappingSolver

    Public Enum SolveResult
        TooFewPoints
        ''' <summary>
        ''' Solve also returns this when the two couples coincide in source or destination, when the
        ''' 6x6 solve throws, or when the result holds NaN.
        ''' </summary>
        NoSolution 'variance to small, points all aligned, ill conditioned couples, ...
        Success
    End Enum
    ''' <summary>
    ''' Order matters: in the two-couple case, index 0 is the anchor that maps exactly onto its
    ''' destination. Stored instances may be shared with callers when added or read without cloning.
    ''' </summary>
    Private mPtCouples As New List(Of PointCouple)(8)
    ''' <summary>
    ''' A source/destination pair with a weight; the default weight is 1, and Solve uses only the
    ''' weight's absolute value relative to the largest one.
    ''' </summary>
    Public Class PointCouple
        Public srcCoords As Types.co2d
        Public dstCoords As Types.co2d
        Public weight As Single
        Public Sub New()
            srcCoords.SetAllZero()
            dstCoords.SetAllZero()
            weight = 1
        End Sub
        Public Sub New(other As PointCouple)
            srcCoords = other.srcCoords
            dstCoords = other.dstCoords
            weight = other.weight
        End Sub
        Public Sub New(sX As Double, sY As Double, dX As Double, dY As Double, w As Single)
            Me.srcCoords.setxy(sX, sY)
            Me.dstCoords.setxy(dX, dY)
            Me.weight = w
        End Sub
        Public Sub SetValues(sX As Double, sY As Double, dX As Double, dY As Double, w As Single)
            Me.srcCoords.setxy(sX, sY)
            Me.dstCoords.setxy(dX, dY)
            Me.weight = w
        End Sub
        Public Function Clone() As PointCouple
            Return New PointCouple(Me)
        End Function
    End Class
    ''' <summary>
    ''' Cached result of the last successful Solve; Nothing means none is valid, and
    ''' GetSolutionMapper then returns Nothing.
    ''' </summary>
    Private mSolution As CubeAffineRemapping.AffineParameters = Nothing
    ''' <summary>
    ''' Invalidates the cached solution; called when the couple set changes through Add or
    ''' GetAndRemoveAt, and at the start of Solve.
    ''' </summary>
    Private Sub SetModified()
        mSolution = Nothing
    End Sub

    Public Function GetCount() As Integer
        Return mPtCouples.Count
    End Function
    ''' <summary>
    ''' With cloneIt False the solver keeps the caller's instance, so later edits through SetValues
    ''' show up in the next Solve. Returns the new couple's index.
    ''' </summary>
    Public Function Add(ptCpl As PointCouple, cloneIt As Boolean) As Integer
        If (cloneIt) Then
            ptCpl = ptCpl.Clone()
        End If
        mPtCouples.Add(ptCpl)
        SetModified()
        Return mPtCouples.Count - 1
    End Function
    ''' <summary>
    ''' With cloneIt False the returned instance is the stored one, so edits to it change the
    ''' solver's data.
    ''' </summary>
    Public Function GetAt(index As Integer, cloneIt As Boolean) As PointCouple
        Dim ret = mPtCouples.ElementAt(index)
        If (cloneIt) Then
            ret = ret.Clone()
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Returns the removed instance itself, not a copy.
    ''' </summary>
    Public Function GetAndRemoveAt(index As Integer) As PointCouple
        Dim ret = mPtCouples.ElementAt(index)
        RemoveAt(index)
        SetModified()
        Return ret
    End Function
    Public Sub RemoveAt(index As Integer)
        mPtCouples.RemoveAt(index)
    End Sub
    ''' <summary>Affine remapper strartegy. it's based on the following procedure:
    ''' <para>1 - Calculate the barycenter of the two source and destination point cloud</para>
    ''' <para>4 - Solve the linear system</para>
    ''' </summary>
    Public Function Solve() As SolveResult
        ' Clearing first means every failure path below leaves no solution rather than a stale
        ' one.
        Me.SetModified()
        Dim nPtCouples As Int32 = GetCount()
        If (nPtCouples < 3) Then
            Select Case (nPtCouples)
                ' One couple gives a pure translation: a=e=1, b=d=0, and c, f are the coordinate
                ' differences.
                Case 1
                    Dim ptCpl = GetAt(0, False)
                    mSolution = New CubeAffineRemapping.AffineParameters()
                    mSolution.a = 1
                    mSolution.b = 0
                    mSolution.c = ptCpl.dstCoords.x - ptCpl.srcCoords.x
                    mSolution.d = 0
                    mSolution.e = 1
                    mSolution.f = ptCpl.dstCoords.y - ptCpl.srcCoords.y
                    Return SolveResult.Success
                ' Two couples give a similarity (rotation plus uniform scale), built so that
                ' couple 0 maps exactly onto its destination and the segment to couple 1 is turned
                ' and stretched to match.
                Case 2
                    Dim srcP = GetAt(0, False)
                    Dim dstP = GetAt(1, False)
                    'calculates length
                    Dim lenSrc = dstP.srcCoords.opSub(srcP.srcCoords).VectorLength2D()
                    Dim lenDst = dstP.dstCoords.opSub(srcP.dstCoords).VectorLength2D()
                    ' Coincident source or destination points give no direction or scale to match.
                    If (lenSrc = 0 Or lenDst = 0) Then
                        Return SolveResult.NoSolution
                    End If
                    ' E.g. source points (0,0),(1,0) with destinations (0,0),(0,2) give scale 2.
                    Dim scale As Double = lenDst / lenSrc

                    'calculate angle between vectors
                    'src vector x,y
                    Dim dx_s = dstP.srcCoords.x - srcP.srcCoords.x
                    Dim dy_s = dstP.srcCoords.y - srcP.srcCoords.y
                    'dst vector x,y
                    Dim dx_d = dstP.dstCoords.x - srcP.dstCoords.x
                    Dim dy_d = dstP.dstCoords.y - srcP.dstCoords.y

                    ' The rotation is the destination segment's direction minus the source
                    ' segment's; a zero x component takes plus or minus pi/2 from the sign of y.
                    ' In the example: pi/2 - 0 = pi/2.
                    Dim angle As Double
                    If (dx_d <> 0) Then
                        angle = Math.Atan2(dy_d, dx_d)
                    Else
                        angle = If(dy_d > 0, 1, -1) * Math.PI * (1 / 2)
                    End If
                    If (dx_s <> 0) Then
                        angle -= Math.Atan2(dy_s, dx_s)
                    Else
                        angle -= If(dy_s > 0, 1, -1) * Math.PI * (1 / 2)
                    End If
                    Dim theCos As Double = Math.Cos(angle)
                    Dim theSin As Double = Math.Sin(angle)

                    ' Read as x' = a·x + b·y + c and y' = d·x + e·y + f, c and f subtract the
                    ' rotated, scaled source point 0 from destination point 0. In the example cos
                    ' is 0 and sin is 1, so a=0, b=-2, d=2, e=0, c=f=0, and (1,0) maps to (0,2).
                    ' Barycenters are left unset in this branch and the one above.
                    mSolution = New CubeAffineRemapping.AffineParameters()
                    mSolution.a = theCos * scale
                    mSolution.b = -theSin * scale
                    mSolution.c = -theCos * scale * srcP.srcCoords.x + theSin * scale * srcP.srcCoords.y + srcP.dstCoords.x
                    mSolution.d = theSin * scale
                    mSolution.e = theCos * scale
                    mSolution.f = -theSin * scale * srcP.srcCoords.x - theCos * scale * srcP.srcCoords.y + srcP.dstCoords.y
                    Return SolveResult.Success
                ' Zero couples.
                Case Else
                    Return SolveResult.TooFewPoints
            End Select
        End If

        'at least 3 "active" point couples are required
        '1- calculate the maximum of all absolute weights
        Dim maxWeight As Single = 0
        ' Normalizing by the largest absolute weight keeps every w in 0..1; e.g. weights 2, 4, -8
        ' give 0.25, 0.5, 1.
        For Each ptCpl In mPtCouples
            maxWeight = Math.Max(maxWeight, Math.Abs(ptCpl.weight))
        Next
        ' All-zero weights would divide by zero below; using 1 instead leaves every w at 0.
        If (maxWeight <= 0) Then
            maxWeight = 1
        End If
        '2- calculate the barycenters of the two point clouds (weights are not considered)
        Dim baryCntr_src As Types.co2d
        Dim baryCntr_dst As Types.co2d
        baryCntr_src.SetAllZero()
        baryCntr_dst.SetAllZero()
        ' Unweighted means, e.g. sources (0,0),(2,0),(0,2) give (2/3, 2/3); the fit below works on
        ' coordinates relative to these.
        For iPtCpl = 0 To (nPtCouples - 1)
            Dim ptCpl = GetAt(iPtCpl, cloneIt:=False)
            baryCntr_src = baryCntr_src.opAdd(ptCpl.srcCoords)
            baryCntr_dst = baryCntr_dst.opAdd(ptCpl.dstCoords)
        Next
        baryCntr_src = baryCntr_src.opDiv(nPtCouples)
        baryCntr_dst = baryCntr_dst.opDiv(nPtCouples)
        '4- write linear system coefficients
        Dim aCoeffs As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6)
        Dim bConstants As New MathNet.Numerics.LinearAlgebra.Double.DenseVector(6)
        For iPtCpl As Integer = 0 To (nPtCouples - 1)
            Dim ptCpl = GetAt(iPtCpl, cloneIt:=False)
            Dim w As Double = Math.Abs(ptCpl.weight) / maxWeight
            Dim Xs As Double = ptCpl.srcCoords.x - baryCntr_src.x
            Dim Ys As Double = ptCpl.srcCoords.y - baryCntr_src.y
            Dim Xd As Double = ptCpl.dstCoords.x - baryCntr_dst.x
            Dim Yd As Double = ptCpl.dstCoords.y - baryCntr_dst.y
            aCoeffs(0, 0) += w * Xs * Xs
            aCoeffs(0, 1) += w * Xs * Ys
            aCoeffs(0, 2) += w * Xs
            aCoeffs(0, 3) += 0
            aCoeffs(0, 4) += 0
            aCoeffs(0, 5) += 0
            aCoeffs(1, 0) += w * Xs * Ys
            aCoeffs(1, 1) += w * Ys * Ys
            aCoeffs(1, 2) += w * Ys
            aCoeffs(1, 3) += 0
            aCoeffs(1, 4) += 0
            aCoeffs(1, 5) += 0
            aCoeffs(2, 0) += w * Xs
            aCoeffs(2, 1) += w * Ys
            aCoeffs(2, 2) += w * 1
            aCoeffs(2, 3) += 0
            aCoeffs(2, 4) += 0
            aCoeffs(2, 5) += 0
            aCoeffs(3, 0) += 0
            aCoeffs(3, 1) += 0
            aCoeffs(3, 2) += 0
            aCoeffs(3, 3) += w * Xs * Xs
            aCoeffs(3, 4) += w * Xs * Ys
            aCoeffs(3, 5) += w * Xs
            aCoeffs(4, 0) += 0
            aCoeffs(4, 1) += 0
            aCoeffs(4, 2) += 0
            aCoeffs(4, 3) += w * Xs * Ys
            aCoeffs(4, 4) += w * Ys * Ys
            aCoeffs(4, 5) += w * Ys
            aCoeffs(5, 0) += 0
            aCoeffs(5, 1) += 0
            aCoeffs(5, 2) += 0
            aCoeffs(5, 3) += w * Xs
            aCoeffs(5, 4) += w * Ys
            aCoeffs(5, 5) += w * 1
            bConstants(0) += w * Xs * Xd
            bConstants(1) += w * Ys * Xd
            bConstants(2) += w * Xd
            bConstants(3) += w * Xs * Yd
            bConstants(4) += w * Ys * Yd
            bConstants(5) += w * Yd
        Next
        Dim solutions As DenseVector
        Try
            ' Any exception from the Math.NET solve is reported as NoSolution.
            solutions = DirectCast(aCoeffs.Solve(bConstants), DenseVector)
        Catch ex As System.Exception
            Return SolveResult.NoSolution
        End Try
        ' NaN entries are rejected as well, so a stored solution never contains NaN.
        For Each d In solutions
            If (Double.IsNaN(d)) Then
                Return SolveResult.NoSolution
            End If
        Next
        ' Unlike the one- and two-couple cases, this solution also stores both barycenters, since
        ' a..f relate centred source coordinates to centred destination coordinates.
        mSolution = New CubeAffineRemapping.AffineParameters()
        mSolution.srcBarycenter = baryCntr_src
        mSolution.a = (solutions(0))
        mSolution.b = (solutions(1))
        mSolution.c = (solutions(2))
        mSolution.d = (solutions(3))
        mSolution.e = (solutions(4))
        mSolution.f = (solutions(5))
        mSolution.dstBarycenter = baryCntr_dst
        Return SolveResult.Success
    End Function
    Public Function GetSolutionParameters() As CubeAffineRemapping.AffineParameters
        Return mSolution
    End Function
    ''' <summary>
    ''' Builds a new mapper from the cached parameters on each call; returns Nothing until a Solve
    ''' succeeds.
    ''' </summary>
    Public Function GetSolutionMapper() As CubeAffineRemapping
        If (IsNothing(mSolution)) Then
            Return Nothing
        End If
        Return New CubeAffineRemapping(mSolution)
    End Function
    ''' <summary>
    ''' Residual per couple as destination minus mapped source, in list order, so a perfect fit
    ''' gives (0,0) for each.
    ''' </summary>
    Public Shared Function CalculateDirectErrors(mapper As CubeAffineRemapping, points As List(Of PointCouple)) As List(Of Types.co2d)
        Dim nPoints As Int32 = points.Count
        Dim ret As List(Of Types.co2d) = New List(Of Types.co2d)(nPoints)
        For iPt As Int32 = 0 To nPoints - 1
            Dim srcPt = points(iPt).srcCoords
            Dim dstPt = points(iPt).dstCoords
            Dim mappedSrcPt = mapper.ApplyDirect(srcPt)
            Dim direrr As Types.co2d
            direrr.x = dstPt.x - mappedSrcPt.x
            direrr.y = dstPt.y - mappedSrcPt.y
            ret.Add(direrr)
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Maps each destination back with ApplyInverse and returns mapped minus source, the reverse
    ''' sign convention of CalculateDirectErrors.
    ''' </summary>
    Public Shared Function CalculateInverseErrors(mapper As CubeAffineRemapping, points As List(Of PointCouple)) As List(Of Types.co2d)
        Dim nPoints = points.Count
        Dim ret As List(Of Types.co2d) = New List(Of Types.co2d)(nPoints)
        For iPt As Int32 = 0 To nPoints - 1
            Dim srcPt = points(iPt).dstCoords
            Dim dstPt = points(iPt).srcCoords
            Dim mappedSrcPt = mapper.ApplyInverse(srcPt)
            Dim inverr As Types.co2d
            inverr.x = mappedSrcPt.x - dstPt.x
            inverr.y = mappedSrcPt.y - dstPt.y
            ret.Add(inverr)
        Next
        Return ret
    End Function
End Class
