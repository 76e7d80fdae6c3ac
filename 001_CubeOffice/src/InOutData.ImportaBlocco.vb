' Serializes selected section-project entities, with the distinct layers they use, into a text
' file, and imports a text file of layers, drawing entities and topographic points into the active
' document, shifting the imported geometry by the vector between two clicked points. Both routines
' put one record per line and separate fields with the character of code 1, use "[name]" lines as
' section headers and close each section with an "eob" line. The writer reads and changes the
' shared EntProgSez array. The reader depends on estrai splitting each line into StrEstr and
' returning 1 for a header or more than 1 for a data line. It tracks the current section in k,
' whether a "dm" line has been seen in k1, and how many records have been read in count.
Partial Public Class InOutData
    ''' <summary>
    ''' Makes two passes over EntProgSez from index 1, skipping index 0. The first pass counts the
    ''' records to write and collects their distinct layers. The second pass writes them. Only
    ''' elements with TipoProg &gt; 0 and Sel True are written, and Sel is cleared as each is
    ''' written, so a second call writes no entities unless they are selected again.
    ''' </summary>
    Public Sub SalvaBloccoSez(ByVal VersioneFile As Integer, ByVal NomeFileBlocco As String, ByVal OrigineX As Double, ByVal OrigineY As Double)
        Dim Layers As CubeDoc.CubeLayers = getActiveDocument().GetLayers()
        Dim layerOut() As CubeDoc.Types.Layer
        Dim count1 As Short
        Dim count2 As Integer
        Dim i, ix, ix1, ix2 As Integer
        Dim sep As String

        ' Any existing file is deleted first. The writer below also opens with append False, so
        ' any older content is replaced in either case.
        If FileReady(NomeFileBlocco) = True Then
            System.IO.File.Delete(NomeFileBlocco)
        End If
        Dim fs As New System.IO.StreamWriter(NomeFileBlocco, False, System.Text.Encoding.Default)

        ' Every field on every line is separated by the character of code 1, so names and texts
        ' can contain commas, spaces or tabs without adding extra fields.
        sep = ChrW(1)

        ' The upper bound equals the layer count and index 0 stays unused. With 5 layers the slots
        ' run 0..5 and at most slots 1..5 are filled, one per distinct layer.
        ReDim layerOut(Layers.GetCount)
        count1 = 0
        count2 = 0

        For i = 1 To EntProgSez.GetUpperBound(0)
            If EntProgSez(i).TipoProg > 0 And EntProgSez(i).Sel = True Then
                ' count2 counts only entities that have Vertex2D, because the second pass writes
                ' an "ep" record only for those, so the "dm" value matches the number of records.
                If Not IsNothing(EntProgSez(i).Vertex2D) Then count2 = count2 + 1 'esporto queste entita nel file
                ' This is a case-insensitive linear search by name. When nothing matches, the For
                ' counter ends at count1 + 1. On the first selected entity count1 is 0, the loop
                ' does not run and ix1 = 1 > 0, so the layer is added.
                For ix1 = 1 To count1
                    If String.Compare(Layers.LayerByIndex(EntProgSez(i).Layer).Nome, layerOut(ix1).Nome, True) = 0 Then Exit For
                Next ix1
                If ix1 > count1 Then
                    count1 = count1 + 1
                    layerOut(count1) = Layers.LayerByIndex(EntProgSez(i).Layer)
                End If
            End If
        Next i

        ' Shrinking to count1 makes GetUpperBound equal the number of collected layers for the
        ' write loop. With no selection, only slot 0 remains, no layer lines are written and "dm"
        ' is 0.
        ReDim Preserve layerOut(count1)


        ' scrivo testata del file CDD
        '-------------------------------------
        fs.WriteLine("[variabili]")
        fs.WriteLine("VersioneFile" + sep + VersioneFile.ToString.Trim)
        fs.WriteLine("VersioneSoftware" + sep + "" + NumeroVersioneSoftware.ToString.Trim)
        ' The origin is formatted by MyOutFormat with dec_coord decimals. The other numeric fields
        ' use plain ToString.
        fs.WriteLine("OrigineBlocco" + sep + MyOutFormat(OrigineX, dec_coord, 0) + sep + MyOutFormat(OrigineY, dec_coord, 0))
        fs.WriteLine("eob" + sep + "0")

        ' scrivo dimensioni layer 
        '---------------------------------
        fs.WriteLine("[layer]")
        fs.WriteLine("dm" + sep + count1.ToString.Trim)
        For ix2 = 1 To layerOut.GetUpperBound(0)
            ' The ten fields are bloccato, colore, LineTypeScale, no_print, Nome, spessore,
            ' tipo_linea, visibile, NomiOFF and SimbOFF, in the same order that ImportaBloccoTHP
            ' reads them from indexes 0 to 9. Booleans come out as True or False. A decimal comma
            ' becomes a dot so that Val can read the value back in any culture.
            fs.WriteLine(layerOut(ix2).bloccato.ToString.Trim + sep + layerOut(ix2).colore.ToString.Trim + sep + layerOut(ix2).LineTypeScale.ToString.Trim.Replace(",", ".") + sep + layerOut(ix2).no_print.ToString.Trim + sep + layerOut(ix2).Nome + sep + layerOut(ix2).spessore.ToString.Trim + sep + layerOut(ix2).tipo_linea.ToString.Trim + sep + layerOut(ix2).visibile.ToString.Trim + sep + layerOut(ix2).NomiOFF.ToString.Trim + sep + layerOut(ix2).SimbOFF.ToString.Trim)
        Next

        fs.WriteLine("eob" + sep + "0")

        ' scrivo dimensioni entita PROGETTO
        '---------------------------------
        fs.WriteLine("[entprogsez]")
        fs.WriteLine("dm" + sep + count2.ToString.Trim)

        For ix = 1 To EntProgSez.GetUpperBound(0)

            If EntProgSez(ix).TipoProg > 0 And EntProgSez(ix).Sel = True Then


                ' The layer is looked up by index here only so that its name can be written as the
                ' last field.
                Dim lay As CubeDoc.Types.Layer = Layers.LayerByIndex(EntProgSez(ix).Layer)
                ' The Nothing texts are replaced inside EntProgSez itself, so the change stays in
                ' the array after the call.
                If IsNothing(EntProgSez(ix).Stri) Then
                    EntProgSez(ix).Stri = ""
                End If
                If IsNothing(EntProgSez(ix).StriNomi) Then
                    EntProgSez(ix).StriNomi = ""
                End If
                If Not IsNothing(EntProgSez(ix).Vertex2D) Then
                    ' The "ep" record carries the layer both as an index and, last, as a name. The
                    ' vertex field holds the upper bound, not the count: a four-vertex Vertex2D
                    ' (0..3) writes 3, followed by 8 lines.
                    fs.WriteLine("ep" + sep + EntProgSez(ix).TipoProg.ToString.Trim + sep + EntProgSez(ix).Colore.ToString.Trim + sep + EntProgSez(ix).Layer.ToString.Trim + sep + EntProgSez(ix).Num.ToString.Trim + sep + EntProgSez(ix).Spessore.ToString.Trim + sep + EntProgSez(ix).Stri + sep + EntProgSez(ix).StriNomi + sep + EntProgSez(ix).idPrg.ToString.Trim + sep + EntProgSez(ix).idSez.ToString.Trim + sep + EntProgSez(ix).OffSetAsse.ToString.Trim.Replace(",", ".") + sep + EntProgSez(ix).TipoLin.ToString.Trim + sep + EntProgSez(ix).PtoProf1.ToString.Trim + sep + EntProgSez(ix).PtoProf2.ToString.Trim + sep + EntProgSez(ix).PtoProf3.ToString.Trim + sep + EntProgSez(ix).NumBlocco.ToString.Trim + sep + EntProgSez(ix).Vertex2D.GetUpperBound(0).ToString.Trim + sep + lay.Nome)
                    ' Each vertex, including index 0, takes two lines, x and then y, with commas
                    ' turned into dots.
                    For k = 0 To EntProgSez(ix).Vertex2D.GetUpperBound(0)
                        fs.WriteLine(EntProgSez(ix).Vertex2D(k).x.ToString.Trim.Replace(",", "."))
                        fs.WriteLine(EntProgSez(ix).Vertex2D(k).y.ToString.Trim.Replace(",", "."))
                    Next
                End If
                ' Sel is cleared for every exported entity, including those skipped for lacking
                ' Vertex2D.
                EntProgSez(ix).Sel = False
            End If

        Next ix

        ' chiudo il file temporaneo
        '---------------------------------
        fs.WriteLine("eob" + sep + "0")  'fine entprogsez

        fs.Close()
        fs.Dispose()

        layerOut = Nothing

    End Sub

    ''' <summary>
    ''' Section codes in k are 2 for layers, 3 for entities, 5 for topographic points and 0 after
    ''' "eob", where data lines are ignored until the next header. Every imported entity gets
    ''' NumBlocco. AttPtiDoppi is only ever set to True here, and only when a point is skipped
    ''' because its name already exists, so the caller must reset it. Sections applied before an
    ''' error stay in the document.
    ''' </summary>
    Public Sub ImportaBloccoTHP(ByVal FileAppunti As String, ByVal P1ClickX As Double, ByVal P1ClickY As Double, ByVal P1ClickZ As Double, ByVal P2ClickX As Double, ByVal P2ClickY As Double, ByVal P2ClickZ As Double, ByRef AttPtiDoppi As Boolean, ByVal NumBlocco As Short)
        Dim k, k1 As Short
        Dim it As Integer
        Dim file2 As System.IO.StreamReader

        Dim cube1 As CubeDoc.CubeDocument = getActiveDocument()
        Dim Layers As CubeDoc.CubeLayers = cube1.GetLayers()
        Dim PtiTopo As CubeDoc.CubePuntiTopo = cube1.GetPuntiTopo()
        Dim Ents As CubeDoc.CubeEntDisPianta = cube1.GetEntDisPianta()

        Dim nriga As String
        ' This is the same code-1 separator used by SalvaBloccoSez.
        Dim sep As String = System.Convert.ToChar(1)
        Dim TipoRiga As Short
        Dim NewLayer(0) As CubeDoc.Types.Layer
        Dim ix As Integer
        Dim count As Integer
        Dim NumVert As Integer
        Dim layo As Short
        Dim Layerimp As String


        file2 = New System.IO.StreamReader(FileAppunti)
        Try
            Do Until file2.EndOfStream
                nriga = file2.ReadLine()
                TipoRiga = estrai(sep, nriga)
                If TipoRiga = 1 Then

                    ' An unknown header leaves k unchanged, so its lines are still handled as the
                    ' previous section.
                    Select Case StrEstr(0)

                        Case "[layer]"
                            k = 2
                            k1 = 0
                            count = 0
                        Case "[entcad]"
                            k = 3
                            k1 = 0
                            count = 0
                        Case "[puntitopo]"
                            k = 5
                            k1 = 0
                            count = 0
                        Case Else
                            'altro genera errore ma il chiamante verificherà il file
                    End Select


                ElseIf TipoRiga > 1 Then

                    Select Case k
                        Case 2

                            ' importa i layer
                            '------------------------------------
                            Select Case StrEstr(0)
                                Case "dm"
                                    ' The array is sized from the "dm" value with slot 0 unused.
                                    ' More layer lines than declared overflow the array, and the
                                    ' outer Try catches that with code (4).
                                    ReDim NewLayer(Val(StrEstr(1)))
                                    k1 = 1
                                Case "eob"
                                    ' Layers are added only at "eob" and only when no layer of
                                    ' that name exists. An existing layer keeps its own attributes
                                    ' and the imported ones are dropped.
                                    For ix = 1 To count
                                        If Not (Layers.LayerExists(NewLayer(ix).Nome)) Then
                                            Layers.AddThisLayer(NewLayer(ix).Clone)
                                        End If
                                    Next ix
                                    k = 0
                                Case Else
                                    ' A layer line before "dm" aborts with code (1). Nothing from
                                    ' this section has been added yet at that point.
                                    If k1 = 1 Then
                                        count = count + 1
                                        NewLayer(count) = New CubeDoc.Types.Layer()
                                        ' Convert.ToBoolean accepts "True" or "False" in any case,
                                        ' and other text throws into the outer Catch. Val reads a
                                        ' leading number with a dot decimal and yields 0 for text
                                        ' that is not numeric.
                                        NewLayer(count).bloccato = System.Convert.ToBoolean(StrEstr(0))
                                        NewLayer(count).colore = Val(StrEstr(1))
                                        NewLayer(count).LineTypeScale = Val(StrEstr(2))
                                        NewLayer(count).no_print = System.Convert.ToBoolean(StrEstr(3))
                                        NewLayer(count).Nome = StrEstr(4)
                                        NewLayer(count).spessore = Val(StrEstr(5))
                                        NewLayer(count).tipo_linea = Val(StrEstr(6))
                                        NewLayer(count).visibile = System.Convert.ToBoolean(StrEstr(7))
                                        NewLayer(count).NomiOFF = System.Convert.ToBoolean(StrEstr(8))
                                        NewLayer(count).SimbOFF = System.Convert.ToBoolean(StrEstr(9))
                                    Else
                                        MessageBox.Show(MsgLoader.GetMsg(2437), MsgLoader.GetMsg(458) + " (1)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        file2.Close()
                                        file2.Dispose()
                                        Exit Sub
                                    End If
                            End Select


                        Case 3

                            ' importa le entita BLOCCO
                            '---------------------------------
                            Select Case StrEstr(0)
                                Case "dm"
                                    Ents.GetCount()
                                    ' Unlike the layer section, the "dm" value does not size
                                    ' anything here. It only allows the record lines that follow.
                                    k1 = 1
                                Case "eob"
                                    k = 0
                                Case Else
                                    If k1 = 1 Then
                                        Select Case StrEstr(0)
                                            Case "ec" ' inserimento di una nuova entità elemen.
                                                count = count + 1
                                                ' The entity is created in the document right away,
                                                ' so records before a later error remain. Fields 4
                                                ' and 6 are not read.
                                                Dim Ent As CubeDoc.Types.Disegno = Ents.AddNewEntityOfType(Val(StrEstr(1)))
                                                Ent.Colore = Val(StrEstr(2))
                                                Ent.Flag = Val(StrEstr(3))
                                                Ent.Num = Val(StrEstr(5))
                                                Ent.NumBlocco = NumBlocco
                                                Ent.Spessore = Val(StrEstr(7))
                                                Ent.Stri = StrEstr(8)
                                                Ent.StriNomi = StrEstr(9)
                                                Ent.TipoLin = Val(StrEstr(10))
                                                NumVert = Val(StrEstr(11))
                                                Layerimp = StrEstr(12)
                                                ' The layer is resolved by the name in field 12. An
                                                ' unknown name falls back to layer index 1.
                                                layo = LayerByName(Layerimp, False)
                                                If layo = -1 Then layo = 1
                                                Ent.Layer = layo
                                                ' NumVert is an upper bound, so NumVert + 1 vertices
                                                ' follow, each as three lines x, y and z. NumVert 2
                                                ' reads 9 lines.
                                                ReDim Ent.Vertex(NumVert)
                                                For it = 0 To NumVert
                                                    nriga = file2.ReadLine()
                                                    Ent.Vertex(it).x = Val(nriga)
                                                    nriga = file2.ReadLine()
                                                    Ent.Vertex(it).y = Val(nriga)
                                                    nriga = file2.ReadLine()
                                                    Ent.Vertex(it).z = Val(nriga)
                                                Next it
                                                ' The shift is P2 minus P1. With P1 = (10,20,0) and
                                                ' P2 = (15,18,1), vertex (100,50,3) becomes
                                                ' (105,48,4). In every branch Vertex(0) is left
                                                ' unmoved, and types not listed are not moved at
                                                ' all.
                                                Select Case Ent.Tipo
                                                    Case 1, 6, 8, 9, 11, 13, 15
                                                        ' Vertices 1..Num are shifted, which assumes Num is
                                                        ' at most NumVert.
                                                        For it = 1 To Ent.Num
                                                            Ent.Vertex(it).x = Ent.Vertex(it).x + P2ClickX - P1ClickX
                                                            Ent.Vertex(it).y = Ent.Vertex(it).y + P2ClickY - P1ClickY
                                                            Ent.Vertex(it).z = Ent.Vertex(it).z + P2ClickZ - P1ClickZ
                                                        Next it
                                                        ' Types 11, 13 and 15 replace the Flag read from
                                                        ' field 3 with the value from idSezioneLibero.
                                                        If Ent.Tipo = 11 Or Ent.Tipo = 13 Or Ent.Tipo = 15 Then
                                                            Ent.Flag = idSezioneLibero()
                                                        End If
                                                    ' For these types only vertex 1 is moved.
                                                    Case 3, 4, 5, 10
                                                        Ent.Vertex(1).x = Ent.Vertex(1).x + P2ClickX - P1ClickX
                                                        Ent.Vertex(1).y = Ent.Vertex(1).y + P2ClickY - P1ClickY
                                                        Ent.Vertex(1).z = Ent.Vertex(1).z + P2ClickZ - P1ClickZ
                                                    Case 7
                                                        ' With TipoLin > 0 every vertex from 1 to the upper
                                                        ' bound moves. With 0, -1 or -2 only vertices 1..Num
                                                        ' move. Any other negative value moves none.
                                                        If Ent.TipoLin > 0 Then
                                                            For it = 1 To Ent.Vertex.GetUpperBound(0)
                                                                Ent.Vertex(it).x = Ent.Vertex(it).x + P2ClickX - P1ClickX
                                                                Ent.Vertex(it).y = Ent.Vertex(it).y + P2ClickY - P1ClickY
                                                                Ent.Vertex(it).z = Ent.Vertex(it).z + P2ClickZ - P1ClickZ
                                                            Next it
                                                        ElseIf Ent.TipoLin = 0 Or Ent.TipoLin = -1 Or Ent.TipoLin = -2 Then
                                                            For it = 1 To Ent.Num
                                                                Ent.Vertex(it).x = Ent.Vertex(it).x + P2ClickX - P1ClickX
                                                                Ent.Vertex(it).y = Ent.Vertex(it).y + P2ClickY - P1ClickY
                                                                Ent.Vertex(it).z = Ent.Vertex(it).z + P2ClickZ - P1ClickZ
                                                            Next it
                                                        End If
                                                    Case 12
                                                        ' A fixed nine vertices move, and seven for type 14,
                                                        ' so the record must declare NumVert of at least 9
                                                        ' (or 7). A smaller NumVert raises an index error
                                                        ' that the outer Try catches with code (4).
                                                        For it = 1 To 9
                                                            Ent.Vertex(it).x = Ent.Vertex(it).x + P2ClickX - P1ClickX
                                                            Ent.Vertex(it).y = Ent.Vertex(it).y + P2ClickY - P1ClickY
                                                            Ent.Vertex(it).z = Ent.Vertex(it).z + P2ClickZ - P1ClickZ
                                                        Next it
                                                    Case 14
                                                        For it = 1 To 7
                                                            Ent.Vertex(it).x = Ent.Vertex(it).x + P2ClickX - P1ClickX
                                                            Ent.Vertex(it).y = Ent.Vertex(it).y + P2ClickY - P1ClickY
                                                            Ent.Vertex(it).z = Ent.Vertex(it).z + P2ClickZ - P1ClickZ
                                                        Next it
                                                End Select
                                            ' Only "ec" records are valid in this section. Any
                                            ' other tag aborts with code (2).
                                            Case Else
                                                MessageBox.Show(MsgLoader.GetMsg(2437), MsgLoader.GetMsg(458) + " (2)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                file2.Close()
                                                file2.Dispose()
                                                Exit Sub
                                        End Select
                                    Else
                                        ' An entity line before "dm" aborts with code (3).
                                        MessageBox.Show(MsgLoader.GetMsg(2437), MsgLoader.GetMsg(458) + " (3)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        file2.Close()
                                        file2.Dispose()
                                        Exit Sub
                                    End If
                            End Select

                        Case 5

                            ' importa i punti topografici
                            '----------------------------------
                            Select Case StrEstr(0)
                                Case "dm"
                                    PtiTopo.GetCount()
                                    k1 = 1
                                Case "eob"
                                    k = 0
                                Case Else

                                    ' Any failure inside a point record, such as a bad Convert,
                                    ' shows code (6) and stops the import.
                                    Try
                                        If k1 = 1 Then
                                            ' A point is imported only when idPtoByNomeByLib finds
                                            ' no point with that name for value 0. Otherwise it is
                                            ' skipped below.
                                            If idPtoByNomeByLib(StrEstr(1), 0) = -1 Then
                                                count = count + 1
                                                Dim Pto2 As CubeDoc.CubePuntoTopo = PtiTopo.AddNewPoint()

                                                ' A name another booklet already holds gets a
                                                ' duplicate number (S1 becomes S1(2)).
                                                Pto2.Nome = PtiTopo.FindUniqueDuplicateName(StrEstr(1))
                                                Pto2.Tipo = 1
                                                ' Each of the three lines builds a new co3d that
                                                ' changes one coordinate and keeps the other two,
                                                ' applying the same P2 minus P1 shift as the
                                                ' entities.
                                                Pto2.Pos = New CubeDoc.Types.co3d(Val(StrEstr(3)) + P2ClickX - P1ClickX, Pto2.Pos.y, Pto2.Pos.z)
                                                Pto2.Pos = New CubeDoc.Types.co3d(Pto2.Pos.x, Val(StrEstr(4)) + P2ClickY - P1ClickY, Pto2.Pos.z)
                                                Pto2.Pos = New CubeDoc.Types.co3d(Pto2.Pos.x, Pto2.Pos.y, Val(StrEstr(5)) + P2ClickZ - P1ClickZ)
                                                Pto2.OffsetX = Val(StrEstr(6))
                                                Pto2.OffsetY = Val(StrEstr(7))
                                                Pto2.Simbolo = System.Convert.ToInt16(StrEstr(8))
                                                Pto2.DimSimb = Val(StrEstr(9))
                                                Pto2.RotSimb = Val(StrEstr(10))
                                                Pto2.HFont = Val(StrEstr(11))
                                                Pto2.sqmX = Val(StrEstr(12))
                                                Pto2.sqmY = Val(StrEstr(13))
                                                Pto2.sqmZ = Val(StrEstr(14))
                                                Pto2.ColoreTxt = System.Convert.ToInt16(StrEstr(15))
                                                Pto2.ColoreSimb = System.Convert.ToInt16(StrEstr(16))
                                                ' This layer from field 17 is overwritten by the
                                                ' name lookup below. Field 18 is not read, and
                                                ' idLibretto is forced to 0.
                                                Pto2.Layer = System.Convert.ToInt16(StrEstr(17))
                                                Pto2.idLibretto = 0
                                                Pto2.Descrizione = StrEstr(19)
                                                Pto2.Code = StrEstr(20)
                                                Pto2.Risorsa = StrEstr(21)
                                                Pto2.NomeFont = StrEstr(22)
                                                ' leggo prima il nome del layer che sar assegnato all'entità
                                                Layerimp = StrEstr(23)
                                                layo = LayerByName(Layerimp, False)
                                                If layo = -1 Then layo = 1
                                                Pto2.Layer = layo
                                                'leggo l'etichetta del punto
                                                nriga = file2.ReadLine()
                                                ' The label is on the line after the record, and
                                                ' each separator in it becomes a line break, so a
                                                ' multi-line label fits on one file line.
                                                nriga = nriga.Replace(sep, vbCrLf)
                                                Pto2.Etichetta = nriga


                                                ' A symbol code above 100 means a line with the
                                                ' vertex upper bound follows, then two lines, X and
                                                ' Y, per vertex.
                                                If Pto2.Simbolo > 100 Then
                                                    nriga = file2.ReadLine()
                                                    NumVert = System.Convert.ToInt32(nriga)
                                                    ReDim Pto2.VertSimb(NumVert)
                                                    For it = 0 To NumVert
                                                        nriga = file2.ReadLine()
                                                        Pto2.VertSimb(it).X = Val(nriga)
                                                        nriga = file2.ReadLine()
                                                        Pto2.VertSimb(it).Y = Val(nriga)
                                                    Next it
                                                End If
                                            Else
                                                ' salto l'etichetta e il simbolo
                                                nriga = file2.ReadLine()
                                                If System.Convert.ToInt16(StrEstr(8)) > 100 Then
                                                    nriga = file2.ReadLine()
                                                    NumVert = System.Convert.ToInt32(nriga)
                                                    For it = 0 To NumVert
                                                        nriga = file2.ReadLine()
                                                        nriga = file2.ReadLine()
                                                    Next it
                                                End If
                                                AttPtiDoppi = True
                                            End If
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(1850) + " (6)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        file2.Close()
                                        file2.Dispose()
                                        Exit Sub
                                    End Try

                            End Select

                    End Select

                End If
            Loop
        Catch ex As Exception
            ' Errors not caught by the inner handlers, including bad Convert calls in the layer
            ' section and index errors, end up here as code (4), with the exception message shown
            ' first.
            MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(2437), MsgLoader.GetMsg(458) + " (4)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            file2.Close()
            file2.Dispose()
            Exit Sub
        End Try

        ' This is the normal exit when the end of the stream is reached.
        file2.Close()
        file2.Dispose()

    End Sub


End Class
