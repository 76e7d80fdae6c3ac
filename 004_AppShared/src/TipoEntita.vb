''' <summary>
''' Tipo delle entita' del disegno in pianta (campo Tipo), con i codici numerici che il
''' programma salva e confronta.
''' </summary>
Public Enum TipoEntita
    Linea = 1
    Cerchio = 3
    Arco = 4
    Punto = 5
    Spline = 6
    RetangoloRiempito = 7
    Polilinea = 8
    Tetto = 9
    Testo = 10
    Quota = 11
    Quotatura = 12
    Poligono = 13
    Simbolo = 14
    Freccia = 15
End Enum
