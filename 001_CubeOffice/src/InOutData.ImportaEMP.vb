' Imports a pipe-delimited EMP digital extract file into the active CubeDoc document. Each line's
' type field decides what it becomes: record 8 adds survey points or texts, record 7 builds
' contours, and record 6 loads a georeferenced raster, fills parcel data into existing contours,
' or stores owner data. An undo record is written around the import: the document counts go first
' and a closing flag goes last, and every exit path writes the flag. Every point and contour
' created here is stamped with idLib. After a successful read, the file path may be stored in
' fileemp.tdl as the reference extract.
Imports CubeDoc
Imports System.IO
Imports LibrettoMisure
Imports System.Text
Imports MappeInternet
Imports System.Drawing
Imports System.Drawing.Imaging
Partial Public Class InOutData

    '******************************************************************************
    'Importa un file di estratto digitale EMP
    '******************************************************************************
    Public Sub ImportaFileEMP(ByVal FileEMP As String, ByVal Pref As String, ByRef idLib As Short, ByVal NoRifPregeo As Boolean)
        Dim DatiReader As StreamReader
        Dim StrIn As String

        ' A missing file sets idLib to -1 and returns before the document or undo file is touched.
        ' Otherwise idLib passes through unchanged and is stamped on the imported points, contours
        ' and parcels.
        If IO.File.Exists(FileEMP) = False Then
            idLib = -1
            Exit Sub
        End If

        ' These are the collections the import appends to, and their counts before import go into
        ' the undo record.
        Dim ActiveDocument As CubeDocument = GetActiveDocument()
        Dim CubeLayer As CubeLayers = ActiveDocument.GetLayers
        Dim Puntitopo As CubePuntiTopo = ActiveDocument.GetPuntiTopo
        Dim Contorni As CubeContorni = ActiveDocument.GetContorni
        Dim EntRaster As CubeEntRaster = ActiveDocument.GetEntRaster
        Dim EntDisPianta As CubeEntDisPianta = ActiveDocument.GetEntDisPianta

        Dim ContPto As Integer
        Dim ContDis As Integer
        Dim ContCont As Integer
        Dim NumVarray As Short
        Dim ID As Integer
        Dim IDContorno As Integer
        Dim IdRaster As Short
        Dim IDLayerQuote As Short
        Dim IDLayerTesti As Short
        Dim j As Short
        Dim LenLinea As Short
        Dim idLayerPuntiQuota As Short
        Dim idLayerArea As Short
        Dim idLayerAree As Short
        Dim idLayerAreeInterne As Short
        Dim idLayerRaster As Short
        Dim idLayerLinee As Short
        Dim idLayerPuntiLinee As Short
        Dim NomeFileEMP As String
        Dim NumColTl As Short
        Dim StrColTl As String
        Dim LenColTl As Short
        Dim PathRaster As String

        Dim NumCat As Short

        '******************************************************************************
        'Lettura del file EMP
        '******************************************************************************
        DatiReader = New StreamReader(FileEMP, System.Text.Encoding.Default)
        ' Encoding.Default reads the file in the system ANSI code page. The reader is opened
        ' before Try, so the Finally closes it whatever happens in the loop.
        Try
        ReindirFileUndo()
        ' The undo record is laid out as opcode 46, ThpFinCAD, then the counts of points, drawing
        ' entities, contours, layers and rasters, in this order. A trailing Integer flag closes
        ' it, written after the loop or in the Catch, and any reader of the record must expect the
        ' same sequence.
        MemUndo.Write(46S)
        MemUndo.Write(ThpFinCAD)
        MemUndo.Write(Puntitopo.GetCount)
        MemUndo.Write(EntDisPianta.GetCount)
        MemUndo.Write(Contorni.GetCount)
        MemUndo.Write(CubeLayer.GetCount)
        MemUndo.Write(EntRaster.GetCount)
        ' Running counters start from the existing counts. ContCont later indexes the last
        ' contour, which continuation records extend.
        ContPto = Puntitopo.GetCount
        ContDis = EntDisPianta.GetCount
        ContCont = Contorni.GetCount

        ' ID and IDContorno count imported points and contours, wrapping back to 1 after 1000 and
        ' 500 respectively.
        ID = 0
        IDContorno = 0

        ' Fixed colour indices are set on some layers: quote 6, texts 1, PF 3, lines and line
        ' points 4. The area, inner area and raster layers keep their existing colour.
        IDLayerQuote = LayerByName(MsgLoader.GetMsg(1939), True)
        CubeLayer.LayerByIndex(IDLayerQuote).colore = 6

        IDLayerTesti = LayerByName("Testi EDM", True)
        CubeLayer.LayerByIndex(IDLayerTesti).colore = 1

        idLayerPuntiQuota = LayerByName("PF EDM", True)
        CubeLayer.LayerByIndex(idLayerPuntiQuota).colore = 3

        idLayerArea = LayerByName(MsgLoader.GetMsg(1940), True)
        idLayerAree = LayerByName(MsgLoader.GetMsg(1941), True)
        idLayerAreeInterne = LayerByName("Aree interne EDM", True)

        idLayerRaster = LayerByName("Raster EDM", True)

        idLayerLinee = LayerByName("Linee EDM", True)
        CubeLayer.LayerByIndex(idLayerLinee).colore = 4
        idLayerPuntiLinee = LayerByName("Punti linee EDM", True)
        CubeLayer.LayerByIndex(idLayerPuntiLinee).colore = 4

        ' Removes the last four characters, so "F123.emp" gives "F123". The raster lookup appends
        ' .png or .tif to this, so the image must sit beside the EMP file with the same base name.
        NomeFileEMP = FileEMP.Substring(0, FileEMP.Length - 4)
        ' Makes the duplicate-point warning appear at most once per import.
        Dim msgAvv As Boolean
        While (DatiReader.EndOfStream = False)
            StrIn = DatiReader.ReadLine
            ' estrai splits the line on "|" into StrEstr, with field 0 as the record type.
            ' LenLinea, estrai's result less one, is the base from which trailing fields are
            ' addressed as LenLinea - 1, - 2 and so on.
            LenLinea = estrai("|", StrIn) - 1
            ' Record 8 holds points and texts, record 6 holds framing, parcel and owner data, and
            ' record 7 holds contours. Every other type is skipped.
            Select Case StrEstr(0)
                Case "8"
                    ' IndexOf > 0 requires the marker after the first character, so a name
                    ' starting with "%", "T" or "L" falls through. The tests run in order: "%",
                    ' then the PF prefix, then T, then L, so "PF1T" becomes a fiducial point
                    ' rather than a text.
                    If StrEstr(1).IndexOf("%") > 0 Then
                        ' The duplicate test uses the prefixed name and idLib. Only this branch
                        ' warns; the PF and L branches drop duplicates silently.
                        If PuntoEsistente(Pref & StrEstr(1), idLib, 0) = False Then
                            ContPto += 1
                            ID += 1
                            If ID = 1001 Then ID = 1
                            Dim PT As CubeDoc.CubePuntoTopo = Puntitopo.AddNewPoint
                            ' A name another booklet already holds gets a duplicate number (S1 becomes S1(2)).
                            PT.Nome = Puntitopo.FindUniqueDuplicateName(Pref & StrEstr(1))
                            ' Field 3 becomes x and field 2 becomes y, with z forced to 0. Pos is
                            ' rebuilt one coordinate at a time from its previous value, and the
                            ' same field swap applies to texts and to the raster origin.
                            PT.Pos = New CubeDoc.Types.co3d(Val(StrEstr(3)), PT.Pos.y, PT.Pos.z)
                            PT.Pos = New CubeDoc.Types.co3d(PT.Pos.x, Val(StrEstr(2)), PT.Pos.z)
                            PT.Pos = New CubeDoc.Types.co3d(PT.Pos.x, PT.Pos.y, 0)
                            PT.Descrizione = "Punto Edm"
                            PT.Simbolo = 4
                            PT.Layer = IDLayerQuote
                            PT.DimSimb = 1
                            PT.HFont = 3
                            PT.Etichetta = "[nome]"
                            PT.NomeFont = "Arial"
                            PT.Code = "EDM"
                            PT.OffsetX = 1
                            PT.OffsetY = -1
                            PT.ColoreTxt = -1
                            PT.ColoreSimb = 1
                            PT.Risorsa = ""
                            PT.idLibretto = idLib
                        Else
                            If msgAvv = False Then
                                MessageBox.Show("Dei punti presenti nell'estratto di mappa caricato sono già presenti in memoria e sono stati scartati. Verificare la correttezza grafica dell'estratto caricato.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                msgAvv = True
                            End If
                        End If
                    Else
                        If StrEstr(1).StartsWith("PF") Then
                            If PuntoEsistente(Pref & StrEstr(1), idLib, 0) = False Then
                                ContPto += 1
                                ID += 1
                                If ID = 1001 Then ID = 1

                                Dim PT As CubeDoc.CubePuntoTopo = Puntitopo.AddNewPoint
                                ' A name another booklet already holds gets a duplicate number (S1 becomes S1(2)).
                                PT.Nome = Puntitopo.FindUniqueDuplicateName(Pref & StrEstr(1))
                                PT.Pos = New CubeDoc.Types.co3d(Val(StrEstr(3)), PT.Pos.y, PT.Pos.z)
                                PT.Pos = New CubeDoc.Types.co3d(PT.Pos.x, Val(StrEstr(2)), PT.Pos.z)
                                PT.Pos = New CubeDoc.Types.co3d(PT.Pos.x, PT.Pos.y, 0)
                                ' PF points take their description from field 5, while the other
                                ' point kinds get a fixed text.
                                PT.Descrizione = StrEstr(5)
                                PT.Simbolo = 3
                                PT.Layer = idLayerPuntiQuota
                                PT.DimSimb = 2
                                PT.HFont = 4
                                PT.Etichetta = "[nome]"
                                PT.NomeFont = "Arial"
                                PT.Code = "PF"
                                PT.OffsetX = 1
                                PT.OffsetY = -1
                                PT.ColoreTxt = -1
                                PT.ColoreSimb = 3
                                PT.Risorsa = ""
                                PT.idLibretto = idLib
                            End If
                        ElseIf StrEstr(1).IndexOf("T") > 0 Then
                            ContDis = ContDis + 1
                            ' A text uses vertex 1 as the insertion point and vertex 2 for a fixed
                            ' 0.003 in x and the rotation in y. Index 0 is unused.
                            Dim ED As Types.Disegno = EntDisPianta.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Text)
                            ED.Num = 2
                            ReDim ED.Vertex(2)
                            ED.Vertex(1).x = Val(StrEstr(3))
                            ED.Vertex(1).y = Val(StrEstr(2))
                            ED.Vertex(2).x = 0.003
                            ' The angle in field 4 is mirrored, so 0.5 gives 2π - 0.5 ≈ 5.783 and
                            ' 0 gives 2π. Texts get no duplicate check and no idLibretto.
                            ED.Vertex(2).y = 2 * Math.PI - Val(StrEstr(4))
                            ED.Stri = StrEstr(5)
                            ED.Layer = IDLayerTesti
                            ED.Colore = -1
                            ED.NumBlocco = 0
                            ED.Sel = False
                        ElseIf StrEstr(1).IndexOf("L") > 0 Then
                            If PuntoEsistente(Pref & StrEstr(1), idLib, 0) = False Then
                                ContPto = ContPto + 1
                                ID = ID + 1
                                If ID = 1001 Then ID = 1
                                Dim PT As CubeDoc.CubePuntoTopo = Puntitopo.AddNewPoint
                                ' A name another booklet already holds gets a duplicate number (S1 becomes S1(2)).
                                PT.Nome = Puntitopo.FindUniqueDuplicateName(Pref & StrEstr(1))
                                PT.Pos = New CubeDoc.Types.co3d(Val(StrEstr(3)), PT.Pos.y, PT.Pos.z)
                                PT.Pos = New CubeDoc.Types.co3d(PT.Pos.x, Val(StrEstr(2)), PT.Pos.z)
                                PT.Pos = New CubeDoc.Types.co3d(PT.Pos.x, PT.Pos.y, 0)
                                PT.Descrizione = "Punto linea Edm"
                                PT.Simbolo = 2
                                PT.Layer = idLayerPuntiLinee
                                PT.DimSimb = 1
                                PT.HFont = 3
                                PT.Etichetta = "[nome]"
                                PT.NomeFont = "Arial"
                                PT.Code = "LEDM"
                                PT.OffsetX = 1
                                PT.OffsetY = -1
                                PT.ColoreTxt = -1
                                PT.ColoreSimb = 4
                                PT.Risorsa = ""
                                PT.idLibretto = idLib
                            End If
                        End If
                    End If
                Case "6"
                    Select Case StrEstr(1)
                        Case "INQUADRAMENTO"
                            ' A raster is added only when a .png or .tif with the extract's base
                            ' name exists, and .png wins when both do.
                            If IO.File.Exists(NomeFileEMP & ".png") Or IO.File.Exists(NomeFileEMP & ".tif") Then
                                Dim ER As Types.RasterImage = EntRaster.AddNewEntRaster
                                IdRaster = EntRaster.GetCount - 1
                                ER.Origine.x = Val(StrEstr(3))
                                ER.Origine.y = Val(StrEstr(2))
                                ' The single scale factor in field 4 is applied to both axes.
                                ER.FattScalaX = Val(StrEstr(4))
                                ER.FattScalaY = Val(StrEstr(4))
                                If System.IO.File.Exists(NomeFileEMP & ".png") Then
                                    ER.FileRaster = NomeFileEMP & ".png"
                                ElseIf System.IO.File.Exists(NomeFileEMP & ".tif") Then
                                    ER.FileRaster = NomeFileEMP & ".tif"
                                End If

                                ER.Layer = idLayerRaster
                                ER.PaletteByLayer = False
                                ER.TraspON = False
                                ER.TraspColor = Color.White

                                ' The temp copy is named with the length of the full image path
                                ' followed by the file name, so a 20-character path ending in
                                ' F123.png gives "20F123.png". Same-named images from folders of
                                ' different path length therefore get distinct copies.
                                PathRaster = ThpTempDir & "\" & ER.FileRaster.Length.ToString.Trim & ER.FileRaster.Substring(ER.FileRaster.LastIndexOf("\") + 1)
                                Try
                                    System.IO.File.Copy(ER.FileRaster, PathRaster, True)
                                    ' The Bitmap is loaded from the temp copy, so the GDI+ file
                                    ' lock it holds falls on the copy, not the original.
                                    ER.Bmp = New Bitmap(PathRaster, True)
                                    ' Field 2 is read as the top edge, and the origin is moved
                                    ' down by pixel height times scale: y 1000, 400 px and scale
                                    ' 0.25 give 900.
                                    ER.Origine.y = ER.Origine.y - (ER.Bmp.Height * ER.FattScalaY)
                                Catch ex As Exception
                                    MessageBox.Show("Impossibile caricare l'immagine " & vbNewLine & ER.FileRaster & vbNewLine & "(" & ex.Message & ")", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    ' If the copy or load fails, a warning is shown and EntRaster
                                    ' is asked to delete from index GetCount - 1 as computed after
                                    ' the add. The import then carries on.
                                    IdRaster = IdRaster - 1
                                    EntRaster.DeleteAllEntRasterAfterIndex(IdRaster + 1)
                                End Try
                            End If

                        Case "PARTICELLA"
                            ' Parcel lines with LenLinea below 10 are ignored, since fields up to
                            ' 8 are read.
                            If LenLinea < 10 Then
                                Exit Select
                            End If
                            ' Contours are scanned 1-based, from 1 to GetCount. Only types 2, 4, 5
                            ' and 6 can match, so "+" areas (type 3) and lines (type 7) never
                            ' receive parcel data, and the first name match wins.
                            NumCat = Contorni.GetCount
                            For j = 1 To NumCat
                                Dim ct As CubeDoc.Contorno = Contorni.ContornoByIndex(j)
                                If (ct.Tipo = 2 Or ct.Tipo = 4 Or ct.Tipo = 5 Or ct.Tipo = 6) AndAlso ct.Nome = StrEstr(2) Then

                                    ct.Qualita = StrEstr(4)
                                    ' Val returns 0 for an empty or non-numeric class field.
                                    ct.Classe = Convert.ToInt16(Val(StrEstr(3)))
                                    ' Field 5 is the census area and fields 7 and 8 are RD and RA.
                                    ' Field 6 is not read.
                                    ct.SupCens = Val(StrEstr(5))
                                    ct.RD = Val(StrEstr(7))
                                    ct.RA = Val(StrEstr(8))
                                    ct.idLibretto = idLib

                                    Exit For
                                End If
                            Next

                        Case "DITTA"
                            ' Owner records go to MemorizzaDittaEDM, and no fields are passed to
                            ' it here.
                            MemorizzaDittaEDM()

                    End Select
                Case "7"
                    ' Field 1 is the vertex count of a new contour. A value of 0 marks a
                    ' continuation line for the contour at index ContCont, and negative values are
                    ' ignored.
                    NumVarray = Val(StrEstr(1))
                    If NumVarray > 0 Then
                        ContCont += 1
                        IDContorno += 1
                        If IDContorno = 501 Then IDContorno = 1
                        Dim CT As CubeDoc.Contorno = Contorni.AddNewContorno
                        CT.NumV = NumVarray
                        ' A style code in field LenLinea - 1 makes a type 7 line with vertices in
                        ' fields 2 to LenLinea - 2. Otherwise the parcel layout applies: with
                        ' LenLinea = 9, vertices are fields 2 to 4, the style code is 5, the
                        ' parent is 6 and the name is 7.
                        If StrEstr(LenLinea - 1) = "NC" Or StrEstr(LenLinea - 1) = "RC" Or StrEstr(LenLinea - 1) = "VC" _
                            Or StrEstr(LenLinea - 1) = "NT" Or StrEstr(LenLinea - 1) = "RT" Or StrEstr(LenLinea - 1) = "VT" _
                            Or StrEstr(LenLinea - 1) = "NP" Or StrEstr(LenLinea - 1) = "RP" Or StrEstr(LenLinea - 1) = "VP" Then
                            CT.Nome = "Linea EDM"
                            CT.Tipo = 7
                            LenColTl = LenLinea - 2
                            StrColTl = StrEstr(LenLinea - 1)
                            CT.layer = idLayerLinee
                            CT.idLibretto = idLib
                        Else
                            CT.Nome = StrEstr(LenLinea - 2)
                            CT.Madre = StrEstr(LenLinea - 3)
                            CT.idLibretto = idLib

                            LenColTl = LenLinea - 5
                            StrColTl = StrEstr(LenLinea - 4)
                            ' "+" is tested before "-", so a name holding both becomes type 3 with
                            ' only the "+" removed. The STRADA and ACQUA tests ignore case.
                            If CT.Nome.IndexOf("+") >= 0 Then
                                CT.Nome = CT.Nome.Replace("+", "")
                                CT.Tipo = 3
                                CT.layer = idLayerAree
                            ElseIf CT.Nome.IndexOf("-") >= 0 Then
                                CT.Nome = CT.Nome.Replace("-", "")
                                CT.Tipo = 4
                                CT.layer = idLayerAreeInterne
                            ElseIf CT.Nome.ToUpper = "STRADA" Then
                                CT.Tipo = 5
                                CT.layer = idLayerArea
                            ElseIf CT.Nome.ToUpper = "ACQUA" Then
                                CT.Tipo = 6
                                CT.layer = idLayerArea
                            Else
                                CT.Tipo = 2
                                CT.layer = idLayerArea
                            End If

                        End If
                        ' NumColTl starts at -1 so the first vertex fills ColTl(0), and ColTl is
                        ' sized with upper bound NumVarray. Each vertex appends its prefixed name
                        ' and "|" to StriPunti, so Pref "X" with 12 and 13 gives "X12|X13|". NC
                        ' through VP map to 1 through 9, and any other code maps to 1.
                        NumColTl = -1
                        ReDim CT.ColTl(NumVarray)
                        For j = 2 To LenColTl
                            NumColTl += 1
                            CT.StriPunti = CT.StriPunti & Pref & StrEstr(j) & "|"
                            Select Case StrColTl
                                Case "NC"
                                    CT.ColTl(NumColTl) = 1
                                Case "RC"
                                    CT.ColTl(NumColTl) = 2
                                Case "VC"
                                    CT.ColTl(NumColTl) = 3
                                Case "NT"
                                    CT.ColTl(NumColTl) = 4
                                Case "RT"
                                    CT.ColTl(NumColTl) = 5
                                Case "VT"
                                    CT.ColTl(NumColTl) = 6
                                Case "NP"
                                    CT.ColTl(NumColTl) = 7
                                Case "RP"
                                    CT.ColTl(NumColTl) = 8
                                Case "VP"
                                    CT.ColTl(NumColTl) = 9
                                Case Else
                                    CT.ColTl(NumColTl) = 1
                            End Select
                        Next
                    ElseIf NumVarray = 0 Then
                        ' A continuation line always uses the line layout, with the code at
                        ' LenLinea - 1 and vertices from 2 to LenLinea - 2, even when the contour
                        ' is a parcel. It carries on NumColTl and ColTl from the header line
                        ' without resetting them.
                        Dim CT As CubeDoc.Contorno = Contorni.ContornoByIndex(ContCont)
                        For j = 2 To LenLinea - 2
                            NumColTl += 1
                            CT.StriPunti = CT.StriPunti & Pref & StrEstr(j) & "|"
                            Select Case StrEstr(LenLinea - 1)
                                Case "NC"
                                    CT.ColTl(NumColTl) = 1
                                Case "RC"
                                    CT.ColTl(NumColTl) = 2
                                Case "VC"
                                    CT.ColTl(NumColTl) = 3
                                Case "NT"
                                    CT.ColTl(NumColTl) = 4
                                Case "RT"
                                    CT.ColTl(NumColTl) = 5
                                Case "VT"
                                    CT.ColTl(NumColTl) = 6
                                Case "NP"
                                    CT.ColTl(NumColTl) = 7
                                Case "RP"
                                    CT.ColTl(NumColTl) = 8
                                Case "VP"
                                    CT.ColTl(NumColTl) = 9
                                Case Else
                                    CT.ColTl(NumColTl) = 1
                            End Select
                        Next
                    End If
                Case Else
            End Select
        End While
        Catch
            ' Writing the 0 flag before closing keeps the undo record complete when reading fails,
            ' and the exception is then rethrown unchanged.
            MemUndo.Write(0I)
            MemUndo.Close()
            Throw
        Finally
            DatiReader.Close()
            DatiReader.Dispose()
        End Try

        ' Only an import with an empty prefix and NoRifPregeo False can become the reference
        ' extract. The flag written records whether fileemp.tdl was rewritten: 1 means rewritten,
        ' 0 means left as it was.
        If Pref = "" And (NoRifPregeo = False) Then
            If FileReady(ThpTempDir & "\fileemp.tdl") = True Then
                ' Declining keeps the earlier reference path. The new extract's entities stay in
                ' the document either way.
                If MessageBox.Show("Nel lavoro è già stato caricato un estratto digitale EMP che rappresenta l'estratto di riferimento per il libretto Pregeo. Sostituire l'estratto di riferimento con quello nuovo? (nella grafica saranno inseriti in ogni caso tutti gli estratti importati)", "Importa estratto EMP", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                    ' Append False overwrites the file with just the EMP path, without a newline.
                    Using DatiWriter As StreamWriter = New StreamWriter(ThpTempDir & "\fileemp.tdl", False, System.Text.Encoding.Default)
                        DatiWriter.Write(FileEMP)
                    End Using
                    MemUndo.Write(1I)
                Else
                    MemUndo.Write(0I)
                End If
            Else
                Using DatiWriter As StreamWriter = New StreamWriter(ThpTempDir & "\fileemp.tdl", False, System.Text.Encoding.Default)
                    DatiWriter.Write(FileEMP)
                End Using
                MemUndo.Write(1I)
            End If
        Else
            MemUndo.Write(0I)
        End If


        ' Closing MemUndo finishes the record begun at the opcode, after the flag has been written
        ' by one of the branches above.
        MemUndo.Close()
    End Sub

End Class
