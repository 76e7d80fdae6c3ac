''' <summary>
''' Punto nello spazio del libretto (coordinate reali).
''' </summary>
Public Structure Punto3D
    Dim x As Double
    Dim y As Double
    Dim z As Double
End Structure

''' <summary>
''' Linea dello schema del libretto, dalla stazione Punto1 al punto osservato Punto2; Colore è
''' l'indice della tabella colori.
''' </summary>
Public Structure LineeLib
    Dim Punto1 As String
    Dim Punto2 As String
    Dim StartL As Punto3D
    Dim EndL As Punto3D
    Dim Colore As Short
End Structure

''' <summary>
''' Comandi che gli altri moduli inviano alla finestra principale con rito.ExternalCommand.
''' </summary>
Public NotInheritable Class RitOffice
    Public Enum Commands As Short
        ' ExternalCommand non ha un caso per questo codice (18 è libero fra i sottocomandi 8-17
        ' e il 21).
        ApriTabLibrettoMisure = 18
    End Enum
End Class
