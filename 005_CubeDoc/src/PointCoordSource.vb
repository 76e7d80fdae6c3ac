''' <summary>
''' Una sorgente di coordinate di un punto topografico: tipo della sorgente, uid dell'oggetto del
''' libretto da cui provengono (stazione, baseline, misura) e coordinate. È un tipo valore: chi lo
''' legge da una lista ne riceve una copia.
''' </summary>
Public Structure PointCoordSource
    Public srcType As PointCoordSourceType
    Public uidOfSourceObj As Long
    Public coords As Types.co3d
    Public isNew As Boolean

    Public Function Clone() As PointCoordSource
        Return Me
    End Function

    ''' <summary>
    ''' Segna la sorgente come non valida: tipo Invalid, uid non valido e coordinate NaN.
    ''' </summary>
    Public Sub SetAsNotValid()
        srcType = PointCoordSourceType.Invalid
        uidOfSourceObj = CubeUniqueIDDatabase.uidInvalid
        coords.SetAllNaNs()
        isNew = False
    End Sub
End Structure
