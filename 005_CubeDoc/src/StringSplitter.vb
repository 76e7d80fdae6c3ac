''' <summary>
''' Divide una riga di testo nei campi separati da sep; fields(0) è il primo campo (il tag di riga).
''' </summary>
Public Class StringSplitter
    Public fields As List(Of String)

    Public Sub New(sep As String, line As String)
        fields = New List(Of String)(If(line, "").Split(New String() {sep}, StringSplitOptions.None))
    End Sub
End Class
