' Stand-in for the NDde library (DDE client): there is no DDE here, so no server answers and Connect fails as NDde does when the program is not running.
Namespace NDde

    ''' <summary>
    ''' Errore di una conversazione DDE.
    ''' </summary>
    Public Class DdeException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace

Namespace NDde.Client

    Public Class DdeDisconnectedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Client DDE per il servizio e l'argomento dati. Connect solleva DdeException: nessun
    ''' programma risponde al servizio.
    ''' </summary>
    Public Class DdeClient
        Implements IDisposable

        Private ReadOnly Service As String
        Private ReadOnly Topic As String

        Public Sub New(ByVal service As String, ByVal topic As String)
            Me.Service = service
            Me.Topic = topic
        End Sub

        Public Sub Connect()
            Throw New NDde.DdeException("The client failed to initiate a conversation with " & Service & "|" & Topic & ".")
        End Sub

        Public Sub Execute(ByVal command As String, ByVal timeout As Integer)
            Throw New InvalidOperationException("The client is not connected.")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
