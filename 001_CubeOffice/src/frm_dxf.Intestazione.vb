' Writes the opening of an ASCII DXF drawing from the active document: the HEADER section, a
' CLASSES section that declares the raster image classes, and the VPORT and LTYPE tables.
' ScriviLayer then adds the LAYER table, and ScriviRiferimentiRaster writes the raster image
' dictionaries and definitions. Every value is written as two lines, a DXF group code followed by
' its value, to a StreamWriter that the caller opens and passes in. The methods share the drawing
' extents MinX, MinY, MaxX and MaxY, the precision prec_dec and the ThpFinCAD setting, and they
' stamp table records with DxfHandleHEX. IntestazioneDXF leaves the TABLES section open, so
' ScriviLayer must run right after it, and ENDSEC has to be written after that.
Imports System.IO
Imports System.Windows.Forms.Cursor
Imports CubeDoc.Types
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports System.Math


Partial Public Class frm_dxf
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes HEADER, CLASSES and the start of TABLES. The document's collections are read first so
    ''' that the handle seed can be sized before any output is written.
    ''' </summary>
    Private Sub IntestazioneDXF(ByVal MyFile As StreamWriter)

        Dim OutDoc As CubeDoc.CubeDocument
        Dim MyLayers As CubeDoc.CubeLayers
        Dim MyPuntiTopo As CubeDoc.CubePuntiTopo
        Dim MyContorni As CubeDoc.CubeContorni
        Dim MyEntRaster As CubeDoc.CubeEntRaster
        Dim IndexLayer As Integer
        Dim IndexLT As Short
        Dim Lunghezza As Single
        Dim LunghezzaVertex As Integer
        Dim NumDisegni As Integer
        Dim MyEntDisegno As Disegno
        Dim NumContorni As Integer
        Dim MyEntContorno As CubeDoc.Contorno

        OutDoc = getActiveDocument()
        MyLayers = OutDoc.GetLayers()
        MyPuntiTopo = OutDoc.GetPuntiTopo()
        MyContorni = OutDoc.GetContorni()
        MyEntRaster = OutDoc.GetEntRaster()
        Dim MyLineTable As CubeDoc.CubeLineTable = OutDoc.GetLineTable()
        Dim MyEntDisegni As CubeDoc.CubeEntDisPianta = OutDoc.GetEntDisPianta()

        'Determino il numero di vertici da esportare in DXF
        LunghezzaVertex = 0

        ' Vertices count toward the handle seed only when ThpFinCAD is 1 or 3; otherwise
        ' LunghezzaVertex stays 0. Drawings and contours are indexed from 1 to GetCount, and only
        ' items with Tipo above 0 are added.
        If ThpFinCAD = 1 Or ThpFinCAD = 3 Then

            NumDisegni = MyEntDisegni.GetCount()
            For IndexLayer = 1 To NumDisegni
                MyEntDisegno = MyEntDisegni.EntDisPiantaByIndex(IndexLayer)
                If MyEntDisegno.Tipo > 0 Then
                    'Lista dei vertici
                    LunghezzaVertex = LunghezzaVertex + MyEntDisegno.Vertex.GetUpperBound(0)
                End If
            Next IndexLayer

            NumContorni = MyContorni.GetCount()
            For IndexLayer = 1 To NumContorni
                MyEntContorno = MyContorni.ContornoByIndex(IndexLayer)
                If MyEntContorno.Tipo > 0 Then
                    'Lista dei vertici
                    LunghezzaVertex = LunghezzaVertex + MyEntContorno.vertex.GetUpperBound(0)
                End If
            Next IndexLayer

        End If

        ' Group code 0 starts a record or section, 2 names the section, and 9 names each header
        ' variable that follows.
        MyFile.WriteLine("0")
        MyFile.WriteLine("SECTION")
        MyFile.WriteLine("2")
        MyFile.WriteLine("HEADER")
        MyFile.WriteLine("9")
        MyFile.WriteLine("$ACADVER")
        MyFile.WriteLine("1")
        MyFile.WriteLine("AC1015")
        MyFile.WriteLine("9")
        MyFile.WriteLine("$INSBASE")
        MyFile.WriteLine("10")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("20")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("30")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("9")
        ' Extents come from the shared MinX/MinY/MaxX/MaxY with Z fixed at 0 and are formatted
        ' with prec_dec. The $LIMMIN/$LIMMAX limits below reuse the same corners in 2D.
        MyFile.WriteLine("$EXTMIN")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(MinX, prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(MinY, prec_dec, 0))
        MyFile.WriteLine("30")
        MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        MyFile.WriteLine("9")
        MyFile.WriteLine("$EXTMAX")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(MaxX, prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(MaxY, prec_dec, 0))
        MyFile.WriteLine("30")
        MyFile.WriteLine(MyOutFormat(0, prec_dec, 0))
        MyFile.WriteLine("9")
        MyFile.WriteLine("$LIMMIN")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(MinX, prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(MinY, prec_dec, 0))
        MyFile.WriteLine("9")
        MyFile.WriteLine("$LIMMAX")
        MyFile.WriteLine("10")
        MyFile.WriteLine(MyOutFormat(MaxX, prec_dec, 0))
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(MaxY, prec_dec, 0))
        MyFile.WriteLine("9")
        MyFile.WriteLine("$LTSCALE")
        MyFile.WriteLine("40")
        MyFile.WriteLine("1.00")
        MyFile.WriteLine("9")
        MyFile.WriteLine("$TEXTSTYLE")
        MyFile.WriteLine("7")
        MyFile.WriteLine("STANDARD")
        MyFile.WriteLine("9")
        ' ANGDIR 1 makes angles run clockwise, AUNITS 2 selects gradians, ANGBASE 0 puts zero
        ' angle on the X axis, and MEASUREMENT 1 selects metric units.
        MyFile.WriteLine("$ANGDIR")
        MyFile.WriteLine("70")
        MyFile.WriteLine("1")
        MyFile.WriteLine("9")
        MyFile.WriteLine("$AUNITS")
        MyFile.WriteLine("70")
        MyFile.WriteLine("2")
        MyFile.WriteLine("9")
        MyFile.WriteLine("$ANGBASE")
        MyFile.WriteLine("50")
        MyFile.WriteLine("0.0")
        MyFile.WriteLine("9")
        MyFile.WriteLine("$MEASUREMENT")
        MyFile.WriteLine("70")
        MyFile.WriteLine("1")
        MyFile.WriteLine("9")
        ' HANDSEED gives the reader the next handle to assign. It is built as an estimate from the
        ' vertex count, rasters, layers and line types, plus 14 per topographic point and 600
        ' more, written in hex. Example: 40 vertices, 2 rasters, 5 layers, 3 line types and 10
        ' points give 40+2+5+3+140+600 = 790, written as 316.
        MyFile.WriteLine("$HANDSEED")
        MyFile.WriteLine("5")
        MyFile.WriteLine(Hex(LunghezzaVertex + MyEntRaster.GetCount() + MyLayers.GetCount() + MyLineTable.GetCount() + (MyPuntiTopo.GetCount() * 14) + 600))
        MyFile.WriteLine("0")
        MyFile.WriteLine("ENDSEC")

        ' Declares IMAGE as an entity (281 = 1) and IMAGEDEF as an object (281 = 0), so the
        ' IMAGEDEF objects written by ScriviRiferimentiRaster have a class. Group 90 holds the
        ' proxy capability flags.
        MyFile.WriteLine("0")
        MyFile.WriteLine("SECTION")
        MyFile.WriteLine("2")
        MyFile.WriteLine("CLASSES")

        MyFile.WriteLine("0")
        MyFile.WriteLine("CLASS")
        MyFile.WriteLine("1")
        MyFile.WriteLine("IMAGE")
        MyFile.WriteLine("2")
        MyFile.WriteLine("AcDbRasterImage")
        MyFile.WriteLine("3")
        MyFile.WriteLine("ISM")
        MyFile.WriteLine("90")
        MyFile.WriteLine("127")
        MyFile.WriteLine("280")
        MyFile.WriteLine("0")
        MyFile.WriteLine("281")
        MyFile.WriteLine("1")

        MyFile.WriteLine("0")
        MyFile.WriteLine("CLASS")
        MyFile.WriteLine("1")
        MyFile.WriteLine("IMAGEDEF")
        MyFile.WriteLine("2")
        MyFile.WriteLine("AcDbRasterImageDef")
        MyFile.WriteLine("3")
        MyFile.WriteLine("ISM")
        MyFile.WriteLine("90")
        MyFile.WriteLine("0")
        MyFile.WriteLine("280")
        MyFile.WriteLine("0")
        MyFile.WriteLine("281")
        MyFile.WriteLine("0")

        MyFile.WriteLine("0")
        MyFile.WriteLine("ENDSEC")

        MyFile.WriteLine("0")
        MyFile.WriteLine("SECTION")
        MyFile.WriteLine("2")
        MyFile.WriteLine("TABLES")

        MyFile.WriteLine("0")
        MyFile.WriteLine("TABLE")
        MyFile.WriteLine("2")
        MyFile.WriteLine("VPORT")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbSymbolTable")

        ' The *Active viewport is centred on the extents (12/22), with 40 as the view height and
        ' 41 as width over height. MinX 0, MaxX 200, MinY 0 and MaxY 100 give centre 100,50,
        ' height 100 and ratio 2.
        MyFile.WriteLine("0")
        MyFile.WriteLine("VPORT")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbSymbolTableRecord")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbViewportTableRecord")
        MyFile.WriteLine("2")
        MyFile.WriteLine("*Active")
        MyFile.WriteLine("70")
        MyFile.WriteLine("0")
        MyFile.WriteLine("12")
        MyFile.WriteLine(MyOutFormat((MaxX + MinX) / 2, prec_dec, 0))
        MyFile.WriteLine("22")
        MyFile.WriteLine(MyOutFormat((MaxY + MinY) / 2, prec_dec, 0))
        MyFile.WriteLine("40")
        MyFile.WriteLine(MyOutFormat((MaxY - MinY), prec_dec, 0))
        MyFile.WriteLine("41")
        MyFile.WriteLine(MyOutFormat((MaxX - MinX) / (MaxY - MinY), prec_dec, 0))

        MyFile.WriteLine("0")
        MyFile.WriteLine("ENDTAB")

        'Blocco delle linee
        MyFile.WriteLine("0")
        MyFile.WriteLine("TABLE")
        MyFile.WriteLine("2")
        MyFile.WriteLine("LTYPE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbSymbolTable")

        ' The fixed line types Continuous, ByBlock and ByLayer come first. Here 72 65 is the 'A'
        ' alignment code, 73 0 means no dash elements, and 40 0.0 is the total pattern length.
        MyFile.WriteLine("0")
        MyFile.WriteLine("LTYPE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbSymbolTableRecord")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLinetypeTableRecord")
        MyFile.WriteLine("2")
        MyFile.WriteLine("Continuous")
        MyFile.WriteLine("70")
        MyFile.WriteLine("0")
        MyFile.WriteLine("3")
        MyFile.WriteLine("Solid line")
        MyFile.WriteLine("72")
        MyFile.WriteLine("65")
        MyFile.WriteLine("73")
        MyFile.WriteLine("0")
        MyFile.WriteLine("40")
        MyFile.WriteLine("0.0")

        MyFile.WriteLine("0")
        MyFile.WriteLine("LTYPE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbSymbolTableRecord")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLinetypeTableRecord")
        MyFile.WriteLine("2")
        MyFile.WriteLine("ByBlock")
        MyFile.WriteLine("70")
        MyFile.WriteLine("0")
        MyFile.WriteLine("3")
        MyFile.WriteLine("")
        MyFile.WriteLine("72")
        MyFile.WriteLine("65")
        MyFile.WriteLine("73")
        MyFile.WriteLine("0")
        MyFile.WriteLine("40")
        MyFile.WriteLine("0.0")

        MyFile.WriteLine("0")
        MyFile.WriteLine("LTYPE")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbSymbolTableRecord")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLinetypeTableRecord")
        MyFile.WriteLine("2")
        MyFile.WriteLine("ByLayer")
        MyFile.WriteLine("70")
        MyFile.WriteLine("0")
        MyFile.WriteLine("3")
        MyFile.WriteLine("")
        MyFile.WriteLine("72")
        MyFile.WriteLine("65")
        MyFile.WriteLine("73")
        MyFile.WriteLine("0")
        MyFile.WriteLine("40")
        MyFile.WriteLine("0.0")

        'Scrivo le linee da CubeLineTable
        For IndexLayer = 0 To MyLineTable.GetCount() - 1
            ' The line table is indexed from 0, unlike the layers, drawings and contours, which
            ' start at 1.
            Dim MyLineType As TipoLinea = MyLineTable.LineTypeByIndex(IndexLayer)
            ' Line types flagged MultiCaps get no LTYPE record; ScriviLayer points layers that use
            ' them to STXCUBE0 instead.
            If Not (MyLineType.MultiCaps) Then
                MyFile.WriteLine("0")
                MyFile.WriteLine("LTYPE")
                MyFile.WriteLine("5")
                MyFile.WriteLine(DxfHandleHEX)
                MyFile.WriteLine("100")
                MyFile.WriteLine("AcDbSymbolTableRecord")
                MyFile.WriteLine("100")
                MyFile.WriteLine("AcDbLinetypeTableRecord")
                MyFile.WriteLine("2")
                ' The record name is STXCUBE plus Tipo. ScriviLayer builds the name from the
                ' layer's tipo_linea with the same prefix, and the two strings must match for a
                ' layer to find this line type by name.
                MyFile.WriteLine("STXCUBE" + MyLineType.Tipo.ToString.Trim)
                MyFile.WriteLine("70")
                MyFile.WriteLine("0")
                MyFile.WriteLine("3")
                MyFile.WriteLine(MyLineType.Nome)
                MyFile.WriteLine("72")
                MyFile.WriteLine("65")
                'Calcolo la lunghezza del pattern
                Lunghezza = 0
                ' Total length (group 40) is the plain sum of the stored pattern entries, taken
                ' before any gap is made negative.
                For IndexLT = 0 To MyLineType.Pattern.GetUpperBound(0)
                    Lunghezza += MyLineType.Pattern(IndexLT)
                Next
                MyFile.WriteLine("73")
                MyFile.WriteLine((MyLineType.Pattern.GetUpperBound(0) + 1).ToString.Trim)
                MyFile.WriteLine("40")
                MyFile.WriteLine(MyOutFormat(Lunghezza, prec_dec, 0))
                ' DXF writes dashes as positive lengths and gaps as negative ones, so entries at
                ' odd positions are negated. Pattern {5,2,1,2} gives 73 = 4, 40 = 10 and 49 values
                ' 5, -2, 1, -2, each followed by 74 0 for a simple element.
                For IndexLT = 0 To MyLineType.Pattern.GetUpperBound(0)
                    MyFile.WriteLine("49")
                    If IndexLT Mod 2 = 1 Then
                        MyFile.WriteLine(MyOutFormat(-MyLineType.Pattern(IndexLT), prec_dec, 0))
                    Else
                        MyFile.WriteLine(MyOutFormat(MyLineType.Pattern(IndexLT), prec_dec, 0))
                    End If
                    MyFile.WriteLine("74")
                    MyFile.WriteLine("0")
                Next
            End If
        Next


        ' Closes only the LTYPE table. The TABLES section stays open so that ScriviLayer's LAYER
        ' table lands inside it.
        MyFile.WriteLine("0")
        MyFile.WriteLine("ENDTAB")

    End Sub

    ''' <summary>
    ''' Writes the LAYER table: a fixed layer "0" record (colour 7, Continuous), then one record for
    ''' each named layer in the document. It closes the table with ENDTAB but leaves the section
    ''' open.
    ''' </summary>
    Private Sub ScriviLayer(ByVal MyFile As StreamWriter)

        Dim OutDoc As CubeDoc.CubeDocument
        Dim MyLayers As CubeDoc.CubeLayers
        Dim IndexLayer As Short
        Dim MyLayer As Layer

        OutDoc = getActiveDocument()
        MyLayers = OutDoc.GetLayers()
        Dim MyLineTable As CubeDoc.CubeLineTable = OutDoc.GetLineTable()

        MyFile.WriteLine("0")
        MyFile.WriteLine("TABLE")
        MyFile.WriteLine("2")
        MyFile.WriteLine("LAYER")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbSymbolTable")

        MyFile.WriteLine("0")
        MyFile.WriteLine("LAYER")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbSymbolTableRecord")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbLayerTableRecord")
        MyFile.WriteLine("2")
        MyFile.WriteLine("0")
        MyFile.WriteLine("70")
        MyFile.WriteLine("0")
        MyFile.WriteLine("62")
        MyFile.WriteLine("7")
        MyFile.WriteLine("6")
        MyFile.WriteLine("Continuous")
        MyFile.WriteLine("390")
        MyFile.WriteLine("F")

        ' Layers are indexed from 1 to GetCount, and layers with an empty Nome are skipped, so no
        ' record is written without a name.
        For IndexLayer = 1 To MyLayers.GetCount()
            MyLayer = MyLayers.LayerByIndex(IndexLayer)
            If MyLayer.Nome <> "" Then
                MyFile.WriteLine("0")
                MyFile.WriteLine("LAYER")
                MyFile.WriteLine("5")
                MyFile.WriteLine(DxfHandleHEX)
                MyFile.WriteLine("100")
                MyFile.WriteLine("AcDbSymbolTableRecord")
                MyFile.WriteLine("100")
                MyFile.WriteLine("AcDbLayerTableRecord")
                MyFile.WriteLine("2")
                MyFile.WriteLine(MyLayer.Nome)
                MyFile.WriteLine("70")
                ' Flag value 4 marks the layer as locked in DXF.
                If MyLayer.bloccato Then
                    MyFile.WriteLine("4")
                Else
                    MyFile.WriteLine("0")
                End If
                MyFile.WriteLine("62")
                ' DXF reads a negative colour as a layer that is turned off. The trimmed string is
                ' converted back to a number when negated, so hidden colour 3 is written as -3.
                If MyLayer.visibile Then
                    MyFile.WriteLine(MyLayer.colore.ToString.Trim)
                Else
                    MyFile.WriteLine(-MyLayer.colore.ToString.Trim)
                End If
                MyFile.WriteLine("6")
                'Inserisco il tipo di linea
                If MyLineTable.LineTypeByIndex(MyLayer.tipo_linea).MultiCaps Then
                    MyFile.WriteLine("STXCUBE0")
                Else
                    MyFile.WriteLine("STXCUBE" + MyLayer.tipo_linea.ToString.Trim)
                End If

                ' Group 290 is the plot flag: 0 excludes the layer from plotting when no_print is
                ' set, and 1 includes it.
                MyFile.WriteLine("290")
                If MyLayer.no_print Then
                    MyFile.WriteLine("0")
                Else
                    MyFile.WriteLine("1")
                End If

                ' Group 390 points to the plot style with handle F, the same one used for layer
                ' "0".
                MyFile.WriteLine("390")
                MyFile.WriteLine("F")
            End If
        Next

        MyFile.WriteLine("0")
        MyFile.WriteLine("ENDTAB")

    End Sub

    ''' <summary>
    ''' Copies every line of FileBlocco into the output unchanged, so that file must already hold
    ''' valid DXF group code/value pairs for the place where it is inserted. If FileReady says the
    ''' file is not ready, a warning is shown and nothing is written.
    ''' </summary>
    Private Sub AggiungiBlocco(ByVal MyFile As StreamWriter, ByVal FileBlocco As String)
        ' ************************************************************************
        ' Scopo: Inserisce nel file DXF di uscita un blocco presente in un diverso file
        ' ************************************************************************
        Dim BlockFile As StreamReader

        If Not (FileReady(FileBlocco)) Then
            MessageBox.Show(MsgLoader.GetMsg(11909), MsgLoader.GetMsg(11901), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        BlockFile = New StreamReader(FileBlocco)

        ' Reads line by line until EndOfStream, then closes and disposes the reader once the copy
        ' has finished.
        While BlockFile.EndOfStream = False
            MyFile.WriteLine(BlockFile.ReadLine())
        End While

        BlockFile.Close()
        BlockFile.Dispose()

    End Sub

    ''' <summary>
    ''' Runs only when ThpFinCAD is 1 or 3. It writes a dictionary (handle 3C) that names each
    ''' raster, then a second dictionary header (handle 3A) followed by one IMAGEDEF object per
    ''' raster.
    ''' </summary>
    Private Sub ScriviRiferimentiRaster(ByVal MyFile As StreamWriter)

        ' ************************************************************************
        ' Scopo: Inserimento dei riferimenti alle immagini e immagine presente
        ' nella struttura del CubeDoc.
        ' ************************************************************************
        Dim OutDoc As CubeDoc.CubeDocument
        Dim WMF As CubeDoc.CubeEntRaster
        Dim IndRaster As Short
        Dim MyRaster As RasterImage

        OutDoc = getActiveDocument()
        WMF = OutDoc.GetEntRaster()

        'Inserimento del dizionario delle immagini raster
        If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
            MyFile.WriteLine("0")
            MyFile.WriteLine("DICTIONARY")
            MyFile.WriteLine("5")
            MyFile.WriteLine("3C")
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbDictionary")
            MyFile.WriteLine("281")
            MyFile.WriteLine("1")

            ' Each raster with Layer above 0 gets an entry named Raster_n that points through
            ' group 350 to handle Hex(n+100); raster 5 gives 105, written as 69. The loop below
            ' uses the same Layer filter and the same handle formula, so each entry matches an
            ' IMAGEDEF handle.
            For IndRaster = 1 To WMF.GetCount()
                If WMF.EntRasterByIndex(IndRaster).Layer > 0 Then
                    MyFile.WriteLine("3")
                    MyFile.WriteLine("Raster_" & IndRaster.ToString.Trim)
                    MyFile.WriteLine("350")
                    MyFile.WriteLine(Hex(IndRaster + 100))
                End If
            Next

            'Inserimento del dizionario delle immagini raster
            MyFile.WriteLine("0")
            MyFile.WriteLine("DICTIONARY")
            MyFile.WriteLine("5")
            MyFile.WriteLine("3A")
            MyFile.WriteLine("100")
            MyFile.WriteLine("AcDbDictionary")
            MyFile.WriteLine("281")
            MyFile.WriteLine("1")
            For IndRaster = 1 To WMF.GetCount()
                MyRaster = WMF.EntRasterByIndex(IndRaster)
                If MyRaster.Layer > 0 Then
                    MyFile.WriteLine("0")
                    MyFile.WriteLine("IMAGEDEF")
                    MyFile.WriteLine("5")
                    MyFile.WriteLine(Hex(IndRaster + 100))
                    MyFile.WriteLine("100")
                    MyFile.WriteLine("AcDbRasterImageDef")
                    MyFile.WriteLine("90")
                    MyFile.WriteLine("0")
                    MyFile.WriteLine("1")
                    ' Group 1 holds the image file path exactly as stored in FileRaster.
                    MyFile.WriteLine(MyRaster.FileRaster)
                    MyFile.WriteLine("10")
                    ' Groups 10/20 hold the image size in pixels, taken from the bitmap's width
                    ' and height. Groups 11/21 set the default size of one pixel to 1 drawing
                    ' unit.
                    MyFile.WriteLine(MyOutFormat(MyRaster.Bmp.Width, "0.0", 0))
                    MyFile.WriteLine("20")
                    MyFile.WriteLine(MyOutFormat(MyRaster.Bmp.Height, "0.0", 0))
                    MyFile.WriteLine("11")
                    MyFile.WriteLine(MyOutFormat(1, prec_dec, 0))
                    MyFile.WriteLine("21")
                    MyFile.WriteLine(MyOutFormat(1, prec_dec, 0))
                    ' 280 1 marks the image as loaded, and 281 0 means no resolution units are
                    ' set.
                    MyFile.WriteLine("280")
                    MyFile.WriteLine("1")
                    MyFile.WriteLine("281")
                    MyFile.WriteLine("0")
                End If
            Next
        End If
    End Sub


End Class
