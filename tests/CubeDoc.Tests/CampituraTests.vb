Imports System.IO
Imports CubeDoc
Imports CubeDoc.Types
Imports Xunit

' La campitura (tipo 7) tiene nello stesso vettore i vertici del contorno e, dopo, quelli del
' riempimento: Num resta il numero dei vertici del contorno, come lo usa GeneraCampitura.
Public Class CampituraTests

    Public Sub New()
        AppShared.FolderSetter.setExternalGetDataFolder(Function() Path.GetTempPath())
        AppShared.MsgLoader.setExternalGetMsg(Function(id) "Layer " & id)
    End Sub

    <Fact>
    Public Sub Campitura_RiempimentoDopoIlContorno_NumContaIlContorno()
        Dim doc As New CubeDocument(New CubeDocument.CreateCubeDocumentOptions())
        Dim campitura As Disegno = doc.GetEntDisPianta().AddNewEntityOfType(7)
        campitura.Num = 4
        ReDim campitura.Vertex(4)
        ' il riempimento si aggiunge in coda, come in GeneraCampitura
        ReDim Preserve campitura.Vertex(campitura.Num + 6)
        Assert.Equal(4, campitura.Num)
        Assert.Equal(10, campitura.GetVertexCount())
        ' la copia resta una campitura con lo stesso contorno
        Assert.Equal(4, campitura.Clone().Num)

        ' una polilinea segue il suo vettore
        Dim polilinea As Disegno = doc.GetEntDisPianta().AddNewEntityOfType(8)
        polilinea.Num = 4
        ReDim Preserve polilinea.Vertex(10)
        Assert.Equal(10, polilinea.Num)
    End Sub

End Class
