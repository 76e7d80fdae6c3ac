Imports System.Runtime.InteropServices

''' <summary>This is the base class for all measuretypes</summary>
Public MustInherit Class CubeBaseMeasureType
    Implements IDisposable

    Protected mOwner As CubeBaseStationType
    Protected mUIDValue As Int64

    Public MustOverride Sub Unregister()
    Public MustOverride Function DeleteLogically() As Boolean

    Public Sub New(Owner As CubeBaseStationType, uidValue As Int64)
        mOwner = Owner
        mUIDValue = uidValue
    End Sub

    Public Function GetOwner() As CubeBaseStationType
        Return mOwner
    End Function
    Public Function GetUIDValue() As Int64
        Return mUIDValue
    End Function
    ''' <summary>
    ''' Returns the previous UID so the caller can translate the value read from file into a new
    ''' one.
    ''' </summary>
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
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Unregister runs only on the first Dispose(True). disposedValue is set even when
        ' disposing is False, so a later Dispose(True) skips Unregister.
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
