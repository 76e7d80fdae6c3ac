Imports System.IO
Imports CubeGPSClass
Imports CubeDoc
Partial Public Class InOutData


    ''' <summary>
    ''' ApriFileLavoro reads a work file line by line and rebuilds the active document and many
    ''' module-level arrays and settings from it. It returns True only after the whole stream has
    ''' been read. The ByRef arguments are outputs: each one is written only when its key appears in
    ''' the [variabili] section, except MinAutosave, which is just reset. VersioneFile is the
    ''' highest file version the caller accepts. On a rejected row the function shows a message,
    ''' closes the reader and returns False, but anything already loaded before that row stays in
    ''' place.
    ''' </summary>
    Function ApriFileLavoro(ByVal FileLavoro As String, ByRef MinAutosave As Short, ByVal VersioneFile As Short, ByRef ScalaPianta As Single, ByRef SpessoriVideo As Boolean, ByRef DMOffSet1 As Single, ByRef DMOffSet2 As Single, ByRef DMTipoSimb As Short, ByRef DMPrec As Short, ByRef DMSopprimi As Short, ByRef DMSimb As Single, ByRef DMHText As Single, ByRef DMPosQt As Short, ByRef DMFont As String, ByRef DMPrefix As String, ByRef DMSuffix As String, ByRef DMTpSimbQt As Short, ByRef DMSimbQt As Single, ByRef Elevazione As Double, ByRef ModoQuota As Short, ByRef PosFincSez() As Short, ByRef PtModoRil As Boolean, ByRef PtDimEtic As Short) As Boolean
        Dim Riga As String
        ' ctrLin holds the field count that estrai returns for the current line. The code treats 1
        ' as a section header such as "[layer]" and more than 1 as a data row whose fields are
        ' read from StrEstr by index.
        Dim ctrLin As Short
        ' ctrButtons becomes 1 when a section's "dm" row has been read. In most sections a data
        ' row that arrives while it is still 0 is rejected with a numbered message, because the
        ' arrays that row would write into have not been sized yet.
        Dim ctrButtons As Short
        ' Stoper holds the code of the section being read, from 1 to 39. The value 0 means no
        ' section is active, and data rows are then dropped until the next recognised header.
        Dim Stoper As Short
        ' nLibAdd is the 1-based index of the libretto being filled in LibrettiMisure. Each "li"
        ' row advances it, and all the nested libretto sections that follow (stations, measures,
        ' GPS points, field book) write into that same entry.
        Dim nLibAdd As Short
        ' nLibTPSAdd, nLibSelvabexAdd and nLibGPSAdd count the stations opened inside the current
        ' libretto for their kind of survey. Each is zeroed by the "dm" row of its outer section
        ' and advanced by each "dm" row of its measures section.
        Dim nLibTPSAdd As Short
        Dim nLibSelvabexAdd As Short
        Dim nLibGPSAdd As Short
        ' nAccCar counts the data rows accepted in the current section and is the index each row
        ' is written to. Every header resets it to 0, so the first row goes to index 1 and index 0
        ' of each array is left untouched. On "eob" most sections trim their arrays to this count.
        Dim nAccCar As Integer
        Dim DatiDoc As CubeDocument
        ' Every collection below is taken from the document that is active when the call starts.
        ' Loading replaces layers (except index 0), drawing entities and topographic points, but
        ' only appends rasters and contours. So what ends up in the document depends on what it
        ' held before the call.
        DatiDoc = getActiveDocument()
        Dim Layers As CubeLayers = DatiDoc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = DatiDoc.GetPuntiTopo()
        Dim Contorni As CubeContorni = DatiDoc.GetContorni()
        Dim EntRaster As CubeEntRaster = DatiDoc.GetEntRaster()
        Dim EntDisegnoPiano As CubeEntDisPianta = DatiDoc.GetEntDisPianta()
        Dim refSys As CubeRefSys = DatiDoc.GetRefSys()
        ' The reader is created before the Try block. A file that cannot be opened therefore
        ' raises an exception to the caller instead of producing the False result and message used
        ' for rows that fail to parse.
        Dim strFdS As New StreamReader(FileLavoro, System.Text.Encoding.Default)
        Dim i As Integer
        ' ultimoIndPuntoGPS is the index of the current PuntiGPS entry in the current libretto. It
        ' is zeroed by the "dm" row of [puntigps] and advanced by each "dm" row of
        ' [misurepuntigps].
        Dim ultimoIndPuntoGPS As Short

        ' ultimoIndPuntoFB plays the same role for the FieldBook entries. It is zeroed by
        ' [fieldbook] and advanced by each "dm" row of [misurefieldbook].
        Dim ultimoIndPuntoFB As Short
        Dim lay As Short
        Dim nVertex As Integer
        ' FontSelez collects the name given by the LayerActive key and is turned into an index
        ' only after the whole file has been read, when the layer list is complete. If the key is
        ' absent, the literal default is looked up; when no layer has that name, the lookup gives
        ' -1 and layer 1 is used.
        Dim FontSelez As String = "LAYER_DEFAULT"
        ' ParaLayer holds the ParamLayer name in the same way and is resolved into ParamLayer at
        ' the end, with the same fallback to layer 1.
        Dim ParaLayer As String = "LAYER_DEFAULT"
        Dim appStr As String
        ' VersioneAttuale ends up at 1000 when the file has no VersioneFile key. This value later
        ' decides whether each libretto row is followed by an annotation line, which happens only
        ' from 1002 on.
        Dim VersioneAttuale As Short = 1
        ' MinAutosave is only reset to 0 here; no key read by this function sets it.
        MinAutosave = 0
        VersioneAttuale = 1000
        Try
            ' The loop takes one line per pass. Sections that carry vertex lists, labels,
            ' annotations or raw blocks read their extra lines themselves inside the same pass, so
            ' the next pass resumes right after them and never sees those lines as rows.
            Do While Not strFdS.EndOfStream()
                Riga = strFdS.ReadLine
                ' The code relies on estrai splitting the line on Chr(1), returning the number of
                ' fields and leaving the fields in StrEstr, with StrEstr(0) holding the header
                ' text or the row tag such as "dm", "mi" or "eob".
                ctrLin = estrai(Chr(1), Riga)
                ' A line with a single field is a section header. A line that yields a field count
                ' below 1 matches neither branch and is skipped.
                If ctrLin = 1 Then
                    ' Each recognised header chooses a Stoper code and zeroes ctrButtons and
                    ' nAccCar, so each section starts with no "dm" seen and its row counter at 0.
                    ' The order in which the Case labels are written has no effect; only the text
                    ' of field 0 matters.
                    Select Case StrEstr(0)
                        Case "[variabili]"
                            Stoper = 1
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[layer]"
                            Stoper = 2
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[entcad]"
                            Stoper = 3
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[raster]"
                            Stoper = 4
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[puntitopo]"
                            Stoper = 5
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[contorni]"
                            Stoper = 6
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[totlibretti]"
                            Stoper = 7
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[libretto]"
                            Stoper = 8
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[librettotps]"
                            Stoper = 9
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[misuretps]"
                            Stoper = 10
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[finetps]"
                            Stoper = 11
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[librettoallin]"
                            Stoper = 12
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[misureallin]"
                            Stoper = 13
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[fineallin]"
                            Stoper = 14
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[librettoxyz]"
                            Stoper = 15
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[librettolivell]"
                            Stoper = 16
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[librettogps]"
                            Stoper = 17
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[misuregps]"
                            Stoper = 18
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[finegps]"
                            Stoper = 19
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[librettolatlong]"
                            Stoper = 20
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[inquadramenti]"
                            Stoper = 21
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[poligonali]"
                            Stoper = 22
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[finelibretti]"
                            Stoper = 23
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[filetdl]"
                            Stoper = 24
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[nuvolepunti]"
                            Stoper = 25
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[dem]"
                            Stoper = 26
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[pianipr]"
                            Stoper = 27
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[mappaterr]"
                            Stoper = 28
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[progettisez]"
                            Stoper = 29
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[entprogsez]"
                            Stoper = 30
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[puntigps]"
                            Stoper = 31
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[misurepuntigps]"
                            Stoper = 32
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[finepuntigps]"
                            Stoper = 33
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[database]"
                            Stoper = 34
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[fotografie]"
                            Stoper = 35
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[sistemariferimento]"
                            Stoper = 36
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[fieldbook]"
                            Stoper = 37
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[misurefieldbook]"
                            Stoper = 38
                            ctrButtons = 0
                            nAccCar = 0
                        Case "[finepuntifieldbook]"
                            Stoper = 39
                            ctrButtons = 0
                            nAccCar = 0
                        ' An unrecognised header sets Stoper to 0. The rows of such a section then
                        ' match no Case below and are passed over instead of being rejected.
                        Case Else
                            Stoper = 0
                            ctrButtons = 0
                            nAccCar = 0
                    End Select
                Else
                    ' Data rows are dispatched by the active section code. With Stoper at 0 no
                    ' Case matches, so the row is ignored.
                    If ctrLin > 1 Then
                        Select Case Stoper
                            Case 1
                                ' [variabili] rows are key/value pairs, with the key in field 0
                                ' and the value in field 1. Unknown keys are ignored. Keys may
                                ' come in any order, except that ScalaPianta reads UniMisDist as
                                ' it stands at that moment.
                                Select Case StrEstr(0)
                                    Case "NomeProdotto"

                                    Case "VersioneFile"
                                        ' Val reads the leading digits and yields 0 for an empty
                                        ' or non-numeric value, so a malformed version number
                                        ' passes the check below.
                                        VersioneAttuale = Val(StrEstr(1))
                                        ' The file is refused only when its version is above the
                                        ' one the caller accepts. For example, with VersioneFile
                                        ' 1003 passed in, a file declaring 1004 is rejected, while
                                        ' 1002 or 1003 are read.
                                        If VersioneFile < VersioneAttuale Then
                                            ' The function stops before reading anything more, but
                                            ' keys that came earlier in [variabili] have already
                                            ' been applied to the ByRef outputs and shared fields.
                                            MessageBox.Show(MsgLoader.GetMsg(2438), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            strFdS.Close()
                                            strFdS.Dispose()
                                            ApriFileLavoro = False
                                            Exit Function
                                        End If
                                    Case "UniMisDist"
                                        ' Val of an empty or non-numeric value gives 0. A zero or
                                        ' negative distance unit falls back to 1, because CharFact
                                        ' below multiplies the scale by it.
                                        UniMisDist = Val(StrEstr(1))
                                        If UniMisDist <= 0 Then UniMisDist = 1
                                    Case "UniMisAngle"
                                        ' For the angle unit only negative values fall back to 1;
                                        ' a value of 0 is kept as read.
                                        UniMisAngle = Val(StrEstr(1))
                                        If UniMisAngle < 0 Then UniMisAngle = 1
                                    Case "ScalaPianta"
                                        ' Example: ScalaPianta 500 with UniMisDist 1 shows "1:500"
                                        ' in the list and sets CharFact to 500. If the UniMisDist
                                        ' key comes later in the file, CharFact keeps the unit
                                        ' that was current when this key was read.
                                        ScalaPianta = Val(StrEstr(1))
                                        ' NoRegenGr is True only while the ListScale text is
                                        ' changed, and it is set back to False right after.
                                        rito.NoRegenGr = True
                                        rito.ListScale.Text = "1:" & ScalaPianta.ToString.Trim
                                        CharFact = ScalaPianta * UniMisDist
                                        rito.NoRegenGr = False
                                    Case "SpessoriVideo"
                                        ' Convert.ToBoolean accepts "True" or "False" in any
                                        ' letter case and throws on any other text. A throw here
                                        ' reaches the outer Catch, so the load ends with message
                                        ' (16) and False.
                                        SpessoriVideo = Convert.ToBoolean(StrEstr(1))
                                    Case "SistCat"
                                        SistCat = Convert.ToBoolean(StrEstr(1))
                                    Case "LayerActive"
                                        ' Only the layer name is stored here; it is turned into
                                        ' LayerActive after the loop.
                                        FontSelez = StrEstr(1)
                                    Case "ParamMinX"
                                        ' The Param values are plain Val conversions, so a missing
                                        ' or non-numeric value becomes 0, and a comma decimal is
                                        ' cut at the comma.
                                        ParamMinX = Val(StrEstr(1))
                                    Case "ParamMaxX"
                                        ParamMaxX = Val(StrEstr(1))
                                    Case "ParamMinY"
                                        ParamMinY = Val(StrEstr(1))
                                    Case "ParamMaxY"
                                        ParamMaxY = Val(StrEstr(1))
                                    Case "Parametratura"
                                        Parametratura = Val(StrEstr(1))
                                    Case "ParamPassoX"
                                        ParamPassoX = Val(StrEstr(1))
                                    Case "ParamPassoY"
                                        ParamPassoY = Val(StrEstr(1))
                                    Case "ParamDmFont"
                                        ParamDmFont = Val(StrEstr(1))
                                    Case "ParamLayer"
                                        ' Only the name is kept here; ParamLayer receives the
                                        ' resolved index after the loop.
                                        ParaLayer = StrEstr(1)
                                    Case "ParamDmCroce"
                                        ParamDmCroce = Val(StrEstr(1))
                                    Case "ParamNomeFont"
                                        ParamNomeFont = StrEstr(1)
                                    Case "ParamOnOff"
                                        ParamOnOff = StrEstr(1)
                                    Case "DMOffSet1"
                                        ' The DM values are written straight into the ByRef
                                        ' arguments, so the caller gets them back even if a later
                                        ' section makes the function return False.
                                        DMOffSet1 = Val(StrEstr(1))
                                    Case "DMOffSet2"
                                        DMOffSet2 = Val(StrEstr(1))
                                    Case "DMTipoSimb"
                                        DMTipoSimb = Val(StrEstr(1))
                                    Case "DMPrec"
                                        DMPrec = Val(StrEstr(1))
                                    Case "DMSopprimi"
                                        DMSopprimi = Val(StrEstr(1))
                                    Case "DMSimb"
                                        DMSimb = Val(StrEstr(1))
                                    Case "DMHText"
                                        DMHText = Val(StrEstr(1))
                                    Case "DMPosQt"
                                        DMPosQt = Val(StrEstr(1))
                                    Case "DMFont"
                                        DMFont = StrEstr(1)
                                    Case "DMPrefix"
                                        DMPrefix = StrEstr(1)
                                    Case "DMSuffix"
                                        DMSuffix = StrEstr(1)
                                    Case "DMTpSimbQt"
                                        DMTpSimbQt = Val(StrEstr(1))
                                    Case "DMSimbQt"
                                        DMSimbQt = Val(StrEstr(1))
                                    ' This key is not a fixed literal but the text MsgLoader
                                    ' returns for message 1518. Matching therefore depends on that
                                    ' text at load time, and a file written with a different text
                                    ' for it leaves Elevazione unset.
                                    Case MsgLoader.GetMsg(1518) 'Elevazione
                                        Elevazione = Val(StrEstr(1))
                                    Case "ModoQuota"
                                        ModoQuota = Val(StrEstr(1))
                                    Case "idPianoAttivo"
                                        idPianoAttivo = Val(StrEstr(1))
                                    Case "LayerMappa"
                                        LayerMappa = Val(StrEstr(1))
                                    Case "PosFincSez"
                                        ' The values after the key fill PosFincSez from index 1
                                        ' upward, and index 0 is never written. Example: a row
                                        ' with the key and three values has ctrLin 4 and sets
                                        ' indexes 1 to 3 to those values. Values beyond the upper
                                        ' bound of the array are dropped. nAccCar is borrowed as
                                        ' the loop counter here.
                                        For nAccCar = 2 To ctrLin
                                            If (nAccCar - 1) <= PosFincSez.GetUpperBound(0) Then
                                                PosFincSez(nAccCar - 1) = Val(StrEstr(nAccCar - 1))
                                            End If
                                        Next
                                    Case "LastPtoMis"
                                        ' LastPtoMis and LastPtoAux go straight into the
                                        ' application settings and are saved at once, so they
                                        ' persist even if the load fails further on.
                                        My.Settings.LastPtoMis = StrEstr(1)
                                        My.Settings.Save()
                                    Case "LastPtoAux"
                                        My.Settings.LastPtoAux = StrEstr(1)
                                        My.Settings.Save()
                                    Case "PtDimEtic"
                                        PtDimEtic = Val(StrEstr(1))
                                    ' "eob" closes [variabili], and the rows that follow are
                                    ' ignored until the next header.
                                    Case "eob"
                                        Stoper = 0
                                End Select
                            Case 2 'Layer
                                ' The "dm" row deletes every layer after index 0. Layer 0
                                ' therefore survives, and the file's layers are added after it.
                                If StrEstr(0) = "dm" Then
                                    Layers.DeleteAllLayersAfterIndex(0)
                                    ctrButtons = 1

                                ElseIf StrEstr(0) = "eob" Then
                                    Stoper = 0
                                ElseIf ctrButtons = 1 Then
                                    nAccCar = nAccCar + 1
                                    Dim cubelayer As Types.Layer = Layers.AddNewLayer(StrEstr(4))
                                    cubelayer.bloccato = Convert.ToBoolean(StrEstr(0))
                                    cubelayer.colore = Convert.ToInt16(StrEstr(1))
                                    cubelayer.LineTypeScale = Val(StrEstr(2))
                                    ' A line type scale of 0, which is also what Val gives for an
                                    ' empty or non-numeric field, is replaced by 1.
                                    If cubelayer.LineTypeScale = 0 Then
                                        cubelayer.LineTypeScale = 1
                                    End If
                                    cubelayer.no_print = Convert.ToBoolean(StrEstr(3))
                                    cubelayer.Nome = StrEstr(4)
                                    cubelayer.spessore = Convert.ToInt32(StrEstr(5))
                                    ' A thickness of 0 is replaced by 1. Unlike Val,
                                    ' Convert.ToInt32 throws on empty or non-numeric text, and
                                    ' that throw reaches the outer Catch.
                                    If cubelayer.spessore = 0 Then
                                        cubelayer.spessore = 1
                                    End If
                                    cubelayer.tipo_linea = Convert.ToInt16(StrEstr(6))
                                    cubelayer.visibile = Convert.ToBoolean(StrEstr(7))
                                    cubelayer.NomiOFF = Convert.ToBoolean(StrEstr(8))
                                    cubelayer.SimbOFF = Convert.ToBoolean(StrEstr(9))
                                Else
                                    ' A layer row that arrives before the "dm" row is rejected
                                    ' with message (1) and ends the load.
                                    MessageBox.Show(MsgLoader.GetMsg(1850) & " (1)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    strFdS.Close()
                                    strFdS.Dispose()
                                    ApriFileLavoro = False
                                    Exit Function
                                End If

                            Case 3 'entcad
                                ' The "dm" row clears all drawing entities, so the file's entities
                                ' replace those already in the document.
                                If StrEstr(0) = "dm" Then
                                    EntDisegnoPiano.DeleteAll()
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    Stoper = 0
                                Else
                                    If ctrButtons = 1 Then
                                        Try
                                            ' Only rows tagged "ec" are accepted here; any other
                                            ' tag after "dm" ends the load with message (2).
                                            If StrEstr(0) = "ec" Then
                                                nAccCar = nAccCar + 1
                                                ' The entity type in field 1 chooses what
                                                ' AddNewEntityOfType creates; the remaining fields
                                                ' are then copied onto the new entity.
                                                Dim cubedisegno As Types.Disegno = EntDisegnoPiano.AddNewEntityOfType(Convert.ToInt16(StrEstr(1)))
                                                cubedisegno.Colore = Convert.ToInt16(StrEstr(2))
                                                cubedisegno.Flag = Convert.ToInt16(StrEstr(3))
                                                cubedisegno.Layer = Convert.ToInt16(StrEstr(4))
                                                cubedisegno.Num = Val(StrEstr(5))
                                                cubedisegno.NumBlocco = Val(StrEstr(6))
                                                cubedisegno.Spessore = Convert.ToInt16(StrEstr(7))
                                                cubedisegno.Stri = StrEstr(8)
                                                cubedisegno.StriNomi = StrEstr(9)
                                                cubedisegno.TipoLin = Convert.ToInt16(StrEstr(10))
                                                ' The vertex count in field 11 is an upper bound,
                                                ' not a count: ReDim to n gives n+1 vertices. For
                                                ' example, 3 means 4 vertices read from 12 following
                                                ' lines.
                                                nVertex = Val(StrEstr(11))
                                                ' Field 4 is overwritten here by the index found
                                                ' from the layer name in field 12, so the entity
                                                ' follows the layer name rather than the stored
                                                ' position. An unknown name falls back to layer 1.
                                                lay = LayerByName(StrEstr(12), False)
                                                If lay = -1 Then lay = 1
                                                cubedisegno.Layer = lay
                                                ReDim cubedisegno.Vertex(nVertex)
                                                ' Each vertex takes three lines, x, y and z, read
                                                ' directly from the stream. Val reads only a period
                                                ' as the decimal separator, so "12,5" on one of
                                                ' these lines becomes 12.
                                                For i = 0 To nVertex
                                                    Riga = strFdS.ReadLine
                                                    cubedisegno.Vertex(i).x = Val(Riga)
                                                    Riga = strFdS.ReadLine
                                                    cubedisegno.Vertex(i).y = Val(Riga)
                                                    Riga = strFdS.ReadLine
                                                    cubedisegno.Vertex(i).z = Val(Riga)
                                                Next
                                            Else
                                                MessageBox.Show(MsgLoader.GetMsg(1850) & " (2)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                strFdS.Close()
                                                strFdS.Dispose()
                                                ApriFileLavoro = False
                                                Exit Function
                                            End If
                                        Catch ex As Exception
                                            MessageBox.Show(MsgLoader.GetMsg(1850) & " (5)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            strFdS.Close()
                                            strFdS.Dispose()
                                            ApriFileLavoro = False
                                            Exit Function
                                        End Try
                                    Else
                                        ' Entity rows before the "dm" row are rejected with
                                        ' message (3).
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (3)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End If
                                End If

                            Case 4 'Rasters
                                ' The raster "dm" only sets the flag; rasters already in the
                                ' document are kept, and the file's rasters are added to them.
                                If StrEstr(0) = "dm" Then
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    Stoper = 0
                                Else
                                    If ctrButtons = 1 Then
                                        ' When the stored path does not exist, the file is looked
                                        ' for next to the work file. Example: a stored path ending
                                        ' in "\maps\plan.png" with a work file in "D:\job\" is
                                        ' retried as "D:\job\plan.png".
                                        If Not System.IO.File.Exists(StrEstr(1)) Then
                                            StrEstr(1) = FileLavoro.Substring(0, FileLavoro.LastIndexOf("\") + 1) & StrEstr(1).Substring(StrEstr(1).LastIndexOf("\") + 1)
                                        End If
                                        If Not System.IO.File.Exists(StrEstr(1)) Then
                                            ' If the image is still missing, the user is asked
                                            ' whether to look for it. Answering No, or cancelling
                                            ' the dialog, leaves the path unresolved, and the row
                                            ' is then skipped below without a message.
                                            If MessageBox.Show(MsgLoader.GetMsg(2439) & Chr(13) & Chr(10) & StrEstr(1) & Chr(13) & Chr(10) & MsgLoader.GetMsg(2440), MsgLoader.GetMsg(2441), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                                Dim FileDialog As New OpenFileDialog
                                                FileDialog.FileName = ""
                                                FileDialog.Filter = MsgLoader.GetMsg(1702) & "|*.bmp;*.gif;*.exif;*.jpg;*.png;*.tif;*.tiff|" &
                                                  MsgLoader.GetMsg(1404) & " (*.bmp)|*.bmp|" &
                                                  MsgLoader.GetMsg(1405) & " (*.gif)|*.gif|" &
                                                  MsgLoader.GetMsg(1406) & " (*.exif)|*.exif|" &
                                                  MsgLoader.GetMsg(1407) & " (*.jpg)|*.jpg|" &
                                                  MsgLoader.GetMsg(1408) & " (*.png)|*.png|" &
                                                  MsgLoader.GetMsg(1409) & " (*.tif)|*.tif"
                                                FileDialog.FilterIndex = 0
                                                If FileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                                    StrEstr(1) = FileDialog.FileName
                                                End If
                                                FileDialog.Dispose()
                                            End If
                                        End If
                                        ' Only a raster whose file exists is added and counted; an
                                        ' unresolved one is dropped without ending the load.
                                        If System.IO.File.Exists(StrEstr(1)) Then
                                            nAccCar = nAccCar + 1
                                            Dim Raster As CubeDoc.Types.RasterImage = EntRaster.AddNewEntRaster
                                            ' The working copy in ThpTempDir is named after the
                                            ' length of the full path followed by the file name.
                                            ' For example, a 24-character path ending in
                                            ' "plan.png" gives "24plan.png", so same-named images
                                            ' from paths of different lengths get different
                                            ' copies.
                                            appStr = IO.Path.Combine(ThpTempDir, StrEstr(1).Length.ToString.Trim & Path.GetFileName(StrEstr(1)))
                                            ' The copy overwrites any earlier file with the same
                                            ' name in the temp folder.
                                            System.IO.File.Copy(StrEstr(1), appStr, True)
                                            ' FileRaster keeps the source path, which may be the
                                            ' relocated one, while the bitmap below is built from
                                            ' the temp copy. Because a Bitmap built from a file
                                            ' keeps that file open, the open file is the copy and
                                            ' not the source.
                                            Raster.FileRaster = StrEstr(1)
                                            Raster.FattScalaX = Val(StrEstr(2))
                                            Raster.FattScalaY = Val(StrEstr(3))
                                            Raster.Layer = Convert.ToInt16(StrEstr(4))
                                            Raster.Origine.x = Val(StrEstr(5))
                                            Raster.Origine.y = Val(StrEstr(6))
                                            ' As with drawing entities, the layer stored in field
                                            ' 4 is replaced by the index found from the name in
                                            ' field 7, falling back to 1.
                                            lay = LayerByName(StrEstr(7), False)
                                            If lay = -1 Then lay = 1
                                            Raster.Layer = lay
                                            ' Fields 8 to 10 are optional and read only when the
                                            ' row is long enough. When the colour field is absent,
                                            ' the transparent colour defaults to white.
                                            If ctrLin >= 9 Then
                                                Raster.PaletteByLayer = Convert.ToBoolean(StrEstr(8))
                                            End If
                                            If ctrLin >= 10 Then
                                                Raster.TraspON = Convert.ToBoolean(StrEstr(9))
                                            End If
                                            If ctrLin >= 11 Then
                                                ' The colour is a packed ARGB integer. For example,
                                                ' -1 is 0xFFFFFFFF, which is opaque white.
                                                Raster.TraspColor = Color.FromArgb(Convert.ToInt32(StrEstr(10)))
                                            Else
                                                Raster.TraspColor = Color.White
                                            End If
                                            Try
                                                ' If the image cannot be decoded, the user sees the
                                                ' path and the error text, and loading goes on with
                                                ' the next row.
                                                Raster.Bmp = New System.Drawing.Bitmap(appStr, True)
                                            Catch ex As Exception
                                                MessageBox.Show(MsgLoader.GetMsg(2361) & Chr(13) & Chr(10) & StrEstr(1) & Chr(13) & Chr(10) & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                ' The counter is stepped back so that it counts only
                                                ' rasters whose image actually loaded.
                                                nAccCar = nAccCar - 1
                                            End Try
                                        End If
                                    Else
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (4)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End If
                                End If

                            Case 5 'PuntiTopo
                                If StrEstr(0) = "dm" Then
                                    ' The "dm" row clears all topographic points before the file's
                                    ' points are added.
                                    PuntiTopo.DeleteAll()
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    Stoper = 0
                                Else
                                    ' Point rows that come before "dm" match no branch inside the
                                    ' Try and are skipped quietly, unlike the layer and entity
                                    ' sections.
                                    Try
                                        If ctrButtons = 1 Then
                                            nAccCar = nAccCar + 1
                                            Dim puntoTopo As CubeDoc.CubePuntoTopo = PuntiTopo.AddNewPoint
                                            puntoTopo.Nome = StrEstr(1)
                                            puntoTopo.Tipo = Convert.ToInt16(StrEstr(2))
                                            ' The position is rebuilt one axis at a time. Each
                                            ' statement creates a new co3d from the current Pos
                                            ' and replaces one coordinate with the value from the
                                            ' file.
                                            puntoTopo.Pos = New CubeDoc.Types.co3d(Val(StrEstr(3)), puntoTopo.Pos.y, puntoTopo.Pos.z)
                                            puntoTopo.Pos = New CubeDoc.Types.co3d(puntoTopo.Pos.x, Val(StrEstr(4)), puntoTopo.Pos.z)
                                            puntoTopo.Pos = New CubeDoc.Types.co3d(puntoTopo.Pos.x, puntoTopo.Pos.y, Val(StrEstr(5)))
                                            ' The layer index comes from the name in field 25 and
                                            ' falls back to 1. That index is then used for the
                                            ' visibility test that decides whether the point
                                            ' widens the extents.
                                            lay = LayerByName(StrEstr(25), False)
                                            If lay = -1 Then lay = 1
                                            puntoTopo.Layer = lay
                                            ' Only points on visible layers extend the
                                            ' MinX/MaxX/MinY/MaxY extents used for the view.
                                            If Layers.LayerByIndex(puntoTopo.Layer).visibile Then
                                                ' The first qualifying point sets the minimum and
                                                ' the maximum to its own position; later points only
                                                ' widen them. Example: points at (10,5) and (3,8)
                                                ' give MinX 3, MaxX 10, MinY 5, MaxY 8. This
                                                ' function never resets FattoMinMax, so if it is
                                                ' already True the extents grow from the values they
                                                ' held before the call.
                                                If Not FattoMinMax Then
                                                    MinX = puntoTopo.Pos.x
                                                    MinY = puntoTopo.Pos.y
                                                    MaxX = puntoTopo.Pos.x
                                                    MaxY = puntoTopo.Pos.y
                                                    FattoMinMax = True
                                                Else
                                                    If puntoTopo.Pos.x < MinX Then
                                                        MinX = puntoTopo.Pos.x
                                                    End If
                                                    If puntoTopo.Pos.y < MinY Then
                                                        MinY = puntoTopo.Pos.y
                                                    End If
                                                    If puntoTopo.Pos.x > MaxX Then
                                                        MaxX = puntoTopo.Pos.x
                                                    End If
                                                    If puntoTopo.Pos.y > MaxY Then
                                                        MaxY = puntoTopo.Pos.y
                                                    End If
                                                End If
                                            End If
                                            puntoTopo.OffsetX = Val(StrEstr(6))
                                            puntoTopo.OffsetY = Val(StrEstr(7))
                                            puntoTopo.Simbolo = Convert.ToInt16(StrEstr(8))
                                            puntoTopo.DimSimb = Val(StrEstr(9))
                                            puntoTopo.RotSimb = Val(StrEstr(10))
                                            puntoTopo.HFont = Val(StrEstr(11))
                                            puntoTopo.sqmX = Val(StrEstr(12))
                                            puntoTopo.sqmY = Val(StrEstr(13))
                                            puntoTopo.sqmZ = Val(StrEstr(14))
                                            puntoTopo.ColoreTxt = Convert.ToInt16(StrEstr(15))
                                            puntoTopo.ColoreSimb = Convert.ToInt16(StrEstr(16))
                                            puntoTopo.Layer = Convert.ToInt16(StrEstr(17))
                                            puntoTopo.idLibretto = Convert.ToInt16(StrEstr(18))
                                            puntoTopo.idStaz = Convert.ToInt16(StrEstr(19))
                                            puntoTopo.idPoint = Convert.ToInt16(StrEstr(20))
                                            puntoTopo.Descrizione = StrEstr(21)
                                            puntoTopo.Code = StrEstr(22)
                                            puntoTopo.Risorsa = StrEstr(23)
                                            puntoTopo.NomeFont = StrEstr(24)
                                            ' The line after every point row holds its label. Line
                                            ' breaks are stored as Chr(1) because a row cannot
                                            ' span lines, so "A" & Chr(1) & "B" becomes a two-line
                                            ' label.
                                            Riga = strFdS.ReadLine
                                            Riga = Riga.Replace(Chr(1), Chr(13) & Chr(10))
                                            puntoTopo.Etichetta = Riga
                                            ' Symbol codes above 100 carry their own shape. The
                                            ' next line gives an upper bound n, followed by n+1
                                            ' pairs of X and Y lines; for example, 2 means 7 more
                                            ' lines. An empty count line makes Convert.ToInt32
                                            ' throw, which ends the load with message (6).
                                            If puntoTopo.Simbolo > 100 Then
                                                Riga = strFdS.ReadLine
                                                nVertex = Convert.ToInt32(Riga)
                                                ReDim puntoTopo.VertSimb(nVertex)

                                                For i = 0 To nVertex
                                                    Riga = strFdS.ReadLine
                                                    puntoTopo.VertSimb(i).X = Val(Riga)
                                                    Riga = strFdS.ReadLine
                                                    puntoTopo.VertSimb(i).Y = Val(Riga)
                                                Next

                                            End If
                                            ' VerificaFileRisorsa receives the fully built point
                                            ' and the work file path after every field has been
                                            ' set.
                                            VerificaFileRisorsa(puntoTopo, FileLavoro)
                                        End If
                                    Catch exc As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (6)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                End If
                            Case 6 'Contorni
                                ' The contour "dm" only sets the flag; existing contours are kept,
                                ' and the file's contours are added.
                                If StrEstr(0) = "dm" Then
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    Stoper = 0
                                Else
                                    If ctrButtons = 1 Then
                                        Try
                                            ' Only rows tagged "co" are contours. Any other tag
                                            ' after "dm" ends the load with message (7).
                                            If StrEstr(0) = "co" Then
                                                nAccCar = nAccCar + 1
                                                Dim contorno As CubeDoc.Contorno = Contorni.AddNewContorno

                                                contorno.Nome = StrEstr(1)
                                                contorno.Tipo = Convert.ToInt16(StrEstr(2))
                                                contorno.Ditta = Convert.ToInt16(StrEstr(3))
                                                contorno.layer = Convert.ToInt16(StrEstr(4))
                                                ' NumV is stored from field 5, while the vertex
                                                ' arrays are sized from field 12. The two are read
                                                ' independently and are not checked against each
                                                ' other.
                                                contorno.NumV = Convert.ToInt16(StrEstr(5))
                                                contorno.RA = Val(StrEstr(6))
                                                contorno.RD = Val(StrEstr(7))
                                                contorno.Qualita = StrEstr(8)
                                                contorno.Classe = Convert.ToInt16(StrEstr(9))
                                                contorno.SupCens = Val(StrEstr(10))
                                                contorno.idLibretto = Convert.ToInt16(StrEstr(11))
                                                nVertex = Val(StrEstr(12))
                                                contorno.StriPunti = StrEstr(13)
                                                ' The parent name in field 15 is read only when the
                                                ' row has at least 16 fields.
                                                If ctrLin >= 16 Then
                                                    contorno.Madre = StrEstr(15)
                                                End If
                                                ' Fields 16 to 23 are read in their own Try with an
                                                ' empty Catch, so a shorter row keeps whatever was
                                                ' assigned before the first missing index. Example:
                                                ' a 20-field row sets the fields up to Proprietario
                                                ' and leaves Località and the notes at their
                                                ' defaults.
                                                Try
                                                    ' Commas are turned into periods first because Val
                                                    ' reads only a period as the decimal separator.
                                                    ' Without this, "12,5" would become 12.
                                                    contorno.SupCensEsposta = Val(StrEstr(16).Replace(",", "."))
                                                    contorno.Perimetro = Val(StrEstr(17).Replace(",", "."))
                                                    contorno.PerimetroInclinato = Val(StrEstr(18).Replace(",", "."))
                                                    contorno.Proprietario = StrEstr(19).Trim
                                                    contorno.Località = StrEstr(20).Trim
                                                    contorno.Nota1 = StrEstr(21).Trim
                                                    contorno.Nota2 = StrEstr(22).Trim
                                                    contorno.AreeInterne = StrEstr(23).Trim
                                                Catch ex As Exception

                                                End Try
                                                ' The layer index comes from the name in field 14,
                                                ' replacing the value from field 4, with layer 1 as
                                                ' the fallback.
                                                lay = LayerByName(StrEstr(14), False)
                                                If lay = -1 Then lay = 1
                                                contorno.layer = lay
                                                ' A contour with upper bound n is followed by
                                                ' 3×(n+1) coordinate lines and then n+1 lines for
                                                ' ColTl. For example, n = 3 means 12 coordinate
                                                ' lines followed by 4 ColTl lines.
                                                ReDim contorno.vertex(nVertex)
                                                For i = 0 To nVertex
                                                    Riga = strFdS.ReadLine
                                                    contorno.vertex(i).x = Val(Riga.Replace(",", "."))
                                                    Riga = strFdS.ReadLine
                                                    contorno.vertex(i).y = Val(Riga.Replace(",", "."))
                                                    Riga = strFdS.ReadLine
                                                    contorno.vertex(i).z = Val(Riga.Replace(",", "."))
                                                Next
                                                ' ColTl holds one Int16 per vertex. A non-integer
                                                ' line throws, and the load ends with message (8).
                                                ReDim contorno.ColTl(nVertex)
                                                For i = 0 To nVertex
                                                    Riga = strFdS.ReadLine
                                                    contorno.ColTl(i) = Convert.ToInt16(Riga)
                                                Next
                                            Else
                                                MessageBox.Show(MsgLoader.GetMsg(1850) & " (7)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                strFdS.Close()
                                                strFdS.Dispose()
                                                ApriFileLavoro = False
                                                Exit Function
                                            End If
                                        Catch ex As Exception
                                            MessageBox.Show(MsgLoader.GetMsg(1850) & " (8)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            strFdS.Close()
                                            strFdS.Dispose()
                                            ApriFileLavoro = False
                                            Exit Function
                                        End Try
                                    Else
                                        ' Contour rows before "dm" are rejected with message (9).
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (9)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End If
                                End If

                            Case 7 'TotLibretto
                                If StrEstr(0) = "dm" Then
                                    ' ReDim without Preserve drops every libretto already loaded
                                    ' and sizes the array to indexes 0 to n. nLibAdd restarts at
                                    ' 0, so the first "li" row fills index 1.
                                    ReDim LibrettiMisure(Val(StrEstr(1)))
                                    nLibAdd = 0

                                End If
                            Case 8 'Libretto
                                ' Each "li" row opens the next libretto. If there are more "li"
                                ' rows than the count declared in [totlibretti], the index runs
                                ' past the array, the outer Catch ends the load with message (16).
                                If StrEstr(0) = "li" Then
                                    nLibAdd = nLibAdd + 1
                                    LibrettiMisure(nLibAdd).Titolo = StrEstr(1)
                                    LibrettiMisure(nLibAdd).idLibretto = Val(StrEstr(2))
                                    LibrettiMisure(nLibAdd).Elaborato = Convert.ToBoolean(StrEstr(3))
                                    LibrettiMisure(nLibAdd).TipoTrasfGPS = Convert.ToInt16(StrEstr(4))
                                    LibrettiMisure(nLibAdd).FusoUTM = Convert.ToInt16(StrEstr(5))
                                    LibrettiMisure(nLibAdd).Param1 = Val(StrEstr(6))
                                    LibrettiMisure(nLibAdd).Param2 = Val(StrEstr(7))
                                    LibrettiMisure(nLibAdd).Param3 = Val(StrEstr(8))
                                    LibrettiMisure(nLibAdd).Param4 = Val(StrEstr(9))
                                    LibrettiMisure(nLibAdd).Param5 = Val(StrEstr(10))
                                    LibrettiMisure(nLibAdd).Param6 = Val(StrEstr(11))
                                    LibrettiMisure(nLibAdd).Param7 = Val(StrEstr(12))
                                    LibrettiMisure(nLibAdd).TipoAltiGPS = Convert.ToInt16(StrEstr(13))
                                    LibrettiMisure(nLibAdd).OndulMedia = Val(StrEstr(14))
                                    LibrettiMisure(nLibAdd).FattScala = Val(StrEstr(15))
                                    LibrettiMisure(nLibAdd).Rotazione = Val(StrEstr(16))
                                    ' The three translation values have commas turned into periods
                                    ' before Val, so decimals written with a comma are kept.
                                    LibrettiMisure(nLibAdd).Traslazione.x = Val(StrEstr(17).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).Traslazione.y = Val(StrEstr(18).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).Traslazione.z = Val(StrEstr(19).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).FileGrid = StrEstr(20)
                                    ' Fields 21 to 23 are optional and depend on the row length.
                                    ' DirImmagini is set to an empty string when its field is
                                    ' absent.
                                    If ctrLin >= 22 Then
                                        LibrettiMisure(nLibAdd).RifGPS = Convert.ToInt16(StrEstr(21))
                                    End If
                                    If ctrLin >= 23 Then LibrettiMisure(nLibAdd).idLibPregeo = Convert.ToInt32(StrEstr(22))
                                    If ctrLin >= 24 Then
                                        LibrettiMisure(nLibAdd).DirImmagini = StrEstr(23)
                                    Else
                                        LibrettiMisure(nLibAdd).DirImmagini = ""
                                    End If
                                End If
                                ' For files at version 1002 or later, the line after the row holds
                                ' the libretto's annotations. For earlier versions, the annotation
                                ' is the text of message 2220.
                                If VersioneAttuale >= 1002 Then
                                    Riga = strFdS.ReadLine
                                    LibrettiMisure(nLibAdd).Annotazioni = Riga
                                    ' Val itself never throws, so this Catch only matters when the
                                    ' row has fewer than 16 fields. ComeRappresento is zeroed
                                    ' first, so a short row leaves it at 0.
                                    Try
                                        ComeRappresento = 0
                                        ComeRappresento = Val(StrEstr(15))
                                    Catch ex As Exception

                                    End Try
                                    ' A value of 0 selects grads and 1 selects degrees, minutes
                                    ' and seconds; any other value leaves RappresentazioneAngolare
                                    ' as it was. The result is saved to the settings for every row
                                    ' handled here.
                                    Select Case ComeRappresento
                                        Case 0
                                            RappresentazioneAngolare = "Grads (g)"
                                        Case 1
                                            RappresentazioneAngolare = "GG° MM' SS.SSSS"""
                                    End Select
                                    My.Settings.RappresentazioneAngolare = RappresentazioneAngolare
                                    My.Settings.Save()
                                Else
                                    LibrettiMisure(nLibAdd).Annotazioni = MsgLoader.GetMsg(2220)
                                End If
                            Case 9 'LibrettoTps
                                If StrEstr(0) = "dm" Then
                                    ' This sizes the station list of the current libretto and
                                    ' restarts the station counter, so the first [misuretps] block
                                    ' fills station 1.
                                    ReDim LibrettiMisure(nLibAdd).LibStaz(Val(StrEstr(1)))
                                    nLibTPSAdd = 0

                                End If
                            Case 10 'MisureTPS
                                If StrEstr(0) = "dm" Then
                                    ' Each "dm" row opens the next station and sizes nine parallel
                                    ' arrays to the same bound, so index k in every array refers
                                    ' to the same measured point. Since the section header reset
                                    ' nAccCar, measures of each station start at index 1.
                                    nLibTPSAdd = nLibTPSAdd + 1
                                    ReDim LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).NomePtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).AzimPtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).ZenPtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).DistPtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).HPrPtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).DescrPtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).CodePtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).EsclusoXY(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).EsclusoZ(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "ds" Then
                                    LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).NomeStaz = StrEstr(1)
                                    LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).HStaz = Val(StrEstr(2))
                                    LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).DescrStaz = StrEstr(3)
                                ElseIf StrEstr(0) = "mi" Then
                                    Try
                                        If ctrButtons = 1 Then
                                            nAccCar = nAccCar + 1
                                            LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).NomePtoRil(nAccCar) = StrEstr(1)
                                            LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).AzimPtoRil(nAccCar) = Val(StrEstr(2))
                                            LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).ZenPtoRil(nAccCar) = Val(StrEstr(3))
                                            LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).DistPtoRil(nAccCar) = Val(StrEstr(4))
                                            LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).HPrPtoRil(nAccCar) = Val(StrEstr(5))
                                            LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).DescrPtoRil(nAccCar) = StrEstr(6)
                                            LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).CodePtoRil(nAccCar) = StrEstr(7)
                                            LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).EsclusoXY(nAccCar) = Convert.ToBoolean(StrEstr(8))
                                            LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).EsclusoZ(nAccCar) = Convert.ToBoolean(StrEstr(9))
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (10)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                End If
                                ' On "eob", the nine arrays are trimmed to the number of measures
                                ' actually read while keeping their values. For example, "dm" 10
                                ' followed by 7 "mi" rows leaves indexes 0 to 7.
                                If StrEstr(0) = "eob" Then
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).NomePtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).AzimPtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).ZenPtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).DistPtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).HPrPtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).DescrPtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).CodePtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).EsclusoXY(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd).EsclusoZ(nAccCar)
                                    Stoper = 0
                                End If
                            Case 11 'FineTps
                                ' The end of the TPS block trims the station list to the stations
                                ' actually opened.
                                If StrEstr(0) = "eob" Then
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibStaz(nLibTPSAdd)
                                    Stoper = 0
                                End If
                            Case 12 'LibrettoSelvabex
                                If StrEstr(0) = "dm" Then
                                    ' This sizes the list of stations for the survey block of the
                                    ' current libretto and restarts its counter, following the
                                    ' same pattern as the TPS block.
                                    ReDim LibrettiMisure(nLibAdd).LibSelvabex(Val(StrEstr(1)))
                                    nLibSelvabexAdd = 0

                                End If
                            Case 13 'misure selvabex
                                If StrEstr(0) = "dm" Then
                                    ' Each "dm" row opens the next entry and sizes six parallel
                                    ' arrays to the same bound, which the "mi" rows then fill from
                                    ' index 1.
                                    nLibSelvabexAdd = nLibSelvabexAdd + 1
                                    ReDim LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).NomePtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).Distanza(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).Squadro(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).DescrPtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).CodePtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).Escluso(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "da" Then
                                    LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).PtoStart = StrEstr(1)
                                    LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).PtoEnd = StrEstr(2)
                                    LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).AngCorr = Val(StrEstr(3))
                                    LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).DescrSelvabex = StrEstr(4)
                                    LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).Strumentale = Convert.ToBoolean(StrEstr(5))
                                ElseIf StrEstr(0) = "mi" Then
                                    Try
                                        If ctrButtons = 1 Then
                                            nAccCar = nAccCar + 1
                                            LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).NomePtoRil(nAccCar) = StrEstr(1)
                                            LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).Distanza(nAccCar) = Val(StrEstr(2))
                                            LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).Squadro(nAccCar) = Val(StrEstr(3))
                                            LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).DescrPtoRil(nAccCar) = StrEstr(4)
                                            LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).CodePtoRil(nAccCar) = StrEstr(5)
                                            LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).Escluso(nAccCar) = Convert.ToBoolean(StrEstr(6))
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (11)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                End If
                                ' On "eob", the six arrays are trimmed to the measures read,
                                ' keeping their contents.
                                If StrEstr(0) = "eob" Then
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).NomePtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).Distanza(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).Squadro(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).DescrPtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).CodePtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd).Escluso(nAccCar)
                                    Stoper = 0
                                End If
                            Case 14 'FineSelvabex
                                If StrEstr(0) = "eob" Then
                                    ' The end of the block trims the list of entries to the number
                                    ' opened.
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibSelvabex(nLibSelvabexAdd)
                                    Stoper = 0
                                End If
                            Case 15 'LibrettoXyz
                                If StrEstr(0) = "dm" Then
                                    ' The XYZ list is a single array of records per libretto, with
                                    ' no station level. "dm" sizes it and "mi" rows fill it from
                                    ' index 1.
                                    ReDim LibrettiMisure(nLibAdd).LibXYZ(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "mi" Then
                                    Try
                                        If ctrButtons = 1 Then
                                            nAccCar = nAccCar + 1
                                            LibrettiMisure(nLibAdd).LibXYZ(nAccCar).NomePtoRil = StrEstr(1)
                                            ' Coordinates have commas turned into periods before
                                            ' Val, so "12,5" is read as 12.5.
                                            LibrettiMisure(nLibAdd).LibXYZ(nAccCar).PosPtoRil.x = Val(StrEstr(2).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).LibXYZ(nAccCar).PosPtoRil.y = Val(StrEstr(3).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).LibXYZ(nAccCar).PosPtoRil.z = Val(StrEstr(4).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).LibXYZ(nAccCar).DescrPtoRil = StrEstr(5)
                                            LibrettiMisure(nLibAdd).LibXYZ(nAccCar).CodePtoRil = StrEstr(6)
                                            LibrettiMisure(nLibAdd).LibXYZ(nAccCar).EsclusoXY = Convert.ToBoolean(StrEstr(7))
                                            LibrettiMisure(nLibAdd).LibXYZ(nAccCar).EsclusoZ = Convert.ToBoolean(StrEstr(8))
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (12)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                End If
                                If StrEstr(0) = "eob" Then
                                    ' "eob" trims the list to the rows actually read.
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibXYZ(nAccCar)
                                    Stoper = 0
                                End If
                            Case 16 'LibrettoLivell
                                If StrEstr(0) = "dm" Then
                                    ' Levelling records follow the same pattern: "dm" sizes the
                                    ' array, "mi" rows fill from index 1, and "eob" trims.
                                    ReDim LibrettiMisure(nLibAdd).LibLivell(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "mi" Then
                                    Try
                                        If ctrButtons = 1 Then
                                            nAccCar = nAccCar + 1
                                            LibrettiMisure(nLibAdd).LibLivell(nAccCar).NomePtoStaz = StrEstr(1)
                                            LibrettiMisure(nLibAdd).LibLivell(nAccCar).HLivello = Val(StrEstr(2))
                                            LibrettiMisure(nLibAdd).LibLivell(nAccCar).NomePtoOss = StrEstr(3)
                                            LibrettiMisure(nLibAdd).LibLivell(nAccCar).Lettura = Val(StrEstr(4))
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (13)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                End If
                                If StrEstr(0) = "eob" Then
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibLivell(nAccCar)
                                    Stoper = 0
                                End If
                            Case 17 'LibrettoGps
                                If StrEstr(0) = "dm" Then
                                    ' These three "dm" handlers only size a list of the current
                                    ' libretto and restart its counter. The matching measures
                                    ' sections then fill one entry per "dm" row of their own.
                                    ReDim LibrettiMisure(nLibAdd).LibGPS(Val(StrEstr(1)))
                                    nLibGPSAdd = 0
                                End If
                            Case 31 'puntiGps
                                If StrEstr(0) = "dm" Then
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(Val(StrEstr(1)))
                                    ultimoIndPuntoGPS = 0
                                End If
                            Case 37 'Punti del FieldBook
                                If StrEstr(0) = "dm" Then
                                    ReDim LibrettiMisure(nLibAdd).FieldBook(Val(StrEstr(1)))
                                    ultimoIndPuntoFB = 0
                                End If
                            Case 18 'LibrettoMisureGps
                                If StrEstr(0) = "dm" Then
                                    ' Each "dm" row opens the next GPS station and sizes eight
                                    ' parallel arrays to the same bound. For an integer count, the
                                    ' comma replacement used on two of them gives the same size.
                                    nLibGPSAdd = nLibGPSAdd + 1
                                    ReDim LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).NomePtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).HAntenna(Val(StrEstr(1).Replace(",", ".")))
                                    ReDim LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).BaselinePtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).PGdop(Val(StrEstr(1).Replace(",", ".")))
                                    ReDim LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).Matrice(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).DescrPtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).CodePtoRil(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).Escluso(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "ds" Then
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).NomeStaz = StrEstr(1)
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).HBase = Val(StrEstr(2))
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).Geocentriche.x = Val(StrEstr(3).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).Geocentriche.y = Val(StrEstr(4).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).Geocentriche.z = Val(StrEstr(5).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).DataInizio = StrEstr(6)
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).OraInizio = StrEstr(7)
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).DataFine = StrEstr(8)
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).OraFine = StrEstr(9)
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).DescrStaz = StrEstr(10)
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).Base_RTK = Convert.ToBoolean(StrEstr(11))
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).Gdop_Pdop = Convert.ToBoolean(StrEstr(12))
                                    LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).Mono_Doppia = Convert.ToBoolean(StrEstr(13))
                                ElseIf StrEstr(0) = "mi" Then
                                    Try
                                        If ctrButtons = 1 Then
                                            ' Each "mi" row fills index nAccCar of the eight
                                            ' arrays. Baselines and PGdop have commas turned into
                                            ' periods before Val.
                                            nAccCar = nAccCar + 1
                                            LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).NomePtoRil(nAccCar) = StrEstr(1)
                                            LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).HAntenna(nAccCar) = Val(StrEstr(2).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).BaselinePtoRil(nAccCar).x = Val(StrEstr(3).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).BaselinePtoRil(nAccCar).y = Val(StrEstr(4).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).BaselinePtoRil(nAccCar).z = Val(StrEstr(5).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).PGdop(nAccCar) = Val(StrEstr(6).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).DescrPtoRil(nAccCar) = StrEstr(7)
                                            LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).CodePtoRil(nAccCar) = StrEstr(8)
                                            LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).Matrice(nAccCar) = StrEstr(9)
                                            LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).Escluso(nAccCar) = Convert.ToBoolean(StrEstr(10))
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (14)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                End If
                                ' On "eob", the eight arrays are trimmed to the measures read.
                                If StrEstr(0) = "eob" Then
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).NomePtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).HAntenna(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).BaselinePtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).PGdop(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).DescrPtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).CodePtoRil(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).Matrice(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd).Escluso(nAccCar)
                                    Stoper = 0
                                End If
                            Case 32 'Misure punti gps
                                If StrEstr(0) = "dm" Then
                                    ' Each "dm" row opens the next PuntiGPS entry and sizes all 36
                                    ' of its parallel arrays to the same bound, so index k in each
                                    ' array describes the same point.
                                    ultimoIndPuntoGPS = ultimoIndPuntoGPS + 1
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsNomiP(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsPointType(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCodeP(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoordg(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoord(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsPdop(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsHdop(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsVdop(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsTdop(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsGdop(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).GpsErr(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsStatus(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsHantenna(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsMat(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsEpoche(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsLocalTime(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsSat(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsHantennaMode(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsStartWeek(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsStartSeconds(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsEndWeek(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsEndSeconds(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoord_s(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsColoreSimb(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsColoreTxt(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsDimSimb(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsRotSimb(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsHFont(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsNomeFont(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsOffset(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsSimbolo(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsLayer(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsIdLib(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsAttivo(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).GpsValido(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsScheda(Val(StrEstr(1)))
                                    ReDim LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsPhoto(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "ds" Then
                                    ' The "ds" row carries the data shared by the whole entry:
                                    ' antenna, base coordinates, correction and instrument
                                    ' information, and the start and end date and time.
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsAntennaModel = StrEstr(1)
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCenterPhaseZ = Val(StrEstr(2).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsAntennaD = Val(StrEstr(3).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsBase = StrEstr(4)
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsBCoord.x = Val(StrEstr(5).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsBCoord.y = Val(StrEstr(6).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsBCoord.z = Val(StrEstr(7).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsBCoord_s.x = Val(StrEstr(8).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsBCoord_s.y = Val(StrEstr(9).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsBCoord_s.z = Val(StrEstr(10).Replace(",", "."))
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCorrType = StrEstr(11)
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsStrumento = StrEstr(12)
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsSNStrumento = StrEstr(13)
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsModem = StrEstr(14)
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsRTCM = StrEstr(15)
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsMountPoint = StrEstr(16)
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsDataInizio = StrEstr(17)
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsOraInizio = StrEstr(18)
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsDataFine = StrEstr(19)
                                    LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsOraFine = StrEstr(20)
                                ElseIf StrEstr(0) = "mi" Then
                                    Try
                                        If ctrButtons = 1 Then
                                            ' Each "mi" row has 46 positional fields. Decimal
                                            ' values have commas turned into periods, while
                                            ' counts, colours and flags go through plain Val.
                                            nAccCar = nAccCar + 1
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsNomiP(nAccCar) = StrEstr(1)
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsPointType(nAccCar) = Val(StrEstr(2))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCodeP(nAccCar) = StrEstr(3)
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoordg(nAccCar).Lat = Val(StrEstr(4).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoordg(nAccCar).Lon = Val(StrEstr(5).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoordg(nAccCar).Alt = Val(StrEstr(6).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoord(nAccCar).x = Val(StrEstr(7).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoord(nAccCar).y = Val(StrEstr(8).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoord(nAccCar).z = Val(StrEstr(9).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsPdop(nAccCar) = Val(StrEstr(10).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsHdop(nAccCar) = Val(StrEstr(11).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsVdop(nAccCar) = Val(StrEstr(12).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsTdop(nAccCar) = Val(StrEstr(13).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsGdop(nAccCar) = Val(StrEstr(14).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).GpsErr(nAccCar).x = Val(StrEstr(15).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).GpsErr(nAccCar).y = Val(StrEstr(16).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).GpsErr(nAccCar).z = Val(StrEstr(17).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsStatus(nAccCar) = StrEstr(18)
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsHantenna(nAccCar) = Val(StrEstr(19).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsMat(nAccCar) = StrEstr(20)
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsEpoche(nAccCar) = Val(StrEstr(21))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsLocalTime(nAccCar) = StrEstr(22)
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsSat(nAccCar) = Val(StrEstr(23))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsHantennaMode(nAccCar) = StrEstr(24)
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsStartWeek(nAccCar) = Val(StrEstr(25))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsStartSeconds(nAccCar) = Val(StrEstr(26))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsEndWeek(nAccCar) = Val(StrEstr(27))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsEndSeconds(nAccCar) = Val(StrEstr(28))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoord_s(nAccCar).y = Val(StrEstr(29).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoord_s(nAccCar).x = Val(StrEstr(30).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoord_s(nAccCar).z = Val(StrEstr(31).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsColoreSimb(nAccCar) = Val(StrEstr(32))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsColoreTxt(nAccCar) = Val(StrEstr(33))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsDimSimb(nAccCar) = Val(StrEstr(34).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsRotSimb(nAccCar) = Val(StrEstr(35).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsHFont(nAccCar) = Val(StrEstr(36).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsNomeFont(nAccCar) = StrEstr(37)
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsOffset(nAccCar).x = Val(StrEstr(38).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsOffset(nAccCar).y = Val(StrEstr(39).Replace(",", "."))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsSimbolo(nAccCar) = Val(StrEstr(40))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsLayer(nAccCar) = Val(StrEstr(41))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsIdLib(nAccCar) = Val(StrEstr(42))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsAttivo(nAccCar) = Val(StrEstr(43))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).GpsValido(nAccCar) = Val(StrEstr(44))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsScheda(nAccCar) = Val(StrEstr(45))
                                            LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsPhoto(nAccCar) = Val(StrEstr(46))

                                        End If
                                    Catch ex As Exception
                                        ' Any exception in a GPS point row ends the load with this
                                        ' message.
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (14)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                End If
                                If StrEstr(0) = "eob" Then
                                    ' On "eob", all 36 arrays are trimmed to the points read,
                                    ' keeping their values.
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsNomiP(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsPointType(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCodeP(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoordg(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoord(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsPdop(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsHdop(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsVdop(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsTdop(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsGdop(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).GpsErr(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsStatus(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsHantenna(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsMat(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsEpoche(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsLocalTime(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsSat(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsHantennaMode(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsStartWeek(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsStartSeconds(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsEndWeek(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsEndSeconds(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsCoord_s(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsColoreSimb(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsColoreTxt(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsDimSimb(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsRotSimb(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsHFont(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsNomeFont(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsOffset(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsSimbolo(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsLayer(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsIdLib(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsAttivo(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).GpsValido(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsScheda(nAccCar)
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS).gpsPhoto(nAccCar)
                                    Stoper = 0
                                End If
                            Case 38 'Punti del Fieldbook
                                If StrEstr(0) = "dm" Then
                                    ' Each "dm" row opens the next FieldBook entry.
                                    ' RidimensionaPuntoLib receives the libretto index, the entry
                                    ' index and the declared bound, and prepares the arrays of
                                    ' that entry before its "mi" rows fill them.
                                    ultimoIndPuntoFB = ultimoIndPuntoFB + 1
                                    RidimensionaPuntoLib(nLibAdd, ultimoIndPuntoFB, Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "ds" Then

                                    ' The "ds" row carries the station data of the entry. Heights,
                                    ' coordinates and symbol sizes have commas turned into periods
                                    ' before Val.
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).NomeStazione = StrEstr(1)
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).HsStazione = Val(Replace(StrEstr(2), ",", "."))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).InfoStazione = StrEstr(3)
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).CodiceStazione = StrEstr(4)
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).TipoStazione = StrEstr(5)
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).CoordinateStazione.x = Val(Replace(StrEstr(6), ",", "."))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).CoordinateStazione.y = Val(Replace(StrEstr(7), ",", "."))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).CoordinateStazione.z = Val(Replace(StrEstr(8), ",", "."))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).GeograficheStazione.Lat = Val(Replace(StrEstr(9), ",", "."))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).GeograficheStazione.Lon = Val(Replace(StrEstr(10), ",", "."))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).GeograficheStazione.Alt = Val(Replace(StrEstr(11), ",", "."))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).AttivoStazione = Val(StrEstr(12))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).LayerStazione = Val(StrEstr(13))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).ColoreSimbStazione = Val(StrEstr(14))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).ColoreTxtStazione = Val(StrEstr(15))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).DimSimbStazione = Val(Replace(StrEstr(16), ",", "."))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).RotSimbStazione = Val(Replace(StrEstr(17), ",", "."))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).HFontStazione = Val(Replace(StrEstr(18), ",", "."))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).NomeFontStazione = StrEstr(19)
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).OffsetStazione.x = Val(Replace(StrEstr(20), ",", "."))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).OffsetStazione.y = Val(Replace(StrEstr(21), ",", "."))
                                    LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).SimboloStazione = Val(StrEstr(22))
                                ElseIf StrEstr(0) = "mi" Then
                                    Try
                                        If ctrButtons = 1 Then
                                            ' Each "mi" row has 48 positional fields. Readings,
                                            ' distances and coordinates have commas turned into
                                            ' periods, integer codes use plain Val, and the
                                            ' measurement time stays the raw string.
                                            nAccCar = nAccCar + 1
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).NomePunto(nAccCar) = StrEstr(1)
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).HpPunto(nAccCar) = Val(Replace(StrEstr(2), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).InfoPunto(nAccCar) = StrEstr(3)
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).CodicePunto(nAccCar) = StrEstr(4)
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).LOdiritta(nAccCar) = Val(Replace(StrEstr(5), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).LOrovescia(nAccCar) = Val(Replace(StrEstr(6), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).LOmedia(nAccCar) = Val(Replace(StrEstr(7), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).LOcorretta(nAccCar) = Val(Replace(StrEstr(8), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).LOcalcolo(nAccCar) = Val(Replace(StrEstr(9), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).LVdiritta(nAccCar) = Val(Replace(StrEstr(10), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).LVrovescia(nAccCar) = Val(Replace(StrEstr(11), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).LVmedia(nAccCar) = Val(Replace(StrEstr(12), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).LVcorretta(nAccCar) = Val(Replace(StrEstr(13), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).LVcalcolo(nAccCar) = Val(Replace(StrEstr(14), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).DTdiritta(nAccCar) = Val(Replace(StrEstr(15), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).DTrovescia(nAccCar) = Val(Replace(StrEstr(16), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).DTmedia(nAccCar) = Val(Replace(StrEstr(17), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).DTcorretta(nAccCar) = Val(Replace(StrEstr(18), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).DTcalcolo(nAccCar) = Val(Replace(StrEstr(19), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).DTorizzontale(nAccCar) = Val(Replace(StrEstr(20), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).Dislivello(nAccCar) = Val(Replace(StrEstr(21), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).Temperatura(nAccCar) = Val(Replace(StrEstr(22), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).Pressione(nAccCar) = Val(Replace(StrEstr(23), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).ECCtrasversale(nAccCar) = Val(Replace(StrEstr(24), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).ECCorizzontale(nAccCar) = Val(Replace(StrEstr(25), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).CostantePrisma(nAccCar) = Val(Replace(StrEstr(26), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).TipoPunto(nAccCar) = Val(StrEstr(27))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).CoordinatePunto(nAccCar).x = Val(Replace(StrEstr(28), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).CoordinatePunto(nAccCar).y = Val(Replace(StrEstr(29), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).CoordinatePunto(nAccCar).z = Val(Replace(StrEstr(30), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).GeografichePunto(nAccCar).Lat = Val(Replace(StrEstr(31), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).GeografichePunto(nAccCar).Lon = Val(Replace(StrEstr(32), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).GeografichePunto(nAccCar).Alt = Val(Replace(StrEstr(33), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).SchedaPunto(nAccCar) = Val(StrEstr(34))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).PhotoPunto(nAccCar) = Val(StrEstr(35))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).StratoPunto(nAccCar) = Val(StrEstr(36))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).AttivoPunto(nAccCar) = Val(StrEstr(37))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).LayerPunto(nAccCar) = Val(StrEstr(38))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).ColoreSimbPunto(nAccCar) = Val(StrEstr(39))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).ColoreTxtPunto(nAccCar) = Val(StrEstr(40))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).DimSimbPunto(nAccCar) = Val(Replace(StrEstr(41), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).RotSimbPunto(nAccCar) = Val(Replace(StrEstr(42), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).HFontPunto(nAccCar) = Val(Replace(StrEstr(43), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).NomeFontPunto(nAccCar) = StrEstr(44)
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).OffsetPunto(nAccCar).x = Val(Replace(StrEstr(45), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).OffsetPunto(nAccCar).y = Val(Replace(StrEstr(46), ",", "."))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).SimboloPunto(nAccCar) = Val(StrEstr(47))
                                            LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB).TempoMisura(nAccCar) = StrEstr(48)
                                        End If
                                    Catch ex As Exception
                                        ' Any exception in a field book row ends the load with
                                        ' this message.
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (14)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                ElseIf StrEstr(0) = "eob" Then
                                    ' Here "eob" only closes the block; the FieldBook arrays keep
                                    ' the size given by their "dm" row.
                                    Stoper = 0
                                End If
                            Case 19 'FineLibrettoGPS
                                If StrEstr(0) = "eob" Then
                                    ' Closing the GPS block trims the station list to the stations
                                    ' opened.
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibGPS(nLibGPSAdd)
                                    Stoper = 0
                                End If
                            Case 33
                                If StrEstr(0) = "eob" Then
                                    ' Closing the GPS points block trims the PuntiGPS list to the
                                    ' entries opened.
                                    ReDim Preserve LibrettiMisure(nLibAdd).PuntiGPS(ultimoIndPuntoGPS)
                                    Stoper = 0
                                End If
                            Case 39
                                If StrEstr(0) = "eob" Then
                                    ' Closing the field book block trims the FieldBook list to the
                                    ' entries opened.
                                    ReDim Preserve LibrettiMisure(nLibAdd).FieldBook(ultimoIndPuntoFB)
                                    Stoper = 0
                                End If

                            Case 20 'LibrettoLatLong
                                If StrEstr(0) = "dm" Then
                                    ' The lat/long list follows the "dm"/"mi"/"eob" pattern. Its
                                    ' values go through plain Val with no comma replacement.
                                    ReDim LibrettiMisure(nLibAdd).LibLatLong(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "mi" Then
                                    Try
                                        If ctrButtons = 1 Then
                                            nAccCar = nAccCar + 1
                                            LibrettiMisure(nLibAdd).LibLatLong(nAccCar).NomePtoRil = StrEstr(1)
                                            LibrettiMisure(nLibAdd).LibLatLong(nAccCar).LatPtoRil = Val(StrEstr(2))
                                            LibrettiMisure(nLibAdd).LibLatLong(nAccCar).LongPtoRil = Val(StrEstr(3))
                                            LibrettiMisure(nLibAdd).LibLatLong(nAccCar).HEllPtoRil = Val(StrEstr(4))
                                            LibrettiMisure(nLibAdd).LibLatLong(nAccCar).HAnt = Val(StrEstr(5))
                                            LibrettiMisure(nLibAdd).LibLatLong(nAccCar).DescrPtoRil = StrEstr(6)
                                            LibrettiMisure(nLibAdd).LibLatLong(nAccCar).CodePtoRil = StrEstr(7)
                                            LibrettiMisure(nLibAdd).LibLatLong(nAccCar).Escluso = Convert.ToBoolean(StrEstr(8))
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (15)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                End If
                                If StrEstr(0) = "eob" Then
                                    ReDim Preserve LibrettiMisure(nLibAdd).LibLatLong(nAccCar)
                                    Stoper = 0
                                End If
                            Case 21 'Inquadramenti
                                If StrEstr(0) = "dm" Then
                                    ' The Inquadramenti list follows the same pattern: "dm" sizes
                                    ' it, "mi" rows fill it from index 1 with a name, a position
                                    ' and a description, and "eob" trims it.
                                    ReDim LibrettiMisure(nLibAdd).Inquadramenti(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "mi" Then
                                    Try
                                        If ctrButtons = 1 Then
                                            nAccCar = nAccCar + 1
                                            LibrettiMisure(nLibAdd).Inquadramenti(nAccCar).NomePto = StrEstr(1)
                                            LibrettiMisure(nLibAdd).Inquadramenti(nAccCar).PosPto.x = Val(StrEstr(2))
                                            LibrettiMisure(nLibAdd).Inquadramenti(nAccCar).PosPto.y = Val(StrEstr(3))
                                            LibrettiMisure(nLibAdd).Inquadramenti(nAccCar).PosPto.z = Val(StrEstr(4))
                                            LibrettiMisure(nLibAdd).Inquadramenti(nAccCar).DescrPto = StrEstr(5)
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (17)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                End If
                                If StrEstr(0) = "eob" Then
                                    ReDim Preserve LibrettiMisure(nLibAdd).Inquadramenti(nAccCar)
                                    Stoper = 0
                                End If
                            Case 22 'Poligonali
                                If StrEstr(0) = "dm" Then
                                    ' Each Poligonali entry is a single string taken from field 1
                                    ' of an "mi" row.
                                    ReDim LibrettiMisure(nLibAdd).Poligonali(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "mi" Then
                                    Try
                                        If ctrButtons = 1 Then
                                            nAccCar = nAccCar + 1
                                            LibrettiMisure(nLibAdd).Poligonali(nAccCar) = StrEstr(1)
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (18)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                End If
                                If StrEstr(0) = "eob" Then
                                    ReDim Preserve LibrettiMisure(nLibAdd).Poligonali(nAccCar)
                                    Stoper = 0
                                End If

                            Case 23 'FineLibretto
                                If StrEstr(0) = "eob" Then
                                    ' The end of all libretti trims LibrettiMisure to the ones
                                    ' actually read. For example, [totlibretti] 5 with 3 "li" rows
                                    ' leaves indexes 0 to 3.
                                    ReDim Preserve LibrettiMisure(nLibAdd)
                                    Stoper = 0
                                End If
                            Case 24 'Salvataggio File TDL
                                ' An "nf" row names a file whose raw lines follow in the work
                                ' file.
                                If StrEstr(0) = "nf" Then
                                    ' The file is written only when its name resolves inside
                                    ' ThpTempDir; otherwise its lines are still read below, so
                                    ' that parsing resumes after the block.
                                    Dim nomeInCartella As Boolean = PercorsoInCartella(ThpTempDir, StrEstr(1))
                                    Dim strFScodice As StreamWriter = Nothing
                                    If nomeInCartella Then
                                        ' Any earlier file with that name is deleted before the
                                        ' new copy is written.
                                        If System.IO.File.Exists(ThpTempDir & "\" & StrEstr(1)) Then
                                            System.IO.File.Delete(ThpTempDir & "\" & StrEstr(1))
                                        End If
                                        strFScodice = New StreamWriter(ThpTempDir & "\" & StrEstr(1), False, System.Text.Encoding.Default)
                                    End If
                                    ' Lines are copied exactly as read, without going through
                                    ' estrai, until the line is "eob" followed by Chr(1) and "0",
                                    ' or the stream ends. The lines in between may therefore
                                    ' contain Chr(1) or text that looks like a section header.
                                    Do
                                        Riga = strFdS.ReadLine
                                        If Riga = "eob" & Chr(1) & "0" Then
                                            Exit Do
                                        Else
                                            If strFScodice IsNot Nothing Then
                                                strFScodice.WriteLine(Riga)
                                            End If
                                        End If
                                    Loop While Not strFdS.EndOfStream()
                                    If strFScodice IsNot Nothing Then
                                        ' The writer is closed after the block so the file is
                                        ' complete before it is used.
                                        strFScodice.Close()
                                        strFScodice.Dispose()
                                    End If
                                    ' The terminating line has already been consumed by the copy
                                    ' loop, so the section is closed here instead of by an "eob"
                                    ' row.
                                    Stoper = 0
                                End If
                            Case 25 'Nuvole di punti
                                If StrEstr(0) = "dm" Then
                                    ' ReDim without Preserve drops the clouds already held and
                                    ' sizes the array for the count declared in the file.
                                    ReDim Nuvole(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    ReDim Preserve Nuvole(nAccCar)
                                    Stoper = 0
                                ElseIf ctrButtons = 1 Then
                                    nAccCar = nAccCar + 1

                                    Nuvole(nAccCar).Nome = StrEstr(1)
                                    Nuvole(nAccCar).Layer = Convert.ToInt16(StrEstr(2))
                                    Nuvole(nAccCar).NumP = Convert.ToInt32(StrEstr(3))
                                    Nuvole(nAccCar).MonoColor = Convert.ToBoolean(StrEstr(4))
                                    Nuvole(nAccCar).FileNUV = StrEstr(5)
                                    ' PassoPti defaults to 1 and is read from field 7 only when
                                    ' the row has at least 8 fields.
                                    Nuvole(nAccCar).PassoPti = 1
                                    If ctrLin >= 8 Then
                                        Nuvole(nAccCar).PassoPti = Convert.ToInt16(StrEstr(7))
                                    End If
                                    ' The layer index comes from the name in field 6, replacing
                                    ' the value from field 2, with layer 1 as the fallback.
                                    lay = LayerByName(StrEstr(6), False)
                                    If lay = -1 Then lay = 1
                                    Nuvole(nAccCar).Layer = lay
                                    ' Only the cloud's description is read here; no point data is
                                    ' read. The cloud is left with Caricata False and
                                    ' single-element Pos and Colore arrays, and FileNUV and NumP
                                    ' keep the file name and the point count.
                                    Nuvole(nAccCar).Caricata = False
                                    ReDim Nuvole(nAccCar).Pos(0)
                                    ReDim Nuvole(nAccCar).Colore(0)
                                Else
                                    MessageBox.Show(MsgLoader.GetMsg(1850) & " (19)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    strFdS.Close()
                                    strFdS.Dispose()
                                    ApriFileLavoro = False
                                    Exit Function
                                End If

                            Case 26 'L'entita Modello Digitale del Terreno
                                If StrEstr(0) = "dm" Then
                                    ' DEM entries follow the same pattern as point clouds: "dm"
                                    ' sizes ThpDEM, "eob" trims it, and rows before "dm" end the
                                    ' load with message (20).
                                    ReDim ThpDEM(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    ReDim Preserve ThpDEM(nAccCar)
                                    Stoper = 0
                                ElseIf ctrButtons = 1 Then
                                    nAccCar = nAccCar + 1

                                    ThpDEM(nAccCar).Nome = StrEstr(1)
                                    ThpDEM(nAccCar).Layer = Convert.ToInt16(StrEstr(2))
                                    ThpDEM(nAccCar).NColonne = Convert.ToInt32(StrEstr(3))
                                    ThpDEM(nAccCar).NRighe = Convert.ToInt32(StrEstr(4))
                                    ThpDEM(nAccCar).FileTDE = StrEstr(5)
                                    lay = LayerByName(StrEstr(6), False)
                                    If lay = -1 Then lay = 1
                                    ' The layer index comes from the name in field 6. The grid
                                    ' stays unloaded, with a single-cell quotaM, while FileTDE and
                                    ' the row and column counts are kept.
                                    ThpDEM(nAccCar).Layer = lay
                                    ThpDEM(nAccCar).Caricato = False
                                    ReDim ThpDEM(nAccCar).quotaM(0, 0)
                                Else
                                    MessageBox.Show(MsgLoader.GetMsg(1850) & " (20)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    strFdS.Close()
                                    strFdS.Dispose()
                                    ApriFileLavoro = False
                                    Exit Function
                                End If
                            Case 27 'L'entita Piano di progetto
                                If StrEstr(0) = "dm" Then
                                    ' Project planes follow the same pattern. Each row creates a
                                    ' new CubePianoCalcolo with a Nothing argument and fills its
                                    ' name and the three values c1 to c3.
                                    ReDim PianiProgetto(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    ReDim Preserve PianiProgetto(nAccCar)
                                    Stoper = 0
                                ElseIf ctrButtons = 1 Then
                                    nAccCar = nAccCar + 1
                                    PianiProgetto(nAccCar) = New CubeDoc.CubePianoCalcolo(Nothing)

                                    PianiProgetto(nAccCar).Nome = StrEstr(1)
                                    PianiProgetto(nAccCar).c1 = Val(StrEstr(2))
                                    PianiProgetto(nAccCar).c2 = Val(StrEstr(3))
                                    PianiProgetto(nAccCar).c3 = Val(StrEstr(4))
                                Else
                                    MessageBox.Show(MsgLoader.GetMsg(1850) & " (21)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    strFdS.Close()
                                    strFdS.Dispose()
                                    ApriFileLavoro = False
                                    Exit Function
                                End If
                            Case 28 'Mappa del terreno
                                If StrEstr(0) = "dm" Then
                                    ' The terrain map list is replaced by a new array sized from
                                    ' "dm" and trimmed to the rows read on "eob".
                                    ReDim MappaDTM(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    ReDim Preserve MappaDTM(nAccCar)
                                    Stoper = 0
                                Else
                                    If ctrButtons = 1 Then
                                        Try
                                            ' Only "df" rows add an entry; rows with any other tag
                                            ' after "dm" are skipped quietly.
                                            If StrEstr(0) = "df" Then
                                                nAccCar = nAccCar + 1
                                                MappaDTM(nAccCar) = New CubeDoc.CubeMappaTerreno(Nothing)
                                                MappaDTM(nAccCar).NumV = Val(StrEstr(1))
                                                ' The colour is a packed ARGB integer, and Sotto is
                                                ' a Boolean read from field 3.
                                                MappaDTM(nAccCar).Colore = Color.FromArgb(Convert.ToInt32(StrEstr(2)))
                                                MappaDTM(nAccCar).Sotto = Convert.ToBoolean(StrEstr(3))
                                                nVertex = Val(StrEstr(4))
                                                Dim x, y As Double
                                                ' An upper bound n in field 4 means n+1 vertices,
                                                ' each read from three lines, x, y and z, and
                                                ' appended to the Vertex list. Val takes only a
                                                ' period as the decimal separator here.
                                                For i = 0 To nVertex
                                                    Riga = strFdS.ReadLine
                                                    x = Val(Riga)
                                                    Riga = strFdS.ReadLine
                                                    y = Val(Riga)
                                                    Riga = strFdS.ReadLine
                                                    MappaDTM(nAccCar).Vertex.Add(New Types.co3d(x, y, Val(Riga)))
                                                Next
                                            End If
                                        Catch ex As Exception
                                            ' Any exception in a map row or its vertex lines ends
                                            ' the load with message (22).
                                            MessageBox.Show(MsgLoader.GetMsg(1850) & " (22)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            strFdS.Close()
                                            strFdS.Dispose()
                                            ApriFileLavoro = False
                                            Exit Function
                                        End Try
                                    Else

                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (23)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End If
                                End If
                            Case 29 'Progetti di sezione
                                If StrEstr(0) = "dm" Then
                                    ' The array is resized only when the declared count is above
                                    ' 1. With 0 or 1, ProgettiSez keeps its current size and
                                    ' contents, and the rows are written into it.
                                    If Val(StrEstr(1)) > 1 Then
                                        ReDim ProgettiSez(Val(StrEstr(1)))
                                    End If
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    ' On "eob", the array is trimmed only when at least one row
                                    ' was read; otherwise it is left as it was.
                                    If nAccCar > 0 Then
                                        ReDim Preserve ProgettiSez(nAccCar)
                                    End If
                                    Stoper = 0
                                Else
                                    If ctrButtons = 1 Then
                                        nAccCar = nAccCar + 1
                                        ' Rows in this section have no tag: the project name is
                                        ' field 0, so any row other than "dm" and "eob" is taken
                                        ' as a project.
                                        ProgettiSez(nAccCar).Nome = StrEstr(0)
                                        ProgettiSez(nAccCar).Tipo = Convert.ToInt16(StrEstr(1))
                                        ProgettiSez(nAccCar).id = Convert.ToInt16(StrEstr(2))
                                        ProgettiSez(nAccCar).Aree = Convert.ToBoolean(StrEstr(3))
                                        ProgettiSez(nAccCar).DistParz = Convert.ToBoolean(StrEstr(4))
                                        ProgettiSez(nAccCar).DistProg = Convert.ToBoolean(StrEstr(5))
                                        ProgettiSez(nAccCar).QProgetto = Convert.ToBoolean(StrEstr(6))
                                        ProgettiSez(nAccCar).QRosse = Convert.ToBoolean(StrEstr(7))
                                        ProgettiSez(nAccCar).Pend = Convert.ToBoolean(StrEstr(8))
                                        ' The Disliv flag is read only when the row has more than
                                        ' 9 fields.
                                        If ctrLin > 9 Then
                                            ProgettiSez(nAccCar).Disliv = Convert.ToBoolean(StrEstr(9))
                                        End If
                                    Else
                                        ' Project rows before "dm" end the load with message (24).
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (24)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End If
                                End If
                            Case 30 'entita Progetti di sezione
                                If StrEstr(0) = "dm" Then
                                    ' ReDim without Preserve discards previous entities and sizes
                                    ' the array for the declared count.
                                    ReDim EntProgSez(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    ReDim Preserve EntProgSez(nAccCar)
                                    Stoper = 0
                                Else
                                    If ctrButtons = 1 Then
                                        Try
                                            If StrEstr(0) = "ep" Then
                                                ' An entity is kept only when IndiceSezById finds
                                                ' the section id in field 9. This id is looked up
                                                ' among the data already loaded, so the
                                                ' [progettisez] section has to appear earlier in the
                                                ' file for the entity to be kept.
                                                If IndiceSezById(Convert.ToInt16(StrEstr(9))) <> -1 Then
                                                    nAccCar = nAccCar + 1
                                                    EntProgSez(nAccCar) = New CubeDoc.CubePoliProgSez(Nothing)
                                                    EntProgSez(nAccCar).TipoProg = Convert.ToInt16(StrEstr(1))
                                                    EntProgSez(nAccCar).Colore = Convert.ToInt16(StrEstr(2))
                                                    EntProgSez(nAccCar).Layer = Convert.ToInt16(StrEstr(3))
                                                    EntProgSez(nAccCar).Num = Val(StrEstr(4))
                                                    EntProgSez(nAccCar).Spessore = Convert.ToInt16(StrEstr(5))
                                                    EntProgSez(nAccCar).Stri = StrEstr(6)
                                                    EntProgSez(nAccCar).StriNomi = StrEstr(7)
                                                    EntProgSez(nAccCar).idPrg = Convert.ToInt16(StrEstr(8))
                                                    EntProgSez(nAccCar).idSez = Convert.ToInt16(StrEstr(9))
                                                    EntProgSez(nAccCar).OffSetAsse = Val(StrEstr(10))
                                                    EntProgSez(nAccCar).TipoLin = Convert.ToInt16(StrEstr(11))
                                                    EntProgSez(nAccCar).PtoProf1 = Convert.ToInt16(StrEstr(12))
                                                    EntProgSez(nAccCar).PtoProf2 = Convert.ToInt16(StrEstr(13))
                                                    EntProgSez(nAccCar).PtoProf3 = Convert.ToInt16(StrEstr(14))
                                                    EntProgSez(nAccCar).NumBlocco = Convert.ToInt16(StrEstr(15))
                                                    nVertex = Val(StrEstr(16))
                                                    ' The layer index comes from the name in field 17,
                                                    ' replacing field 3, with layer 1 as the fallback.
                                                    lay = LayerByName(StrEstr(17), False)
                                                    If lay = -1 Then lay = 1
                                                    EntProgSez(nAccCar).Layer = lay
                                                    ' An upper bound n means n+1 two-dimensional
                                                    ' vertices, each read from two lines, x then y.
                                                    ReDim EntProgSez(nAccCar).Vertex2D(nVertex)
                                                    For i = 0 To nVertex
                                                        Riga = strFdS.ReadLine
                                                        EntProgSez(nAccCar).Vertex2D(i).x = Val(Riga)
                                                        Riga = strFdS.ReadLine
                                                        EntProgSez(nAccCar).Vertex2D(i).y = Val(Riga)
                                                    Next
                                                Else
                                                    ' A rejected entity still has its 2×(n+1) vertex
                                                    ' lines read and dropped. Without this, those lines
                                                    ' would be read as the next rows and end the load
                                                    ' with message (25).
                                                    nVertex = Val(StrEstr(16))
                                                    For i = 0 To nVertex
                                                        Riga = strFdS.ReadLine
                                                        Riga = strFdS.ReadLine
                                                    Next
                                                End If
                                            Else
                                                MessageBox.Show(MsgLoader.GetMsg(1850) & " (25)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                strFdS.Close()
                                                strFdS.Dispose()
                                                ApriFileLavoro = False
                                                Exit Function
                                            End If
                                        Catch ex As Exception
                                            ' Any exception in an entity row or its vertex lines
                                            ' ends the load with message (26).
                                            MessageBox.Show(MsgLoader.GetMsg(1850) & " (26)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            strFdS.Close()
                                            strFdS.Dispose()
                                            ApriFileLavoro = False
                                            Exit Function
                                        End Try
                                    Else
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (27)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End If
                                End If
                            Case 34 'database
                                If StrEstr(0) = "dm" Then
                                    ' Database records follow the "dm"/"eob" pattern. Each "co"
                                    ' row fills the next index with its type, three indexes, form
                                    ' name, title, answer and deletion flag, and the text fields
                                    ' are trimmed.
                                    ReDim GPSDataBase(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    ReDim Preserve GPSDataBase(nAccCar)
                                    Stoper = 0
                                Else
                                    Try
                                        If StrEstr(0) = "co" Then
                                            nAccCar = nAccCar + 1
                                            GPSDataBase(nAccCar).Tipo = Convert.ToInt16(StrEstr(1))
                                            GPSDataBase(nAccCar).IndLibretto = Convert.ToInt32(StrEstr(2))
                                            GPSDataBase(nAccCar).IndBase = Convert.ToInt32(StrEstr(3))
                                            GPSDataBase(nAccCar).IndPunto = Convert.ToInt32(StrEstr(4))
                                            GPSDataBase(nAccCar).NomeScheda = StrEstr(5).Trim
                                            GPSDataBase(nAccCar).Titolo = StrEstr(6).Trim
                                            GPSDataBase(nAccCar).Risposta = StrEstr(7).Trim
                                            GPSDataBase(nAccCar).Delete = Convert.ToInt16(StrEstr(8))
                                        Else
                                            ' Within this section, any row tag other than "co",
                                            ' "dm" or "eob" ends the load.
                                            MessageBox.Show(MsgLoader.GetMsg(1850) & " (34)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            strFdS.Close()
                                            strFdS.Dispose()
                                            ApriFileLavoro = False
                                            Exit Function
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (34)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                End If
                            Case 35 'fotografie
                                If StrEstr(0) = "dm" Then
                                    ' Photo records follow the same pattern as the database
                                    ' records. Each "co" row stores its type, three indexes, the
                                    ' trimmed photo name and a deletion flag.
                                    ReDim GPSPhoto(Val(StrEstr(1)))
                                    ctrButtons = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    ReDim Preserve GPSPhoto(nAccCar)
                                    Stoper = 0
                                Else
                                    Try
                                        If StrEstr(0) = "co" Then
                                            nAccCar = nAccCar + 1
                                            GPSPhoto(nAccCar).Tipo = Convert.ToInt16(StrEstr(1))
                                            GPSPhoto(nAccCar).IndLibretto = Convert.ToInt32(StrEstr(2))
                                            GPSPhoto(nAccCar).IndBase = Convert.ToInt32(StrEstr(3))
                                            GPSPhoto(nAccCar).IndPunto = Convert.ToInt32(StrEstr(4))
                                            GPSPhoto(nAccCar).Photo = StrEstr(5).Trim
                                            GPSPhoto(nAccCar).Delete = Convert.ToInt16(StrEstr(6))
                                        Else
                                            MessageBox.Show(MsgLoader.GetMsg(1850) & " (35)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            strFdS.Close()
                                            strFdS.Dispose()
                                            ApriFileLavoro = False
                                            Exit Function
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(1850) & " (34)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        strFdS.Close()
                                        strFdS.Dispose()
                                        ApriFileLavoro = False
                                        Exit Function
                                    End Try
                                End If
                            Case 36
                                Try
                                    If StrEstr(0) = "co" Then
                                        Try
                                            ' A value of "Locale" in field 1 selects a local
                                            ' reference system. Any other value is taken as the
                                            ' name of a predefined one, whose fields 1 to 8 are
                                            ' read in order.
                                            If StrEstr(1) <> "Locale" Then
                                                ' The current parameters are fetched, their type is
                                                ' switched, and the matching Init method is called
                                                ' before the file's values are set. The result is
                                                ' handed back through SetRefSysParams.
                                                Dim refsysparams As CubeRefSys.RefSysParams = refSys.GetRefSysParams(True)
                                                refsysparams.refSysType = CubeRefSys.RefSysTypeEnum.rstPredefined
                                                refsysparams.InitPredefinedParams()

                                                refsysparams.gps_predef.NomePaese = StrEstr(1)
                                                refsysparams.gps_predef.Proiezione = StrEstr(2)
                                                refsysparams.gps_predef.Datum = StrEstr(3)
                                                refsysparams.gps_predef.Ellissoide = StrEstr(4)
                                                refsysparams.gps_predef.NomeGeoide = StrEstr(5)
                                                refsysparams.gps_predef.ProiezioneCatastoItaliano = StrEstr(6)
                                                refsysparams.gps_predef.GrigliatoPaese = StrEstr(7)
                                                ' Int16.Parse throws on non-integer text. The inner
                                                ' Catch then shows the error and loading continues,
                                                ' and because SetRefSysParams is not reached, the
                                                ' reference system keeps its previous parameters.
                                                refsysparams.gps_predef.MisuraDati = System.Int16.Parse(StrEstr(8))

                                                refSys.SetRefSysParams(refsysparams)
                                            Else
                                                Dim refsysparams As CubeRefSys.RefSysParams = refSys.GetRefSysParams(True)
                                                refsysparams.refSysType = CubeRefSys.RefSysTypeEnum.rstLocal
                                                refsysparams.InitLocalParams()

                                                ' appk walks the fields from index 2 upward, in the
                                                ' order the local parameters are stored.
                                                Dim appk As Integer = 2
                                                refsysparams.gps_local.NomePunto = StrEstr(appk)
                                                appk = appk + 1
                                                refsysparams.gps_local.EstPt = Val(StrEstr(appk))
                                                appk = appk + 1
                                                refsysparams.gps_local.NordPt = Val(StrEstr(appk))
                                                appk = appk + 1
                                                refsysparams.gps_local.QuotaPt = Val(StrEstr(appk))
                                                appk = appk + 1
                                                refsysparams.gps_local.Geoide = StrEstr(appk)
                                                appk = appk + 1
                                                refsysparams.gps_local.Elissoide = StrEstr(appk)
                                                appk = appk + 1
                                                refsysparams.gps_local.AsseMaggiore = Val(StrEstr(appk))
                                                appk = appk + 1
                                                refsysparams.gps_local.AsseMinore = Val(StrEstr(appk))
                                                appk = appk + 1
                                                refsysparams.gps_local.QuotaMedia = Val(StrEstr(appk))
                                                appk = appk + 1
                                                refsysparams.gps_local.GeodeticheRettQuotaZero = Convert.ToBoolean(StrEstr(appk))
                                                appk = appk + 1
                                                refsysparams.gps_local.GeodeticheRettInQuota = Convert.ToBoolean(StrEstr(appk))
                                                appk = appk + 1
                                                refsysparams.gps_local.PianoTangPolare = Convert.ToBoolean(StrEstr(appk))
                                                appk = appk + 1
                                                refsysparams.gps_local.PianoTangOrto = Convert.ToBoolean(StrEstr(appk))
                                                appk = appk + 1
                                                ' Three more values, latitude, longitude and
                                                ' altitude, are read only when StrEstr has exactly
                                                ' 17 elements.
                                                If StrEstr.Length = 17 Then
                                                    refsysparams.gps_local.LatPt = Val(StrEstr(appk))
                                                    appk = appk + 1
                                                    refsysparams.gps_local.LonPt = Val(StrEstr(appk))
                                                    appk = appk + 1
                                                    refsysparams.gps_local.AltPt = Val(StrEstr(appk))
                                                    appk = appk + 1
                                                End If

                                                refSys.SetRefSysParams(refsysparams)
                                            End If


                                        Catch exString As Exception
                                            ' Errors in the reference system row are shown with
                                            ' their exception text, but the load goes on.
                                            MessageBox.Show(exString.Message & vbCrLf & MsgLoader.GetMsg(1850), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End Try
                                    ElseIf StrEstr(0) = "eob" Then
                                        ' "eob" closes the reference system section.
                                        Stoper = 0
                                    End If
                                Catch exceptionString As Exception

                                End Try
                        End Select
                    End If
                End If
            Loop
        Catch ex As Exception
            ' Any exception not handled inside a section, such as a failed Convert in a layer row
            ' or an index past the size of a declared array, ends the load here with message (16)
            ' and the exception text.
            MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(1850) & " (16)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            strFdS.Close()
            strFdS.Dispose()
            ApriFileLavoro = False
            Exit Function
        End Try

        ' Layer names are resolved only now, when the layer list is complete. An unknown name
        ' falls back to layer 1.
        lay = LayerByName(FontSelez, False)
        If lay = -1 Then lay = 1
        LayerActive = lay
        lay = LayerByName(ParaLayer, False)
        If lay = -1 Then lay = 1
        ParamLayer = lay
        ' A map layer index beyond the number of layers falls back to layer 1.
        If LayerMappa > Layers.GetCount() Then
            LayerMappa = 1
        End If
        ' After a load, the first libretto index becomes the active one.
        IndexLibrettoAttivo = 0
        strFdS.Close()
        strFdS.Dispose()
        ' FattoreScalaPixel runs only after a complete read, once the scale and the extents have
        ' been set from the file.
        FattoreScalaPixel()
        ApriFileLavoro = True
    End Function

    ''' <summary>
    ''' PercorsoInCartella returns True only when NomeFile, joined to Cartella, resolves to a path
    ''' strictly inside that folder. ApriFileLavoro uses it to decide whether an embedded file is
    ''' written to ThpTempDir.
    ''' </summary>
    Private Function PercorsoInCartella(ByVal Cartella As String, ByVal NomeFile As String) As Boolean
        Try
            ' The trailing separator makes the prefix test below match whole folder names only.
            ' For example, a base of "C:\t\" does not match "C:\tx\a.tdl".
            Dim baseFull As String = Path.GetFullPath(Cartella & "\")
            ' GetFullPath resolves "." and ".." segments. For example, "C:\t" with "..\a.tdl"
            ' resolves to "C:\a.tdl", which does not start with "C:\t\".
            Dim destFull As String = Path.GetFullPath(Cartella & "\" & NomeFile)
            ' The length test rejects an empty name: with an empty NomeFile the resolved path
            ' equals the base, so the result is False. The prefix is compared without regard to
            ' letter case.
            Return destFull.Length > baseFull.Length AndAlso destFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' Any exception from GetFullPath, for example on characters that are not allowed in
            ' paths, gives False, so the embedded file is read but not written.
            Return False
        End Try
    End Function

End Class
