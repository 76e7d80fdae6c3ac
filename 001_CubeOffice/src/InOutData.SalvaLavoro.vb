' Writes the whole open work to a text file made of named sections. SalvaLavoro reads the active
' CubeDocument's layers, drawing entities, rasters, topographic points and contours, then the
' shared arrays of InOutData: measurement books, point clouds, terrain models, design planes,
' terrain maps and section projects. It then copies optional side files from the temp folder, the
' GPS database and photo tables, and the reference system. Most sections open with a bracketed
' name and a "dm" line holding an upper bound, put one record per line with fields separated by
' the SOH control character, and close with "eob" SOH 0. The sections are written in a fixed
' order, so anything that reads the file depends on that order.
Imports System.IO
Imports System.Text
Imports CubeADriver
Imports PostProcessing
Imports System.Math
Imports System.Runtime.CompilerServices
Imports LibrettoMisure
Imports CaratteristichePuntiGPS
Imports ImgStore
Imports System.Drawing.Imaging
Imports CubeDoc

Partial Public Class InOutData

    ''' <summary>
    ''' The arguments carry view and dimensioning settings that the document does not hold;
    ''' everything else comes from the active document and from shared fields. With Fast set to True
    ''' the method skips the preview bitmap, does not rewrite raster image files and leaves Salvato
    ''' unchanged, so only the text data is written. If the file cannot be opened, the method shows
    ''' a message and returns. An exception later in the body is not caught at this level: the
    ''' Finally closes the file, the exception reaches the caller, and Salvato is not set.
    ''' </summary>
    Public Sub SalvaLavoro(ByVal FileLavoro As String, ByVal Fast As Boolean, ByVal BufferBitmapPianta As Bitmap, ByVal VersioneFile As Short, ByVal ScalaPianta As Single, _
                           ByVal SpessoriVideo As Boolean, ByVal DMOffSet1 As Single, ByVal DMOffSet2 As Single, ByVal DMTipoSimb As Short, ByVal DMPrec As Short, ByVal DMSopprimi As Short, ByVal DMSimb As Single, ByVal DMHText As Single, ByVal DMPosQt As Short, _
                           ByVal DMFont As String, ByVal DMPrefix As String, ByVal DMSuffix As String, ByVal DMTpSimbQt As Short, ByVal DMSimbQt As Single, ByVal Elevazione As Double, ByVal ModoQuota As Short, ByVal PosFincSez() As Short, ByVal PtModoRil As Boolean, ByVal PtDimEtic As Short, ByVal MaxZ_V3D As Double, ByVal MinZ_V3D As Double)
        ' i, j and k are loop counters that each section reuses. n and newPC hold the upper bound
        ' of whatever array the current section walks. Each section overwrites them, so their
        ' value only means something right after it is assigned.
        Dim i, j, k, n, newPC As Integer
        Dim sw As StreamWriter = Nothing
        Dim calcR As CalcRaster
        Dim LineStr As String

        ' The document collections are fetched once and every document section below reads them.
        ' Records resolve layer names through DLayers.LayerByIndex, using the numeric layer index
        ' that each entity carries.
        Dim DProj As CubeDocument = getActiveDocument()
        Dim DLayers As CubeLayers = DProj.GetLayers()
        Dim DPTopo As CubePuntiTopo = DProj.GetPuntiTopo()
        Dim DContorni As CubeContorni = DProj.GetContorni()
        Dim DRasters As CubeEntRaster = DProj.GetEntRaster()
        Dim DEntDis As CubeEntDisPianta = DProj.GetEntDisPianta()
        Dim DRefSys As CubeRefSys = DProj.GetRefSys()

        Try
            ' Passing False as the append argument truncates any existing file at this path before
            ' anything is written. Encoding.Default writes the text in the system's default code
            ' page.
            sw = New StreamWriter(FileLavoro, False, System.Text.Encoding.Default)
        Catch ex As Exception
            ' The message combines localized text with the exception message. Returning here
            ' happens before any write, so the method exits without touching Salvato.
            MessageBox.Show(MsgLoader.GetMsg(1578) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        ' This Try has a Finally and no Catch. The writer is closed however the body ends, but
        ' exceptions that the inner Try blocks do not handle propagate out of SalvaLavoro.
        Try
        calcR = New CalcRaster
        LineStr = ""

        If Not Fast Then
            ' StringPreview fills LineStr by reference from the plan bitmap and the background
            ' colour of the plan control. The [preview] section is written only when the call
            ' returns True, so a file can have no preview at all, and Fast saves never write one.
            ' This section ends after its single bmp line, without an eob.
            If calcR.StringPreview(BufferBitmapPianta, rito.PicCADPianta.BackColor, LineStr) Then
                sw.WriteLine("[preview]")    '0-10
                sw.WriteLine("bmp" & ControlChars.SOH & LineStr)
            End If
        End If
        calcR = Nothing

        'SALVA VARIABILI DI AMBIENTE
        sw.WriteLine("[variabili]")    '0-10
        ' From here each setting is a key, SOH, value line. The key spelling is what identifies
        ' the value in the file, so renaming a key changes the format.
        sw.WriteLine("NomeProdotto" & ControlChars.SOH & NomeProdotto.Trim)
        sw.WriteLine("VersioneFile" & ControlChars.SOH & VersioneFile.ToString.Trim)
        sw.WriteLine("VersioneSoftware" & ControlChars.SOH & NumeroVersioneSoftware.ToString.Trim)    '11-selvabex vecchia
        ' Replace(",", ".") turns a locale decimal comma into a dot, so the file does not depend
        ' on the culture that wrote it. Under an Italian-style culture, 0.25 formats as "0,25" and
        ' is stored as "0.25". The same replacement recurs throughout the method for every
        ' fractional value.
        sw.WriteLine("UniMisDist" & ControlChars.SOH & UniMisDist.ToString.Trim.Replace(",", "."))    '12-nonused
        sw.WriteLine("UniMisAngle" & ControlChars.SOH & UniMisAngle.ToString.Trim.Replace(",", "."))  '13-DM
        sw.WriteLine("ScalaPianta" & ControlChars.SOH & ScalaPianta.ToString.Trim.Replace(",", "."))    '0-10
        sw.WriteLine("SpessoriVideo" & ControlChars.SOH & SpessoriVideo.ToString.Trim)    '0-10
        sw.WriteLine("SistCat" & ControlChars.SOH & SistCat.ToString.Trim)
        ' The active layer is stored by name, taken from DLayers with LayerActive as the index.
        ' ParamLayer further down is stored by name in the same way.
        sw.WriteLine("LayerActive" & ControlChars.SOH & DLayers.LayerByIndex(LayerActive).Nome)    '28-1-10
        sw.WriteLine("Parametratura" & ControlChars.SOH & Parametratura.ToString.Trim.Replace(",", "."))    '11-griglia param
        sw.WriteLine("ParamMinX" & ControlChars.SOH & ParamMinX.ToString.Trim.Replace(",", "."))       '11-griglia param
        sw.WriteLine("ParamMaxX" & ControlChars.SOH & ParamMaxX.ToString.Trim.Replace(",", "."))       '11-griglia param
        sw.WriteLine("ParamMinY" & ControlChars.SOH & ParamMinY.ToString.Trim.Replace(",", "."))       '11-griglia param
        sw.WriteLine("ParamMaxY" & ControlChars.SOH & ParamMaxY.ToString.Trim.Replace(",", "."))       '11-griglia param
        sw.WriteLine("ParamPassoX" & ControlChars.SOH & ParamPassoX.ToString.Trim.Replace(",", "."))       '11-griglia param
        sw.WriteLine("ParamPassoY" & ControlChars.SOH & ParamPassoY.ToString.Trim.Replace(",", "."))       '11-griglia param
        sw.WriteLine("ParamDmFont" & ControlChars.SOH & ParamDmFont.ToString.Trim.Replace(",", "."))       '11-griglia param
        sw.WriteLine("ParamLayer" & ControlChars.SOH & DLayers.LayerByIndex(ParamLayer).Nome)       '11-allinbordo griglia param
        sw.WriteLine("ParamDmCroce" & ControlChars.SOH & ParamDmCroce.ToString.Trim.Replace(",", "."))       '11-griglia param
        sw.WriteLine("ParamNomeFont" & ControlChars.SOH & ParamNomeFont)       '11-griglia param
        sw.WriteLine("ParamOnOff" & ControlChars.SOH & ParamOnOff.ToString())       '0-10

        '[DM]
        '0-10 = 13 variabili
        '11 = 6 variabili
        '12 = 25 variabili
        '13-21 = 26 variabili
        '22-27 = 27 variabili

        sw.WriteLine("DMOffSet1" & ControlChars.SOH & DMOffSet1.ToString().Trim().Replace(",", "."))    '11-DM
        ' The DM values come straight from the method's arguments, not from shared state, so
        ' whatever the caller passes is what gets saved.
        sw.WriteLine("DMOffSet2" & ControlChars.SOH & DMOffSet2.ToString().Trim().Replace(",", "."))    '11-DM
        sw.WriteLine("DMTipoSimb" & ControlChars.SOH & DMTipoSimb.ToString().Trim().Replace(",", "."))       '0-10
        sw.WriteLine("DMPrec" & ControlChars.SOH & DMPrec.ToString().Trim().Replace(",", "."))       '0-10
        sw.WriteLine("DMSopprimi" & ControlChars.SOH & DMSopprimi.ToString().Trim().Replace(",", "."))       '0-10
        sw.WriteLine("DMSimb" & ControlChars.SOH & DMSimb.ToString().Trim().Replace(",", "."))       '0-10
        sw.WriteLine("DMHText" & ControlChars.SOH & DMHText.ToString().Trim().Replace(",", "."))       '0-10
        sw.WriteLine("DMPosQt" & ControlChars.SOH & DMPosQt.ToString().Trim().Replace(",", "."))       '11-DM contorni
        sw.WriteLine("DMFont" & ControlChars.SOH & DMFont)       '11-DM contorni
        sw.WriteLine("DMPrefix" & ControlChars.SOH & DMPrefix)       '11-DM contorni
        sw.WriteLine("DMSuffix" & ControlChars.SOH & DMSuffix)       '11-DM contorni
        sw.WriteLine("DMTpSimbQt" & ControlChars.SOH & DMTpSimbQt.ToString().Trim().Replace(",", "."))       '11-DM punti
        sw.WriteLine("DMSimbQt" & ControlChars.SOH & DMSimbQt.ToString().Trim().Replace(",", "."))       '11-DM punti

        'PROGETTO SEZIONI SPECIFICO  V3D
        sw.WriteLine("Elevazione" & ControlChars.SOH & Elevazione.ToString().Trim().Replace(",", "."))
        sw.WriteLine("ModoQuota" & ControlChars.SOH & ModoQuota.ToString().Trim().Replace(",", "."))
        ' Only indexes 1 to 8 of PosFincSez are written, as eight SOH-separated values after the
        ' key; index 0 is not stored. The array must reach index 8, or this line throws.
        sw.WriteLine("PosFincSez" & ControlChars.SOH & PosFincSez(1).ToString().Trim() & ControlChars.SOH & PosFincSez(2).ToString().Trim() & ControlChars.SOH & _
                     PosFincSez(3).ToString().Trim() & ControlChars.SOH & PosFincSez(4).ToString().Trim() & ControlChars.SOH & PosFincSez(5).ToString().Trim() & ControlChars.SOH & _
                     PosFincSez(6).ToString().Trim() & ControlChars.SOH & PosFincSez(7).ToString().Trim() & ControlChars.SOH & PosFincSez(8).ToString().Trim())

        ' idPianoAttivo and LayerMappa are written as their ToString text, not resolved to names
        ' the way LayerActive and ParamLayer are.
        sw.WriteLine("idPianoAttivo" & ControlChars.SOH & idPianoAttivo.ToString().Trim().Replace(",", "."))    '13-piani di progetto
        ' After LayerMappa comes OrigineBlocco, the midpoint of the X, Y and Z ranges, each
        ' formatted with dec_coord decimals. With MinX 100 and MaxX 300 the X part is 200. Z uses
        ' the MaxZ_V3D and MinZ_V3D arguments, while X and Y use shared fields.
        sw.WriteLine("LayerMappa" & ControlChars.SOH & LayerMappa.ToString().Trim().Replace(",", "."))    '13-mappe terreno

        'PER CENTRATURA OGGETTO
        sw.WriteLine("OrigineBlocco" & ControlChars.SOH & MyOutFormat((MaxX + MinX) / 2, var_global.dec_coord, 0) & ControlChars.SOH &
                     MyOutFormat((MaxY + MinY) / 2, var_global.dec_coord, 0) & ControlChars.SOH &
                     MyOutFormat((MaxZ_V3D + MinZ_V3D) / 2, var_global.dec_coord, 0))   '40-origine blocco

        ' LastPtoMis and LastPtoAux are read from My.Settings rather than from the document, so
        ' the values saved depend on the settings of the machine doing the save.
        sw.WriteLine("LastPtoMis" & ControlChars.SOH & My.Settings.LastPtoMis)  '56
        sw.WriteLine("LastPtoAux" & ControlChars.SOH & My.Settings.LastPtoAux)  '56
        sw.WriteLine("PtModoRil" & ControlChars.SOH & PtModoRil.ToString().Trim())    '13-ritrovamento punti
        sw.WriteLine("PtDimEtic" & ControlChars.SOH & PtDimEtic.ToString().Trim().Replace(",", "."))    '13-ritrovamento punti
        ' This line closes the variables block. Most sections below end with the same line.
        sw.WriteLine("eob" & ControlChars.SOH & 0)

        'SALVA LAYERS
        sw.WriteLine("[layer]")    '0-10
        ' The dm line holds GetCount, but a row is written only for layers with a non-empty Nome.
        ' The number of rows can therefore be lower than dm, and the block ends at its eob.
        sw.WriteLine("dm" & ControlChars.SOH & DLayers.GetCount())    '0-10
        For i = 1 To DLayers.GetCount
            Dim layer As CubeDoc.Types.Layer = DLayers.LayerByIndex(i)
            If layer.Nome <> "" Then
                ' Layer rows have no leading tag. Their field order is bloccato, colore,
                ' LineTypeScale, no_print, Nome, spessore, tipo_linea, visibile, NomiOFF, SimbOFF,
                ' and the file layout depends on that order.
                sw.WriteLine(layer.bloccato.ToString().Trim() & ControlChars.SOH & layer.colore.ToString().Trim() & ControlChars.SOH & layer.LineTypeScale.ToString().Trim().Replace(",", ".") & ControlChars.SOH & layer.no_print.ToString().Trim() & ControlChars.SOH & layer.Nome & ControlChars.SOH & layer.spessore.ToString().Trim() & ControlChars.SOH & layer.tipo_linea.ToString().Trim() & ControlChars.SOH & layer.visibile.ToString().Trim() & ControlChars.SOH & layer.NomiOFF.ToString().Trim() & ControlChars.SOH & layer.SimbOFF.ToString().Trim())    '12
            End If
        Next i
        ' This eob closes the layer block; the drawing entities follow immediately in [entcad].
        sw.WriteLine("eob" & ControlChars.SOH & 0)

        'SALVA ENTITA' CAD
        sw.WriteLine("[entcad]")    '0-10
        ' As with layers, dm is the full entity count, even though some entities are skipped
        ' below.
        sw.WriteLine("dm" & ControlChars.SOH & DEntDis.GetCount().ToString().Trim())    '0-10
        ' An entity is written only when its Tipo is above 0 and its Vertex array exists, so the
        ' number of ec records can be lower than dm.
        For i = 1 To DEntDis.GetCount()
            Dim elem As CubeDoc.Types.Disegno = DEntDis.EntDisPiantaByIndex(i)
            If elem.Tipo > 0 Then
                ' Nothing strings become "" so that the StriNomi.Trim() call in the record always
                ' has a string to work on.
                If IsNothing(elem.Stri) Then
                    elem.Stri = ""
                End If
                If IsNothing(elem.StriNomi) Then
                    elem.StriNomi = ""
                End If
                If Not IsNothing(elem.Vertex) Then
                    ' n is the highest vertex index, not the count. An entity with Vertex(0) to
                    ' Vertex(3) writes n = 3 in its ec line, followed by 4 vertices on 12 lines of
                    ' x, y and z.
                    n = elem.Vertex.GetUpperBound(0)
                    ' The layer name is appended as the last field of the ec record, in addition
                    ' to the numeric Layer field written earlier in the same record.
                    Dim lay As CubeDoc.Types.Layer = DLayers.LayerByIndex(elem.Layer)
                    sw.WriteLine("ec" & ControlChars.SOH & CInt(elem.Tipo).ToString() & ControlChars.SOH &
                                    elem.Colore.ToString().Trim() & ControlChars.SOH & elem.Flag.ToString().Trim() & ControlChars.SOH &
                                    elem.Layer.ToString().Trim() & ControlChars.SOH & elem.Num.ToString().Trim() & ControlChars.SOH &
                                    elem.NumBlocco.ToString().Trim() & ControlChars.SOH & elem.Spessore.ToString().Trim() & ControlChars.SOH &
                                    elem.Stri & ControlChars.SOH & elem.StriNomi.Trim() & ControlChars.SOH & elem.TipoLin.ToString().Trim() & ControlChars.SOH &
                                    n.ToString().Trim() & ControlChars.SOH & lay.Nome)    '0-10

                    ' Each coordinate takes its own line, with a dot as the decimal separator, in
                    ' x, y, z order per vertex.
                    For k = 0 To n
                        sw.WriteLine(elem.Vertex(k).x.ToString().Trim().Replace(",", "."))    '0-10
                        sw.WriteLine(elem.Vertex(k).y.ToString().Trim().Replace(",", "."))    '0-10
                        sw.WriteLine(elem.Vertex(k).z.ToString().Trim().Replace(",", "."))    '0-10
                    Next k
                End If
            End If
        Next i
        sw.WriteLine("eob" & ControlChars.SOH & 0)

        'SALVA RASTERS
        sw.WriteLine("[raster]")    '0-10
        ' The dm line holds the total raster count, including rasters skipped below.
        sw.WriteLine("dm" & ControlChars.SOH & DRasters.GetCount().ToString().Trim())    '0-10
        For i = 1 To DRasters.GetCount()
            Dim ele As CubeDoc.Types.RasterImage = DRasters.EntRasterByIndex(i)
            ' A raster whose Layer is 0 or less is skipped entirely: it is neither saved to disk
            ' nor recorded.
            If ele.Layer > 0 Then
                ' In a full save, the bitmap held in memory is written back over its own
                ' FileRaster path before the record, so the image file on disk matches the record
                ' that points to it. Fast saves leave the image files alone.
                If Not Fast Then
                    Try
                        If Not ele.TraspON Then
                            ' The image format comes from the last three characters of the path,
                            ' lower-cased: "Map.JPG" gives "jpg" and a JPEG save. An extension
                            ' outside the six cases, or a four-letter one such as ".jpeg" that
                            ' yields "peg", saves no image, yet the er record is still written.
                            Select Case ele.FileRaster.Substring(ele.FileRaster.Length - 3).ToLower()
                                Case "bmp"
                                    ele.Bmp.Save(ele.FileRaster, System.Drawing.Imaging.ImageFormat.Bmp)    '10
                                Case "gif"
                                    ele.Bmp.Save(ele.FileRaster, System.Drawing.Imaging.ImageFormat.Gif)
                                Case "xif"
                                    ele.Bmp.Save(ele.FileRaster, System.Drawing.Imaging.ImageFormat.Exif)
                                Case "jpg"
                                    ele.Bmp.Save(ele.FileRaster, System.Drawing.Imaging.ImageFormat.Jpeg)
                                Case "png"
                                    ele.Bmp.Save(ele.FileRaster, System.Drawing.Imaging.ImageFormat.Png)
                                Case "tif"
                                    ele.Bmp.Save(ele.FileRaster, System.Drawing.Imaging.ImageFormat.Tiff)
                            End Select
                        Else
                            '10
                            ele.FileRaster = ele.FileRaster.Substring(0, ele.FileRaster.Length - 3) & "png"
                            ' With transparency on, the last three characters of the path were
                            ' just replaced by "png", so "site.bmp" becomes "site.png". The bitmap
                            ' is saved in PNG format, and the er record below stores the changed
                            ' FileRaster.
                            ele.Bmp.Save(ele.FileRaster, System.Drawing.Imaging.ImageFormat.Png)
                        End If
                    Catch ex As Exception
                        ' An image that fails to save is reported for that raster alone. The loop
                        ' goes on, and the er record is still written with the current path.
                        MessageBox.Show(MsgLoader.GetMsg(2442) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try
                End If
                Dim lay As CubeDoc.Types.Layer = DLayers.LayerByIndex(ele.Layer)
                ' TraspColor is stored as the signed 32-bit integer that ToArgb returns. The layer
                ' name sits between the origin fields and PaletteByLayer.
                sw.WriteLine("er" & ControlChars.SOH & ele.FileRaster & ControlChars.SOH & ele.FattScalaX.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             ele.FattScalaY.ToString().Trim().Replace(",", ".") & ControlChars.SOH & ele.Layer.ToString().Trim() & ControlChars.SOH &
                             ele.Origine.x.ToString().Trim().Replace(",", ".") & ControlChars.SOH & ele.Origine.y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             lay.Nome & ControlChars.SOH & ele.PaletteByLayer.ToString().Trim() & ControlChars.SOH & ele.TraspON.ToString().Trim() & ControlChars.SOH &
                             ele.TraspColor.ToArgb().ToString().Trim())    '0-10
            End If
        Next i
        sw.WriteLine("eob" & ControlChars.SOH & 0)

        '[PuntiTopo]
        '0-10 = 6 variabili
        '11 = 15 variabili
        sw.WriteLine("[puntitopo]")    '0-10
        ' The dm line holds the full point count, including points that are skipped because they
        ' have no name.
        sw.WriteLine("dm" & ControlChars.SOH & DPTopo.GetCount().ToString().Trim())    '0-10
        For i = 1 To DPTopo.GetCount()
            Dim point As CubeDoc.CubePuntoTopo = DPTopo.PointByIndex(i)
            ' The layer is fetched before the name test, so it is looked up even for points that
            ' are then skipped. Points with an empty Nome are not written.
            Dim lay As CubeDoc.Types.Layer = DLayers.LayerByIndex(point.Layer)
            If point.Nome <> "" Then
                ' Missing text fields get defaults before the record is built. Risorsa, Code and
                ' Etichetta become "", while Descrizione takes a localized message text, so a
                ' point saved without a description gets that text in the file instead of an empty
                ' field.
                If IsNothing(point.Risorsa) Then
                    point.Risorsa = ""
                End If
                If IsNothing(point.Descrizione) Then
                    point.Descrizione = MsgLoader.GetMsg(2443)
                End If
                If IsNothing(point.Code) Then
                    point.Code = ""
                End If
                If IsNothing(point.Etichetta) Then
                    point.Etichetta = ""
                End If
                sw.WriteLine("et" & ControlChars.SOH & point.Nome.Trim() & ControlChars.SOH &
                             CInt(point.Tipo).ToString() & ControlChars.SOH &
                             point.Pos.x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             point.Pos.y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             point.Pos.z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             point.OffsetX.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             point.OffsetY.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             point.Simbolo.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             point.DimSimb.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             point.RotSimb.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             point.HFont.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             point.sqmX.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             point.sqmY.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             point.sqmZ.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             point.ColoreTxt.ToString().Trim() & ControlChars.SOH &
                             point.ColoreSimb.ToString().Trim() & ControlChars.SOH &
                             point.Layer.ToString().Trim() & ControlChars.SOH & point.idLibretto.ToString().Trim() & ControlChars.SOH & point.idStaz.ToString().Trim() & ControlChars.SOH &
                             point.idPoint.ToString().Trim() & ControlChars.SOH &
                             point.Descrizione.Trim() & ControlChars.SOH &
                             point.Code.Trim() & ControlChars.SOH &
                             point.Risorsa.Trim() & ControlChars.SOH &
                             point.NomeFont.Trim() & ControlChars.SOH &
                             lay.Nome)    '0-10
                ' The label goes on its own line after the et record. Each CRLF is replaced by
                ' SOH, so a label "A" CRLF "B" is stored as A, SOH, B, and its lines share one
                ' file line.
                sw.WriteLine(point.Etichetta.Replace(vbCrLf, ControlChars.SOH))    '0-10
                ' VertSimb is stored only for points whose Simbolo exceeds 100 and only if the
                ' array exists. Its upper bound n goes on one line, then n+1 X, Y pairs follow:
                ' VertSimb(0..2) writes "2" and six lines. Points with a lower Simbolo have no
                ' extra lines after the label.
                If point.Simbolo > 100 Then
                    If Not IsNothing(point.VertSimb) Then
                        n = point.VertSimb.GetUpperBound(0)
                        sw.WriteLine(n.ToString().Trim())    '0-10
                        For j = 0 To n
                            sw.WriteLine(point.VertSimb(j).X.ToString().Trim().Replace(",", "."))    '0-10
                            sw.WriteLine(point.VertSimb(j).Y.ToString().Trim().Replace(",", "."))    '0-10
                        Next j
                    End If
                End If
            End If
        Next i
        sw.WriteLine("eob" & ControlChars.SOH & 0)

        'SALVA CONTORNI
        '[contorni]
        '0-10 = 12 variabili
        '11 = 22 variabili
        sw.WriteLine("[contorni]")    '0-10
        ' The dm line holds the full contour count, including contours whose Tipo excludes them.
        sw.WriteLine("dm" & ControlChars.SOH & DContorni.GetCount().ToString().Trim())    '0-10
        For i = 1 To DContorni.GetCount()
            Dim ele As CubeDoc.Contorno = DContorni.ContornoByIndex(i)
            ' Only contours with Tipo above 0 are written, so the number of co records can be
            ' lower than dm.
            If ele.Tipo > 0 Then
                ' Nothing strings become "" so that the co record concatenates plain empty fields
                ' for StriPunti, Qualita and Madre.
                If IsNothing(ele.StriPunti) Then
                    ele.StriPunti = ""
                End If
                If IsNothing(ele.Qualita) Then
                    ele.Qualita = ""
                End If
                If IsNothing(ele.Madre) Then
                    ele.Madre = ""
                End If

                ' n is read from vertex directly, so vertex must exist for every contour with Tipo
                ' above 0. Both n and NumV go into the co record as separate fields.
                n = ele.vertex.GetUpperBound(0)
                Dim lay As CubeDoc.Types.Layer = DLayers.LayerByIndex(ele.layer)
                sw.WriteLine("co" & ControlChars.SOH & ele.Nome & ControlChars.SOH &
                             ele.Tipo.ToString().Trim() & ControlChars.SOH &
                             ele.Ditta.ToString().Trim() & ControlChars.SOH &
                             ele.layer.ToString().Trim() & ControlChars.SOH &
                             ele.NumV.ToString().Trim() & ControlChars.SOH &
                             ele.RA.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             ele.RD.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             ele.Qualita & ControlChars.SOH &
                             ele.Classe.ToString().Trim() & ControlChars.SOH &
                             ele.SupCens.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             ele.idLibretto.ToString().Trim() & ControlChars.SOH &
                             n.ToString().Trim() & ControlChars.SOH &
                             ele.StriPunti & ControlChars.SOH &
                             lay.Nome & ControlChars.SOH &
                             ele.Madre & ControlChars.SOH &
                             ele.SupCensEsposta.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             ele.Perimetro.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             ele.PerimetroInclinato.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             ele.Proprietario.Trim() & ControlChars.SOH &
                             ele.Località.Trim() & ControlChars.SOH &
                             ele.Nota1.Trim() & ControlChars.SOH &
                             ele.Nota2.Trim() & ControlChars.SOH &
                             ele.AreeInterne.Trim())
                ' The coordinates come first, three lines per vertex. Then ColTl follows with one
                ' line per vertex, so a contour with n = 4 is followed by 15 coordinate lines and
                ' 5 ColTl lines.
                For k = 0 To n
                    sw.WriteLine(ele.vertex(k).x.ToString().Trim().Replace(",", "."))    '0-10
                    sw.WriteLine(ele.vertex(k).y.ToString().Trim().Replace(",", "."))    '0-10
                    sw.WriteLine(ele.vertex(k).z.ToString().Trim().Replace(",", "."))    '0-10
                Next k
                ' ColTl is read at the same indexes 0 to n as vertex, so it must hold at least n+1
                ' entries.
                For k = 0 To n
                    sw.WriteLine(ele.ColTl(k).ToString().Trim())    '0-10
                Next k
            End If
        Next i
        sw.WriteLine("eob" & ControlChars.SOH & 0)

        'SAlVA LIBRETTI DI MISURA PER ORA ENC BIN E SELVABEX
        'TOTALE LIBRETTI
        sw.WriteLine("[totlibretti]")    '0-10
        ' LibrettiMisure is used from index 1. Its upper bound is both the dm value and the last
        ' book written, and slot 0 is never saved.
        sw.WriteLine("dm" & ControlChars.SOH & LibrettiMisure.GetUpperBound(0).ToString().Trim())    '0-10
        ' Every slot up to the bound is written, with no name test. Each book has a [libretto]
        ' header, its li record and annotation line, then its sub-books in fixed order:
        ' [librettogps], [puntigps], [fieldbook], [librettotps], [librettoallin],
        ' [librettolatlong], [librettoxyz], [librettolivell], [inquadramenti], [poligonali]. Each
        ' sub-book appears even when empty, with dm 0.
        For j = 1 To LibrettiMisure.GetUpperBound(0)
            'LIBRETTO
            sw.WriteLine("[libretto]")

            '[libretto]
            '0-10 = 1 variabile
            '11 = 26 variabili
            '11-Modifica per compatibilità java: inserite due nuove variabili che non vengono utilizzate.
            sw.WriteLine("li" & ControlChars.SOH &
                         LibrettiMisure(j).Titolo & ControlChars.SOH &
                         LibrettiMisure(j).idLibretto.ToString().Trim() & ControlChars.SOH &
                         LibrettiMisure(j).Elaborato.ToString().Trim() & ControlChars.SOH &
                         LibrettiMisure(j).TipoTrasfGPS.ToString().Trim() & ControlChars.SOH &
                         LibrettiMisure(j).FusoUTM.ToString().Trim() & ControlChars.SOH &
                         LibrettiMisure(j).Param1.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).Param2.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).Param3.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).Param4.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).Param5.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).Param6.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).Param7.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).TipoAltiGPS.ToString().Trim() & ControlChars.SOH &
                         LibrettiMisure(j).OndulMedia.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).FattScala.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).Rotazione.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).Traslazione.x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).Traslazione.y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).Traslazione.z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         LibrettiMisure(j).FileGrid & ControlChars.SOH &
                         LibrettiMisure(j).RifGPS.ToString().Trim() & ControlChars.SOH &
                         LibrettiMisure(j).idLibPregeo.ToString().Trim() & ControlChars.SOH &
                         LibrettiMisure(j).DirImmagini)

            ' Annotazioni is written untrimmed on the line after the li record, with no tag.
            sw.WriteLine(LibrettiMisure(j).Annotazioni)

            'SALVA ENTITA' DEL LIBRETTO GPS
            sw.WriteLine("[librettogps]")    'RILEVAMENTO GPS
            ' GetUpperBound on a LibGPS that is Nothing raises, and the Catch turns that into n =
            ' 0. A book without GPS data still gets a [librettogps] section with dm 0 and no
            ' stations. The same guard protects each sub-book count below.
            Try
                n = LibrettiMisure(j).LibGPS.GetUpperBound(0)
            Catch ex As Exception
                n = 0
            End Try
            sw.WriteLine("dm" & ControlChars.SOH & n.ToString().Trim())      '0-10
            ' A slot whose NomeStaz is empty produces no block at all, not even its own eob. dm
            ' therefore counts slots, not station blocks.
            For i = 1 To n
                'misurazione
                If LibrettiMisure(j).LibGPS(i).NomeStaz <> "" Then
                    ' Each station block nests inside [librettogps]: its own header, a dm line
                    ' with the NomePtoRil upper bound, the ds station record, mi lines for the
                    ' named points, and its own eob. NomePtoRil is read without a guard, so it
                    ' must exist for every named station.
                    sw.WriteLine("[misuregps]")
                    sw.WriteLine("dm" & ControlChars.SOH & LibrettiMisure(j).LibGPS(i).NomePtoRil.GetUpperBound(0).ToString().Trim())      '0-10
                    '[misuregps]
                    '0-10 = 11 var 
                    sw.WriteLine("ds" & ControlChars.SOH & LibrettiMisure(j).LibGPS(i).NomeStaz & ControlChars.SOH &
                                 LibrettiMisure(j).LibGPS(i).HBase.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibGPS(i).Geocentriche.x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibGPS(i).Geocentriche.y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibGPS(i).Geocentriche.z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).LibGPS(i).DataInizio & ControlChars.SOH &
                                LibrettiMisure(j).LibGPS(i).OraInizio & ControlChars.SOH &
                                LibrettiMisure(j).LibGPS(i).DataFine & ControlChars.SOH &
                                LibrettiMisure(j).LibGPS(i).OraFine & ControlChars.SOH &
                                 LibrettiMisure(j).LibGPS(i).DescrStaz & ControlChars.SOH &
                                 LibrettiMisure(j).LibGPS(i).Base_RTK.ToString().Trim() & ControlChars.SOH &
                                LibrettiMisure(j).LibGPS(i).Gdop_Pdop.ToString().Trim() & ControlChars.SOH &
                                LibrettiMisure(j).LibGPS(i).Mono_Doppia.ToString().Trim())   '0-10

                    ' Points are walked from index 1 and skipped when their name is empty.
                    ' HAntenna, BaselinePtoRil, PGdop and the other per-point arrays are read at
                    ' the same index k, so they must be at least as long as NomePtoRil.
                    For k = 1 To LibrettiMisure(j).LibGPS(i).NomePtoRil.GetUpperBound(0)
                        'misurazione
                        If LibrettiMisure(j).LibGPS(i).NomePtoRil(k) <> "" Then
                            'RILEVAMENTO GPS - SINGOLO RILEVAMENTO
                            '[librettogps]
                            '0-10 = 11 var 
                            '11 = 8 var
                            sw.WriteLine("mi" & ControlChars.SOH &
                                         LibrettiMisure(j).LibGPS(i).NomePtoRil(k) & ControlChars.SOH &
                                         LibrettiMisure(j).LibGPS(i).HAntenna(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                         LibrettiMisure(j).LibGPS(i).BaselinePtoRil(k).x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                         LibrettiMisure(j).LibGPS(i).BaselinePtoRil(k).y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                         LibrettiMisure(j).LibGPS(i).BaselinePtoRil(k).z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                         LibrettiMisure(j).LibGPS(i).PGdop(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                         LibrettiMisure(j).LibGPS(i).DescrPtoRil(k) & ControlChars.SOH &
                                         LibrettiMisure(j).LibGPS(i).CodePtoRil(k) & ControlChars.SOH &
                                         LibrettiMisure(j).LibGPS(i).Matrice(k) & ControlChars.SOH &
                                         LibrettiMisure(j).LibGPS(i).Escluso(k).ToString().Trim())    '0-10
                            ''FINE RILEVAMENTO GPS - SINGOLO RILEVAMENTO
                        End If
                    Next k
                    sw.WriteLine("eob" & ControlChars.SOH & 0)
                End If
            Next i
            ' [finegps] and an eob mark the end of the GPS sub-book. They are separate from the
            ' eob that closes each station block.
            sw.WriteLine("[finegps]")
            sw.WriteLine("eob" & ControlChars.SOH & 0)
            'FINE RILEVAMENTO GPS
            ''FINE SALVA ENTITA' DEL LIBRETTO GPS


            'SALVA ENTITA' DEL LIBRETTO PUNTI GPS
            Try
                n = LibrettiMisure(j).PuntiGPS.GetUpperBound(0)
            Catch ex As Exception
                n = 0
            End Try
            sw.WriteLine("[puntigps]")
            sw.WriteLine("dm" & ControlChars.SOH & n.ToString().Trim())        '0-10
            ' Every PuntiGPS slot from 1 to n gets a [misurepuntigps] block, and every point index
            ' gets an mi line. Unlike the GPS stations, there is no empty-name test at either
            ' level.
            For i = 1 To n
                'misurazione
                'inizio singolo ilibretto punti gps
                sw.WriteLine("[misurepuntigps]")
                ' gpsNomiP is read without a guard, so it must exist for every slot. Its upper
                ' bound is both this dm and the last point written. The ds record that follows
                ' carries the station-level fields, ending with the start and end date and time.
                sw.WriteLine("dm" & ControlChars.SOH & LibrettiMisure(j).PuntiGPS(i).gpsNomiP.GetUpperBound(0).ToString().Trim())       '0-10
                sw.WriteLine("ds" & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsAntennaModel & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsCenterPhaseZ.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsAntennaD.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsBase & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsBCoord.x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsBCoord.y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsBCoord.z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsBCoord_s.x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsBCoord_s.y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsBCoord_s.z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsCorrType & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsStrumento & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsSNStrumento & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsModem & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsRTCM & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsMountPoint & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsDataInizio & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsOraInizio & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsDataFine & ControlChars.SOH &
                             LibrettiMisure(j).PuntiGPS(i).gpsOraFine)   '0-10
                ' Each mi line reads many parallel arrays at index k, so all of them must reach
                ' the upper bound of gpsNomiP. gpsCoord_s is written y before x, unlike the other
                ' coordinate triples here, so this exact field order has to be matched when the
                ' line is read.
                For k = 1 To LibrettiMisure(j).PuntiGPS(i).gpsNomiP.GetUpperBound(0)
                    'misurazione
                    sw.WriteLine("mi" & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsNomiP(k) & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsPointType(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsCodeP(k) & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsCoordg(k).Lat.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsCoordg(k).Lon.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsCoordg(k).Alt.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsCoord(k).x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsCoord(k).y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsCoord(k).z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsPdop(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsHdop(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsVdop(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsTdop(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsGdop(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).GpsErr(k).x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).GpsErr(k).y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).GpsErr(k).z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsStatus(k) & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsHantenna(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsMat(k) & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsEpoche(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsLocalTime(k) & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsSat(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsHantennaMode(k) & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsStartWeek(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsStartSeconds(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsEndWeek(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsEndSeconds(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsCoord_s(k).y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsCoord_s(k).x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsCoord_s(k).z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsColoreSimb(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsColoreTxt(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsDimSimb(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsRotSimb(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsHFont(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsNomeFont(k) & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsOffset(k).x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsOffset(k).y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsSimbolo(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsLayer(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsIdLib(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsAttivo(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).GpsValido(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsScheda(k).ToString() & ControlChars.SOH &
                                 LibrettiMisure(j).PuntiGPS(i).gpsPhoto(k).ToString())   '0-10
                Next k
                sw.WriteLine("eob" & ControlChars.SOH & 0)
                ''fine singolo ilibretto punti gps
            Next i
            ' [finepuntigps] and an eob close the GPS-points sub-book after the last station's own
            ' eob.
            sw.WriteLine("[finepuntigps]")
            sw.WriteLine("eob" & ControlChars.SOH & 0)
            ''FINE LIBRETTO PUNTI GPS


            'SALVA ENTITA' DEL LIBRETTO FIELD BOOK
            Try
                n = LibrettiMisure(j).FieldBook.GetUpperBound(0)
            Catch ex As Exception
                n = 0
            End Try
            ' Field-book stations are all written, with no test on NomeStazione, each inside a
            ' [misurefieldbook] block.
            sw.WriteLine("[fieldbook]")
            sw.WriteLine("dm" & ControlChars.SOH & n.ToString().Trim())       '0-10
            For i = 1 To n
                sw.WriteLine("[misurefieldbook]")
                Try
                    ' NomePunto gets the same Try guard as the sub-book count. A station with no
                    ' point array writes dm 0 and no mi lines, but its ds record is still written.
                    newPC = LibrettiMisure(j).FieldBook(i).NomePunto.GetUpperBound(0)
                Catch ex As Exception
                    newPC = 0
                End Try
                sw.WriteLine("dm" & ControlChars.SOH & newPC.ToString().Trim())  '0-10

                'scrivi dati stazione prima: cosi dipende dal libretto

                sw.WriteLine("ds" & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).NomeStazione & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).HsStazione.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).InfoStazione & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).CodiceStazione & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).TipoStazione.ToString() & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).CoordinateStazione.x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).CoordinateStazione.y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).CoordinateStazione.z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).GeograficheStazione.Lat.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).GeograficheStazione.Lon.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).GeograficheStazione.Alt.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).AttivoStazione.ToString() & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).LayerStazione.ToString() & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).ColoreSimbStazione.ToString() & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).ColoreTxtStazione.ToString() & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).DimSimbStazione.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).RotSimbStazione.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).HFontStazione.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).NomeFontStazione & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).OffsetStazione.x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).OffsetStazione.y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             LibrettiMisure(j).FieldBook(i).SimboloStazione.ToString())    '0-10

                ' Every point index from 1 to newPC gets an mi line, with no empty-name test. Each
                ' per-point array of the station, from HpPunto to TempoMisura, must reach index
                ' newPC.
                For k = 1 To newPC
                    'misurazione
                    sw.WriteLine("mi" & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).NomePunto(k) & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).HpPunto(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).InfoPunto(k) & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).CodicePunto(k) & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).LOdiritta(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).LOrovescia(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).LOmedia(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).LOcorretta(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).LOcalcolo(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).LVdiritta(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).LVrovescia(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).LVmedia(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).LVcorretta(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).LVcalcolo(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).DTdiritta(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).DTrovescia(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).DTmedia(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).DTcorretta(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).DTcalcolo(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).DTorizzontale(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).Dislivello(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).Temperatura(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).Pressione(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).ECCtrasversale(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).ECCorizzontale(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).CostantePrisma(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).TipoPunto(k).ToString() & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).CoordinatePunto(k).x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).CoordinatePunto(k).y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).CoordinatePunto(k).z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).GeografichePunto(k).Lat.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).GeografichePunto(k).Lon.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).GeografichePunto(k).Alt.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).SchedaPunto(k).ToString().ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).PhotoPunto(k).ToString() & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).StratoPunto(k).ToString() & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).AttivoPunto(k).ToString() & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).LayerPunto(k).ToString() & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).ColoreSimbPunto(k).ToString() & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).ColoreTxtPunto(k).ToString() & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).DimSimbPunto(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).RotSimbPunto(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).HFontPunto(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).NomeFontPunto(k) & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).OffsetPunto(k).x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).OffsetPunto(k).y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).SimboloPunto(k).ToString() & ControlChars.SOH &
                                LibrettiMisure(j).FieldBook(i).TempoMisura(k).ToString())    '0-10

                Next k
                sw.WriteLine("eob" & ControlChars.SOH & 0)
                ''fine singolo ilibretto puni fieldbook
            Next i
            sw.WriteLine("[finepuntifieldbook]")
            sw.WriteLine("eob" & ControlChars.SOH & 0)
            ''FINE LIBRETTO PUNTI FIELDBOOK


            'SALVA ENTITA' DEL LIBRETTO TPS
            Try
                n = LibrettiMisure(j).LibStaz.GetUpperBound(0)
            Catch ex As Exception
                n = 0
            End Try
            ' TPS stations follow the GPS pattern. An empty NomeStaz skips the whole station
            ' block, an empty point name skips that mi line, and the sub-book ends with [finetps]
            ' and an eob.
            sw.WriteLine("[librettotps]")    '0-10
            sw.WriteLine("dm" & ControlChars.SOH & n.ToString().Trim())      '0-10
            For i = 1 To n
                'misurazione
                If LibrettiMisure(j).LibStaz(i).NomeStaz <> "" Then
                    sw.WriteLine("[misuretps]")
                    ' The TPS ds record holds only NomeStaz, HStaz and DescrStaz; the per-point mi
                    ' lines carry the azimuth, zenith, distance and prism-height values.
                    sw.WriteLine("dm" & ControlChars.SOH & LibrettiMisure(j).LibStaz(i).NomePtoRil.GetUpperBound(0).ToString().Trim())       '0-10
                    '[misuretps]
                    '0-10 = 3 var 
                    sw.WriteLine("ds" & ControlChars.SOH & LibrettiMisure(j).LibStaz(i).NomeStaz & ControlChars.SOH &
                                 LibrettiMisure(j).LibStaz(i).HStaz.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibStaz(i).DescrStaz)      '0-10

                    For k = 1 To LibrettiMisure(j).LibStaz(i).NomePtoRil.GetUpperBound(0)
                        'misurazione
                        If LibrettiMisure(j).LibStaz(i).NomePtoRil(k) <> "" Then
                            'RILEVAMENTO CON STAZIONE TOTALE - SINGOLO RILEVAMENTO
                            '[librettotps]
                            '0-10 = 6 var 
                            '11 = 2 var
                            sw.WriteLine("mi" & ControlChars.SOH &
                                         LibrettiMisure(j).LibStaz(i).NomePtoRil(k) & ControlChars.SOH &
                                         LibrettiMisure(j).LibStaz(i).AzimPtoRil(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                         LibrettiMisure(j).LibStaz(i).ZenPtoRil(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                         LibrettiMisure(j).LibStaz(i).DistPtoRil(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                         LibrettiMisure(j).LibStaz(i).HPrPtoRil(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                         LibrettiMisure(j).LibStaz(i).DescrPtoRil(k) & ControlChars.SOH &
                                         LibrettiMisure(j).LibStaz(i).CodePtoRil(k) & ControlChars.SOH &
                                         LibrettiMisure(j).LibStaz(i).EsclusoXY(k).ToString().Trim() & ControlChars.SOH &
                                         LibrettiMisure(j).LibStaz(i).EsclusoZ(k).ToString().Trim())    '0-10
                            ''FINE RILEVAMENTO CON STAZIONE TOTALE - SINGOLO RILEVAMENTO
                        End If
                    Next k
                    sw.WriteLine("eob" & ControlChars.SOH & 0)
                End If
            Next i
            sw.WriteLine("[finetps]")
            sw.WriteLine("eob" & ControlChars.SOH & 0)
            ''FINE LIBRETTO TPS


            'SALVA ENTITA' DEL LIBRETTO SELVABEX
            Try
                n = LibrettiMisure(j).LibSelvabex.GetUpperBound(0)
            Catch ex As Exception
                n = 0
            End Try
            ' The Selvabex sub-book is stored under [librettoallin], and its stations under
            ' [misureallin] with a da record instead of ds. A slot counts as empty when PtoStart
            ' is "", and empty slots leave no block.
            sw.WriteLine("[librettoallin]")
            sw.WriteLine("dm" & ControlChars.SOH & n.ToString().Trim())      '0-10
            For i = 1 To n
                'misurazione
                If LibrettiMisure(j).LibSelvabex(i).PtoStart <> "" Then
                    ' The layout matches the other station blocks: header, dm with the NomePtoRil
                    ' upper bound, da record, mi lines for named points, eob.
                    sw.WriteLine("[misureallin]")
                    sw.WriteLine("dm" & ControlChars.SOH & LibrettiMisure(j).LibSelvabex(i).NomePtoRil.GetUpperBound(0).ToString().Trim())   '0-10
                    '[librettoallin]
                    '0-10 = 4 var 
                    sw.WriteLine("da" & ControlChars.SOH & LibrettiMisure(j).LibSelvabex(i).PtoStart & ControlChars.SOH &
                                 LibrettiMisure(j).LibSelvabex(i).PtoEnd & ControlChars.SOH &
                                 LibrettiMisure(j).LibSelvabex(i).AngCorr.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibSelvabex(i).DescrSelvabex & ControlChars.SOH &
                                 LibrettiMisure(j).LibSelvabex(i).Strumentale.ToString().Trim())    '0-10

                    ' Distanza, Squadro, DescrPtoRil, CodePtoRil and Escluso are read at index k
                    ' alongside NomePtoRil.
                    For k = 1 To LibrettiMisure(j).LibSelvabex(i).NomePtoRil.GetUpperBound(0)
                        'misurazione
                        If LibrettiMisure(j).LibSelvabex(i).NomePtoRil(k) <> "" Then
                            sw.WriteLine("mi" & ControlChars.SOH &
                                         LibrettiMisure(j).LibSelvabex(i).NomePtoRil(k) & ControlChars.SOH &
                                         LibrettiMisure(j).LibSelvabex(i).Distanza(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                         LibrettiMisure(j).LibSelvabex(i).Squadro(k).ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                         LibrettiMisure(j).LibSelvabex(i).DescrPtoRil(k) & ControlChars.SOH &
                                         LibrettiMisure(j).LibSelvabex(i).CodePtoRil(k) & ControlChars.SOH &
                                         LibrettiMisure(j).LibSelvabex(i).Escluso(k).ToString().Trim())    '0-10
                        End If
                    Next k
                    sw.WriteLine("eob" & ControlChars.SOH & 0)
                    'FINE LIBRETTO SELVABEX
                End If
            Next i
            sw.WriteLine("[fineallin]")
            sw.WriteLine("eob" & ControlChars.SOH & 0)


            'SALVA ENTITA' DEL LIBRETTO LAT.LONG.
            Try
                newPC = LibrettiMisure(j).LibLatLong.GetUpperBound(0)
            Catch ex As Exception
                newPC = 0
            End Try
            ' The lat/long, XYZ, levelling, inquadramenti and poligonali sub-books are flat lists:
            ' a dm line, one mi line per non-empty entry and a single eob. They have no nested
            ' blocks and no closing [fine...] marker.
            sw.WriteLine("[librettolatlong]")
            sw.WriteLine("dm" & ControlChars.SOH & newPC.ToString().Trim())      '0-10
            For k = 1 To newPC
                'misurazione
                If LibrettiMisure(j).LibLatLong(k).NomePtoRil <> "" Then
                    'LIBRETTO LAT-LONG
                    '[librettolatlong]
                    '0-10 = 10 var 
                    sw.WriteLine("mi" & ControlChars.SOH &
                                 LibrettiMisure(j).LibLatLong(k).NomePtoRil & ControlChars.SOH &
                                 LibrettiMisure(j).LibLatLong(k).LatPtoRil.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibLatLong(k).LongPtoRil.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibLatLong(k).HEllPtoRil.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibLatLong(k).HAnt.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibLatLong(k).DescrPtoRil & ControlChars.SOH &
                                 LibrettiMisure(j).LibLatLong(k).CodePtoRil & ControlChars.SOH &
                                 LibrettiMisure(j).LibLatLong(k).Escluso.ToString().Trim())    '0-10
                    ''FINE LIBRETTO LAT-LONG
                End If
            Next k
            sw.WriteLine("eob" & ControlChars.SOH & 0)


            'SALVA ENTITA' DEL LIBRETTO XYZ
            Try
                newPC = LibrettiMisure(j).LibXYZ.GetUpperBound(0)
            Catch ex As Exception
                newPC = 0
            End Try
            sw.WriteLine("[librettoxyz]")
            sw.WriteLine("dm" & ControlChars.SOH & newPC.ToString().Trim())      '0-10
            For k = 1 To newPC
                'misurazione
                If LibrettiMisure(j).LibXYZ(k).NomePtoRil <> "" Then
                    'LIBRETTO XYZ
                    '[librettoxyz]
                    '0-10 = 7 var 
                    sw.WriteLine("mi" & ControlChars.SOH &
                                 LibrettiMisure(j).LibXYZ(k).NomePtoRil & ControlChars.SOH &
                                 LibrettiMisure(j).LibXYZ(k).PosPtoRil.x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibXYZ(k).PosPtoRil.y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibXYZ(k).PosPtoRil.z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibXYZ(k).DescrPtoRil & ControlChars.SOH &
                                 LibrettiMisure(j).LibXYZ(k).CodePtoRil & ControlChars.SOH &
                                 LibrettiMisure(j).LibXYZ(k).EsclusoXY.ToString().Trim() & ControlChars.SOH &
                                 LibrettiMisure(j).LibXYZ(k).EsclusoZ.ToString().Trim())    '0-10
                    ''FINE LIBRETTO XYZ
                End If
            Next k
            sw.WriteLine("eob" & ControlChars.SOH & 0)

            'SALVA ENTITA' DEL LIBRETTO LIVELLAZIONE
            Try
                newPC = LibrettiMisure(j).LibLivell.GetUpperBound(0)
            Catch ex As Exception
                newPC = 0
            End Try
            sw.WriteLine("[librettolivell]")
            sw.WriteLine("dm" & ControlChars.SOH & newPC.ToString().Trim())      '0-10
            ' Levelling entries are kept or skipped on NomePtoOss, yet the record begins with
            ' NomePtoStaz. An entry with a station name but an empty observed-point name is left
            ' out.
            For k = 1 To newPC
                'misurazione
                If LibrettiMisure(j).LibLivell(k).NomePtoOss <> "" Then
                    'LIBRETTO LIVELLAZIONE
                    '[librettolivell]
                    '0-10 = 7 var 
                    sw.WriteLine("mi" & ControlChars.SOH &
                                 LibrettiMisure(j).LibLivell(k).NomePtoStaz & ControlChars.SOH &
                                 LibrettiMisure(j).LibLivell(k).HLivello.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).LibLivell(k).NomePtoOss & ControlChars.SOH &
                                 LibrettiMisure(j).LibLivell(k).Lettura.ToString().Trim().Replace(",", "."))    '0-10
                    ''FINE LIBRETTO LIVELLAZIONE
                End If
            Next k
            sw.WriteLine("eob" & ControlChars.SOH & 0)


            'SALVA ENTITA' DEL LIBRETTO inquadramenti
            Try
                newPC = LibrettiMisure(j).Inquadramenti.GetUpperBound(0)
            Catch ex As Exception
                newPC = 0
            End Try
            sw.WriteLine("[inquadramenti]")
            sw.WriteLine("dm" & ControlChars.SOH & newPC.ToString().Trim())      '0-10
            For k = 1 To newPC
                'misurazione
                If LibrettiMisure(j).Inquadramenti(k).NomePto <> "" Then
                    'LIBRETTO inquadramenti
                    '[inquadramenti]
                    '0-10 = 5 var 
                    sw.WriteLine("mi" & ControlChars.SOH &
                                 LibrettiMisure(j).Inquadramenti(k).NomePto & ControlChars.SOH &
                                 LibrettiMisure(j).Inquadramenti(k).PosPto.x.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).Inquadramenti(k).PosPto.y.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).Inquadramenti(k).PosPto.z.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 LibrettiMisure(j).Inquadramenti(k).DescrPto)    '0-10
                    ''FINE LIBRETTO inquadramenti
                End If
            Next k
            sw.WriteLine("eob" & ControlChars.SOH & 0)


            'SALVA ENTITA' DEL LIBRETTO poligonali
            Try
                newPC = LibrettiMisure(j).Poligonali.GetUpperBound(0)
            Catch ex As Exception
                newPC = 0
            End Try
            sw.WriteLine("[poligonali]")
            sw.WriteLine("dm" & ControlChars.SOH & newPC.ToString().Trim())      '0-10
            ' Poligonali holds whole text lines. Each one is written as it is after mi SOH, and
            ' any line starting with "#e" (case-sensitive) is left out.
            For k = 1 To newPC
                'misurazione
                If LibrettiMisure(j).Poligonali(k).StartsWith("#e") = False Then
                    'LIBRETTO poligonali
                    '[poligonali]
                    '0-10 = 17 var 
                    sw.WriteLine("mi" & ControlChars.SOH &
                                 LibrettiMisure(j).Poligonali(k))    '0-10
                    ''FINE LIBRETTO poligonali
                End If
            Next k
            sw.WriteLine("eob" & ControlChars.SOH & 0)


            'FINE LIBRETTO DI MISURA
        Next j
        ' [finelibretti] and an eob close the list of books that [totlibretti] opened, after the
        ' last book's [poligonali] eob.
        sw.WriteLine("[finelibretti]")
        sw.WriteLine("eob" & ControlChars.SOH & 0)


        Try
            ' A Nuvole array that is Nothing gives n = 0 through the Catch, so [nuvolepunti] is
            ' still written with dm 0.
            n = Nuvole.GetUpperBound(0)
        Catch ex As Exception
            n = 0
        End Try
        sw.WriteLine("[nuvolepunti]")
        sw.WriteLine("dm" & ControlChars.SOH & n.ToString().Trim())      '0-10
        For j = 1 To n
            'misurazione
            If Nuvole(j).Nome <> "" Then
                Dim layer As CubeDoc.Types.Layer = DLayers.LayerByIndex(Nuvole(j).Layer)
                ' Clouds with an empty Nome are skipped. Each nu record holds the numeric layer
                ' and, further on, its name from DLayers.
                sw.WriteLine("nu" & ControlChars.SOH & Nuvole(j).Nome & ControlChars.SOH &
                             Nuvole(j).Layer.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             Nuvole(j).NumP.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             Nuvole(j).MonoColor.ToString().Trim() & ControlChars.SOH &
                             Nuvole(j).FileNUV & ControlChars.SOH &
                             layer.Nome & ControlChars.SOH &
                             Nuvole(j).PassoPti.ToString().Trim().Replace(",", "."))    '0-10
            End If
        Next j
        sw.WriteLine("eob" & ControlChars.SOH & 0)


        'SALVA PARAMETRI DEL TerrainModel
        sw.WriteLine("[dem]")    '0-10
        ' ThpDEM, PianiProgetto, MappaDTM, ProgettiSez and EntProgSez are read through
        ' GetUpperBound without a Try guard, so each must be an allocated array when saving. Slot
        ' 0 is not written for any of them.
        sw.WriteLine("dm" & ControlChars.SOH & ThpDEM.GetUpperBound(0).ToString().Trim())    '0-10
        For j = 1 To ThpDEM.GetUpperBound(0)
            If ThpDEM(j).Nome <> "" Then
                Dim layer As CubeDoc.Types.Layer = DLayers.LayerByIndex(ThpDEM(j).Layer)
                sw.WriteLine("de" & ControlChars.SOH & ThpDEM(j).Nome & ControlChars.SOH &
                             ThpDEM(j).Layer.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             ThpDEM(j).NColonne.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             ThpDEM(j).NRighe.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             ThpDEM(j).FileTDE & ControlChars.SOH &
                             layer.Nome)    '0-10 
            End If
        Next j
        sw.WriteLine("eob" & ControlChars.SOH & 0)

        'SALVA PROGETTI 3D
        sw.WriteLine("[pianipr]")    '13
        sw.WriteLine("dm" & ControlChars.SOH & PianiProgetto.GetUpperBound(0).ToString().Trim())    '13
        For j = 1 To PianiProgetto.GetUpperBound(0)
            If PianiProgetto(j).Nome <> "" Then
                ' A design plane is stored as its Nome and the three values c1, c2 and c3 with dot
                ' decimals. Planes with an empty Nome are skipped.
                sw.WriteLine("dp" & ControlChars.SOH & PianiProgetto(j).Nome & ControlChars.SOH &
                             PianiProgetto(j).c1.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             PianiProgetto(j).c2.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                             PianiProgetto(j).c3.ToString().Trim().Replace(",", "."))    '13
            End If
        Next j
        sw.WriteLine("eob" & ControlChars.SOH & 0)

        'SALVA MAPPE DEL TERRENO
        sw.WriteLine("[mappaterr]")    '13
        sw.WriteLine("dm" & ControlChars.SOH & MappaDTM.GetUpperBound(0).ToString().Trim())    '13
        For j = 1 To MappaDTM.GetUpperBound(0)
            ' MappaDTM(j).Vertex has a Count, so n = Count - 1 is the highest index, matching the
            ' other vertex lists. Five vertices write n = 4 at the end of the df record and then
            ' 15 coordinate lines; an empty Vertex gives n = -1 and no coordinate lines. Every map
            ' slot is written, with no filter.
            n = MappaDTM(j).Vertex.Count - 1
            sw.WriteLine("df" & ControlChars.SOH & MappaDTM(j).NumV.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         MappaDTM(j).Colore.ToArgb().ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                         MappaDTM(j).Sotto.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                          n.ToString().Replace(",", "."))    '13
            For k = 0 To n
                sw.WriteLine(MappaDTM(j).Vertex(k).x.ToString().Trim().Replace(",", "."))     '13
                sw.WriteLine(MappaDTM(j).Vertex(k).y.ToString().Trim().Replace(",", "."))     '13
                sw.WriteLine(MappaDTM(j).Vertex(k).z.ToString().Trim().Replace(",", "."))     '13
            Next
        Next j
        sw.WriteLine("eob" & ControlChars.SOH & 0)

        ' salva sezioni progetto
        sw.WriteLine("[progettisez]")
        ' The dm line holds the upper bound of ProgettiSez, not the number of records written.
        sw.WriteLine("dm" & ControlChars.SOH & ProgettiSez.GetUpperBound(0).ToString().Trim())
        For j = 1 To ProgettiSez.GetUpperBound(0)
            ' Only section projects with Tipo above 0 are written.
            If ProgettiSez(j).Tipo > 0 Then
                ' A project with no name gets a localized message text, so the record's first
                ' field is never Nothing.
                If IsNothing(ProgettiSez(j).Nome) Then
                    ProgettiSez(j).Nome = MsgLoader.GetMsg(422)
                End If
                ' These records have no leading tag and start with the name; nine fields follow in
                ' the order shown.
                sw.WriteLine(ProgettiSez(j).Nome.Trim() & ControlChars.SOH &
                        ProgettiSez(j).Tipo.ToString().Trim() & ControlChars.SOH &
                        ProgettiSez(j).id.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                        ProgettiSez(j).Aree.ToString().Trim() & ControlChars.SOH &
                        ProgettiSez(j).DistParz.ToString().Trim() & ControlChars.SOH &
                        ProgettiSez(j).DistProg.ToString().Trim() & ControlChars.SOH &
                        ProgettiSez(j).QProgetto.ToString().Trim() & ControlChars.SOH &
                        ProgettiSez(j).QRosse.ToString().Trim() & ControlChars.SOH &
                        ProgettiSez(j).Pend.ToString().Trim() & ControlChars.SOH &
                        ProgettiSez(j).Disliv.ToString().Trim())    '11
            End If
        Next j

        sw.WriteLine("eob" & ControlChars.SOH & 0)

        'SALVA ENTITA' PROGETTO SEZIONI
        sw.WriteLine("[entprogsez]")    '0-10
        sw.WriteLine("dm" & ControlChars.SOH & EntProgSez.GetUpperBound(0).ToString().Trim())    '0-10
        For j = 1 To EntProgSez.GetUpperBound(0)
            ' VB's And evaluates both sides, so idSezioneEsistente is called for every entry,
            ' including those with TipoProg of 0 or less. An entry is written only when TipoProg
            ' is above 0 and that call returns True.
            If (EntProgSez(j).TipoProg > 0 And (idSezioneEsistente(EntProgSez(j).idSez))) Then
                If IsNothing(EntProgSez(j).Stri) Then EntProgSez(j).Stri = ""
                If IsNothing(EntProgSez(j).StriNomi) Then EntProgSez(j).StriNomi = ""
                ' Entries without Vertex2D are skipped. The ep record ends with n and the layer
                ' name, and n+1 pairs of x and y lines follow, with no z.
                If Not IsNothing(EntProgSez(j).Vertex2D) Then
                    n = EntProgSez(j).Vertex2D.GetUpperBound(0)
                    Dim lay As CubeDoc.Types.Layer = DLayers.LayerByIndex(EntProgSez(j).Layer)
                    sw.WriteLine("ep" & ControlChars.SOH & EntProgSez(j).TipoProg.ToString().Trim() & ControlChars.SOH &
                                  EntProgSez(j).Colore.ToString().Trim() & ControlChars.SOH &
                                 EntProgSez(j).Layer.ToString().Trim() & ControlChars.SOH &
                                 EntProgSez(j).Num.ToString().Trim() & ControlChars.SOH &
                                 EntProgSez(j).Spessore.ToString().Trim() & ControlChars.SOH &
                                 EntProgSez(j).Stri & ControlChars.SOH &
                                 EntProgSez(j).StriNomi & ControlChars.SOH &
                                 EntProgSez(j).idPrg.ToString().Trim() & ControlChars.SOH &
                                 EntProgSez(j).idSez.ToString().Trim() & ControlChars.SOH &
                                 EntProgSez(j).OffSetAsse.ToString().Trim().Replace(",", ".") & ControlChars.SOH &
                                 EntProgSez(j).TipoLin.ToString().Trim() & ControlChars.SOH &
                                EntProgSez(j).PtoProf1.ToString().Trim() & ControlChars.SOH &
                                EntProgSez(j).PtoProf2.ToString().Trim() & ControlChars.SOH &
                                EntProgSez(j).PtoProf3.ToString().Trim() & ControlChars.SOH &
                                 EntProgSez(j).NumBlocco.ToString().Trim() & ControlChars.SOH &
                                 n.ToString().Trim() & ControlChars.SOH &
                                  lay.Nome)    '0-10
                    ' Two lines per vertex: an entry with Vertex2D(0..5) writes n = 5 and 12
                    ' lines.
                    For k = 0 To n
                        sw.WriteLine(EntProgSez(j).Vertex2D(k).x.ToString().Trim().Replace(",", "."))    '0-10
                        sw.WriteLine(EntProgSez(j).Vertex2D(k).y.ToString().Trim().Replace(",", "."))    '0-10
                    Next
                End If
            End If
        Next j
        sw.WriteLine("eob" & ControlChars.SOH & 0)


        'PARAMETRI DELL'UTENTE
        'DM.SCRIVI DATI NON STANDARD CAD NOVA
        If IO.File.Exists(ThpTempDir & "\daticens.tdl") Then
            ' The reader uses Encoding.Default, the same encoding as the writer, so the lines are
            ' copied without changing code page.
            Using sr As New StreamReader(ThpTempDir & "\daticens.tdl", System.Text.Encoding.Default)
                sw.WriteLine("[filetdl]")    '0-10
                sw.WriteLine("nf" & ControlChars.SOH & "daticens.tdl")    '0-10
                Do While Not sr.EndOfStream
                    sw.WriteLine(sr.ReadLine())
                Loop
                sr.Close()
                sw.WriteLine("eob" & ControlChars.SOH & 0)
            End Using
        End If

        'DM.SCRIVI DATI NON STANDARD mdb
        If IO.File.Exists(ThpTempDir & "\relpreg.tdl") Then
            Using sr As New StreamReader(ThpTempDir & "\relpreg.tdl", System.Text.Encoding.Default)
                sw.WriteLine("[filetdl]")    '0-10
                sw.WriteLine("nf" & ControlChars.SOH & "relpreg.tdl")    '0-10
                Do While Not sr.EndOfStream
                    sw.WriteLine(sr.ReadLine())
                Loop
                sr.Close()
                sw.WriteLine("eob" & ControlChars.SOH & 0)
            End Using
        End If

        'DM.SCRIVI DATI NON STANDARD mdb
        If IO.File.Exists(ThpTempDir & "\dittaedm.tdl") Then
            Using sr As New StreamReader(ThpTempDir & "\dittaedm.tdl", System.Text.Encoding.Default)
                sw.WriteLine("[filetdl]")    '0-10
                sw.WriteLine("nf" & ControlChars.SOH & "dittaedm.tdl")    '0-10
                Do While Not sr.EndOfStream
                    sw.WriteLine(sr.ReadLine())
                Loop
                sr.Close()
                sw.WriteLine("eob" & ControlChars.SOH & 0)
            End Using
        End If

        'DM.SCRIVI DATI NON STANDARD mdb
        If IO.File.Exists(ThpTempDir & "\modcens.tdl") Then
            Using sr As New StreamReader(ThpTempDir & "\modcens.tdl", System.Text.Encoding.Default)
                sw.WriteLine("[filetdl]")    '0-10
                sw.WriteLine("nf" & ControlChars.SOH & "modcens.tdl")    '0-10
                Do While Not sr.EndOfStream
                    sw.WriteLine(sr.ReadLine())
                Loop
                sr.Close()
                sw.WriteLine("eob" & ControlChars.SOH & 0)
            End Using
        End If

        'DM.SCRIVI DATI NON STANDARD mdb
        If IO.File.Exists(ThpTempDir & "\fileemp.tdl") Then
            Using sr As New StreamReader(ThpTempDir & "\fileemp.tdl", System.Text.Encoding.Default)
                sw.WriteLine("[filetdl]")    '0-10
                sw.WriteLine("nf" & ControlChars.SOH & "fileemp.tdl")    '0-10
                Do While Not sr.EndOfStream
                    sw.WriteLine(sr.ReadLine())
                Loop
                sr.Close()
                sw.WriteLine("eob" & ControlChars.SOH & 0)
            End Using
        End If

        'DM.SCRIVI DATI NON STANDARD mdb
        If IO.File.Exists(ThpTempDir & "\tracrapp.tdl") Then
            Using sr As New StreamReader(ThpTempDir & "\tracrapp.tdl", System.Text.Encoding.Default)
                sw.WriteLine("[filetdl]")    '0-10
                sw.WriteLine("nf" & ControlChars.SOH & "tracrapp.tdl")    '0-10
                Do While Not sr.EndOfStream
                    sw.WriteLine(sr.ReadLine())
                Loop
                sr.Close()
                sw.WriteLine("eob" & ControlChars.SOH & 0)
            End Using
        End If

        'DM.SCRIVI DATI NON STANDARD mdb
        If IO.File.Exists(ThpTempDir & "\tpstracrapp.tdl") Then
            Using sr As New StreamReader(ThpTempDir & "\tpstracrapp.tdl", System.Text.Encoding.Default)
                sw.WriteLine("[filetdl]")    '0-10
                sw.WriteLine("nf" & ControlChars.SOH & "tpstracrapp.tdl")    '0-10
                Do While Not sr.EndOfStream
                    sw.WriteLine(sr.ReadLine())
                Loop
                sr.Close()
                sw.WriteLine("eob" & ControlChars.SOH & 0)
            End Using
        End If

        'DM.SCRIVI DATI NON STANDARD mdb
        If IO.File.Exists(ThpTempDir & "\listtrasf.tdl") Then
            Using sr As New StreamReader(ThpTempDir & "\listtrasf.tdl", System.Text.Encoding.Default)
                sw.WriteLine("[filetdl]")    '0-10
                sw.WriteLine("nf" & ControlChars.SOH & "listtrasf.tdl")    '0-10
                Do While Not sr.EndOfStream
                    sw.WriteLine(sr.ReadLine())
                Loop
                sr.Close()
                sw.WriteLine("eob" & ControlChars.SOH & 0)
            End Using
        End If



        'SALVA DELTE STAZIONI TOTALI
        If IO.File.Exists(ThpTempDir & "\tavprint.tdl") Then
            Using sr As New StreamReader(ThpTempDir & "\tavprint.tdl", System.Text.Encoding.Default)
                sw.WriteLine("[filetdl]")    '0-10
                sw.WriteLine("nf" & ControlChars.SOH & "tavprint.tdl")    '0-10
                Do While Not sr.EndOfStream
                    sw.WriteLine(sr.ReadLine())
                Loop
                sr.Close()
                sw.WriteLine("eob" & ControlChars.SOH & 0)
            End Using
        End If

        Try


            ' If GPSDataBase or GPSPhoto is Nothing, GetUpperBound throws. The empty Catch then
            ' drops the rest of this part, and the save goes on with the reference system.
            If GPSDataBase.GetUpperBound(0) > 0 Then
                ' A table is written only when its upper bound is above 0; an array that holds
                ' only slot 0 produces no section.
                sw.WriteLine("[database]")    '28-ok-
                sw.WriteLine("dm" & ControlChars.SOH & GPSDataBase.GetUpperBound(0).ToString().Trim())    '28
                For j = 1 To GPSDataBase.GetUpperBound(0)
                    ' ("" & x).Trim() turns a NomeScheda or Titolo that is Nothing into "" before
                    ' trimming. Tipo is written as its integer value rather than its name.
                    sw.WriteLine("co" & ControlChars.SOH & CType(GPSDataBase(j).Tipo, Integer) & ControlChars.SOH &
                                 GPSDataBase(j).IndLibretto.ToString().Trim() & ControlChars.SOH &
                                 GPSDataBase(j).IndBase.ToString().Trim() & ControlChars.SOH &
                                 GPSDataBase(j).IndPunto.ToString().Trim() & ControlChars.SOH &
                                 ("" & GPSDataBase(j).NomeScheda).Trim() & ControlChars.SOH &
                                 ("" & GPSDataBase(j).Titolo).Trim() & ControlChars.SOH &
                                 GPSDataBase(j).Risposta.Trim() & ControlChars.SOH &
                                 GPSDataBase(j).Delete.ToString())    '28
                Next j
                sw.WriteLine("eob" & ControlChars.SOH & 0)
            End If

            If GPSPhoto.GetUpperBound(0) > 0 Then
                sw.WriteLine("[fotografie]")    '28-ok-
                sw.WriteLine("dm" & ControlChars.SOH & GPSPhoto.GetUpperBound(0).ToString().Trim())    '28
                For j = 1 To GPSPhoto.GetUpperBound(0)
                    ' Here Delete is converted to Integer with CType, whereas [database] writes it
                    ' through ToString, so the two sections may store the same kind of flag in
                    ' different text forms.
                    sw.WriteLine("co" & ControlChars.SOH & CType(GPSPhoto(j).Tipo, Integer) & ControlChars.SOH &
                                 GPSPhoto(j).IndLibretto.ToString().Trim() & ControlChars.SOH &
                                 GPSPhoto(j).IndBase.ToString().Trim() & ControlChars.SOH &
                                 GPSPhoto(j).IndPunto.ToString().Trim() & ControlChars.SOH &
                                 GPSPhoto(j).Photo.Trim() & ControlChars.SOH &
                                 CType(GPSPhoto(j).Delete, Integer))    '28
                Next j
                sw.WriteLine("eob" & ControlChars.SOH & 0)
            End If

        Catch ex As Exception

        End Try

        'INSERISCI SISTEMA DI RIFERIMENTO
        Try
            ' The header is written before the reference system type is checked. For a type other
            ' than 0 or 2 the section contains only this header and no eob.
            sw.WriteLine("[sistemariferimento]")
            Select Case DRefSys.GetRefSysType()
                Case 0
                    ' For type 0, the co record lists NomePaese, Proiezione, Datum, Ellissoide,
                    ' NomeGeoide, ProiezioneCatastoItaliano, GrigliatoPaese and MisuraDati, in
                    ' that order, from GetRefSysParams(False).
                    With DRefSys.GetRefSysParams(False).gps_predef
                        sw.WriteLine("co" & ControlChars.SOH & .NomePaese & ControlChars.SOH & .Proiezione & ControlChars.SOH &
                                     .Datum & ControlChars.SOH & .Ellissoide & ControlChars.SOH & .NomeGeoide & ControlChars.SOH & .ProiezioneCatastoItaliano & ControlChars.SOH & .GrigliatoPaese & ControlChars.SOH & .MisuraDati.ToString)
                        sw.WriteLine("eob" & ControlChars.SOH & 0)
                    End With
                Case 2
                    With DRefSys.GetRefSysParams(False).gps_local
                        ' For type 2 the first field is the literal "Locale", which tells this co
                        ' record apart from the type 0 one. The gps_local values follow in the
                        ' order shown, ending with PianoTangOrto.
                        sw.WriteLine("co" & ControlChars.SOH & "Locale" & ControlChars.SOH & .NomePunto & ControlChars.SOH & .EstPt & ControlChars.SOH &
                                     .NordPt & ControlChars.SOH & .QuotaPt & ControlChars.SOH & .LatPt & ControlChars.SOH & .LonPt & ControlChars.SOH & .AltPt &
                                     ControlChars.SOH & .Geoide & ControlChars.SOH & .Elissoide & ControlChars.SOH & .AsseMaggiore & ControlChars.SOH & .AsseMinore &
                                     ControlChars.SOH & .QuotaMedia & ControlChars.SOH & .GeodeticheRettQuotaZero & ControlChars.SOH & .GeodeticheRettInQuota & ControlChars.SOH &
                                     .PianoTangPolare & ControlChars.SOH & .PianoTangOrto
                                     )
                        sw.WriteLine(
                            "eob" & ControlChars.SOH & 0)
                    End With
                Case Else
            End Select
        Catch ex As Exception

        End Try

        Finally
        ' Close flushes the buffered text to the file; this runs even when an exception leaves the
        ' body early.
        sw.Close()
        sw.Dispose()
        End Try
        ' Salvato becomes True only when a full save reaches this line. A Fast save, a return
        ' after a failed open, or an exception leaves it unchanged.
        If Fast = False Then Salvato = True
    End Sub
End Class
