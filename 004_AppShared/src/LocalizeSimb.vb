''' <summary>
''' Gestore dei simboli dei punti (caricamento della tabella e disegno delle voci nelle liste),
''' implementato dal programma.
''' </summary>
Public Interface DrawSimbInterface

    ''' <summary>
    ''' Un simbolo: NumL poligonali, Vert contiene 2 * NumL vertici in [mm] dall'indice 1.
    ''' </summary>
    Structure Simboli
        Dim id As Short
        Dim Nome As String
        Dim NumL As Short
        Dim Vert() As PointF
    End Structure

    Property SimbLoaded As Boolean
    Sub CaricaListaSimboli(ByVal lista As ComboBox)
    Sub LoadSimboli()
    Sub ListSimboli_DrawItem(ByVal lista As ComboBox, ByVal sender As Object, ByVal e As DrawItemEventArgs)
End Interface

''' <summary>
''' Tiene il gestore dei simboli che il programma registra all'avvio, per le librerie che
''' disegnano le liste dei simboli.
''' </summary>
Public Class LocalizeSimb

    Private Shared SimbManager As DrawSimbInterface = Nothing

    Public Shared Sub setSimbManager(ByVal simb As DrawSimbInterface)
        SimbManager = simb
    End Sub

    Public Shared Function getSimbManager() As DrawSimbInterface
        Return SimbManager
    End Function
End Class
