' Moves data between the active CubeDoc document, imported coordinate tables and THP block files.
' Both table imports first write an undo record through ReindirFileUndo and MemUndo (a type code,
' ThpFinCAD and the current item count), then append topo points or CAD point entities. The topo
' import also widens the shared MinX/MinY/MaxX/MaxY extents before calling FattoreScalaPixel.
' SalvaBloccoTHP writes the selected entities, the selected topo points and the layers they use to
' a sectioned text file whose fields are split by Chr(1), clearing selection flags as it goes.
' AggiungiAnteprimaTHP can then put a [preview] section in front of such a file.
Imports CubeDoc
Imports CubeDoc.Types
Imports System.IO
Imports System.Math
Imports CubeADriver
Imports System.Data.SQLite

Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.Security.Permissions
Imports System.Text

Partial Public Class InOutData

    ''' <summary>
    ''' Resizes every per-point array of GPS set PuntiGPS(j) in booklet TotLib to upper bound k,
    ''' keeping existing values, so all arrays share one length. LibrettiMisure(TotLib).PuntiGPS(j)
    ''' must already exist. A new per-point array added to the set needs its own line here, or
    ''' indexing it up to k will fail.
    ''' </summary>
    Public Sub RedimPreservePunti(ByVal TotLib As Integer, ByVal j As Integer, ByVal k As Integer)

        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsNomiP(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsPointType(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsCodeP(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsCoordg(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsCoord(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsPdop(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsHdop(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsVdop(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsTdop(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsGdop(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).GpsErr(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsStatus(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsHantenna(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsMat(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsEpoche(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsLocalTime(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsSat(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsHantennaMode(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsStartWeek(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsStartSeconds(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsEndWeek(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsEndSeconds(k)

        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsCoord_s(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsColoreSimb(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsColoreTxt(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsDimSimb(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsRotSimb(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsHFont(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsNomeFont(k)

        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsOffset(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsSimbolo(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsLayer(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsIdLib(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsAttivo(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).GpsValido(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsScheda(k)
        ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j).gpsPhoto(k)


    End Sub

    ''' <summary>
    '''   realizza l'importazione della tabella delle coordinate in formato txt/csv direttamente verso i punti topo
    '''   così come atto al riuso degli stessi
    ''' </summary>
    ''' <param name="Nomip">array nomi dei punti</param>
    ''' <param name="Cx">array coordinate X</param>
    ''' <param name="Cy">array coordinate Y</param>
    ''' <param name="Cz">array coordinate Z</param>
    ''' <param name="Descr">array descrizione</param>
    ''' <param name="CodeP">array codici dei punti</param>
    ''' <remarks></remarks>
    Private Sub ImportaTabellaComePuntiTopo(ByVal Nomip() As String, ByVal Cx() As Double, ByVal Cy() As Double, ByVal Cz() As Double, ByVal Descr() As String, ByVal CodeP() As String)

        'Get a reference to a document
        Dim myDoc As CubeDoc.CubeDocument
        Dim myPtoTopo As CubeDoc.CubePuntiTopo

        myDoc = getActiveDocument()
        myDoc.GetLayers()
        myPtoTopo = myDoc.GetPuntiTopo

        ' TotEt is the point count before anything is added; it goes into the undo record below.
        Dim TotEt As Integer = myPtoTopo.GetCount(), NewProg As Integer
        ReindirFileUndo()

        ' The undo record holds, in order, a 16-bit type code, ThpFinCAD and the pre-import count.
        ' The stream is closed at once, before any point is added.
        MemUndo.Write(Convert.ToInt16(TipoOggUndoRedoAutoCad.AggregaAggMisureTopo))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Write(TotEt)
        MemUndo.Close()

        NewProg = TotEt
        Dim j As Integer, NomeP As String, Fmin As Boolean = False

        ' The extents are seeded from the first table row only when nothing has set them yet, so a
        ' later import widens the existing box instead of resetting it.
        If FattoMinMax = False Then
            MinX = Cx(1) : MinY = Cy(1) : MaxX = Cx(1) : MaxY = Cy(1)
            FattoMinMax = True
        End If

        ' The tables are 1-based: index 0 is never read. Each row whose cleaned name is already
        ' used by a point with idLibretto 0 is skipped; every other row becomes a new point.
        For j = 1 To Nomip.GetUpperBound(0)
            NomeP = Nomip(j)
            ' ControllaNomePunto rewrites NomeP by reference, so the existence check and the
            ' stored name both see the cleaned name.
            ControllaNomePunto(NomeP)
            If PuntoEsistente(NomeP) = False Then
                NewProg = NewProg + 1
                Dim puntoT As CubeDoc.CubePuntoTopo = myPtoTopo.AddNewPoint()

                ' Defaults are applied first, so fields the table does not supply still start with
                ' values.
                ValoriDefaultPuntiTopo(puntoT)
                With puntoT
                    ' A name another booklet already holds gets a duplicate number (S1 becomes S1(2)).
                    .Nome = myPtoTopo.FindUniqueDuplicateName(NomeP)
                    ' Each assignment rebuilds co3d, changing one component and copying the other
                    ' two from .Pos. The end result is the same as co3d(Cx(j), Cy(j), Cz(j)).
                    .Pos = New CubeDoc.Types.co3d(Cx(j), .Pos.y, .Pos.z)
                    .Pos = New CubeDoc.Types.co3d(.Pos.x, Cy(j), .Pos.z)
                    .Pos = New CubeDoc.Types.co3d(.Pos.x, .Pos.y, Cz(j))
                    .Descrizione = Descr(j)
                    .Code = CodeP(j)
                    .Tipo = 0
                    .Layer = LayerActive
                End With
                ' Only added points widen the extents; skipped rows do not, and Z is not tracked.
                If Cx(j) < MinX Then MinX = Cx(j)
                If Cy(j) < MinY Then MinY = Cy(j)
                If Cx(j) > MaxX Then MaxX = Cx(j)
                If Cy(j) > MaxY Then MaxY = Cy(j)
            Else
                Fmin = True
            End If
        Next j

        FattoreScalaPixel()
        ' One warning for the whole import if at least one row was skipped, not one per row.
        If Fmin Then MessageBox.Show(MsgLoader.GetMsg(2436), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    End Sub

    ''' <summary>
    ''' Matches case-insensitively, without the duplicate number (R11(2) counts as R11), and only
    ''' among points with idLibretto = 0. A non-zero IdPto excludes that index, so a point being
    ''' edited does not match itself.
    ''' </summary>
    Private Function PuntoEsistente(ByVal NomePunto As String, Optional ByVal IdPto As Integer = 0) As Boolean

        Dim mydoc As CubeDoc.CubeDocument

        mydoc = getActiveDocument()
        mydoc.GetLayers()
        Dim myPtoTopo As CubeDoc.CubePuntiTopo = mydoc.GetPuntiTopo(), i As Integer

        ' Point indexes run from 1 to GetCount. The first qualifying match returns, and points
        ' with no name are passed over. With no points or no match the function returns False.
        For i = 1 To myPtoTopo.GetCount()
            Dim myp As CubeDoc.CubePuntoTopo = myPtoTopo.PointByIndex(i)
            If IsNothing(myp.Nome) = False Then
                ' And evaluates both sides, so the name comparison runs even for points that
                ' belong to a booklet. Example: stored "r11(3)" and input "R11(2)" both reduce to
                ' R11 and compare equal.
                If String.Compare(New PointStdName(myp.Nome).ResetDuplicateNumber().ToString(), New PointStdName(NomePunto).ResetDuplicateNumber().ToString(), True) = 0 And myp.idLibretto = 0 Then
                    If IdPto <> 0 Then
                        If i <> IdPto Then
                            Return True
                        End If
                    Else
                        Return True
                    End If
                End If
            End If
        Next i

        Return False

    End Function

    ''' <summary>
    '''   effettua i controlli sul nome in entrata per eventuali caratteri particolari
    '''   che potrebbero portare a problemi nella realizzazione del THP
    '''   ed in eventuali modifiche successive dello stesso punto
    ''' </summary>
    ''' <param name="NomePunto">identificativo del punto</param>
    ''' <remarks></remarks>
    Private Sub ControllaNomePunto(ByRef NomePunto As String)
        ' NomePunto must not be Nothing. Truncation comes first, and each replacement keeps the
        ' length, so the result is at most 30 characters. Example: "P 1,A" becomes "P_1_A".
        If NomePunto.Length > 30 Then NomePunto = NomePunto.Substring(0, 30)

        NomePunto = NomePunto.Replace(",", "_").Replace(" ", "_").Replace("[", "_").
            Replace("]", "_").Replace("|", "_").Replace(":", "_")
    End Sub

    ''' <summary>
    '''   realizza l'importazione della tabella delle coordinate in formato txt/csv direttamente nel Cad
    ''' </summary>
    ''' <param name="Cx">array coordinate X</param>
    ''' <param name="Cy">array coordinate Y</param>
    ''' <param name="Cz">array coordinate Z</param>
    ''' <remarks></remarks>
    Private Sub ImportaTabellaPuntiCAD(ByVal Cx() As Double, ByVal Cy() As Double, ByVal Cz() As Double)
        ' Each coordinate triple becomes one Point entity on the active layer, using colour, line
        ' type and thickness from ImpostDis(1) to ImpostDis(3).
        Dim myEntDisegnoCad As CubeDoc.CubeEntDisPianta = getActiveDocument.GetEntDisPianta()
        Dim TotEt As Integer = myEntDisegnoCad.GetCount(), NewProg As Integer
        ReindirFileUndo()

        ' Same undo layout as the topo import, with type code 1 and the pre-import entity count.
        MemUndo.Write(Convert.ToInt16(1))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Write(TotEt)
        MemUndo.Close()

        Dim j As Integer

        ' Only Cx's upper bound is checked; Cy and Cz must be at least that long.
        For j = 1 To Cx.GetUpperBound(0)
            NewProg = NewProg + 1
            Dim etdis As CubeDoc.Types.Disegno = myEntDisegnoCad.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Point)
            etdis.Num = 1
            etdis.Layer = LayerActive
            etdis.Colore = ImpostDis(1)
            etdis.TipoLin = ImpostDis(2)
            etdis.Spessore = ImpostDis(3)
            ' ReDim Vertex(1) creates indexes 0 and 1, but only index 1 is filled. Index 0 keeps
            ' default coordinates, and it is also written out when SalvaBloccoTHP saves the
            ' entity.
            ReDim etdis.Vertex(1)
            etdis.Vertex(1).x = Cx(j)
            etdis.Vertex(1).y = Cy(j)
            etdis.Vertex(1).z = Cz(j)
        Next j


    End Sub

    'Esporta le entità selezionate contenute nel documento
    Public Sub SalvaBloccoTHP(ByVal VersioneFile As Integer, ByVal NomeFileBlocco As String, ByVal OrigineX As Double, ByVal OrigineY As Double, ByVal OrigineZ As Double)

        ' NumPTTopo counts the selected named points in the first pass, so the count can be
        ' written in the [puntitopo] header before the points themselves.
        Dim mydoc As CubeDoc.CubeDocument, i As Integer, sep As String = Chr(1), NumPTTopo As Integer

        mydoc = getActiveDocument()
        Dim myLayers01 As CubeDoc.CubeLayers = mydoc.GetLayers()
        Dim myPtoTopo01 As CubeDoc.CubePuntiTopo = mydoc.GetPuntiTopo()
        Dim myEntDisegno01 As CubeDoc.CubeEntDisPianta = mydoc.GetEntDisPianta()

        ' StreamWriter with append False would overwrite an existing file anyway. Encoding.Default
        ' is the system ANSI code page, and AggiungiAnteprimaTHP reads the file with that same
        ' encoding.
        If FileReady(NomeFileBlocco) then File.Delete(NomeFileBlocco)

        Dim ouf As New StreamWriter(NomeFileBlocco, False, System.Text.Encoding.Default)

        ' layrs starts at one slot per document layer. It is filled from index 1 with distinct
        ' layers in the order they are first met, then trimmed to totlayer.
        Dim layrs(), lay As Types.Layer, totlayer As Short = 0, j As Integer, TotDis As Integer = 0, m As Integer, k As Integer
        Try

        ReDim layrs(myLayers01.GetCount())

        ' First pass: count entities with Tipo > 0 that are selected, and collect their layers
        ' without duplicates, comparing names case-insensitively.
        For i = 1 To myEntDisegno01.GetCount()
            With myEntDisegno01.EntDisPiantaByIndex(i)
                If .Tipo > 0 And .Sel = True Then
                    TotDis = TotDis + 1
                    lay = myLayers01.LayerByIndex(.Layer) : m = totlayer
                    For k = 1 To m
                        ' GoTo jumps to Next i, skipping the add when the layer is already listed.
                        If String.Compare(lay.Nome, layrs(k).Nome, True) = 0 Then GoTo SaltaDis
                    Next k
                    totlayer += 1
                    layrs(totlayer) = myLayers01.LayerByIndex(.Layer)
                End If
            End With
SaltaDis:
        Next i

        ' Points are collected by the same rule: a non-empty name and selected. Their layers join
        ' the same list.
        For i = 1 To myPtoTopo01.GetCount()
            With myPtoTopo01.PointByIndex(i)
                If .Nome <> "" And .Sel = True Then
                    NumPTTopo += 1
                    m = totlayer
                    For k = 1 To m
                        If String.Compare(myLayers01.LayerByIndex(.Layer).Nome, layrs(k).Nome, True) = 0 Then GoTo SaltaPto
                    Next k
                    totlayer += 1
                    layrs(totlayer) = myLayers01.LayerByIndex(.Layer)
                End If
            End With
SaltaPto:
        Next i

        ' After trimming, layrs.GetUpperBound(0) equals totlayer, so the layer loop writes exactly
        ' the count given in dm. With nothing selected, no layer lines are written.
        ReDim Preserve layrs(totlayer)

        '[variabili]
        '' viene evidenziato che è stato salvato il file in versione THP 2 (con caratterizzazione completa dei punti topo)
        '' ed il THP0 se il file salvato è di versione di grado 0 (senza caratterizzazione dei punti, 
        '' che risulta opportuna Attualmente solo per i Blocchi CAD)
        ouf.WriteLine("[variabili]")
        ' Each record is a tag followed by fields joined with Chr(1). Every section ends with the
        ' line "eob", Chr(1), "0".
        ouf.WriteLine("VersioneFile" & sep & VersioneFile.ToString.Trim())
        ouf.WriteLine("VersioneSoftware" & sep & NumeroVersioneSoftware.ToString.Trim())
        ' The origin goes through MyOutFormat with dec_coord decimals. Most other numbers use
        ' ToString with commas replaced by dots, so the file holds dot decimals even on
        ' comma-decimal locales.
        ouf.WriteLine("OrigineBlocco" & sep & MyOutFormat(OrigineX, dec_coord, 0) & sep & MyOutFormat(OrigineY, dec_coord, 0) & sep & MyOutFormat(OrigineZ, dec_coord, 0))
        ouf.WriteLine("eob" & sep & "0")

        ' ------------------------------------------------
        ' elenco dei layer
        ' ------------------------------------------------
        ouf.WriteLine("[layer]")
        ouf.WriteLine("dm" & sep & totlayer.ToString.Trim())
        For i = 1 To layrs.GetUpperBound(0)
            ' Field order per layer: locked, colour, line-type scale, no_print, name, thickness,
            ' line type, visible, NomiOFF, SimbOFF.
            ouf.WriteLine(layrs(i).bloccato.ToString.Trim() & sep & layrs(i).colore.ToString.Trim() & sep & layrs(i).LineTypeScale.ToString.Trim().Replace(",", ".") & sep & layrs(i).no_print.ToString.Trim() & sep & layrs(i).Nome &
                    sep & layrs(i).spessore.ToString.Trim() & sep & layrs(i).tipo_linea.ToString.Trim() & sep & layrs(i).visibile.ToString.Trim() & sep & layrs(i).NomiOFF.ToString.Trim() & sep & layrs(i).SimbOFF.ToString.Trim())
        Next i
        ouf.WriteLine("eob" & sep & "0")
        ' ------------------------------------------------
        ' elenco degli elementi del disegno CAD
        ' ------------------------------------------------
        ouf.WriteLine("[entcad]")
        ' TotDis equals the number of "ec" records because both passes use the same Tipo/Sel test.
        ouf.WriteLine("dm" & sep & TotDis.ToString.Trim())
        For i = 1 To myEntDisegno01.GetCount()
            With myEntDisegno01.EntDisPiantaByIndex(i)
                If .Tipo > 0 And .Sel = True Then
                    lay = myLayers01.LayerByIndex(.Layer)
                    ' Missing strings are set to "" on the entity itself, so saving also changes
                    ' the document.
                    If IsNothing(.Stri) Then .Stri = ""
                    If IsNothing(.StriNomi) Then .StriNomi = ""

                    ' The record carries both the layer index and the layer name, plus the vertex
                    ' upper bound n. After it come 3 lines (x, y, z) for each of vertices 0..n, so
                    ' a reader takes n+1 triples; for n = 1 that is 6 lines.
                    ouf.WriteLine("ec" & sep & CInt(.Tipo).ToString() & sep & .Colore.ToString().Trim() & sep & .Flag.ToString().Trim() & sep &
                                  .Layer.ToString().Trim() & sep & .Num.ToString.Trim() & sep & .NumBlocco.ToString.Trim() & sep & .Spessore.ToString().Trim() & sep &
                                  .Stri & sep & .StriNomi.Trim & sep & .TipoLin.ToString().Trim() & sep & .Vertex.GetUpperBound(0).ToString().Trim() & sep & lay.Nome)

                    For j = 0 To .Vertex.GetUpperBound(0)
                        ouf.WriteLine(.Vertex(j).x.ToString().Trim().Replace(",", "."))
                        ouf.WriteLine(.Vertex(j).y.ToString().Trim().Replace(",", "."))
                        ouf.WriteLine(.Vertex(j).z.ToString().Trim().Replace(",", "."))
                    Next j

                End If
                ' This runs for every entity, selected or not, so after a save no CAD entity is
                ' selected.
                .Sel = False
            End With
        Next i

        ' ------------------------------------------------
        ' salva tutte le caratteristiche dei punti
        ' ------------------------------------------------
        ouf.WriteLine("eob" & sep & "0")
        ouf.WriteLine("[puntitopo]")
        ouf.WriteLine("dm" & sep & NumPTTopo.ToString.Trim())

        For i = 1 To myPtoTopo01.GetCount()
            With myPtoTopo01.PointByIndex(i)
                If .Nome <> "" And .Sel = True Then
                    lay = myLayers01.LayerByIndex(.Layer)
                    ' Missing text fields are filled in on the point itself; a missing description
                    ' gets the message text 2443.
                    If IsNothing(.Risorsa) Then .Risorsa = ""
                    If IsNothing(.Descrizione) Then .Descrizione = MsgLoader.GetMsg(2443)
                    If IsNothing(.Code) Then .Code = ""
                    If IsNothing(.Etichetta) Then .Etichetta = ""
                    ouf.WriteLine("et" & sep & .Nome.Trim() & sep & .Tipo.ToString.Trim() & sep &
                                    .Pos.x.ToString.Trim().Replace(",", ".") & sep & .Pos.y.ToString().Trim().Replace(",", ".") & sep & .Pos.z.ToString().Trim().Replace(",", ".") & sep &
                                    .OffsetX.ToString().Trim().Replace(",", ".") & sep & .OffsetY.ToString().Trim().Replace(",", ".") & sep & .Simbolo.ToString().Trim().Replace(",", ".") & sep & .DimSimb.ToString().Trim().Replace(",", ".") & sep &
                                    .RotSimb.ToString().Trim().Replace(",", ".") & sep & .HFont.ToString().Trim().Replace(",", ".") & sep & .sqmX.ToString.Trim().Replace(",", ".") & sep & .sqmY.ToString.Trim().Replace(",", ".") & sep & .sqmZ.ToString.Trim().Replace(",", ".") & sep &
                                    .ColoreTxt.ToString.Trim() & sep & .ColoreSimb.ToString.Trim() & sep & .Layer.ToString().Trim() & sep & .idLibretto.ToString().Trim() & sep &
                                    .Descrizione.Trim() & sep & .Code.Trim() & sep & .Risorsa.Trim() & sep & .NomeFont.Trim() & sep & lay.Nome)
                    ' Line breaks in the label become Chr(1), so the label always takes exactly
                    ' one line after the "et" record.
                    ouf.WriteLine(.Etichetta.Replace(vbCrLf, Chr(1)))
                    ' Only symbols numbered above 100 that have a vertex list write more lines:
                    ' the upper bound, then X and Y for each vertex, with no Z.
                    If .Simbolo > 100 Then
                        If Not IsNothing(.VertSimb) Then
                            Dim NumVert As Short = .VertSimb.GetUpperBound(0)
                            ouf.WriteLine(NumVert.ToString().Trim())
                            For j = 0 To NumVert
                                ouf.WriteLine(.VertSimb(j).X.ToString().Trim().Replace(",", "."))
                                ouf.WriteLine(.VertSimb(j).Y.ToString().Trim().Replace(",", "."))
                            Next j
                        End If
                    End If
                    ' Unlike entities, points lose their selection only if they were written.
                    .Sel = False
                End If
            End With
        Next i

        ouf.WriteLine("eob" & sep & "0")

        Finally
            ' Finally closes the writer even when a write fails, leaving whatever was written so
            ' far in the file.
            ouf.Close()
            ouf.Dispose()
        End Try
        layrs = Nothing

    End Sub

    ''' <summary>
    ''' Rewrites FileThp with "[preview]" and a bmp record in front of all its original lines,
    ''' copying the rest of the file unchanged.
    ''' </summary>
    Public Sub AggiungiAnteprimaTHP(ByVal FileThp As String, ByVal StriBmp As String)
        Dim sep As String = Chr(1)
        Using iny As New StreamReader(FileThp, System.Text.Encoding.Default)
            Using ouf As New StreamWriter(ThpTempDir & "\blkthp.tmp", False, System.Text.Encoding.Default)
                ouf.WriteLine("[preview]")
                ouf.WriteLine("bmp" & sep & StriBmp)
                Do Until iny.EndOfStream()
                    ouf.WriteLine(iny.ReadLine())
                Loop
            End Using
        End Using

        ' The original is replaced only after both Using blocks have closed their streams. It is
        ' deleted first because File.Copy without overwrite fails on an existing target.
        Call File.Delete(FileThp)
        Call File.Copy(ThpTempDir & "\blkthp.tmp", FileThp)
        Call File.Delete(ThpTempDir & "\blkthp.tmp")

    End Sub

End Class
