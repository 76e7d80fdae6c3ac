' Looks up message text by id through a function registered with setExternalGetMsg, which must be
' called before GetMsg.
Namespace Obsolete_MsgLoader_LibrettoMisure

    Public Delegate Function ExternalGtMessage(ByVal id As Integer) As String

    Public Class MsgLoader

        Public Shared Sub setExternalGetMsg(ByVal extGetMsg As ExternalGtMessage)
            GetMsgDelegate = extGetMsg
        End Sub

        Private Shared GetMsgDelegate As ExternalGtMessage = Nothing

        Public Shared Function GetMsg(ByVal id As Integer) As String
            ' Turns each literal backslash-n pair into a line break.
            Return GetMsgDelegate.Invoke(id).Replace("\n", vbNewLine)
        End Function


    End Class

End Namespace
