' Creates and colours the drawing layers used by CXF import, and reads an area file into an array
' of parcel codes and surfaces. It also turns vertex lists into text, polyline and closed-border
' entities of the active document and loads georeferenced raster images. Every routine that places
' an entity resolves its layer by name through LayerByName, which creates a missing layer, so
' entities can be added before ImpostaLayerCXF has set the colours. Vertex arrays are 1-based
' throughout, and element 0 is left unused.
Imports CubeDoc
Imports System.IO
Imports CubeDoc.Types

Partial Public Class InOutData
    'QUESTO MODULO CONTERRA' TUTTE LE ROUTINES CHE SERVIRANNO A LEGGERE E SCRIVERE FILE DATI
    'ESSO IN PRATICA SOSTITUISCE QUELLO CHE FINORA ERA IL MODULO (BASICO)IMPCUAPAR CON LE MODIFICHE 
    'NECESSARIE CHIARAMENTE E CON L'AGGIUNTA DI ROUTINES PER ESPORTARE DATI CON ALTRI FORMATI
    'ESSO E' SUDDIVISO IN TRE PARTI
    '1) ROUTINES PER L'IMPORTAZIONE DATI
    '2) ROUTINES PER L'ESPORTAZIONE DATI
    '3) ROUTINES DI ACCESSORIE

    '*******************************************************************************************
    '---- PARTE RELATIVA A :  FORMATI DI ESPORTAZIONE DEL DISEGNO ----
    '*******************************************************************************************

    '----FORMATO (CUBE):  SUPERFICI PARTICELLE -> N.PARTIC , FABBRIC , N.STRADE, N.ACQUE
    '******************************************************************************************

    Public Shared Function LayerByName(ByVal NomeLayer As String, ByVal Nuovo As Boolean) As Short

        ' Returns the index of the layer with this name, creating it first if the lookup gives a
        ' negative index. A new layer is visible, printable, unlocked and of thickness 1, with
        ' colour 7 when SfondoGrafica is 0 and 0 otherwise. The Integer index is narrowed to Short
        ' on return.
        Dim ln As CubeLayers = getActiveDocument.GetLayers()
        Dim res As Integer = ln.LayerIndexByName(NomeLayer)
        If res < 0 Then
            Dim lyr As Types.Layer = ln.AddNewLayer(NomeLayer)
            If SfondoGrafica = 0 Then
                lyr.colore = 7
            Else
                lyr.colore = 0
            End If

            lyr.no_print = False
            lyr.visibile = True
            lyr.spessore = 1
            lyr.bloccato = False
            lyr.tipo_linea = 0
            lyr.LineTypeScale = 1
            res = ln.LayerIndexByLayerRef(lyr)
        End If
        Return res

    End Function

    '******************************************************************************************
    Private Sub ImpostaLayerCXF()
        ' Makes sure each CXF layer exists, then sets a fixed colour on the object returned by
        ' LayerByIndex. Only CONFINI_PARTICELLE takes its colour from SfondoGrafica, like a newly
        ' created layer does.
        Dim iLyr As Short
        Dim ln As CubeLayers = getActiveDocument.GetLayers()
        Dim lyr As Types.Layer
        'CONFINI ISOLATI
        iLyr = LayerByName("CONFINI_PARTICELLE", True)
        lyr = ln.LayerByIndex(iLyr)
        If SfondoGrafica = 0 Then
            lyr.colore = 7
        Else
            lyr.colore = 0
        End If
        'ACQUE
        iLyr = LayerByName("ACQUA", True)
        lyr = ln.LayerByIndex(iLyr)
        lyr.colore = 5
        'STRADE
        iLyr = LayerByName("STRADE", True)
        lyr = ln.LayerByIndex(iLyr)
        lyr.colore = 8
        'COSTRUZIONI
        iLyr = LayerByName("COSTRUZIONI", True)
        lyr = ln.LayerByIndex(iLyr)
        lyr.colore = 1
        'LINEE GENERICHE
        iLyr = LayerByName("LINEE_GENERICHE", True)
        lyr = ln.LayerByIndex(iLyr)
        lyr.colore = 4
        'TESTI GENERICI
        iLyr = LayerByName("TESTI_GENERICI", True)
        lyr = ln.LayerByIndex(iLyr)
        lyr.colore = 2
        'NUMERI PARTICELLE
        iLyr = LayerByName("NUMERI_PARTICELLE", True)
        lyr = ln.LayerByIndex(iLyr)
        lyr.colore = 74
        'NUMERI FABBRICATI
        iLyr = LayerByName("NUMERI_FABBRICATI", True)
        lyr = ln.LayerByIndex(iLyr)
        lyr.colore = 24
        'AREE_PARTICELLE
        iLyr = LayerByName("AREE_PARTICELLE", True)
        lyr = ln.LayerByIndex(iLyr)
        lyr.colore = 154
        'PARAMETRI 
        iLyr = LayerByName("PARAMETRI", True)
        lyr = ln.LayerByIndex(iLyr)
        lyr.colore = 6
        'FIDUCIALI
        iLyr = LayerByName("FIDUCIALI", True)
        lyr = ln.LayerByIndex(iLyr)
        lyr.colore = 3
        'GRAFFE  (restituzione aerofotogrammetrica)
        iLyr = LayerByName("GRAFFE", True)
        lyr = ln.LayerByIndex(iLyr)
        lyr.colore = 30
        'Layer rasters in formato CXF
        iLyr = LayerByName("RASTER_CXF", True)
        lyr = ln.LayerByIndex(iLyr)
        lyr.colore = 0
    End Sub

    '******************************************************************************************
    Private Sub leggi_aree(ByRef mappali() As sup_part, ByVal file_sup As String, ByRef num_aree As Short, ByRef code_file As String, ByRef num_fabb As Short)
        ' Each line is split into a tag (columns 1 to 12, trimmed) and a value (column 13 onward,
        ' trimmed, or empty if the line is 12 characters or shorter); Val gives 0 for a
        ' non-numeric value.
        Dim num_part As Short
        Dim Riga As String
        Dim sigla, valore As String

        'apro stream per la lettura
        Using mio_stream As New StreamReader(file_sup, System.Text.Encoding.Default)
            With mio_stream
                num_aree = 0
                num_fabb = 0 'Inizializzo contatore fabbricati
                ' The first line is treated only as a header: a known keyword clears code_file,
                ' and any other tag becomes code_file. This line is never stored as an area.
                Riga = mio_stream.ReadLine()
                sigla = Trim(Microsoft.VisualBasic.Left(Riga, 12))
                If Len(Riga) > 12 Then
                    valore = Trim(Microsoft.VisualBasic.Mid(Riga, 13))
                Else
                    valore = ""
                End If

                If sigla = "N.STRADE" Or sigla = "N.ACQUE" Or sigla = "FABBRIC" Or sigla = "N.SVIL-ALL" Then
                    code_file = ""
                ElseIf sigla = "N.PARTIC" Then
                    code_file = ""
                    num_part = CShort(Val(valore))
                ElseIf sigla = "N.FABBRIC" Then
                    code_file = ""
                    num_fabb = CShort(Val(valore))
                Else
                    code_file = sigla
                End If


                ' Later lines may restate the N.PARTIC or N.FABBRIC counts; the last occurrence
                ' wins.
                While Not .EndOfStream = True

                    Riga = mio_stream.ReadLine()
                    sigla = Trim(Microsoft.VisualBasic.Left(Riga, 12))
                    If Len(Riga) > 12 Then
                        valore = Trim(Microsoft.VisualBasic.Mid(Riga, 13))
                    Else
                        valore = ""
                    End If
                    If sigla = "N.PARTIC" Then
                        num_part = CShort(Val(valore))
                    End If
                    If sigla = "N.FABBRIC" Then
                        num_fabb = CShort(Val(valore))
                    End If

                    ' Any tag of at most 5 characters other than ACQUE counts as a parcel,
                    ' including the empty tag of a blank line. For example "123" padded to 12
                    ' columns followed by "450" grows the array by one and stores particella "123"
                    ' with superficie 450; slot 0 stays empty.
                    If Len(sigla) <= 5 And sigla <> "ACQUE" Then
                        num_aree = num_aree + 1
                        ReDim Preserve mappali(num_aree)
                        mappali(num_aree).particella = sigla
                        mappali(num_aree).superficie = Val(valore)
                    End If

                End While

                .Close()
            End With
        End Using
        ' If no N.PARTIC line was read, num_part stays 0, so any stored area triggers this
        ' warning.
        If num_aree <> num_part Then
            'comunichiamo all'utente che per qualche motivo sul file G questo numero risulta diverso 
            MessageBox.Show("Rilevata una differenza tra le particelle dichiarate e quelle effettivamente trovate, probabile che qualche particella risulti priva di superficie.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    '******************************************************************************************
    'Utilizzo della funzione del test per determinare il tipo della linea
    Private Function controllo_riga(ByVal riga As String) As Boolean

        'si procede all'eliminazione dei spazi per un test più sicuro
        riga = riga.Trim().ToUpper()
        ' Returns False for the section keywords BORDO, LINEA, TESTO, SIMBOLO, FIDUCIALE,
        ' RIFERIMENTO_RASTER and LIBRETTO, with or without a trailing backslash, after trimming
        ' and upper-casing. Returns True for any other line, including an empty one.
        Dim esito As Boolean
        If riga = "BORDO" Or riga = "BORDO\" Or riga = "LINEA" Or riga = "LINEA\" Or riga = "TESTO" Or riga = "TESTO\" Or _
        riga = "SIMBOLO\" Or riga = "SIMBOLO" Or riga = "FIDUCIALE\" Or riga = "FIDUCIALE" Or riga = "RIFERIMENTO_RASTER" Or _
        riga = "RIFERIMENTO_RASTER\" Or riga = "LIBRETTO" Or riga = "LIBRETTO\" Then
            esito = False
        Else
            esito = True
        End If

        Return esito

    End Function

    '******************************************************************************************
    Private Sub aggiungi_testo(ByVal testo As String, ByVal pto_inser As co2d, ByVal incl As Single, _
                                ByVal Layer As String, ByVal dimensione As Single)

        ' Adds a text entity in Arial whose two vertices carry different data: vertex 1 is the
        ' insertion point, and vertex 2 holds the height in x and the inclination in y.
        Dim ent As CubeEntDisPianta = getActiveDocument.GetEntDisPianta()
        Dim numero_disegno As Integer
        numero_disegno = ent.GetCount() + 1

        Dim d_testo As Types.Disegno = ent.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Text)
        d_testo.Num = 2
        d_testo.Colore = -1
        d_testo.StriNomi = "Arial"
        d_testo.Stri = testo
        d_testo.TipoLin = 0
        d_testo.Flag = 0
        d_testo.Spessore = 0

        ' Vertex arrays are 1-based, so two points need an upper bound of 2.
        ReDim d_testo.Vertex(2)
        ''' --- punto di inseriemento
        d_testo.Vertex(1).x = pto_inser.x
        d_testo.Vertex(1).y = pto_inser.y
        d_testo.Vertex(1).z = 0

        ''' --- altezza del testo
        d_testo.Vertex(2).x = dimensione

        ''' --- inclinazione testo 
        d_testo.Vertex(2).y = incl
        d_testo.Vertex(2).z = 0

        d_testo.Layer = LayerByName(Layer, False)

    End Sub

    '******************************************************************************************
    Private Sub CostruisciLinee(ByVal vert_bordo() As co2d, ByVal num_vert As Short, _
                                            ByVal Layer As String, ByVal tipo_linea As Short)
        ' Copies vertices 1..num_vert of vert_bordo into a new polyline on the named layer. It
        ' expects num_vert of at least 1, because the closure test reads vertex 1 and vertex Num.
        Dim numero_disegno As Integer
        Dim ent As CubeEntDisPianta = getActiveDocument.GetEntDisPianta()
        numero_disegno = ent.GetCount() + 1

        'dichiaro variabile disegno
        Dim num_punti_poly, i As Short
        'aggiungo nuovo disegno
        Dim dpoly As Types.Disegno = ent.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
        ReDim dpoly.Vertex(num_vert)
        dpoly.Num = num_vert
        dpoly.StriNomi = ""
        dpoly.Stri = ""
        dpoly.Colore = -1
        dpoly.Spessore = -1

        'nome del layer
        dpoly.Layer = LayerByName(Layer, False)

        For num_punti_poly = 1 To num_vert Step 1
            dpoly.Vertex(num_punti_poly).x = vert_bordo(num_punti_poly).x
            dpoly.Vertex(num_punti_poly).y = vert_bordo(num_punti_poly).y
        Next
        'il tipo di linea di inserirà con le specifiche del tipo
        If tipo_linea = 1 Then
            ' Codes 1, 11 and 12, 5, 6, 29 and 35, 30 to 33, and 34 map to the line styles -1, 0,
            ' 1, 3, 1, 5 and 4, with 5 and 6 handled alongside; any unlisted code falls back to
            ' -1.
            dpoly.TipoLin = -1
        ElseIf tipo_linea = 5 Then
            dpoly.TipoLin = 1
        ElseIf tipo_linea = 6 Then
            dpoly.TipoLin = 3
        ElseIf tipo_linea = 11 Or tipo_linea = 12 Then
            dpoly.TipoLin = 0
        ElseIf tipo_linea = 29 Then
            dpoly.TipoLin = 1
        ElseIf tipo_linea = 30 Or tipo_linea = 31 Or tipo_linea = 32 Or tipo_linea = 33 Then
            dpoly.TipoLin = 5
        ElseIf tipo_linea = 34 Then 'siepe
            dpoly.TipoLin = 4
        ElseIf tipo_linea = 35 Then 'Paletto
            dpoly.TipoLin = 1
        Else
            dpoly.TipoLin = -1
        End If
        'aggiungo anche la possibilità di costruzione per confini di particelle dal momento che
        'la routine funziona anche per quell'ambito

        If Math.Abs(dpoly.Vertex(1).x - dpoly.Vertex(dpoly.Num).x) < CubeOffice.Teta And _
           Math.Abs(dpoly.Vertex(1).y - dpoly.Vertex(dpoly.Num).y) < CubeOffice.Teta Then
            ' The polyline is flagged as closed when its first and last vertices differ by less
            ' than CubeOffice.Teta in both x and y.
            dpoly.Flag = 1
        Else
            dpoly.Flag = 0
        End If

    End Sub

    '******************************************************************************************

    Private Sub costruisce_bordi(ByVal vert_bordo() As co2d, ByVal num_vert As Short, _
                                ByVal bord_sec() As Short, ByVal num_bord_sec As Short, _
                                ByVal tipo_bordo As Short, ByVal tipo_linea As Short)

        ' vert_bordo holds the vertices of all rings of one border back to back, and bord_sec(i)
        ' gives the vertex count of ring i. On entry bord_sec(1) holds the grand total, so the
        ' counts of the other rings are subtracted from it to recover the size of the first ring.
        ' Because the array is shared with the caller, this change is visible to the caller as
        ' well.
        Dim num_vert_temp As Short
        Dim val_temp As Short

        ' variabili temporanee di ciclo
        Dim i, k As Short
        Dim numero_disegno As Integer
        Dim ent As CubeEntDisPianta = getActiveDocument.GetEntDisPianta()

        'dichiaro variabile disegno
        Dim disegno_vert_naz, poly As Types.Disegno
        '---azzerramento
        num_vert_temp = 0
        val_temp = 1
        ' Example: bord_sec(1..3) = 15, 5, 4 gives num_vert_temp 9, so the first ring gets 6
        ' vertices.
        If num_bord_sec > 1 Then
            For k = 2 To num_bord_sec
                num_vert_temp = num_vert_temp + bord_sec(k)
            Next
        End If
        'num_vert_temp= verticesTOTALI
        'num_vert= VERTICI ULTIMO BORDO
        'bord_sec(1) =|VERTICI DA BORDI| 

        bord_sec(1) = bord_sec(1) - num_vert_temp
        ' Only rings with more than 3 vertices become polylines, since three points or fewer
        ' enclose no surface.
        For i = 1 To num_bord_sec Step 1
            '---inserimento delle coordinate e scelta del layer
            If bord_sec(i) > 3 Then
                'con 3 vertici o meno NON E' UNA SUPERFICIE
                numero_disegno = ent.GetCount() + 1

                'dichiaro variabile disegno
                poly = ent.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
                ' Each polyline gets exactly bord_sec(i) vertices.
                ReDim poly.Vertex(bord_sec(i))
                poly.Num = bord_sec(i)
                poly.StriNomi = ""
                poly.Stri = ""
                poly.Colore = -1

                poly.Spessore = -1

                For k = 2 To bord_sec(i)

                    ' val_temp walks through vert_bordo, and each pass writes the pair of points
                    ' (val_temp-1, val_temp). With counts 6, 5, 4 the rings read vert_bordo 1..6,
                    ' 7..11 and 12..15.
                    val_temp = val_temp + 1
                    '---assegnamento delle coordinate
                    ' 1 = 1 NON 0 CHE E' IL VERTICE PRIMA DELL'ACQUISIZIONE DEL PUNTO CHE INDICA LA CHIUSURA
                    poly.Vertex(k - 1).x = vert_bordo(val_temp - 1).x
                    poly.Vertex(k - 1).y = vert_bordo(val_temp - 1).y

                    poly.Vertex(k).x = vert_bordo(val_temp).x
                    poly.Vertex(k).y = vert_bordo(val_temp).y
                    '---assegnamento delle coordinate
                Next k

                ' tipo_bordo 1 to 5 selects the layer COSTRUZIONI, CONFINI_PARTICELLE, ACQUA,
                ' STRADE or LINEE_GENERICHE; any other value leaves the layer unassigned here.
                If tipo_bordo = 1 Then
                    'layer costruzioni
                    poly.Layer = LayerByName("COSTRUZIONI", False)
                ElseIf tipo_bordo = 2 Then
                    'layer confini particelle
                    poly.Layer = LayerByName("CONFINI_PARTICELLE", False)
                ElseIf tipo_bordo = 3 Then
                    'layer acque
                    poly.Layer = LayerByName("ACQUA", False)
                ElseIf tipo_bordo = 4 Then
                    'layer strade
                    poly.Layer = LayerByName("STRADE", False)
                ElseIf tipo_bordo = 5 Then
                    'layer linee generiche
                    poly.Layer = LayerByName("LINEE_GENERICHE", False)
                End If

                ' Line style is chosen by range: up to 20 gives -1, 21 to 30 gives 1, and above 30
                ' gives 5.
                If tipo_linea <= 20 Then
                    poly.TipoLin = -1
                ElseIf tipo_linea > 20 And tipo_linea <= 30 Then
                    poly.TipoLin = 1
                ElseIf tipo_linea > 30 Then
                    poly.TipoLin = 5
                End If

                ' -controllo sul teta: verifico vertice iniziale e quello finale
                If Math.Abs(poly.Vertex(1).x - poly.Vertex(poly.Num).x) < CubeOffice.Teta And _
                   Math.Abs(poly.Vertex(1).y - poly.Vertex(poly.Num).y) < CubeOffice.Teta Then
                    ' A ring counts as closed when its first and last vertices differ by less than
                    ' CubeOffice.Teta in both x and y.
                    poly.Flag = 1
                Else
                    poly.Flag = 0
                End If

                ' This skips the first vertex of the next ring, which the next inner loop reads as
                ' its point val_temp-1.
                val_temp = val_temp + 1
                ' 1 = 1 NON 0 CHE E' IL VERTICE PRIMA DELL'ACQUISIZIONE DEL PUNTO CHE INDICA LA CHIUSURA
            End If
        Next i

    End Sub

    '******************************************************************************************

    Private Sub CaricaRasterCXF(ByVal FileRaster As String, ByVal VertRas() As co2d)
        '-----Funzione di caricamento dei rasters importati dafile CXF
        Dim DocAttivo As CubeDocument = getActiveDocument()
        ' Loads an image as a raster entity placed by three reference points. VertRas(2) is the
        ' origin, the distance from VertRas(1) to VertRas(3) is the diagonal, and the direction
        ' from VertRas(2) to VertRas(1) gives the rotation. If the file does not exist, nothing is
        ' added.
        Dim ln As CubeLayers = DocAttivo.GetLayers()
        Dim EntR As CubeEntRaster = DocAttivo.GetEntRaster()
        Dim AngRot As Single
        Dim IncrX, IncrY, AngAzimut, dpfx, dpfy, PX, PY As Double
        Dim DimOrizSchermo As Integer
        Dim DimVertSchermo As Integer
        Dim PuntoInsConv As co2d
        Dim PXorig As Integer
        Dim PYorig As Integer
        Dim xOrigRuotate As Integer
        Dim yOrigRuotate As Integer
        Dim Ok As Boolean
        Dim Raster As Types.RasterImage
        Dim IndRas As Short
        Dim NomeFileLocTemp As String
        Dim L As New ThpCAD

        If System.IO.File.Exists(FileRaster) Then
            Try
                'Dimensione raster in pixel
                Raster = EntR.AddNewEntRaster
                IndRas = EntR.GetCount()
                ' The temporary name is the length of the full source path followed by the file
                ' name, so "a.tif" under a 20-character path becomes "20a.tif".
                NomeFileLocTemp = IO.Path.Combine(ThpTempDir, FileRaster.Length.ToString.Trim & IO.Path.GetFileName(FileRaster))

                ' Bitmap keeps its source file locked while in use, so loading from the copy
                ' leaves FileRaster itself free.
                System.IO.File.Copy(FileRaster, NomeFileLocTemp, True)
                Raster.Bmp = New Bitmap(NomeFileLocTemp, True)
                Raster.FileRaster = FileRaster
                Raster.Origine.x = VertRas(2).x ' VETT. VIENE PASSATO DALL ACQUISIZIONE COME GLOBALEMENTE E ' IL RASTER
                Raster.Origine.y = VertRas(2).y ' 3 RIFERITO  0 RISPETTO ALL'ORDINE CHE VIENE ASSEGNATO NELLA LISTA
                ' BISOGNA CONTROLLARE PERCHE' L'ASSEGNAMENTO E' RELATIVO
                ' AL PRIMO VERTICE
                Raster.PaletteByLayer = False
                Raster.TraspON = False
                Raster.TraspColor = Color.White
                Raster.Layer = LayerByName("RASTER_CXF", False)
                DimOrizSchermo = Raster.Bmp.Width
                DimVertSchermo = Raster.Bmp.Height
                ' Both scale factors are the diagonal length in drawing units divided by the
                ' diagonal length in pixels. For example, a 300-unit diagonal on a 3000 by 4000
                ' image (5000-pixel diagonal) gives 0.06 units per pixel. Only when both
                ' dimensions are zero is the scale set to 1.
                If DimOrizSchermo > 0 Or DimVertSchermo > 0 Then
                    Raster.FattScalaX = Math.Sqrt((VertRas(3).x - VertRas(1).x) ^ 2 + (VertRas(3).y - VertRas(1).y) ^ 2) / Math.Sqrt(DimOrizSchermo ^ 2 + DimVertSchermo ^ 2)
                    Raster.FattScalaY = Math.Sqrt((VertRas(3).x - VertRas(1).x) ^ 2 + (VertRas(3).y - VertRas(1).y) ^ 2) / Math.Sqrt(DimOrizSchermo ^ 2 + DimVertSchermo ^ 2)
                Else
                    Raster.FattScalaX = 1
                    Raster.FattScalaY = 1
                End If
                '---------------------------------------
                'ROTAZIONE E LETTURA ISTOGRAMMA DEL RASTER
                'PER TRATTAMENTO DELL'IMMAGINE ATTRAVERSO
                ' CARICAMENTO DEL FILE DEL RASTER ALL'INTERNO DEL BUFFER. 
                ' OPERAZIONI :
                ' 1) ROTAZIONE DEL RASTER
                '-----------------------

                IncrX = VertRas(1).x - VertRas(2).x
                ' The rotation is the azimuth of the vector from VertRas(2) to VertRas(1), as
                ' computed by ThpCAD.Azimut.
                IncrY = VertRas(1).y - VertRas(2).y
                L.Azimut(IncrX, IncrY, AngAzimut)

                ' An angle above π/2 is moved down by 2π, so for example 3π/2 becomes -π/2.
                If AngAzimut > Math.PI / 2 Then
                    AngAzimut = AngAzimut - 2 * Math.PI
                End If

                Dim RotRaster As CalcRaster

                AngRot = CSng(AngAzimut)

                ' Rotation uses a white background and returns, through xOrigRuotate and
                ' yOrigRuotate, the pixel position that the old origin takes in the rotated image.
                If AngRot <> 0 Then

                    ' ROTAZIONE DELLE IMMAGINI RASTER
                    RotRaster = New CalcRaster
                    RotRaster.RuotaImmagine(Raster.Bmp, AngRot, Color.White, xOrigRuotate, yOrigRuotate)

                    PuntoInsConv.x = (Raster.Origine.x + ((xOrigRuotate - 1) * Raster.FattScalaX))
                    PuntoInsConv.y = (Raster.Origine.y + ((DimVertSchermo) - (yOrigRuotate - 1)) * Raster.FattScalaY)

                    ' These increments reduce to -(xOrigRuotate-1)·FattScalaX and
                    ' (yOrigRuotate-1)·FattScalaY. The origin therefore moves left and up by that
                    ' many pixels, which keeps the reference point fixed in the drawing;
                    ' DimVertSchermo is still the height before rotation.
                    IncrX = Raster.Origine.x - PuntoInsConv.x
                    IncrY = Raster.Origine.y + DimVertSchermo * Raster.FattScalaY - PuntoInsConv.y

                    Raster.Origine.x = Raster.Origine.x + IncrX
                    Raster.Origine.y = Raster.Origine.y + IncrY

                End If

                ' INSERIMENTO OPERAZIONI UNDOREDO
                ReindirFileUndo()
                ' The undo stream must be redirected before writing. The record is an Int16 tag,
                ' ThpFinCAD and the raster index, and the stream is closed after the index is
                ' written.
                MemUndo.Write(System.Convert.ToInt16(12))
                MemUndo.Write(ThpFinCAD)

                MemUndo.Write(IndRas)
                MemUndo.Close()
            Catch ex As Exception

                'Cattura il raster ma dimensione nulla
                IndRas = IndRas - 1
                ' IndRas was the count after adding, so one less is the index before the new
                ' raster. Deleting the rasters after that index drops the entity this call added
                ' when loading, scaling or rotation fails.
                EntR.DeleteAllEntRasterAfterIndex(IndRas)
            End Try

        End If
        L = Nothing
    End Sub

    '******************************************************************************************

End Class
