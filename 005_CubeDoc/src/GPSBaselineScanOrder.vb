''' <summary>
''' Modalità di scansione delle baseline
''' </summary>
Public Enum GPSBaselineScanOrder
    ''' <summary>
    ''' Partendo dalla prima survey fino alla fine del fieldbook
    ''' </summary>
    soFromFirstToLast

    ''' <summary>
    ''' Partendo dalla fine del Fieldbook all'inizio
    ''' </summary>
    soFromLastToFirst
End Enum
