' Helpers for the DXF import and the THR contour import, all working on shared class state.
' VerificaLayerEsistente uses NomeLayer to normalise entity layer names and collects them in
' Layers/nLayers; ImpostaLayer later copies them into the active document's layer list, and
' EliminaLayer uses LayerInUso to drop unused layers from the end of that list. VerificaEntitaDXF
' converts angles and removes or downgrades degenerate entities in memDXF and memBLK in place
' before they are drawn. InsertArcoSuPoli expands a bulged polyline segment into vertices, and the
' point helpers assign defaults and unique names against the document's topo points.
' ImportaContorniTHR reads a sectioned text file and adds one contour for each header line in the
' contour section.
Imports System.Text
Imports System.IO
Imports CubeDoc

Partial Public Class InOutData

    ''' <summary>
    ''' Copies an exported attribute into the point when its tag matches one of the three configured
    ''' tag names; an empty configured name disables that field.
    ''' </summary>
    Private Sub VerificaAttributiThopos(ByRef Punto As CubeDoc.CubePuntoTopo, ByVal AttNum As Short, ByVal AttName() As String, ByVal AttValue() As String, ByVal AttribNome As String, ByVal AttribDescr As String, ByVal AttribCode As String)
        'Verifica se nome, descrizione e code del punto topo sono definiti dagli attributi esportati
        Dim a As Short
        Dim b As String
        ' Attribute arrays are read from index 1 to AttNum, so index 0 is never used and AttNum =
        ' 0 leaves the point unchanged; when several attributes match, the last one wins.
        For a = 1 To AttNum
            If AttribNome <> "" And AttName(a).ToUpper = AttribNome.ToUpper Then
                'NOME
                b = AttValue(a).ToUpper.Replace(" ", "_")
                If NomeValido(b) Then
                    Punto.Nome = b
                End If
            End If
            If AttribDescr <> "" And AttName(a).ToUpper = AttribDescr.ToUpper Then
                'DESCRIZIONE
                Punto.Descrizione = AttValue(a)
            End If
            If AttribCode <> "" And AttName(a).ToUpper = AttribCode.ToUpper Then
                'CODE
                Punto.Code = AttValue(a)
            End If
        Next a
    End Sub
    ''' <summary>
    ''' Layer is ByRef, so the caller also receives the normalised name that is stored in Layers.
    ''' </summary>
    Private Sub VerificaLayerEsistente(ByRef Layer As String)
        'Verifica se il layer indicato nell'entita DXF è presente nell'array dei layer:
        'se non è presente aggiunge il nuovo layer
        Dim i As Short

        ' Normalising first makes the lookup below match names that differ only in spaces or
        ' punctuation, such as "A B" and "A.B", which both become "A_B".
        Layer = NomeLayer(Layer)

        ' The comparison ignores case; on the first match the routine jumps to the end, so nLayers
        ' grows only for names not seen before.
        If Me.nLayers > 0 Then
            For i = 1 To Me.nLayers
                If Layers(i).nome.ToUpper = Layer.ToUpper Then GoTo fine
            Next i
        End If

        'Qui, se il layer non è già stato trovato, verranno impostati i default
        nLayers = nLayers + 1
        Layers(nLayers).nome = Layer
        Layers(nLayers).Visible = True
        ' New layers get colour 7 when SfondoGrafica is 0, 256, 257 or 258 and colour 0 for any
        ' other value. They are visible and printable and use line type 0.
        If SfondoGrafica = 0 Or SfondoGrafica = 256 Or SfondoGrafica = 257 Or SfondoGrafica = 258 Then
            Layers(nLayers).Color = 7
        Else
            Layers(nLayers).Color = 0
        End If
        Layers(nLayers).TipoLinea = 0
        Layers(nLayers).NoPrint = False
fine:
    End Sub
    ''' <summary>
    ''' Returns False only when memDXF or memBLK has no array at all (GetUpperBound on Nothing
    ''' throws). Otherwise it rewrites every entity from index 1 up and returns True.
    ''' </summary>
    Private Function VerificaEntitaDXF() As Boolean
        'Esegue un controllo sulle entità DXF importate prima di passarle al disegno:
        '- angolo oppure ang2 sono negativi (necessario per gestire i raggi delle figure)
        '- entità poligono con un solo vertice
        '- entità testo con altezza zero
        '- entità poligono con 2 vettici coincidenti
        Dim i, n, o As Integer
        Try
            n = memDXF.GetUpperBound(0)
            o = memBLK.GetUpperBound(0)
        Catch _err As Exception
            MessageBox.Show(MsgLoader.GetMsg(2435), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) '"Nessun Elemento da Importare!!!
            Return False
        End Try

        ' Each angle in degrees is turned into 2π minus its radian value, so 90° becomes 3π/2 and
        ' 0° becomes 2π.
        For i = 1 To n
            'Sposta l'asse di rotazione da sud in senso orario a Est in senso
            'antiorario, usato da cube
            memDXF(i).angle = 2 * Math.PI - memDXF(i).angle * Math.PI / 180
            memDXF(i).ang2 = 2 * Math.PI - memDXF(i).ang2 * Math.PI / 180

            ' A polyline with Nvrt = 0 becomes ed_Niente. With Nvrt = 1 it is read as two
            ' vertices, Vert(0) and Vert(1).
            If memDXF(i).tipo = TipoEntDwg.ed_Poly Then
                If memDXF(i).Nvrt >= 1 Then
                    ' A polyline of just two vertices that coincide, each axis within Teta,
                    ' collapses to a single point.
                    If memDXF(i).Nvrt = 1 And Math.Abs(memDXF(i).Vert(0).x - memDXF(i).Vert(1).x) < Teta And Math.Abs(memDXF(i).Vert(0).y - memDXF(i).Vert(1).y) < Teta And Math.Abs(memDXF(i).Vert(0).z - memDXF(i).Vert(1).z) < Teta Then
                        ' Truncating to one element keeps only Vert(0) as the point position.
                        Array.Resize(memDXF(i).Vert, 1)
                        memDXF(i).tipo = TipoEntDwg.ed_Point
                    End If
                Else
                    memDXF(i).tipo = TipoEntDwg.ed_Niente
                End If
            End If
            ' Single-line and multi-line texts with zero or negative height are marked ed_Niente
            ' rather than removed, so indexes into memDXF stay unchanged.
            If memDXF(i).tipo = TipoEntDwg.ed_TextDx Then
                If memDXF(i).TextHeight <= 0 Then
                    memDXF(i).tipo = TipoEntDwg.ed_Niente
                End If
            End If
            If memDXF(i).tipo = TipoEntDwg.ed_MText Then
                If memDXF(i).TextHeight <= 0 Then
                    memDXF(i).tipo = TipoEntDwg.ed_Niente
                End If
            End If
        Next i

        ' Block entities get exactly the same angle conversion and degenerate-entity checks as the
        ' main entity list.
        For i = 1 To o
            'Sposta l'asse di rotazione da sud in senso orario a Est in senso
            'antiorario, usato da cube
            memBLK(i).angle = 2 * Math.PI - memBLK(i).angle * Math.PI / 180
            memBLK(i).ang2 = 2 * Math.PI - memBLK(i).ang2 * Math.PI / 180

            If memBLK(i).tipo = TipoEntDwg.ed_Poly Then
                If memBLK(i).Nvrt >= 1 Then
                    'Se il poligono ha solo due vertici, coincidenti, lo converte in punto
                    If memBLK(i).Nvrt = 1 And Math.Abs(memBLK(i).Vert(0).x - memBLK(i).Vert(1).x) < Teta And Math.Abs(memBLK(i).Vert(0).y - memBLK(i).Vert(1).y) < Teta And Math.Abs(memBLK(i).Vert(0).z - memBLK(i).Vert(1).z) < Teta Then
                        Array.Resize(memBLK(i).Vert, 1)
                        memBLK(i).tipo = TipoEntDwg.ed_Point
                    End If
                Else 'un poligono con vertici=0 è messo in tipo zero
                    memBLK(i).tipo = TipoEntDwg.ed_Niente
                End If
            End If
            If memBLK(i).tipo = TipoEntDwg.ed_TextDx Then
                If memBLK(i).TextHeight <= 0 Then
                    memBLK(i).tipo = TipoEntDwg.ed_Niente
                End If
            End If
            If memBLK(i).tipo = TipoEntDwg.ed_MText Then
                If memBLK(i).TextHeight <= 0 Then
                    memBLK(i).tipo = TipoEntDwg.ed_Niente
                End If
            End If
        Next i

        Return True
    End Function
    ''' <summary>
    ''' Example: " my.layer (1)" is trimmed and uppercased, and each listed character becomes "_",
    ''' giving "MY_LAYER__1_".
    ''' </summary>
    Private Function NomeLayer(ByVal nome As String) As String
        'Sostituisce gli spazi vuoti con il carattere "_" nei nomi dei layer e restituisce il nome corretto
        Dim a As String
        Dim b As String
        b = Trim(UCase(nome))

        b = Replace(b, " ", "_")
        b = Replace(b, ",", "_")
        b = Replace(b, ".", "_")
        b = Replace(b, "+", "_")
        b = Replace(b, "/", "_")
        b = Replace(b, "\", "_")
        b = Replace(b, "£", "_")
        b = Replace(b, "^", "_")
        b = Replace(b, "*", "_")
        b = Replace(b, "=", "_")
        b = Replace(b, "<", "_")
        b = Replace(b, ">", "_")
        b = Replace(b, "%", "_")
        b = Replace(b, "#", "_")
        b = Replace(b, "(", "_")
        b = Replace(b, ")", "_")

        'Se il nome del layer è più lungo di 21 caratteri, lo tronca
        If Len(b) > 21 Then b = Left(b, 21)

        'Se il nome del layer è lungo meno di due caratteri, lo estende
        If Len(b) < 2 Then b = "L" & b

        a = b
        Return a
    End Function
    ''' <summary>
    ''' Resolves a layer name to its index in the active document, and falls back to index 1 when
    ''' the lookup returns a negative value.
    ''' </summary>
    Private Sub DeterminaLayer(ByVal nome As String, ByRef num As Short)
        Dim cl As CubeLayers = getActiveDocument().GetLayers()
        num = cl.LayerIndexByName(nome)
        If num < 0 Then num = 1
    End Sub
    ''' <summary>
    ''' Only non-empty names that the document does not already have are added, so existing layers
    ''' keep their own colour, line type and visibility. Thickness and line-type scale are always
    ''' set to 1 and new layers are never locked.
    ''' </summary>
    Private Sub ImpostaLayer()
        'Inserisce i layer del DXF nella lista dei layer del documento corrente
        Dim i As Short
        Dim oL As Types.Layer

        If nLayers > 0 Then
            Dim LayersDisegno As CubeLayers = getActiveDocument().GetLayers()
            For i = 1 To nLayers
                If Layers(i).nome.Length > 0 Then
                    If Not LayersDisegno.LayerExists(Layers(i).nome) Then
                        oL = LayersDisegno.AddNewLayer(Layers(i).nome)
                        oL.colore = Layers(i).Color
                        oL.tipo_linea = Layers(i).TipoLinea
                        oL.visibile = Layers(i).Visible
                        oL.bloccato = False
                        oL.LineTypeScale = 1
                        oL.no_print = Layers(i).NoPrint
                        oL.spessore = 1
                    End If
                End If
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Walks the document layers from the last one back to index 1 and stops at the first layer in
    ''' use, so only a trailing run of unused layers is counted and unused layers below a used one
    ''' stay.
    ''' </summary>
    Private Sub EliminaLayer()
        Dim LayersDisegno As CubeLayers = getActiveDocument().GetLayers()
        Dim NoLayerEliminati, NI As Short

        NoLayerEliminati = 0 'conta il numero dei layer sicuramente eliminabili
        For NI = LayersDisegno.GetCount() To 1 Step -1
            If LayerInUso(NI) Then Exit For
            NoLayerEliminati += 1
        Next NI

        If NoLayerEliminati > 0 Then
            NI = LayersDisegno.GetCount()

            ' Example: with 10 layers of which 8, 9 and 10 are unused, NoLayerEliminati is 3 and
            ' 10 - 3 + 1 = 8 is passed.
            LayersDisegno.DeleteAllLayersAfterIndex(NI - NoLayerEliminati + 1)

        End If

    End Sub
    ''' <summary>
    ''' Returns True at the first reference found. It checks plan drawings, raster images, named
    ''' topo points, contours, Nuvole, ThpDEM, and finally ParamLayer and LayerMappa.
    ''' </summary>
    Private Function LayerInUso(ByVal IdLayer As Short) As Boolean
        Dim ActDoc As CubeDocument = getActiveDocument()
        Dim LayersDisegno As CubeLayers = ActDoc.GetLayers()
        Dim ListaPuntiTopo As CubePuntiTopo = ActDoc.GetPuntiTopo()
        Dim ListaContorni As CubeContorni = ActDoc.GetContorni()
        Dim ListaImmagini As CubeEntRaster = ActDoc.GetEntRaster()
        Dim ListaDisegni As CubeEntDisPianta = ActDoc.GetEntDisPianta()

        'verifica se il layer IdLayer è usato
        Dim a As Integer
        Dim tDis As Types.Disegno
        Dim tPt As CubeDoc.CubePuntoTopo

        For a = 1 To ListaDisegni.GetCount()
            tDis = ListaDisegni.EntDisPiantaByIndex(a)
            ' Drawings with Tipo <= 0 are skipped, so a layer used only by them counts as free.
            If tDis.Tipo <= 0 Then Continue For
            If tDis.Layer = IdLayer Then
                Return True
            End If
        Next a

        For a = 1 To ListaImmagini.GetCount()
            If ListaImmagini.EntRasterByIndex(a).Layer = IdLayer Then Return True
        Next a

        For a = 1 To ListaPuntiTopo.GetCount()
            tPt = ListaPuntiTopo.PointByIndex(a)
            ' Topo points with an empty name are ignored in the same way.
            If tPt.Nome = "" Then Continue For
            If tPt.Layer = IdLayer Then
                Return True
            End If
        Next a

        For a = 1 To ListaContorni.GetCount()
            If ListaContorni.ContornoByIndex(a).layer = IdLayer Then
                Return True
            End If
        Next a

        ' Nuvole and ThpDEM are scanned from index 1, so an element at index 0 is not considered.
        For a = 1 To Nuvole.GetUpperBound(0)
            If Nuvole(a).Layer = IdLayer Then Return True
        Next a

        For a = 1 To ThpDEM.GetUpperBound(0)
            If ThpDEM(a).Layer = IdLayer Then Return True
        Next a
        If ParamLayer = IdLayer Then Return True
        If LayerMappa = IdLayer Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Only the first three vertices take part; a fourth vertex, if present, is neither tested nor
    ''' moved.
    ''' </summary>
    Private Sub Faccia3DInSensoOrario(ByRef Faccia3D As Types.Disegno)
        'Stabilisce il senoso di rotazione sui vertici di una faccia 3D e li
        'orienta se necessario in senso orario
        Dim h As Single
        Dim j As Short
        Dim TmpVert As Types.co3d
        ' h is the signed area from the trapezoid sum over the edges 1→2, 2→3 and 3→1. For
        ' (0,0),(1,0),(0,1) the terms are 0, -0.5 and 0, so h = -0.5 and vertices 2 and 3 are
        ' swapped to give clockwise order.
        h = 0
        For j = 1 To 3
            Dim k As Short = j + 1
            If k = 4 Then k = 1
            h += (Faccia3D.Vertex(k).x - Faccia3D.Vertex(j).x) * (Faccia3D.Vertex(k).y + Faccia3D.Vertex(j).y) / 2
        Next j
        If h < 0 Then
            TmpVert = Faccia3D.Vertex(2)
            Faccia3D.Vertex(2) = Faccia3D.Vertex(3)
            Faccia3D.Vertex(3) = TmpVert
        End If
    End Sub
    ''' <summary>
    ''' Replaces the straight segment from Vert(ivert-1) to Vert(ivert) with points along the arc
    ''' given by TanArc, which is used as a DXF bulge. Vert, ivert and upV are ByRef, so the caller
    ''' gets the possibly grown array, the last written index and the new upper bound.
    ''' </summary>
    Private Sub InsertArcoSuPoli(ByRef Vert() As Types.co3d, ByRef ivert As Integer, ByRef upV As Integer, ByVal TanArc As Single, ByVal AggFine As Boolean)
        Dim thcad As New ThpCAD
        Dim Alpha, Corda, RAb, Flecci As Single
        Dim AzPunto, Az1, Az2 As Double
        Dim PassoAng As Single
        Dim dx, dy, z As Double

        dx = Vert(ivert).x - Vert(ivert - 1).x
        dy = Vert(ivert).y - Vert(ivert - 1).y
        thcad.Azimut(dx, dy, Az1)
        ' Alpha = π - 2·atan(|bulge|), and sin(Alpha) equals the sine of half the included angle.
        ' For bulge 1 (a semicircle) Alpha is π/2, so RAb is half the chord and Flecci, the
        ' centre's distance from the chord midpoint, is 0.
        Alpha = Math.PI - Math.Atan(Math.Abs(TanArc)) * 2
        Corda = Math.Sqrt(dx * dx + dy * dy)
        RAb = Corda / (Math.Sin(Alpha) * 2)
        Flecci = Math.Sqrt(RAb * RAb - (Corda / 2) ^ 2)
        'il centro dell'arco dipende dal segno del tan arc -----------
        Dim Cent As Types.co2d
        'se l'angolo è di 45° c'è una particolarità
        If Math.Atan(Math.Abs(TanArc)) >= Math.PI / 4 Then
            ' |bulge| ≥ 1 means an arc of 180° or more, which puts the centre on the other side of
            ' the chord. That is why the sign test is inverted in this branch compared with the
            ' one below.
            If TanArc < 0 Then
                Cent.x = Vert(ivert - 1).x + dx / 2 + Flecci * Math.Sin(Az1 - Math.PI / 2)
                Cent.y = Vert(ivert - 1).y + dy / 2 + Flecci * Math.Cos(Az1 - Math.PI / 2)
            Else
                Cent.x = Vert(ivert - 1).x + dx / 2 + Flecci * Math.Sin(Az1 + Math.PI / 2)
                Cent.y = Vert(ivert - 1).y + dy / 2 + Flecci * Math.Cos(Az1 + Math.PI / 2)
            End If
        Else
            If TanArc > 0 Then
                Cent.x = Vert(ivert - 1).x + dx / 2 + Flecci * Math.Sin(Az1 - Math.PI / 2)
                Cent.y = Vert(ivert - 1).y + dy / 2 + Flecci * Math.Cos(Az1 - Math.PI / 2)
            Else
                Cent.x = Vert(ivert - 1).x + dx / 2 + Flecci * Math.Sin(Az1 + Math.PI / 2)
                Cent.y = Vert(ivert - 1).y + dy / 2 + Flecci * Math.Cos(Az1 + Math.PI / 2)
            End If
        End If
        ' Az2 and z are the directions from the centre to the start and end vertices. New points
        ' use sine for x and cosine for y, the same convention as the perpendicular offsets above.
        dx = Vert(ivert - 1).x - Cent.x
        dy = Vert(ivert - 1).y - Cent.y
        thcad.Azimut(dx, dy, Az2)
        dx = Vert(ivert).x - Cent.x
        dy = Vert(ivert).y - Cent.y
        thcad.Azimut(dx, dy, z)
        ' The angular step is the configured spacing divided by the radius, so points lie about
        ' PassoAngDXF apart along the arc whatever its size.
        PassoAng = My.Settings.PassoAngDXF / RAb
        'Genera il profilo
        Dim VertFine As Types.co3d
        ' The end vertex is saved first because the decrement below makes the first generated
        ' point overwrite its slot.
        VertFine = Vert(ivert)

        ivert = ivert - 1

        ' A negative bulge walks the azimuth upward and a positive one walks it downward. z is
        ' shifted by 2π so the loop crosses the 0/2π boundary; the endpoints are excluded from the
        ' loop because they are existing vertices.
        If TanArc < 0 Then
            If z < Az2 Then z += Math.PI * 2
            For AzPunto = Az2 + PassoAng To z - PassoAng Step PassoAng
                ivert += 1
                If ivert > upV Then
                    upV += 2000
                    ' The array grows in blocks of 2000 and upV always holds its last valid index.
                    Array.Resize(Vert, upV + 1)
                End If
                Vert(ivert).x = Cent.x + RAb * Math.Sin(AzPunto)
                Vert(ivert).y = Cent.y + RAb * Math.Cos(AzPunto)
                Vert(ivert).z = VertFine.z
            Next AzPunto

        Else
            If z > Az2 Then z = z - Math.PI * 2
            For AzPunto = Az2 - PassoAng To z + PassoAng Step -PassoAng
                ivert += 1
                If ivert > upV Then
                    upV += 2000
                    Array.Resize(Vert, upV + 1)
                End If
                Vert(ivert).x = Cent.x + RAb * Math.Sin(AzPunto)
                Vert(ivert).y = Cent.y + RAb * Math.Cos(AzPunto)
                Vert(ivert).z = VertFine.z
            Next AzPunto
        End If
        ' Without AggFine the original end vertex is dropped and ivert is left on the last arc
        ' point. With it, the end vertex is written back after the arc.
        If AggFine Then
            ivert += 1
            If ivert > upV Then
                upV += 2000
                Array.Resize(Vert, upV + 1)
            End If
            Vert(ivert) = VertFine
        End If
    End Sub
    ''' <summary>
    ''' With these values OffsetX is 2 / 2 × 1.1 = 1.1 and OffsetY is 4 / 6 ≈ 0.67, so the label
    ''' sits to the right of the symbol and slightly above it. The text colour comes from
    ''' ImpostDis(1).
    ''' </summary>
    Private Sub ValoriDefaultPuntiTopo(ByRef Punto As CubeDoc.CubePuntoTopo)
        'Imposta le risorse definite in Opzioni correnti di cube.
        Punto.ColoreSimb = 1
        Punto.ColoreTxt = ImpostDis(1)
        Punto.DimSimb = 2
        Punto.RotSimb = 0
        Punto.HFont = 4
        Punto.NomeFont = "Arial"
        Punto.OffsetX = Punto.DimSimb / 2 * 1.1
        Punto.OffsetY = Punto.HFont / 6
        Punto.Risorsa = ""
        Punto.Simbolo = 1
        Punto.sqmX = 0
        Punto.sqmY = 0
        Punto.sqmZ = 0
        Punto.Etichetta = "[nome]"
        Punto.idLibretto = 0
        Punto.idStaz = 0
        Punto.idPoint = 0
    End Sub
    ''' <summary>
    ''' PtoStart is ByRef, so the caller's counter moves past every number already taken. Example:
    ''' with points "5" and "6" present, a start of 5 returns "7" and leaves PtoStart at 7.
    ''' </summary>
    Private Function NomePuntoLibero(ByRef PtoStart As Integer) As String
        'Verifica che il nome assegnato automaticamente come sequenza di numeri è libero.
        'Se la sequenza di numeri assegnata automaticamente come nome non è libera,
        'determina la prima sequenza utile.
        Dim ListaPuntiTopo As CubePuntiTopo = getActiveDocument().GetPuntiTopo()

ContinuaControllo:
        ' After each hit the scan starts again from the first point, because a lower-index point
        ' may equal the new candidate. The comparison ignores case.
        For n As Integer = 1 To ListaPuntiTopo.GetCount()
            Dim Punto As CubeDoc.CubePuntoTopo = ListaPuntiTopo.PointByIndex(n)
            If String.Compare(PtoStart.ToString, Punto.Nome, True) = 0 Then
                PtoStart += 1
                GoTo ContinuaControllo
            End If
        Next n
        Return PtoStart.ToString.ToUpper
    End Function
    ''' <summary>
    ''' The duplicate check ignores case, so "p1" is rejected when "P1" exists.
    ''' </summary>
    Private Function NomeValido(ByVal NomePto As String) As Boolean
        'Restituisce 'true' se il nome del punto è non è già stato assegnato a un
        'altro punto precedentemente inserito
        Dim ListaPuntiTopo As CubePuntiTopo = getActiveDocument().GetPuntiTopo()

        If NomePto.Trim = "" Then Return False 'se al punto topo non è stato assegnato il nome
        If NomePto.Length > 25 Then Return False

        For n As Integer = 1 To ListaPuntiTopo.GetCount()
            Dim Punto As CubeDoc.CubePuntoTopo = ListaPuntiTopo.PointByIndex(n)
            If String.Compare(NomePto, Punto.Nome, True) = 0 Then
                Return False
            End If
        Next n
        Return True
    End Function
    ''' <summary>
    ''' Returns False and shows the error message if opening or reading the file throws. Lines
    ''' outside the "#contorno#" section are read and discarded.
    ''' </summary>
    Public Function ImportaContorniTHR(ByVal FileTHR As String) As Boolean
        Dim ListaContorni As CubeContorni = getActiveDocument().GetContorni()
        Dim Contorni As CubeDoc.Contorno
        Dim Sc As String
        Dim c As Short
        Dim Estratto As Short
        Dim ori As Short
        Dim tlineavecchia As Short
        Dim UIndex As Boolean = False

        Cursor.Current = Cursors.WaitCursor
        Try
            ' The file is decoded with the system's default ANSI code page.
            Using objReader As New StreamReader(FileTHR, System.Text.Encoding.Default)

            Dim oPe As Integer
            Do While objReader.EndOfStream = False
                Sc = objReader.ReadLine
                ' Each "#...#" marker sets the section state c; only c = 6 leads to any processing
                ' below.
                If Sc = "#contorno#" Then
                    If UIndex = False Then
                        oPe = ListaContorni.GetCount()

                        ReindirFileUndo()
                        ' The undo record (code 99, ThpFinCAD and the contour count before import)
                        ' is written only at the first contour section. UIndex keeps a file with
                        ' several such sections from writing it again.
                        MemUndo.Write(CShort(99)) 'scrive il codice contorni
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(oPe) 'scrive il no di contorni prima dell'inserimento del nuovo contorno 
                        MemUndo.Close()

                        UIndex = True
                    End If

                    c = 6 'punti_verticali
                ElseIf Sc = "#loc#" Then
                    c = 0 'ignoro
                ElseIf Sc = "#angoli#" Then
                    c = 0
                ElseIf Sc = "#note#" Then
                    c = 0
                ElseIf Sc = "#poligonale#" Then
                    c = 0
                ElseIf Sc = "#origine#" Then
                    c = 0
                ElseIf Sc = "#ptorxy#" Then
                    c = 0
                ElseIf Sc = "#ptorz#" Then
                    c = 0
                ElseIf Sc = "#livello#" Then
                    c = 0
                ElseIf Sc = "#passnoto#" Then
                    c = 3  'inizio lettura note
                ElseIf Sc = "#passll#" Then
                    c = 0
                ElseIf Sc = "#dirimg#" Then
                    c = 0
                ElseIf Sc = "#titolo#" Then
                    c = 0
                ElseIf Sc = "#stazione_gps#" Then
                    c = 0
                ElseIf Sc = "#allineamento#" Then
                    c = 0
                ElseIf Sc = "#stazione#" Then
                    c = 0
                Else
                    ' Lines of five characters or fewer after trimming are skipped as empty or
                    ' noise.
                    If Sc.Trim.Length > 5 Then
                        If c = 6 Then
                            'punti_verticali
                            'ne stabilisce la tipologia del contorno leggendo il primo punto,
                            'successivamente legge anche gli altri punti verticali del contorno.
                            'Inserisce le informazioni legette nel disegno corrente.
                            Estratto = CShort(estrai("|", Sc))
                            ' The first field is the contour name. Lines named "Punto Vertice" or
                            ' "Punto Direzione" are not turned into contours.
                            If StrEstr(0) <> "Punto Vertice" And StrEstr(0) <> "Punto Direzione" Then
                                'genera il nuovo contorno con quel nome senza stare a tentare di capire
                                'se contorno esistente oppure no
                                oPe = ListaContorni.GetCount()
                                oPe += 1
                                Contorni = ListaContorni.AddNewContorno()
                                'assegno direttamente nome tipo qualita
                                Contorni.Nome = StrEstr(0)
                                ' The name is compared with two localized messages to pick type 10
                                ' or 11; every other name gets type 1.
                                If StrEstr(0) = MsgLoader.GetMsg(575) Then 'di gronda
                                    Contorni.Tipo = 10
                                ElseIf StrEstr(0) = MsgLoader.GetMsg(576) Then          'di colmo
                                    Contorni.Tipo = 11
                                Else
                                    Contorni.Tipo = 1   'scarpata
                                End If
                                Contorni.Qualita = ""
                                Contorni.layer = LayerActive
                                Contorni.idLibretto = 0
                                Sc = ""
                                ori = 0  'serve a fare l'array dei colori da applicare
                                ' Fields 1 and 2 give the starting line style, and vertex fields
                                ' begin at index 3.
                                tlineavecchia = ColTlContorniVecchi(StrEstr(1), StrEstr(2))
                                For ic As Integer = 3 To Estratto - 1
                                    ' Each field that is not a style code becomes one vertex. Its
                                    ' token is appended to Sc with a "|" separator, and it takes
                                    ' the current style in ColTl.
                                    If StrEstr(ic) <> "NC" And StrEstr(ic) <> "RC" And
                                        StrEstr(ic) <> "VC" And StrEstr(ic) <> "NT" And
                                        StrEstr(ic) <> "RT" And StrEstr(ic) <> "VT" And
                                        StrEstr(ic) <> "NP" And StrEstr(ic) <> "RP" And
                                        StrEstr(ic) <> "VP" Then
                                        ori += 1
                                        ReDim Preserve Contorni.vertex(ori)
                                        ReDim Preserve Contorni.ColTl(ori)
                                        Contorni.ColTl(ori) = tlineavecchia
                                        Sc = Sc & StrEstr(ic) & "|"
                                    Else
                                        ' A style code from NC to VP sets styles 1 to 9 for the
                                        ' following vertices, and it also restyles the vertex just
                                        ' added. Example: "P1|RC|P2" gives two vertices, both with
                                        ' style 2, and StriPunti "P1|P2|".
                                        Select Case StrEstr(ic)
                                            Case "NC"
                                                tlineavecchia = 1
                                            Case "RC"
                                                tlineavecchia = 2
                                            Case "VC"
                                                tlineavecchia = 3
                                            Case "NT"
                                                tlineavecchia = 4
                                            Case "RT"
                                                tlineavecchia = 5
                                            Case "VT"
                                                tlineavecchia = 6
                                            Case "NP"
                                                tlineavecchia = 7
                                            Case "RP"
                                                tlineavecchia = 8
                                            Case "VP"
                                                tlineavecchia = 9
                                        End Select
                                        If ori > 0 Then Contorni.ColTl(ori) = tlineavecchia
                                    End If

                                Next
                                Contorni.StriPunti = Sc
                                Contorni.NumV = ori
                                ' A contour with one vertex or none keeps its name but is set to
                                ' type 0.
                                If ori <= 1 Then Contorni.Tipo = 0
                            End If
                        End If
                    End If
                End If
            Loop

            objReader.Close()
            objReader.Dispose()
            End Using
            Return True
        Catch ex As Exception
            MessageBox.Show("Errore inaspettato nell'importazione " & vbCrLf & ex.Message, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function
End Class
