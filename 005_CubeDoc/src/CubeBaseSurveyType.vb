''' <summary>Base class for groups of stations (job ID, survey code, client code, party, sector, ...)</summary>
Public MustInherit Class CubeBaseSurveyType
    Implements IDisposable

    Protected mOwner As CubeFieldbook
    Protected mUIDValue As Int64
    ''' <summary>
    ''' Protected here, unlike in the station and measure bases, so derived surveys can read and
    ''' set it.
    ''' </summary>
    Protected disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ''' <summary>Unregisters this survey (so updating the owner survey)  ''' </summary>
    Public MustOverride Sub Unregister()

    Public Sub New(Owner As CubeFieldbook, uidValue As Int64)
        mOwner = Owner
        mUIDValue = uidValue
    End Sub

    Public Function GetOwner() As CubeFieldbook
        Return mOwner
    End Function
    Public Function GetUIDValue() As Int64
        Return mUIDValue
    End Function
    Friend Function SetUIDValue(uidValue As Int64) As Int64 ' IMPORTANT, used only once, after reading from file! See Code and promemoria.txt
        Dim ret = mUIDValue
        mUIDValue = uidValue
        Return ret
    End Function
    Public Function ResetUIDValue() As Int64
        Dim ret = mUIDValue
        ' -1 is the marker this class uses for an inactive UID.
        mUIDValue = -1
        Return ret
    End Function

#Region "IDisposable Support"

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Unregister runs only on the first Dispose(True). Because disposedValue is set
        ' regardless, a finalizer-style Dispose(False) first prevents it.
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
