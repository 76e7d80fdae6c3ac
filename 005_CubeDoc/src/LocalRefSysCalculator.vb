' Holds the calculation parameters set through SetCalcParams and reports the outcome of Calculate
' as a CalcResultEnum.
Imports RefSystemDatum

Public Class LocalRefSysCalculator
    Public Structure CalcParams
        Public basePts As GeoPlusLocalsPtList
        Public ellMajorAxis As Double
        Public ellMinorAxis As Double

        ''' <summary>
        ''' Clears the point list and restores the default ellipsoid axis values.
        ''' </summary>
        Public Sub Reset()
            basePts = Nothing
            ellMajorAxis = 6378137.0
            ellMinorAxis = 6356752.3142
        End Sub
    End Structure

    Public Enum CalcResultEnum
        crFailed = 0
        crNotEnoughPoints = 1
        crSucceeded = 2
    End Enum

    Private mCalcParams As CalcParams

    Public Sub New()
        mCalcParams.Reset()
    End Sub

    Public Sub SetCalcParams(cp As CalcParams)
        mCalcParams = cp
    End Sub

    Public Function Calculate() As CalcResultEnum
        ' OrElse short-circuits, so GetCount is never called on a Nothing list; a Nothing or empty
        ' list gives crNotEnoughPoints.
        If IsNothing(mCalcParams.basePts) OrElse mCalcParams.basePts.GetCount() < 1 Then
            Return CalcResultEnum.crNotEnoughPoints
        Else
            Return CalcResultEnum.crFailed
        End If
    End Function
End Class
