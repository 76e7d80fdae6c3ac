Imports System.Runtime.InteropServices

''' <summary>This is the base class for all stations</summary>
Public MustInherit Class CubeBaseStationType
    Implements IDisposable
    ''' <summary>Get a reference to the owner of this station</summary>
    Protected mOwner As CubeSurvey
    ''' <summary>Get a unique identifier for this station</summary>
    Protected mUIDValue As Int64

    Public MustOverride Sub Unregister()
    Public MustOverride Function DeleteLogically() As Boolean
    Public MustOverride Function CalcBounds(Optional useTopoPointIfPossible As Boolean = True) As Types.coRect3d

    ''' <summary>Creates a station, to be added to the inner collection of a CubeSurvey</summary>
    ''' <param name="Owner">Passing a valid reference to a CubeSurvey as owner is strongly recommended; succh reference can be stull assigned with the 'SelSurvey' property of CuebFieldbook, </param>
    ''' <param name="uidValue">Used to define an "univoque identifier" for this station; passing a negative value will cause this station to be inactive until its UID takes a non-negative value. Just use its uidValue as an index.</param>
    Public Sub New(Owner As CubeSurvey, uidValue As Int64)
        mOwner = Owner
        mUIDValue = uidValue
    End Sub
    ''' <summary>Retrieves a reference to the safety owner survey. This is useful when the station is just created and its owner is still not assigned</summary>
    ''' <returns>A CubeSurvey reference, or _nothing</returns>
    Public Function GetOwner() As CubeSurvey
        Return mOwner
    End Function
    ''' <summary>Retrieves the unique identificator for this station</summary>
    ''' <returns>A nonnegative integer value, if the station is active (that is when it is registered into its owner survey), or a negative value, meaning this stationt is still inactive.</returns>
    Public Function GetUIDValue() As Int64
        Return mUIDValue
    End Function
    ''' <summary>used at loading a field data file, to set the UID in stations when they are set as active</summary>
    ''' <param name="uidValue">This is the UID read from file, associated with this station instance.</param>
    ''' <returns>THe old UID value i.e. the data read in file, to be traslated into a new one</returns>
    Friend Function SetUIDValue(uidValue As Int64) As Int64 ' IMPORTANT, used only once, after reading from file! See Code and promemoria.txt
        Dim ret = mUIDValue
        mUIDValue = uidValue
        Return ret
    End Function
    ''' <summary>Resets the UID of this station, so it will be considered inactive</summary>
    ''' <returns>The old UID value</returns>
    Public Function ResetUIDValue() As Int64
        Dim ret = mUIDValue
        mUIDValue = -1
        Return ret
    End Function


#Region "Interaction with CubeMeasure classes"

    ''' <summary>
    ''' Forwards to the owner survey according to the concrete measure type. Only
    ''' CubeGPSBaseline and CubeTPSMeasure are handled, and any other type throws
    ''' NotImplementedException. mOwner must be assigned before this is called.
    ''' </summary>
    Friend Sub RegisterMeasure(ms As CubeBaseMeasureType)
        If TypeOf ms Is CubeGPSBaseline Then
            mOwner.RegisterGPSBaseline(DirectCast(ms, CubeGPSBaseline))
        ElseIf TypeOf ms Is CubeTPSMeasure Then
            mOwner.RegisterTPSMeasure(DirectCast(ms, CubeTPSMeasure))
        Else
            Throw New NotImplementedException
        End If
    End Sub
    ''' <summary>
    ''' Same dispatch as RegisterMeasure. An unhandled measure type throws before the survey is
    ''' touched.
    ''' </summary>
    Friend Sub UnregisterMeasure(ms As CubeBaseMeasureType)
        If TypeOf ms Is CubeGPSBaseline Then
            mOwner.UnregisterGPSBaseline(DirectCast(ms, CubeGPSBaseline))
        ElseIf TypeOf ms Is CubeTPSMeasure Then
            mOwner.UnregisterTPSMeasure(DirectCast(ms, CubeTPSMeasure))
        Else
            Throw New NotImplementedException
        End If
    End Sub
    ''' <summary>
    ''' Returns the owner survey's result unchanged. Unhandled measure types throw instead of
    ''' returning False.
    ''' </summary>
    Friend Function DeleteMeasureLogically(ms As CubeBaseMeasureType) As Boolean
        If TypeOf ms Is CubeGPSBaseline Then
            Return mOwner.DeleteGPSBaselineLogically(DirectCast(ms, CubeGPSBaseline))
        ElseIf TypeOf ms Is CubeTPSMeasure Then
            Return mOwner.DeleteTPSMeasureLogically(DirectCast(ms, CubeTPSMeasure))
        Else
            Throw New NotImplementedException
        End If
    End Function

#End Region


#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Unregister runs only on the first Dispose(True). Because disposedValue is set even
        ' for disposing False, a later Dispose(True) skips Unregister.
        If Not Me.disposedValue Then
            If disposing Then
                Unregister()
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Me.Dispose(True)
    End Sub
#End Region

End Class
