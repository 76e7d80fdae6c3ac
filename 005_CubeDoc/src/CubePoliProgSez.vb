''' <summary>
''' Entità di un progetto di sezioni (profilo o sezione): polilinea 2D Vertex2D con i dati di
''' disegno e i riferimenti al progetto (idPrg) e alla sezione (idSez). TipoProg 0 = eliminata.
''' </summary>
Public Class CubePoliProgSez
    Private mOwner As CubeEntProgSez
    Public TipoProg As Short
    Public Colore As Short
    Public Layer As Short
    Public Num As Integer
    Public Spessore As Short
    Public Stri As String
    Public StriNomi As String
    Public idPrg As Short
    Public idSez As Short
    Public OffSetAsse As Double
    Public TipoLin As Short
    Public PtoProf1 As Short
    Public PtoProf2 As Short
    Public PtoProf3 As Short
    Public NumBlocco As Short
    Public Sel As Boolean
    Public Vertex2D() As Types.co2d

    Public Sub New(ByVal Owner As CubeEntProgSez)
        mOwner = Owner
        Stri = ""
        StriNomi = ""
        ReDim Vertex2D(0)
    End Sub

    Public Function GetOwner() As CubeEntProgSez
        Return mOwner
    End Function

    Public Function IsDeleted() As Boolean
        Return TipoProg = 0
    End Function
End Class
