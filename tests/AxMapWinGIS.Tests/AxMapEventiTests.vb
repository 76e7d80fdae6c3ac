Imports AxMapWinGIS
Imports Xunit

' Eventi del controllo MapWinGIS inoltrati da AxMapEventMulticaster al controllo AxMap.
Public Class AxMapEventiTests

    <Fact>
    Public Sub MouseDown_GiungeAlGestoreDiAxMapConMittenteEValori()
        Using mappa As New AxMap()
            Dim mittente As Object = Nothing
            Dim ricevuto As _DMapEvents_MouseDownEvent = Nothing
            AddHandler mappa.MouseDownEvent, Sub(s, e)
                                                 mittente = s
                                                 ricevuto = e
                                             End Sub

            ' The multicaster receives calls in the form the native control raises them and raises
            ' the matching event on the wrapped AxMap.
            Dim relay As New AxMapEventMulticaster(mappa)
            relay.MouseDown(1, 2, 150, 320)

            ' The sender is the AxMap itself, not the multicaster.
            Assert.Same(mappa, mittente)
            Assert.Equal(1S, ricevuto.button)
            Assert.Equal(2S, ricevuto.shift)
            Assert.Equal(150, ricevuto.x)
            Assert.Equal(320, ricevuto.y)
        End Using
    End Sub

    <Fact>
    Public Sub BeforeVertexDigitized_IlVerticeSpostatoDalGestoreTornaAlControllo()
        Using mappa As New AxMap()
            AddHandler mappa.BeforeVertexDigitized, Sub(s, e)
                                                        e.pointX = 100.0
                                                        e.pointY = 200.0
                                                    End Sub

            ' The coordinates are passed ByRef, and the values set by the handler are written back
            ' into x and y.
            Dim x As Double = 101.3, y As Double = 198.7
            Call New AxMapEventMulticaster(mappa).BeforeVertexDigitized(x, y)

            ' The handler's values replace the originals 101.3 and 198.7.
            Assert.Equal(100.0, x)
            Assert.Equal(200.0, y)
        End Using
    End Sub

End Class
