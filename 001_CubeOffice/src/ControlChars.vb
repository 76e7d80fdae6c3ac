''' <summary>
''' Caratteri di controllo del programma: SOH separa i campi nelle righe dei file del lavoro;
''' gli altri sono quelli di Microsoft.VisualBasic.ControlChars, che questa classe nasconde.
''' </summary>
Public NotInheritable Class ControlChars
    Public Const SOH As Char = ChrW(1)
    Public Const CrLf As String = Microsoft.VisualBasic.ControlChars.CrLf
    Public Const NewLine As String = Microsoft.VisualBasic.ControlChars.NewLine
    Public Const Quote As Char = Microsoft.VisualBasic.ControlChars.Quote
End Class
