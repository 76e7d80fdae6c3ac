' Saves and reloads a working model as a plain text file with two sections, "[variabili]" and
' "[layer]". Each line holds a key and its values separated by character 1, and each section ends
' with an "eob" line. SalvaModelloLavoro writes the drawing settings it receives or reads from
' shared fields, plus each named layer of the active document. ApriModelloLavoro reads the same
' layout back into its ByRef parameters and the shared fields, and adds the layers to the active
' document. The two methods must agree on key names, layer field order and the dot decimal format:
' the reader matches variables by key and layer fields by position.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Imports stdole
Imports stdole.StdPicture
Imports AFSamples
Imports AFSamples.helper
Imports AFSamples.GlobalShared
Imports System.Drawing.Imaging

Imports APPFX.CADGraphicsDevice.Gdi
Imports APPFX.CADGraphicsDevice
Imports APPFX.CADFile.IO
Imports APPFX.CADFile.Tools
Imports CubeDoc


Partial Public Class InOutData


    ''' <summary>
    ''' Writes the variables section and then the layer section, one key per line, in the format
    ''' ApriModelloLavoro parses.
    ''' </summary>
    Public Sub SalvaModelloLavoro(ByVal FileLavoro As String, ByVal VersioneFile As Short, ByVal ScalaPianta As Single, ByVal SpessoriVideo As Boolean, ByVal DMOffSet1 As Single, ByVal DMOffSet2 As Single, ByVal DMTipoSimb As Short, ByVal DMPrec As Short, ByVal DMSopprimi As Short, ByVal DMSimb As Single, ByVal DMHText As Single, ByVal DMPosQt As Short, ByVal DMFont As String, ByVal DMPrefix As String, ByVal DMSuffix As String, ByVal DMTpSimbQt As Short, ByVal DMSimbQt As Single, ByVal Elevazione As Double, ByVal ModoQuota As Short, ByVal PosFincSez As Short(), ByVal MaxZ_V3D As Double, ByVal MinZ_V3D As Double)
        Dim nl As CubeDoc.CubeLayers
        nl = getActiveDocument().GetLayers()
        Cursor.Current = Cursors.WaitCursor
        ' Character 1 separates fields, so commas, spaces and dots inside values or layer names
        ' never split a field.
        Dim sep As String = Chr(1)
        Dim n As Integer
        Dim sdfOut As StreamWriter
        Try
            ' Passing False overwrites any existing file. Encoding.Default matches the encoding
            ' the reader uses.
            sdfOut = New StreamWriter(FileLavoro, False, System.Text.Encoding.Default)
        Catch fEx As Exception
            ' If the file cannot be created, a message is shown and nothing is written.
            MessageBox.Show(MsgLoader.GetMsg(1578) & vbCrLf & fEx.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        ' There is no Catch here, so a write error still closes the file in Finally and then
        ' reaches the caller.
        Try
        sdfOut.WriteLine("[variabili]")


        'Versione--------------------------------------------------
        sdfOut.WriteLine("VersioneFile" & sep & VersioneFile.ToString.Trim)
        ' The reader has no case for the version keys, so they are skipped on load.
        sdfOut.WriteLine("VersioneSoftware" & sep & NumeroVersioneSoftware.ToString.Trim)

        'Unità di misura--------------------------------------------------
        sdfOut.WriteLine("UniMisDist" & sep & UniMisDist.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("UniMisAngle" & sep & UniMisAngle.ToString.Trim.Replace(",", "."))

        'ScalaPianta--------------------------------------------------
        sdfOut.WriteLine("ScalaPianta" & sep & ScalaPianta.ToString.Trim.Replace(",", "."))

        'Spessori Video--------------------------------------------------
        sdfOut.WriteLine("SpessoriVideo" & sep & SpessoriVideo.ToString.Trim)

        'Sistema di catastazione--------------------------------------------------
        sdfOut.WriteLine("SistCat" & sep & SistCat.ToString.Trim)

        'Codici Rapidi--------------------------------------------------
        sdfOut.WriteLine("Parametratura" & sep & Parametratura.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("ParamMinX" & sep & ParamMinX.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("ParamMaxX" & sep & ParamMaxX.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("ParamMinY" & sep & ParamMinY.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("ParamMaxY" & sep & ParamMaxY.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("ParamPassoX" & sep & ParamPassoX.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("ParamPassoY" & sep & ParamPassoY.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("ParamDmFont" & sep & ParamDmFont.ToString.Trim.Replace(",", "."))
        ' The default layer is stored by name, not by index, because indices depend on layer
        ' order. The reader maps the name back to an index after loading.
        sdfOut.WriteLine("ParamLayer" & sep & nl.LayerByIndex(ParamLayer).Nome)
        sdfOut.WriteLine("ParamDmCroce" & sep & ParamDmCroce.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("ParamNomeFont" & sep & ParamNomeFont)
        ' This is written without the comma replacement and read back as plain text.
        sdfOut.WriteLine("ParamOnOff" & sep & ParamOnOff.ToString)

        'Varibili punti doppi--------------------------------------------------
        sdfOut.WriteLine("DMOffSet1" & sep & DMOffSet1.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("DMOffSet2" & sep & DMOffSet2.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("DMTipoSimb" & sep & DMTipoSimb.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("DMPrec" & sep & DMPrec.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("DMSopprimi" & sep & DMSopprimi.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("DMSimb" & sep & DMSimb.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("DMHText" & sep & DMHText.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("DMPosQt" & sep & DMPosQt.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("DMFont" & sep & DMFont)
        sdfOut.WriteLine("DMPrefix" & sep & DMPrefix)
        sdfOut.WriteLine("DMSuffix" & sep & DMSuffix)
        sdfOut.WriteLine("DMTpSimbQt" & sep & DMTpSimbQt.ToString.Trim.Replace(",", "."))
        sdfOut.WriteLine("DMSimbQt" & sep & DMSimbQt.ToString.Trim.Replace(",", "."))

        'Elevazione--------------------------------------------------
        sdfOut.WriteLine("Elevazione" & sep & Elevazione.ToString.Trim.Replace(",", "."))

        'Modo quota--------------------------------------------------
        sdfOut.WriteLine("ModoQuota" & sep & ModoQuota.ToString.Trim.Replace(",", "."))

        'Posizionamento finestra sezione--------------------------------------------------
        sdfOut.WriteLine("PosFincSez" & sep & PosFincSez(1).ToString.Trim & sep & PosFincSez(2).ToString.Trim & sep & PosFincSez(3).ToString.Trim & sep & PosFincSez(4).ToString.Trim & sep & PosFincSez(5).ToString.Trim & sep & PosFincSez(6).ToString.Trim & sep & PosFincSez(7).ToString.Trim & sep & PosFincSez(8).ToString.Trim)


        'Punto origine blocco--------------------------------------------------
        sdfOut.WriteLine("OrigineBlocco" & sep & MyOutFormat((MaxX + MinX) / 2, dec_coord, 0) & sep & MyOutFormat((MaxY + MinY) / 2, dec_coord, 0) & sep & MyOutFormat((MaxZ_V3D + MinZ_V3D) / 2, dec_coord, 0))

        'EOB--------------------------------------------------
        sdfOut.WriteLine("eob" & sep & "0")






        ' The reader switches to layer parsing on this header. Variable keys found after it are
        ' not recognised.
        sdfOut.WriteLine("[layer]")
        'LAYER--------------------------------------------------
        sdfOut.WriteLine("dm" & sep & nl.GetCount)
        ' Layers are indexed from 1 to GetCount, inclusive.
        For n = 1 To nl.GetCount
            With nl.LayerByIndex(n)
                ' Layers with an empty name are not written. The "dm" line still carries the full
                ' count, but the reader uses only the "dm" key, never its value.
                If .Nome <> "" Then
                    ' Ten fields in a fixed order, with the name fifth. The reader takes the name
                    ' from position 4 and each property from its position, so both methods must
                    ' change together.
                    sdfOut.WriteLine(.bloccato.ToString.Trim & sep & .colore.ToString.Trim & sep & .LineTypeScale.ToString.Trim.Replace(",", ".") & sep & .no_print.ToString.Trim & sep & .Nome & sep & .spessore.ToString.Trim & sep & .tipo_linea.ToString.Trim & sep & .visibile.ToString.Trim & sep & .NomiOFF.ToString.Trim & sep & .SimbOFF.ToString.Trim)
                End If
            End With
        Next
        ' This marker makes the reader stop taking layer lines.
        sdfOut.WriteLine("eob" & sep & "0")



        Finally
        ' This runs on success and on a failed write, so the file handle is released in both
        ' cases.
        sdfOut.Close()
        sdfOut.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads a model file line by line through a small state machine. Sez selects the section and
    ''' lay records whether the "dm" line has been seen. Each value is applied as soon as its line
    ''' is read.
    ''' </summary>
    Public Sub ApriModelloLavoro(ByVal FileModello As String, ByVal VersioneFile As Short, ByRef ScalaPianta As Single, ByRef SpessoriVideo As Boolean, ByRef DMOffSet1 As Single, ByRef DMOffSet2 As Single, ByRef DMTipoSimb As Short, ByRef DMPrec As Short, ByRef DMSopprimi As Short, ByRef DMSimb As Single, ByRef DMHText As Single, ByRef DMPosQt As Short, ByRef DMFont As String, ByRef DMPrefix As String, ByRef DMSuffix As String, ByRef DMTpSimbQt As Short, ByRef DMSimbQt As Single, ByRef Elevazione As Double, ByRef ModoQuota As Short, ByRef PosFincSez As Short())
        Dim nl As CubeLayers
        nl = getActiveDocument().GetLayers()

        Dim sdfIn As StreamReader
        ' The reader is opened before the Try, so a missing or locked file raises to the caller
        ' rather than showing the message below.
        sdfIn = New StreamReader(FileModello, System.Text.Encoding.Default)
        Dim ss As String
        Dim ok As Short
        Dim sep As String = Chr(1)
        Dim Sez, lay As Short
        Dim IndLay, i As Integer
        Dim LayerDef As String
        Sez = 0 'Indica l'ultima sezione del modello (1=variabili, 2=Layer)
        lay = 0 'Indica che gli elementi letti sono quelli della sezione "Layer"
        ' This fallback name is used when the file has no ParamLayer line.
        LayerDef = "LAYER_DEFAULT"
        Try
            Do While (Not sdfIn.EndOfStream)
                ss = sdfIn.ReadLine
                ' estrai splits the line on character 1 into StrEstr. The loop uses its result as
                ' the field count, with StrEstr(0) as the key.
                ok = estrai(sep, ss)
                ' A one-field line is a section header. An unknown header leaves Sez unchanged.
                If ok = 1 Then 'Indicatore di sezione
                    Select Case StrEstr(0)
                        Case "[variabili]"
                            Sez = 1 'Indica che gli elementi che saranno letti saranno quelli della sezione variabili
                            lay = 0
                            i = 0
                        Case "[layer]"
                            Sez = 2 'Indica che gli elementi che saranno letti saranno quelli della sezione layer
                            lay = 0
                            i = 0
                    End Select
                ElseIf ok > 1 Then 'è il corpo del file
                    ' When Sez is 0, either before any header or after an "eob", body lines are
                    ' ignored until the next header.
                    Select Case Sez
                        Case 1
                            Select Case StrEstr(0)
                                Case "UniMisDist"
                                    ' Values of zero or below fall back to 1, which keeps the
                                    ' CharFact product below from becoming zero or negative.
                                    UniMisDist = Val(StrEstr(1))
                                    If UniMisDist <= 0 Then UniMisDist = 1
                                Case "UniMisAngle"
                                    UniMisAngle = CInt(Val(StrEstr(1)))
                                    If UniMisAngle <= 0 Then UniMisAngle = 1
                                ' UniMisDist is written before ScalaPianta, so CharFact uses the
                                ' loaded unit. For example, scale 200 with unit 1 gives the text
                                ' "1:200" and CharFact 200.
                                Case "ScalaPianta"
                                    ScalaPianta = Val(StrEstr(1))
                                    ' The flag stays raised only while the scale list text changes
                                    ' and is cleared straight after.
                                    rito.NoRegenGr = True
                                    rito.ListScale.Text = "1:" & ScalaPianta.ToString.Trim
                                    CharFact = ScalaPianta * UniMisDist
                                    rito.NoRegenGr = False
                                Case "SpessoriVideo"
                                    ' The values were saved with Boolean.ToString, so
                                    ' Convert.ToBoolean accepts them. Any other text throws and
                                    ' ends the load through the Catch below.
                                    SpessoriVideo = Convert.ToBoolean(StrEstr(1))
                                Case "SistCat"
                                    SistCat = Convert.ToBoolean(StrEstr(1))
                                Case "ParamMinX"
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
                                    ' Only the name is kept here. It is resolved to an index after
                                    ' the whole file is read, once the layers exist.
                                    LayerDef = StrEstr(1)
                                Case "ParamDmCroce"
                                    ParamDmCroce = Val(StrEstr(1))
                                Case "ParamNomeFont"
                                    ParamNomeFont = StrEstr(1)
                                Case "ParamOnOff"
                                    ' This is kept as text, exactly as written, with no numeric
                                    ' parsing.
                                    ParamOnOff = StrEstr(1)
                                Case "DMOffSet1"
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
                                Case "Elevazione"
                                    Elevazione = Val(StrEstr(1))
                                Case "ModoQuota"
                                    ModoQuota = CInt(Val(StrEstr(1)))
                                Case "eob"
                                    ' After "eob", later lines are ignored until a new section
                                    ' header appears.
                                    Sez = 0 'Ripristina lettura attuale file
                                Case "PosFincSez"
                                    ' Fields map one to one from StrEstr(k) into PosFincSez(k).
                                    ' With eight saved values, ok is 9, so i runs from 2 to 9 and
                                    ' fills slots 1 to 8. Slots beyond the array's upper bound are
                                    ' skipped, and slot 0 is never touched.
                                    For i = 2 To ok
                                        If i - 1 <= PosFincSez.GetUpperBound(0) Then PosFincSez(i - 1) = Val(StrEstr(i - 1))
                                    Next
                            End Select
                        Case 2 ' Sezione layer
                            ' Only the "dm" key matters here. Its count is not read, and layer
                            ' lines are accepted only after it.
                            If StrEstr(0) = "dm" Then
                                lay = 1
                            ElseIf StrEstr(0) = "eob" Then
                                Sez = 0 'Ripristina lettura attuale file
                            Else
                                If lay = 1 Then ' Legge le caratteristiche generali di ogni layer
                                    ' Counts the layers read. The counter is reset at each section
                                    ' header.
                                    i = i + 1
                                    ' The fifth field is the layer name, matching the save order.
                                    ' The remaining fields are converted by position, and any bad
                                    ' value throws to the Catch.
                                    With nl.AddNewLayer(StrEstr(4))
                                        .bloccato = Convert.ToBoolean(StrEstr(0))
                                        .colore = Convert.ToInt16(StrEstr(1))
                                        .LineTypeScale = Val(StrEstr(2))
                                        .no_print = Convert.ToBoolean(StrEstr(3))
                                        .spessore = Convert.ToInt32(StrEstr(5))
                                        .tipo_linea = Convert.ToInt16(StrEstr(6))
                                        .visibile = Convert.ToBoolean(StrEstr(7))
                                        .NomiOFF = Convert.ToBoolean(StrEstr(8))
                                        .SimbOFF = Convert.ToBoolean(StrEstr(9))
                                    End With
                                Else
                                    ' A layer line before "dm" stops the load. Values and layers
                                    ' already applied stay as they are, and ParamLayer is not
                                    ' updated.
                                    MessageBox.Show(MsgLoader.GetMsg(1850) & " (1)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    sdfIn.Close()
                                    sdfIn.Dispose()
                                    Exit Sub
                                End If
                            End If
                    End Select
                End If

            Loop
        Catch ex As Exception
            ' Any parse or read error shows the message, closes the file and returns. This skips
            ' the ParamLayer mapping below, while earlier assignments remain in effect.
            MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(1850), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            sdfIn.Close()
            sdfIn.Dispose()
            Exit Sub
        End Try
        ' Runs only after a complete read, when all layers from the file have been added. If the
        ' saved name is not found, the layer at index 1 is used.
        IndLay = LayerByName(LayerDef, False)
        If IndLay = -1 Then IndLay = 1 'se il layer di default nn esiste viene impostato il ZERO
        ParamLayer = IndLay

        sdfIn.Close()
        sdfIn.Dispose()
    End Sub
End Class
