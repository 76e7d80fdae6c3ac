Imports System.Globalization

Namespace NumParser

    Public Class Localized

        ''' <summary>
        ''' Legge un numero scritto con il separatore decimale della lingua dell'utente o con il
        ''' punto; se il testo non e' un numero restituisce valDefault.
        ''' </summary>
        Public Shared Function Str2Double(ByVal testo As String, ByVal valDefault As Double) As Double
            Dim valore As Double
            If Double.TryParse(testo, NumberStyles.Float, CultureInfo.CurrentCulture, valore) Then Return valore
            If Double.TryParse(testo, NumberStyles.Float, CultureInfo.InvariantCulture, valore) Then Return valore
            Return valDefault
        End Function
    End Class

End Namespace
