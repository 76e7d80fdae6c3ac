''' <summary>
''' Holds a named plane z = c1·x + c2·y + c3, where a blank Nome doubles as the deletion mark:
''' MarkAsDeleted and Dispose blank it and IsDeleted tests for it. InterpolaQuota evaluates the
''' plane at (x, y); for example, c1 = 0.01, c2 = 0, c3 = 100 at x = 200 gives 102.
''' DifferenzaDiQuota subtracts zRef from that value.
''' </summary>
Public Class CubePianoCalcolo
    Implements IDisposable

    Private disposed As Boolean = False
    Private mOwner As CubePianiDiCalcolo

    Public Nome As String
    Public c1 As Double
    Public c2 As Double
    Public c3 As Double

    Public Sub New(ByVal Owner As CubePianiDiCalcolo)
        mOwner = Owner

        Nome = ""
        c1 = 0
        c2 = 0
        c3 = 0
    End Sub

    Public Function GetOwner() As CubePianiDiCalcolo
        Return mOwner
    End Function

    Public Function IsDeleted() As Boolean
        Return (Nome = "")
    End Function

    Public Sub MarkAsDeleted()
        Nome = ""
    End Sub

    Public Function InterpolaQuota(ByVal x As Double, ByVal y As Double) As Double
        Return (x * c1 + y * c2 + c3)
    End Function

    Public Function DifferenzaDiQuota(ByVal x As Double, ByVal y As Double, ByVal zRef As Double) As Double
        Return (x * c1 + y * c2 + c3 - zRef)
    End Function

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If disposed = False Then
            If disposing Then
                mOwner = Nothing
                Nome = ""
            End If
            disposed = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
