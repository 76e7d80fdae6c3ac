' Shows the active CAD document on a web map inside the form's WebBrowser control. On load it
' checks that the internet can be reached, navigates to an HTML page whose JavaScript functions do
' the drawing, and starts TimerLoad. The timer waits until the page reports ReadyState Complete,
' then calls the drawing routine for the map kind in tipo at most once. Each drawing routine walks
' the document's topographic points, plan drawing entities and contours on visible layers. It
' converts every coordinate from CAD to WGS84 through CalcGPS and hands the results, in degrees,
' to the page's script functions drawPoint, drawLine and setMapView.
Option Explicit On

Imports MappeInternet.FunzioniMAPPE
Imports CubeDoc.Types
Imports AppShared.GlobalColorTable

Public Class frm_MappeOut

    ''' <summary>
    ''' Must be set by the caller before the form loads, because Load picks the HTML page from it
    ''' and the tick handler picks the drawing routine from it; the Resize handler reacts only to
    ''' the value 3.
    ''' </summary>
    Public tipo As Short
    '1 google-maps
    '2 bing-maps online
    Private OrigHtm As Short

    ''' <summary>
    ''' Holds the result of MappaCaricata; it stays false when no connection was found, which keeps
    ''' the tick handler from ever drawing.
    ''' </summary>
    Private MappaLoad As Boolean
    ''' <summary>
    ''' Set once drawing has begun and never cleared, so each form instance draws its content at
    ''' most once.
    ''' </summary>
    Private Disegnato As Boolean

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent
        Me.Text = MsgLoader.GetMsg(2211)
        ' Reads the page source from the registry (section mappe, key orightm, default 1);
        ' Convert.ToInt16 throws if the stored text is not a whole number in Short range.
        OrigHtm = Convert.ToInt16(GetSetting(ChiaveRegistroN, "mappe", "orightm", "1"))
        ' MappaCaricata handles only 1 (page file under the data folder) and 2 (remote page), so
        ' any other stored number, such as 0 or 7, falls back to 1.
        If Not (OrigHtm = 1) And Not (OrigHtm = 2) Then
            OrigHtm = 1
        End If
    End Sub

    ''' <summary>
    ''' Returns False without navigating or starting the timer when no connection is found, so the
    ''' tick handler never draws. Otherwise it starts navigation and arms TimerLoad, because
    ''' Navigate returns before the page and its scripts are loaded.
    ''' </summary>
    Private Function MappaCaricata() As Boolean

        If CheckForInternetConnection() = False Then
            MessageBox.Show(MsgLoader.GetMsg(2212), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        'Carico il file Maps\googlemapdis.htm o Maps\bingmapdis.htm:
        'questo contiene tutte le funzioni javascript sviluppate
        'per il disegno dei punti, contorni e per il posizionamento
        'della mappa stessa
        Dim filehtm As String = ""
        ' tipo picks the page family and OrigHtm picks its source; with a tipo other than 1 or 2
        ' no page is chosen, and the tick handler later matches no case, so nothing gets drawn.
        Select Case Me.tipo
            Case 1
                If OrigHtm = 1 Then
                    filehtm = getDataFolder() & "Maps\googlemapdis.htm"
                ElseIf OrigHtm = 2 Then
                    filehtm = "http://www.vendor-site.example"
                End If

            Case 2
                If OrigHtm = 1 Then
                    filehtm = getDataFolder() & "Maps\bingmapdis.htm"
                ElseIf OrigHtm = 2 Then
                    filehtm = "http://www.vendor-site.example"
                End If
        End Select

        Me.WebBrowser.Navigate(filehtm)
        ' The timer is armed only after navigation starts. Its first tick cannot run before Load
        ' has stored this function's result in MappaLoad, since both run on the UI thread.
        TimerLoad.Enabled = True
        Return True

    End Function

    ''' <summary>
    ''' Treats the network as reachable only if a stream to a fixed web address opens; any exception
    ''' from WebClient gives False. The request is synchronous, so the UI waits for it, and the
    ''' Using blocks dispose stream and client even on the early Return True.
    ''' </summary>
    Private Function CheckForInternetConnection() As Boolean
        Try
            Using client = New System.Net.WebClient()
                Using stream = client.OpenRead("http://www.vendor-site.example")
                    Return True
                End Using
            End Using
        Catch
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Draws the visible document content on the Google page in three passes (points, plan
    ''' entities, then contours) and finally recenters the map. Each coordinate goes through
    ''' CalcGPS.FromCADToWGS84 with the active measurement book's index. The first failed conversion
    ''' shows a warning and ends the whole routine, leaving on the map whatever was already drawn.
    ''' Results are treated as radians and turned into degrees before InvokeScript passes them to
    ''' the page.
    ''' </summary>
    Private Sub DisegnaSuGoogle()

        Dim d As CubeDoc.CubeDocument = getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = d.GetLayers()
        Dim pnt As CubeDoc.CubePuntiTopo = d.GetPuntiTopo()
        Dim cnt As CubeDoc.CubeContorni = d.GetContorni()
        Dim ent As CubeDoc.CubeEntDisPianta = d.GetEntDisPianta()

        ' Stops the polling timer, which has no further job once drawing starts; Disegnato already
        ' blocks re-entry while a modal warning box is open.
        TimerLoad.Enabled = False

        Dim n, np, nc, i As Integer
        Dim pt As CubeDoc.CubePuntoTopo
        Dim l1 As CubeDoc.Types.Layer
        Dim c1 As CubeDoc.Contorno
        Dim e1 As CubeDoc.Types.Disegno
        Dim col As Short

        Dim litude, longitude As Double
        Dim litudef, longitudef As Double
        Dim eleg As Double

        Dim gps As New CalcGPS()

        ' This local tipo hides the form's tipo field and is fixed at 0, so the If below always
        ' runs the drawing block.
        Dim tipo As Integer = 0

        Dim fixe As Boolean
        ' fixe is true only when the active measurement book's RifGPS equals 1, and it is passed
        ' unchanged to every conversion call.
        If var_global.LibrettiMisure(var_global.IndexLibrettoAttivo).RifGPS = 1 Then
            fixe = True
        Else
            fixe = False
        End If

        ' One five-slot argument array is reused for every script call. drawPoint gets latitude,
        ' longitude and name in slots 0 to 2; drawLine gets two endpoints in slots 0 to 3 and a
        ' hex color in slot 4.
        Dim oArgGoogle(4) As Object

        If tipo = 0 Then
            'disegno punti
            np = pnt.GetCount()
            ' The document collections are indexed from 1 to GetCount(), so an empty collection
            ' skips the loop.
            For n = 1 To np
                pt = pnt.PointByIndex(n)
                ' Only named points on visible layers are sent, and a point on a hidden layer is
                ' skipped without being converted.
                If layers.LayerByIndex(pt.Layer).visibile And pt.Nome <> "" Then
                    'converto la coordinata in wgs84
                    If gps.FromCADToWGS84(pt.Pos.x, pt.Pos.y, pt.Pos.z, IndexLibrettoAttivo, True, litude, longitude, fixe, True, eleg) Then
                        ' Radians to degrees: 0.7854 * 180 / 3.14159 gives about 45.0.
                        oArgGoogle(0) = litude * 180 / Math.PI
                        oArgGoogle(1) = longitude * 180 / Math.PI
                        oArgGoogle(2) = New String(pt.Nome)
                        ' InvokeScript runs the named function inside the loaded page, which is
                        ' why drawing waits for ReadyState Complete in the tick handler.
                        Me.WebBrowser.Document.InvokeScript("drawPoint", oArgGoogle)
                    Else
                        MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        gps = Nothing
                        Exit Sub
                    End If
                End If
            Next

            'disegno entita' di disegno in pianta

            nc = ent.GetCount()
            For n = 1 To nc
                e1 = ent.EntDisPiantaByIndex(n)
                l1 = layers.LayerByIndex(e1.Layer)
                ' Entities with a Tipo of 0 or below are skipped; among the rest only Tipo 1 and
                ' Tipo 8 have a case below, and other types are ignored.
                If l1.visibile And e1.Tipo > 0 Then

                    ' A Colore of -1 takes the layer's color. Either way, col is an index into
                    ' GlobalColorTable, and ColorToHex turns it into a hex string.
                    If e1.Colore = -1 Then
                        col = l1.colore
                    Else
                        col = e1.Colore
                    End If

                    Select Case e1.Tipo
                        ' A single line uses its vertices 1 and 2, and both must convert or the
                        ' routine stops.
                        Case 1
                            'linea
                            If gps.FromCADToWGS84(e1.Vertex(1).x, e1.Vertex(1).y, e1.Vertex(1).z, _
                                                  IndexLibrettoAttivo, True, litude, longitude, fixe, True, eleg) Then
                                'conversione del secondo punto della linea
                                If gps.FromCADToWGS84(e1.Vertex(2).x, e1.Vertex(2).y, e1.Vertex(2).z, _
                                                      IndexLibrettoAttivo, True, litudef, longitudef, fixe, True, eleg) Then
                                    oArgGoogle(0) = litude * 180 / Math.PI
                                    oArgGoogle(1) = longitude * 180 / Math.PI
                                    oArgGoogle(2) = litudef * 180 / Math.PI
                                    oArgGoogle(3) = longitudef * 180 / Math.PI
                                    oArgGoogle(4) = New String(ColorToHex(col))
                                    Me.WebBrowser.Document.InvokeScript("drawLine", oArgGoogle)
                                Else
                                    MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    gps = Nothing
                                    Exit Sub
                                End If
                            Else
                                MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                gps = Nothing
                                Exit Sub
                            End If

                        ' A polyline with Num vertices becomes Num - 1 separate drawLine calls.
                        ' With Num = 4 the segments are 1-2, 2-3 and 3-4, and a Num of 1 or less
                        ' draws nothing.
                        Case 8 'poly linea
                            ' Inner vertices are converted twice: once as the end of one segment
                            ' and once as the start of the next.
                            For i = 1 To e1.Num - 1
                                'conversione in wgs84 del singolo punto
                                If gps.FromCADToWGS84(e1.Vertex(i).x, e1.Vertex(i).y, e1.Vertex(i).z, _
                                                      IndexLibrettoAttivo, True, litude, longitude, fixe, True, eleg) Then
                                    'conversione del secondo punto della linea
                                    If gps.FromCADToWGS84(e1.Vertex(i + 1).x, e1.Vertex(i + 1).y, e1.Vertex(i + 1).z, _
                                                          IndexLibrettoAttivo, True, litudef, longitudef, fixe, True, eleg) Then
                                        oArgGoogle(0) = litude * 180 / Math.PI
                                        oArgGoogle(1) = longitude * 180 / Math.PI
                                        oArgGoogle(2) = litudef * 180 / Math.PI
                                        oArgGoogle(3) = longitudef * 180 / Math.PI
                                        oArgGoogle(4) = New String(ColorToHex(col))
                                        Me.WebBrowser.Document.InvokeScript("drawLine", oArgGoogle)
                                    Else
                                        MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        gps = Nothing
                                        Exit Sub
                                    End If
                                Else
                                    MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    gps = Nothing
                                    Exit Sub
                                End If
                            Next
                    End Select
                End If
            Next

            'disegno contorni

            nc = cnt.GetCount()
            For n = 1 To nc
                c1 = cnt.ContornoByIndex(n)
                ' A contour is drawn only if its layer is visible, its Tipo is positive and its
                ' vertex array exists; the vertex check keeps the loop from indexing Nothing.
                If layers.LayerByIndex(c1.layer).visibile And c1.Tipo > 0 And Not IsNothing(c1.vertex) Then
                    ' NumV vertices give NumV - 1 segments, and each segment is colored by the
                    ' ColTl entry of its starting vertex.
                    For i = 1 To c1.NumV - 1
                        ' The color codes fold into five fixed colors, with unknown codes drawn
                        ' black; for example, ColTl(i) = 5 falls in the 2, 5, 8 group and gives
                        ' #FF0000.
                        Select Case c1.ColTl(i)
                            Case 1, 4, 7
                                oArgGoogle(4) = New String("#000000")
                            Case 2, 5, 8
                                oArgGoogle(4) = New String("#FF0000")
                            Case 3, 6, 9
                                oArgGoogle(4) = New String("#00FF00")
                            Case 10
                                oArgGoogle(4) = New String("#0000FF")
                            Case 11
                                oArgGoogle(4) = New String("#FF00FF")
                            Case Else
                                oArgGoogle(4) = New String("#000000")
                        End Select
                        'conversione in wgs84 del singolo punto
                        If gps.FromCADToWGS84(c1.vertex(i).x, c1.vertex(i).y, c1.vertex(i).z, _
                                              IndexLibrettoAttivo, True, litude, longitude, fixe, True, eleg) Then
                            'conversione del secondo punto della linea
                            If gps.FromCADToWGS84(c1.vertex(i + 1).x, c1.vertex(i + 1).y, c1.vertex(i + 1).z, _
                                                  IndexLibrettoAttivo, True, litudef, longitudef, fixe, True, eleg) Then
                                oArgGoogle(0) = litude * 180 / Math.PI
                                oArgGoogle(1) = longitude * 180 / Math.PI
                                oArgGoogle(2) = litudef * 180 / Math.PI
                                oArgGoogle(3) = longitudef * 180 / Math.PI
                                ' Slot 4 already holds this segment's color from the Select above,
                                ' so only the four coordinates are refreshed here.
                                Me.WebBrowser.Document.InvokeScript("drawLine", oArgGoogle)
                            Else
                                MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                gps = Nothing
                                Exit Sub
                            End If
                        Else
                            MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            gps = Nothing
                            Exit Sub
                        End If
                    Next
                End If
            Next

            ' litude and longitude hold the last conversion: the last point, or the start of the
            ' last segment drawn. They keep the Double default of 0 when nothing visible was
            ' converted, and then the view is left alone. A real coordinate of exactly 0 also
            ' skips this step.
            If litude <> 0 And longitude <> 0 Then
                'visualizzo tutta l'area
                oArgGoogle(0) = litude * 180 / Math.PI
                oArgGoogle(1) = longitude * 180 / Math.PI
                oArgGoogle(2) = 15
                Me.WebBrowser.Document.InvokeScript("setMapView", oArgGoogle)
            End If

        End If

        gps = Nothing

    End Sub

    ''' <summary>
    ''' Builds an HTML-style #RRGGBB string from GlobalColorTable entry nc, padding each Hex()
    ''' result to two digits. For R=5, G=200, B=255 it returns #05C8FF, and any channel from 0 to
    ''' 255 yields two digits after padding.
    ''' </summary>
    Private Function ColorToHex(ByVal nc As Short) As String
        Dim strcol As String = "#"
        Dim col As String = Hex(GlobalColorTable.ColorTable(nc).R)
        If col.Length = 1 Then col = "0" & col
        strcol &= col
        col = Hex(GlobalColorTable.ColorTable(nc).G)
        If col.Length = 1 Then col = "0" & col
        strcol &= col
        col = Hex(GlobalColorTable.ColorTable(nc).B)
        If col.Length = 1 Then col = "0" & col
        strcol &= col
        Return strcol
    End Function


    ''' <summary>
    ''' Uses the same three passes, filters, conversion and stop-on-first-failure rule as
    ''' DisegnaSuGoogle, but for the Bing page. The script argument array has seven slots, and
    ''' colors go as separate red, green and blue numbers in slots 4 to 6 rather than as a hex
    ''' string.
    ''' </summary>
    Private Sub DisegnaSuBing()
        Dim d As CubeDoc.CubeDocument = getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = d.GetLayers()
        Dim pnt As CubeDoc.CubePuntiTopo = d.GetPuntiTopo()
        Dim cnt As CubeDoc.CubeContorni = d.GetContorni()
        Dim ent As CubeDoc.CubeEntDisPianta = d.GetEntDisPianta()

        TimerLoad.Enabled = False

        Dim n, np, nc As Integer
        Dim i As Short
        Dim pt As CubeDoc.CubePuntoTopo
        Dim l1 As CubeDoc.Types.Layer
        Dim c1 As CubeDoc.Contorno
        Dim e1 As CubeDoc.Types.Disegno
        Dim col As Short

        Dim litude, longitude As Double
        Dim litudef, longitudef As Double
        Dim eleg As Double

        Dim gps As New CalcGPS()

        ' As in DisegnaSuGoogle, this local tipo is 0 and hides the field, so the block below
        ' always runs.
        Dim tipo As Integer = 0

        Dim fixe As Boolean
        If var_global.LibrettiMisure(var_global.IndexLibrettoAttivo).RifGPS = 1 Then
            fixe = True
        Else
            fixe = False
        End If

        ' Slots 0 to 3 carry two endpoints in degrees (or latitude, longitude and name for
        ' drawPoint), and slots 4 to 6 carry the color channels; the array is reused across every
        ' call.
        Dim oArgBing(6) As Object

        If tipo = 0 Then
            'disegno punti
            np = pnt.GetCount()
            For n = 1 To np
                pt = pnt.PointByIndex(n)
                If layers.LayerByIndex(pt.Layer).visibile And pt.Nome <> "" Then
                    'converto la coordinata in wgs84
                    If gps.FromCADToWGS84(pt.Pos.x, pt.Pos.y, pt.Pos.z, IndexLibrettoAttivo, True, litude, longitude, fixe, True, eleg) Then
                        oArgBing(0) = litude * 180 / Math.PI
                        oArgBing(1) = longitude * 180 / Math.PI
                        oArgBing(2) = New String(pt.Nome)
                        Me.WebBrowser.Document.InvokeScript("drawPoint", oArgBing)
                    Else
                        MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        gps = Nothing
                        Exit Sub
                    End If
                End If
            Next

            'disegno entita' di disegno in pianta

            nc = ent.GetCount()
            For n = 1 To nc
                e1 = ent.EntDisPiantaByIndex(n)
                l1 = layers.LayerByIndex(e1.Layer)
                If l1.visibile And e1.Tipo > 0 Then

                    If e1.Colore = -1 Then
                        col = l1.colore
                    Else
                        col = e1.Colore
                    End If

                    Select Case e1.Tipo
                        Case 1
                            'linea
                            If gps.FromCADToWGS84(e1.Vertex(1).x, e1.Vertex(1).y, e1.Vertex(1).z, _
                                                  IndexLibrettoAttivo, True, litude, longitude, fixe, True, eleg) Then
                                'conversione del secondo punto della linea
                                If gps.FromCADToWGS84(e1.Vertex(2).x, e1.Vertex(2).y, e1.Vertex(2).z, _
                                                      IndexLibrettoAttivo, True, litudef, longitudef, fixe, True, eleg) Then
                                    oArgBing(0) = litude * 180 / Math.PI
                                    oArgBing(1) = longitude * 180 / Math.PI
                                    oArgBing(2) = litudef * 180 / Math.PI
                                    oArgBing(3) = longitudef * 180 / Math.PI
                                    ' The channels come straight from the table entry for col,
                                    ' which is the layer's color when the entity's Colore is -1.
                                    oArgBing(4) = GlobalColorTable.ColorTable(col).R
                                    oArgBing(5) = GlobalColorTable.ColorTable(col).G
                                    oArgBing(6) = GlobalColorTable.ColorTable(col).B
                                    Me.WebBrowser.Document.InvokeScript("drawLine", oArgBing)
                                Else
                                    MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    gps = Nothing
                                    Exit Sub
                                End If
                            Else
                                MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                gps = Nothing
                                Exit Sub
                            End If

                        Case 8 'poly linea
                            ' Uses the same segment walk as the Google version: Num - 1 segments,
                            ' each from vertex i to vertex i + 1.
                            For i = 1 To e1.Num - 1
                                'conversione in wgs84 del singolo punto
                                If gps.FromCADToWGS84(e1.Vertex(i).x, e1.Vertex(i).y, e1.Vertex(i).z, _
                                                      IndexLibrettoAttivo, True, litude, longitude, fixe, True, eleg) Then
                                    'conversione del secondo punto della linea
                                    If gps.FromCADToWGS84(e1.Vertex(i + 1).x, e1.Vertex(i + 1).y, e1.Vertex(i + 1).z, _
                                                          IndexLibrettoAttivo, True, litudef, longitudef, fixe, True, eleg) Then
                                        oArgBing(0) = litude * 180 / Math.PI
                                        oArgBing(1) = longitude * 180 / Math.PI
                                        oArgBing(2) = litudef * 180 / Math.PI
                                        oArgBing(3) = longitudef * 180 / Math.PI
                                        oArgBing(4) = GlobalColorTable.ColorTable(col).R
                                        oArgBing(5) = GlobalColorTable.ColorTable(col).G
                                        oArgBing(6) = GlobalColorTable.ColorTable(col).B
                                        Me.WebBrowser.Document.InvokeScript("drawLine", oArgBing)
                                    Else
                                        MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        gps = Nothing
                                        Exit Sub
                                    End If
                                Else
                                    MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    gps = Nothing
                                    Exit Sub
                                End If
                            Next
                    End Select
                End If
            Next

            'disegno contorni

            nc = cnt.GetCount()
            For n = 1 To nc
                c1 = cnt.ContornoByIndex(n)
                If layers.LayerByIndex(c1.layer).visibile And c1.Tipo > 0 And Not IsNothing(c1.vertex) Then
                    For i = 1 To c1.NumV - 1
                        ' Uses the same color folding as the Google version, written as numeric
                        ' channels; for example, code 11 gives 255, 0, 255.
                        Select Case c1.ColTl(i)
                            Case 1, 4, 7
                                oArgBing(4) = 0
                                oArgBing(5) = 0
                                oArgBing(6) = 0
                            Case 2, 5, 8
                                oArgBing(4) = 255
                                oArgBing(5) = 0
                                oArgBing(6) = 0
                            Case 3, 6, 9
                                oArgBing(4) = 0
                                oArgBing(5) = 255
                                oArgBing(6) = 0
                            Case 10
                                oArgBing(4) = 0
                                oArgBing(5) = 0
                                oArgBing(6) = 255
                            Case 11
                                oArgBing(4) = 255
                                oArgBing(5) = 0
                                oArgBing(6) = 255
                            Case Else
                                oArgBing(4) = 0
                                oArgBing(5) = 0
                                oArgBing(6) = 0
                        End Select
                        'conversione in wgs84 del singolo punto
                        If gps.FromCADToWGS84(c1.vertex(i).x, c1.vertex(i).y, c1.vertex(i).z, _
                                              IndexLibrettoAttivo, True, litude, longitude, fixe, True, eleg) Then
                            'conversione del secondo punto della linea
                            If gps.FromCADToWGS84(c1.vertex(i + 1).x, c1.vertex(i + 1).y, c1.vertex(i + 1).z, _
                                                  IndexLibrettoAttivo, True, litudef, longitudef, fixe, True, eleg) Then
                                oArgBing(0) = litude * 180 / Math.PI
                                oArgBing(1) = longitude * 180 / Math.PI
                                oArgBing(2) = litudef * 180 / Math.PI
                                oArgBing(3) = longitudef * 180 / Math.PI
                                Me.WebBrowser.Document.InvokeScript("drawLine", oArgBing)
                            Else
                                MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                gps = Nothing
                                Exit Sub
                            End If
                        Else
                            MessageBox.Show(MsgLoader.GetMsg(2213), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            gps = Nothing
                            Exit Sub
                        End If
                    Next
                End If
            Next

            ' Recenters on the last converted coordinate under the same zero test as in
            ' DisegnaSuGoogle.
            If litude <> 0 And longitude <> 0 Then
                'visualizzo tutta l'area
                oArgBing(0) = litude * 180 / Math.PI
                oArgBing(1) = longitude * 180 / Math.PI
                oArgBing(2) = 15
                Me.WebBrowser.Document.InvokeScript("setMapView", oArgBing)
            End If

        End If



        gps = Nothing

    End Sub

    ''' <summary>
    ''' Unloads the map page by replacing the browser's document text, then disposes the form and
    ''' its controls.
    ''' </summary>
    Private Sub frm_MappeOut_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.WebBrowser.DocumentText = ""
        Me.Dispose()
    End Sub

    Private Sub frm_MappeOut_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Load only starts navigation and the timer; the drawing itself waits for the page in
        ' TimerLoad_Tick.
        MappaLoad = MappaCaricata()
    End Sub

    Private Sub TimerLoad_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerLoad.Tick
        ' Polls until the page has fully loaded. Disegnato is set before the drawing call, so a
        ' later tick, even one pumped while a warning box is open, cannot start a second drawing,
        ' and a failed drawing is not retried.
        If Me.WebBrowser.ReadyState = WebBrowserReadyState.Complete And MappaLoad And Not Disegnato Then
            Select Case tipo
                Case 1 'google maps
                    Disegnato = True
                    DisegnaSuGoogle()

                Case 2 'bing maps
                    Disegnato = True
                    DisegnaSuBing()

            End Select
        End If
    End Sub

    Private Sub frm_MappeOut_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Only for tipo 3, passes the browser's size minus 16 pixels in each dimension to
        ' setMapSize; for example, 800 x 600 becomes 784 x 584.
        If Me.tipo = 3 Then
            Dim oArgDim(1) As Object
            oArgDim(0) = Me.WebBrowser.Width - 16
            oArgDim(1) = Me.WebBrowser.Height - 16
            Me.WebBrowser.Document.InvokeScript("setMapSize", oArgDim)
        End If
    End Sub
End Class
