' Sends the active document's selected drawing entities, topographic points and raster images to a
' running CAD program as command-line text over DDE. TrasmettiEntita walks the selected entities
' and then the selected points, builds one command string per item and hands each string to
' InviaComando. InviaComando opens a fresh DdeClient conversation to the service name chosen by
' SelVerCAD and executes the string there. CalcNumSel supplies the total that scales the progress
' bar, and ValToTxt turns numbers into dot-decimal text. TrasmettiRaster saves an image to a
' temporary bitmap and drives the attach sequence over a single conversation.
Imports CubeDoc.Types
Imports NDde.Client

Public Class CAD_DDE

    ''' <summary>
    ''' Every send goes through InviaComando. On the first failure the wait cursor and progress bar
    ''' are reset and the routine returns, so items already sent stay in the drawing and the
    ''' remaining ones are not sent.
    ''' </summary>
    Sub TrasmettiEntita()
        Dim MyDoc As CubeDoc.CubeDocument = getActiveDocument()
        MyDoc.GetLayers()
        Dim pts As CubeDoc.CubePuntiTopo = MyDoc.GetPuntiTopo()
        Dim iden As CubeDoc.CubeEntDisPianta = MyDoc.GetEntDisPianta()
        Dim NumEntita As Integer
        Dim nv As Integer
        Dim i As Integer
        Dim mystr As String
        Dim NEnt As Integer
        Dim NEntCurr As Integer
        'disattivo il modo punto pi?entemente
        mystr = "_.-osnap _off" + vbCr + Chr(27)
        If InviaComando(mystr) = False Then
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        rito.ProgBar.Value = 0
        rito.ProgBar.Visible = True

        'scrive gli elementi grafici
        CalcNumSel(NEnt)
        NEntCurr = 0
        Dim Lato1 As CubeDoc.Types.co3d
        Dim Lato2 As CubeDoc.Types.co3d

        Dim Offset As Single

        ' Entities are read by 1-based index. Deleted and unselected ones are skipped and do not
        ' advance the progress.
        NumEntita = iden.GetCount
        For nv = 1 To NumEntita
            Dim curr As Disegno
            curr = iden.EntDisPiantaByIndex(nv)
            If curr.Tipo <> CubeDoc.Types.EntityTypeEnum.Deleted And curr.Sel = True Then
                NEntCurr += 1
                ' Percentage of items done: the 3rd of 12 selected items gives 25.
                rito.ProgBar.Value = (NEntCurr / NEnt) * 100
                Select Case curr.Tipo
                    'LINEA
                    Case CubeDoc.Types.EntityTypeEnum.Line, CubeDoc.Types.EntityTypeEnum.Line
                        'invio il comando per creare la linea
                        mystr = "_.line " + curr.Vertex(1).x.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(1).y.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(1).z.ToString.Trim.Replace(",", ".") + " " + curr.Vertex(2).x.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(2).y.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(2).z.ToString.Trim.Replace(",", ".") + vbCr + Chr(27)
                        If InviaComando(mystr) = False Then
                            Cursor.Current = Cursors.Default
                            rito.ProgBar.Value = 0
                            rito.ProgBar.Visible = False
                            Exit Sub
                        End If
                        'POLILINEA e AREE
                    Case CubeDoc.Types.EntityTypeEnum.Hatch, CubeDoc.Types.EntityTypeEnum.Hatch, CubeDoc.Types.EntityTypeEnum.Polyline, CubeDoc.Types.EntityTypeEnum.Polyline
                        'invio il comando per creare la polilinea
                        mystr = "_.3dpoly "
                        If InviaComando(mystr) = False Then
                            Cursor.Current = Cursors.Default
                            rito.ProgBar.Value = 0
                            rito.ProgBar.Visible = False
                            Exit Sub
                        Else    ' invio le coordinare di un vertice
                            For i = 1 To curr.Num
                                mystr = curr.Vertex(i).x.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(i).y.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(i).z.ToString.Trim.Replace(",", ".") + " "
                                If InviaComando(mystr) = False Then
                                    Cursor.Current = Cursors.Default
                                    rito.ProgBar.Value = 0
                                    rito.ProgBar.Visible = False
                                    Exit Sub
                                End If
                            Next
                            'chiudo il comando 3dpoly e passo al successivo
                            mystr = vbCr + Chr(27)
                            If InviaComando(mystr) = False Then
                                Cursor.Current = Cursors.Default
                                rito.ProgBar.Value = 0
                                rito.ProgBar.Visible = False
                                Exit Sub
                            End If
                        End If
                    Case CubeDoc.Types.EntityTypeEnum.Face3D
                        'invio il comando per creare le linee delle quote 3P
                        mystr = "_.3dface " + curr.Vertex(1).x.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(1).y.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(1).z.ToString.Trim.Replace(",", ".") + " " + curr.Vertex(2).x.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(2).y.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(2).z.ToString.Trim.Replace(",", ".") + " " + curr.Vertex(3).x.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(3).y.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(3).z.ToString.Trim.Replace(",", ".") + " " + vbCr + Chr(27)
                        If InviaComando(mystr) = False Then
                            Cursor.Current = Cursors.Default
                            rito.ProgBar.Value = 0
                            rito.ProgBar.Visible = False
                            Exit Sub
                        End If
                    Case CubeDoc.Types.EntityTypeEnum.Circle
                        'invio il comando per creare la linea
                        mystr = "_.circle " + curr.Vertex(1).x.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(1).y.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(1).z.ToString.Trim.Replace(",", ".") + " " + curr.Vertex(2).x.ToString.Trim.Replace(",", ".") + vbCr
                        If InviaComando(mystr) = False Then
                            Cursor.Current = Cursors.Default
                            rito.ProgBar.Value = 0
                            rito.ProgBar.Visible = False
                            Exit Sub
                        End If
                    Case CubeDoc.Types.EntityTypeEnum.Arc
                        ' Vertex(1) is the centre, Vertex(2).x the radius, Vertex(2).y an angle in
                        ' radians and Vertex(2).z a span added to it. Sin and Cos of the angle
                        ' plus pi/2 give cos and minus sin. So for centre 0,0, radius 2, angle 0
                        ' and span pi/2, Lato1 is 2,0 and Lato2 is 0,-2.
                        Lato1.x = curr.Vertex(1).x + curr.Vertex(2).x * Math.Sin(curr.Vertex(2).y + Math.PI / 2)
                        Lato1.y = curr.Vertex(1).y + curr.Vertex(2).x * Math.Cos(curr.Vertex(2).y + Math.PI / 2)
                        Lato1.z = curr.Vertex(1).z
                        'calcolo le coordinate dell'estremo del secondo lato
                        Lato2.x = curr.Vertex(1).x + curr.Vertex(2).x * Math.Sin(curr.Vertex(2).y + curr.Vertex(2).z + Math.PI / 2)
                        Lato2.y = curr.Vertex(1).y + curr.Vertex(2).x * Math.Cos(curr.Vertex(2).y + curr.Vertex(2).z + Math.PI / 2)
                        Lato2.z = curr.Vertex(1).z
                        'invio il comando per creare l'arco
                        mystr = "_.arc _c " + curr.Vertex(1).x.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(1).y.ToString.Trim.Replace(",", ".") + "," + curr.Vertex(1).z.ToString.Trim.Replace(",", ".") + " " + Lato2.x.ToString.Trim.Replace(",", ".") + "," + Lato2.y.ToString.Trim.Replace(",", ".") + " " + Lato1.x.ToString.Trim.Replace(",", ".") + "," + Lato1.y.ToString.Trim.Replace(",", ".") + vbCr
                        If InviaComando(mystr) = False Then
                            Cursor.Current = Cursors.Default
                            rito.ProgBar.Value = 0
                            rito.ProgBar.Visible = False
                            Exit Sub
                        End If
                    Case CubeDoc.Types.EntityTypeEnum.Point
                        'invio il comando per creare un punto
                        mystr = "_.point " + ValToTxt(curr.Vertex(1).x) + "," + ValToTxt(curr.Vertex(1).y) + "," + ValToTxt(curr.Vertex(1).z) + vbCr + Chr(27)
                        If InviaComando(mystr) = False Then
                            Cursor.Current = Cursors.Default
                            rito.ProgBar.Value = 0
                            rito.ProgBar.Visible = False
                            Exit Sub
                        End If
                    Case CubeDoc.Types.EntityTypeEnum.Text
                        ' Setting values above 13 use the dash form of the text command, and lower
                        ' values use the plain form. Both send insertion point, height Vertex(2).x
                        ' times CharFact, rotation and the string. The rotation converts radians
                        ' to degrees and reverses the direction: a Vertex(2).y of pi/2 becomes 360
                        ' - 90 = 270.
                        If My.Settings.AcadVer > 13 Then
                            mystr = "_.-text " + ValToTxt(curr.Vertex(1).x) + "," + ValToTxt(curr.Vertex(1).y) + "," + ValToTxt(curr.Vertex(1).z) + " " + ValToTxt(curr.Vertex(2).x * CharFact) + " " + ValToTxt(360 - (curr.Vertex(2).y * 180 / Math.PI)) + " " + curr.Stri + vbCrLf + Chr(27)
                        Else
                            mystr = "_.text " + ValToTxt(curr.Vertex(1).x) + "," + ValToTxt(curr.Vertex(1).y) + "," + ValToTxt(curr.Vertex(1).z) + " " + ValToTxt(curr.Vertex(2).x * CharFact) + " " + ValToTxt(360 - (curr.Vertex(2).y * 180 / Math.PI)) + " " + curr.Stri + vbCrLf + Chr(27)
                        End If
                        'invio il comando per inserire il testo
                        If InviaComando(mystr) = False Then
                            Cursor.Current = Cursors.Default
                            rito.ProgBar.Value = 0
                            rito.ProgBar.Visible = False
                            Exit Sub
                        End If
                End Select
                ' Sel is cleared only after a successful send, because any failure returns before
                ' this line.
                curr.Sel = False

            End If
        Next
        ' scrive i punti topografici
        Dim Npt As Integer = pts.GetCount
        For nv = 1 To Npt
            Dim curr As CubeDoc.CubePuntoTopo
            curr = pts.PointByIndex(nv)
            If curr.Nome <> "" And curr.Sel Then
                NEntCurr += 1
                rito.ProgBar.Value = (NEntCurr / NEnt) * 100
                'inserisce prima il punto
                mystr = "_.point " + ValToTxt(curr.Pos.x) + "," + ValToTxt(curr.Pos.y) + "," + ValToTxt(curr.Pos.z) + vbCr
                If InviaComando(mystr) = False Then
                    Cursor.Current = Cursors.Default
                    rito.ProgBar.Value = 0
                    rito.ProgBar.Visible = False
                    Exit Sub
                End If
                'inserisce il numero identificativo con una piccola croce davanti
                Offset = (curr.HFont * CharFact) / 1000
                mystr = "_.line " + ValToTxt(curr.Pos.x - Offset) + "," + ValToTxt(curr.Pos.y) + "," + ValToTxt(curr.Pos.z) + " " + ValToTxt(curr.Pos.x + Offset) + "," + ValToTxt(curr.Pos.y) + "," + ValToTxt(curr.Pos.z) + " " + vbCr + Chr(27)
                If InviaComando(mystr) = False Then
                    Cursor.Current = Cursors.Default
                    rito.ProgBar.Value = 0
                    rito.ProgBar.Visible = False
                    Exit Sub
                End If
                ' The vertical segment completes the cross centred on the point.
                mystr = "_.line " + ValToTxt(curr.Pos.x) + "," + ValToTxt(curr.Pos.y - Offset) + "," + ValToTxt(curr.Pos.z) + " " + ValToTxt(curr.Pos.x) + "," + ValToTxt(curr.Pos.y + Offset) + "," + ValToTxt(curr.Pos.z) + " " + vbCr + Chr(27)
                If InviaComando(mystr) = False Then
                    Cursor.Current = Cursors.Default
                    rito.ProgBar.Value = 0
                    rito.ProgBar.Visible = False
                    Exit Sub
                End If
                ' Same version switch as for entity text, with the label rotation fixed at 0.
                If My.Settings.AcadVer > 13 Then
                    mystr = "_.-text " + ValToTxt(curr.Pos.x + Offset / 3) + "," + ValToTxt(curr.Pos.y - (8 / 3 * Offset)) + "," + ValToTxt(curr.Pos.z) + " " + ValToTxt(Offset * 2) + " 0 " + curr.Nome + vbCrLf + Chr(27)
                Else
                    mystr = "_.text " + ValToTxt(curr.Pos.x + Offset / 3) + "," + ValToTxt(curr.Pos.y - (8 / 3 * Offset)) + "," + ValToTxt(curr.Pos.z) + " " + ValToTxt(Offset * 2) + " 0 " + curr.Nome + vbCrLf + Chr(27)
                End If
                'invio il comando per inserire il testo
                If InviaComando(mystr) = False Then
                    Cursor.Current = Cursors.Default
                    rito.ProgBar.Value = 0
                    rito.ProgBar.Visible = False
                    Exit Sub
                End If
            End If
        Next
        Cursor.Current = Cursors.Default
        rito.ProgBar.Value = 0
        rito.ProgBar.Visible = False
    End Sub
    ''' <summary>
    ''' Sends the raster with index idImg from the active document. The bitmap is written under a
    ''' name made from FileRaster with its last three characters replaced by _1.bmp. It is then
    ''' attached at Origine with scale pD.
    ''' </summary>
    Sub TrasmettiRaster(ByVal idImg As Short)
        'immagine originale presa dall'immagine sorgente
        Dim curr As CubeDoc.Types.RasterImage = getActiveDocument().GetEntRaster().EntRasterByIndex(idImg)
        Dim pD As Single
        Dim AppDDE As String = ""
        Dim mystr As String
        Dim RasterPath As String = curr.FileRaster.Substring(0, curr.FileRaster.Length - 3) & "_1.bmp"

        Cursor.Current = Cursors.WaitCursor
        'inserisce la versione di AutoCAD nella stringa AppDDE 
        SelVerCAD(AppDDE)

        'calcola la dimensione in m. dell'immagine 
        pD = curr.Bmp.Width * curr.FattScalaX
        If curr.Bmp.HorizontalResolution > 0 Then
            Dim DimImg As Single = CSng(curr.Bmp.Width / (curr.Bmp.HorizontalResolution / 2.54) * 10)
            pD = pD / DimImg
        End If
        'controllo se il file esiste e lo cancello
        Try
            If IO.File.Exists(RasterPath) = True Then
                IO.File.Delete(RasterPath)
            End If
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2049) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try
        'comincio la trasmissione
        Try
            ' Unlike InviaComando, this sequence uses one conversation for all of its commands.
            ' Each Execute waits up to 60000 ms.
            Using client As New DdeClient(AppDDE, "system")
                'scrive il file temporaneo per la trasmissione
                curr.Bmp.Save(RasterPath, Imaging.ImageFormat.Bmp)
                'apro il canale di comunicazione 
                client.Connect()
                'disattivo la richiesta dei celle parametri
                mystr = "_.filedia 0" + vbCr
                client.Execute(mystr, 60000)
                'invio il comando di inserimento immagine
                mystr = "_.-image _Attach" + vbCr
                client.Execute(mystr, 60000)
                'invio il path/nome del file e il p.di inserzione e la dimensione
                mystr = """" + RasterPath + """" + vbCr + ValToTxt(curr.Origine.x) + "," + ValToTxt(curr.Origine.y) + " " + ValToTxt(pD) + " 0" + vbCr
                client.Execute(mystr, 60000)
                'comando zoom est per fare visuaqlizzare l'immagine 
                mystr = "_.zoom _e" + vbCr
                client.Execute(mystr, 60000)
                'riattivo la richiesta dei celle parametri
                mystr = "_.filedia 1" + vbCr
                client.Execute(mystr, 60000)
            End Using
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2050) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Opens a new DDE conversation on the system topic for every command, so each polyline vertex
    ''' costs its own connect. Returns True when Execute completes. Any exception shows message 2050
    ''' and returns False, and every caller stops on False.
    ''' </summary>
    Private Function InviaComando(ByVal MyCommand As String) As Boolean
        Dim AppDDE As String = ""

        'inserisce la versione di AutoCAD nella stringa AppDDE 
        SelVerCAD(AppDDE)
        Try
            Using client As New DdeClient(AppDDE, "system")
                'apro il canale di comunicazione 
                client.Connect()
                'invio il comando 
                client.Execute(MyCommand, 60000)
            End Using
            InviaComando = True
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2050) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            InviaComando = False
        End Try
    End Function
    ''' <summary>
    ''' Has the signature of the DdeClient Disconnected event and shows messages 2051 and 2052.
    ''' </summary>
    Private Sub OnDisconnected(ByVal sender As Object, ByVal args As DdeDisconnectedEventArgs)

        MessageBox.Show(MsgLoader.GetMsg(2051), MsgLoader.GetMsg(2052), MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Writes into nes the selected entity count plus the selected topographic point count, as
    ''' reported by the document's two collections.
    ''' </summary>
    Private Sub CalcNumSel(ByRef nes As Integer)
        Dim MyDoc As CubeDoc.CubeDocument = getActiveDocument()
        MyDoc.GetLayers()
        Dim pts As CubeDoc.CubePuntiTopo = MyDoc.GetPuntiTopo()
        Dim iden As CubeDoc.CubeEntDisPianta = MyDoc.GetEntDisPianta()
        nes = iden.CountSelected()
        nes = nes + pts.CountSelected()
    End Sub
    'esegue la conversione del numero nella stringa da inviare
    Private Function ValToTxt(ByVal Number As Double) As String
        ' ToString follows the current culture, so 1,5 from a comma-decimal culture becomes 1.5
        ' and keeps the comma free to separate coordinates.
        Return Number.ToString.Trim.Replace(",", ".")
    End Function
    'ricava la versione di AutoCAD con cui creare il canale di comunicazione
    Private Sub SelVerCAD(ByRef AppDDE As String)
        ' Setting values 0 to 16 map to DDE service names, with several values sharing one name.
        ' Any other value, negatives included, falls to the R17 name. The result is returned
        ' through the ByRef argument.
        Select Case My.Settings.AcadVer
            Case 0
                AppDDE = "AutoCAD LT.DDE"
            Case 1
                AppDDE = "AutoCAD.R13.DDE"
            Case 2
                AppDDE = "AutoCAD.R14.DDE"
            Case 3
                AppDDE = "AutoCAD.R15.DDE"
            Case 4
                AppDDE = "AutoCAD.R15.DDE"
            Case 5
                AppDDE = "AutoCAD.R16.DDE"
            Case 6
                AppDDE = "AutoCAD.R16.DDE"
            Case 7
                AppDDE = "AutoCAD.R16.DDE"
            Case 8
                AppDDE = "AutoCAD.R17.DDE"
            Case 9
                AppDDE = "AutoCAD.R17.DDE"
            Case 10
                AppDDE = "AutoCAD.R17.DDE"
            Case 11
                AppDDE = "AutoCAD.R18.DDE"
            Case 12
                AppDDE = "AutoCAD.R18.DDE"
            Case 13
                AppDDE = "AutoCAD.R18.DDE"
            Case 14
                AppDDE = "AutoCAD.R19.DDE"
            Case 15
                AppDDE = "AutoCAD.R19.DDE"
            Case 16
                AppDDE = "AutoCAD.R20.DDE"
            Case Else
                AppDDE = "AutoCAD.R17.DDE"
        End Select


    End Sub

End Class
