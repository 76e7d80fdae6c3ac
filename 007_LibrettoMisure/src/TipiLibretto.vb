''' <summary>
''' Un punto consegnato dal libretto (stazione o punto battuto) con le coordinate, gli scarti dalla
''' media e gli indici di provenienza. IndS e IndP sono 1-based; IndP = 0 indica una stazione. Tipo
''' 0 = valido, -1 = fuori tolleranza, -10 = copia fusa nella media.
''' </summary>
Public Structure CtPunti
    Public Nome As String
    Public Cx As Double
    Public Cy As Double
    Public Cz As Double
    Public dx As Double
    Public dy As Double
    Public dz As Double
    Public Info As String
    Public IndS As Integer
    Public IndP As Integer
    Public Tipo As Short
End Structure

''' <summary>
''' Una lettura fuori tolleranza: stazione (con il suo numero d'ordine se ripetuta), punto, indici
''' 1-based nel libretto e tipo di misura, che sceglie la descrizione nell'elenco.
''' </summary>
Public Structure FuoriTolleranza
    Public Stazione As String
    Public NumeroOrdine As Short
    Public Punto As String
    Public IndStazione As Integer
    Public IndPunto As Integer
    Public TipoMisura As Short
End Structure

''' <summary>
''' Riga della griglia delle misure: stazione e punto (1-based) del libretto da cui proviene.
''' </summary>
Public Structure IndGriD
    Public stazione As Integer
    Public punto As Integer
End Structure

''' <summary>
''' Rappresentazione angolare: 0 centesimale (come la voce 0 della lista), 1 sessagesimale.
''' </summary>
Public Enum enAngleFormat As Short
    FullDegrees = 0
    Seconds = 1
End Enum
