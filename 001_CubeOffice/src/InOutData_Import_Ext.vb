' Imports text data into the active CubeDoc document and derives owner details from a tax code.
' ImportaPropostaAgg writes the received string to a temporary file and logs an undo record of the
' document's current counts. It then reads the file line by line, turning code 8 lines into
' topographic points and code 7 lines into contours on four dedicated layers. It uses
' VerificaPresenzaProAgg to warn about an earlier import and PuntoEsistente to drop points already
' held by the same booklet. MemorizzaDittaEDM writes one owner line from the shared StrEstr
' fields, calling CodFisc_Comune for birth place and date, while ImportaASCII_SuGrafica and
' importaGpsComePuntiTopo add points from a dialog and from the current booklet's GPS stations.
Imports System.IO
Imports ArchPunti
Imports CubeDoc.Types

Partial Public Class InOutData

    ''' <summary>
    ''' Import della proposta di aggiornamento in formato ASCII da file di testo
    ''' </summary>
    ''' <param name="idLib">Numero identificativo dell'ultimo libretto (y)</param>
    Public Sub ImportaPropostaAgg(ByVal StriAgg As String, ByVal idLib As Short)
        ' The import goes ahead when no earlier proposal is found or when the user answers Yes;
        ' answering No shows how to remove the earlier one and returns before anything is written
        ' or changed.
        If VerificaPresenzaProAgg() AndAlso MessageBox.Show("In memoria risulta già presente una proposta di aggiornamento, se le particelle che si intendono importare sono uguali a quelle già presenti alcuni contorni risulteranno doppi. Continuare?", "Importa proposta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            MessageBox.Show("Utilizzare il comando 'Elimina proposta aggiornamento' per cancellare la proposta già inserita in memoria e il relativo libretto creato", "Importa proposta", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim IndDocAtt As CubeDoc.CubeDocument = getActiveDocument()
        Dim AllLayers = IndDocAtt.GetLayers
        Dim AllPuntiTopo = IndDocAtt.GetPuntiTopo()
        Dim AllContorni = IndDocAtt.GetContorni
        Dim AllRasters = IndDocAtt.GetEntRaster()
        Dim AllPolil = IndDocAtt.GetEntDisPianta()
        Dim Riga As String
        Dim NumP, NumPol As Integer
        Dim NumCont, NumDesc As Integer
        Dim indLayPuntiAgg, indLayParAggV, indLayFabAggV, indLayArIAggV, ind As Short
        Dim ContPunti As Short = 0
        Dim ContCont As Short = 0
        Dim TipoConDettTL As Boolean = False
        Dim I2 As Short
        Dim NumVert, I3 As Short
        Dim tipoTL As String

        'inserisco lo stringone in un file di testo
        Using wrt As New StreamWriter(ThpTempDir & "\proagg.tmp", False, System.Text.Encoding.Default)
            wrt.Write(StriAgg)
            wrt.Close()
        End Using

        ' The string is written to proagg.tmp and read back so it can be parsed line by line; the
        ' Finally block closes the reader and deletes the file even when parsing throws.
        Dim Filein = New IO.StreamReader(ThpTempDir & "\proagg.tmp", System.Text.Encoding.Default)
        Try

        ' ReindirFileUndo must run before any MemUndo write. The record is code 46, ThpFinCAD,
        ' then the point, polyline, contour, layer and raster counts and a trailing 0, taken
        ' before anything is added, and the stream is closed before the loop changes the document.
        ReindirFileUndo()
        Dim bb As Short = 46 'Codice importazione proposta di aggiornamento
        MemUndo.Write(bb)
        MemUndo.Write(ThpFinCAD)

        NumP = AllPuntiTopo.GetCount
        MemUndo.Write(NumP)

        NumPol = AllPolil.GetCount
        MemUndo.Write(NumPol)
        NumCont = AllContorni.GetCount
        MemUndo.Write(NumCont)
        NumDesc = AllLayers.GetCount
        MemUndo.Write(NumDesc)

        Dim NumRast As Integer = AllRasters.GetCount
        MemUndo.Write(NumRast)
        MemUndo.Write(0)

        MemUndo.Close()

        Dim ColCorrTl As Short

        'mi segno quali sono il numero di punti , entità poligonale e contorni 
        'presenti al momento in memoria
        NumP = AllPuntiTopo.GetCount
        NumPol = AllPolil.GetCount
        NumCont = AllContorni.GetCount

        ' ContPunti and ContCont count only what this import adds, while NumP and NumCont start
        ' from the document totals and grow with each addition.
        ContPunti = 0
        ContCont = 0

        Dim AvvisoPunDoppio As Boolean = False

        ' The four layer indices are looked up once and reused for every point and contour this
        ' import creates; the points layer gets colour 4.
        indLayPuntiAgg = LayerByName("Punti PropAgg", True)
        AllLayers.LayerByIndex(indLayPuntiAgg).colore = 4
        indLayParAggV = LayerByName("Particelle PropAgg", True)
        indLayFabAggV = LayerByName("Fabbricati PropAgg", True)
        indLayArIAggV = LayerByName("Aree interne PropAgg", True)

        Do While Not Filein.EndOfStream
            'legge il primo capoverso

            Riga = Filein.ReadLine
            If Not IsNothing(Riga) Then

                'verifico se è un estratto di mappa senza informazioni trigonometriche 
                If Riga = "6|ESTRATTO DI MAPPA AGGIORNATO|" Then TipoConDettTL = True

                ' Lines before the header line are ignored; once seen, TipoConDettTL stays True
                ' for the rest of the file, so every later line is split and dispatched on its
                ' first field.
                If TipoConDettTL Then

                    I2 = estrai("|", Riga) - 1 'tolgo il codice del contenuto del capoverso
                    tipoTL = StrEstr(0)

                    ' Only codes 8 and 7 are handled; a line with any other first field is
                    ' skipped.
                    Select Case tipoTL

                        Case "8" 'codice modificato rispetto all'esportazione per poterlo importare come proposta
                            'di aggiornamento
                            'codice uguale a quello degli inserimenti in vigna!
                            If StrEstr(1).IndexOf("*") > 0 Then

                                ' Only names holding an asterisk after their first character reach
                                ' here. A name already present in booklet idLib is discarded, and
                                ' the warning is shown at most once per import through
                                ' AvvisoPunDoppio.
                                Dim NomePto As String = StrEstr(1)
                                If PuntoEsistente(NomePto, idLib) = False Then
                                    'componento lo scorrimento per la creazione del punto
                                    NumP = NumP + 1
                                    ContPunti = ContPunti + 1
                                    Dim xxp As CubeDoc.CubePuntoTopo = AllPuntiTopo.AddNewPoint
                                    ' A name another booklet already holds gets a duplicate
                                    ' number (12* becomes 12*(2)).
                                    xxp.Nome = AllPuntiTopo.FindUniqueDuplicateName(StrEstr(1))
                                    ' Field 3 becomes X and field 2 becomes Y, and Z is forced to
                                    ' 0; each step rebuilds the co3d replacing one component. Val
                                    ' turns non-numeric text into 0.
                                    xxp.Pos = New CubeDoc.Types.co3d(Val(StrEstr(3)), xxp.Pos.y, xxp.Pos.z)
                                    xxp.Pos = New CubeDoc.Types.co3d(xxp.Pos.x, Val(StrEstr(2)), xxp.Pos.z)
                                    xxp.Pos = New CubeDoc.Types.co3d(xxp.Pos.x, xxp.Pos.y, 0)

                                    ' Proposal points get a fixed display style; Code PAGG and
                                    ' idLibretto tie each one to this import and its booklet.
                                    xxp.Descrizione = "Punto Proposta Agg"
                                    xxp.Simbolo = 4
                                    xxp.Layer = indLayPuntiAgg
                                    xxp.DimSimb = 1
                                    xxp.HFont = 3
                                    xxp.Etichetta = "[nome]"
                                    xxp.NomeFont = "Arial"
                                    xxp.Code = "PAGG" 'proposta di aggiornamento
                                    xxp.OffsetX = 1
                                    xxp.OffsetY = -1
                                    xxp.ColoreTxt = -1
                                    xxp.ColoreSimb = 1
                                    xxp.Risorsa = ""
                                    xxp.idLibretto = idLib
                                Else
                                    'il punto esiste già in memoria,verifico se il problema è già stato segnalato
                                    'all'utilizzatore del programma
                                    If Not AvvisoPunDoppio Then
                                        MessageBox.Show("Dei punti presenti nella proposta di aggiornamento caricata sono già presenti in memoria e sono stati scartati. Verificare la correttezza grafica dell'estratto caricato.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        AvvisoPunDoppio = True
                                    End If
                                End If
                            End If

                        Case "7"

                            'Nuovo estrattore con dettaglio TL
                            'creazione degli oggetti contorni
                            NumVert = CShort(Val(StrEstr(1)))
                            ' A positive vertex count opens a new contour; a count of 0 marks a
                            ' continuation line whose points are appended to the contour at index
                            ' NumCont.
                            If NumVert > 0 Then
                                'componento lo scorrimento per la creazione del contorno
                                NumCont = NumCont + 1

                                'uso una variabile apparte sennò non funzionano i colori delle tl
                                ContCont = ContCont + 1

                                ' ContCont cycles from 1 to 500 and then starts again at 1.
                                If ContCont = 501 Then ContCont = 1

                                Dim xxc As CubeDoc.Contorno = AllContorni.AddNewContorno
                                xxc.NumV = NumVert
                                ' Fields are read back from the end of the line: with I2 = 10,
                                ' fields 2 to 5 are point entries, 6 is the label type, 7 the
                                ' name, 8 the parent and 9 the census area.
                                xxc.Nome = StrEstr(I2 - 3)
                                xxc.Madre = StrEstr(I2 - 2)
                                xxc.SupCens = Val(StrEstr(I2 - 1))

                                xxc.idLibretto = idLib


                                xxc.StriPunti = ""
                                Dim Ultimo As Short = I2 - 5
                                'Scorre le targhette
                                Dim Tipotarg As String = StrEstr(I2 - 4)


                                'attribuizione del tipo
                                If xxc.Nome.IndexOf("+") >= 0 Then
                                    ' A '+' in the name marks a building (Tipo 3, building layer)
                                    ' and a '-' an internal area (Tipo 4, internal-area layer),
                                    ' with the sign removed, so '12+' becomes '12'. Otherwise
                                    ' STRADA and ACQUA, in any case, give 5 and 6 and any other
                                    ' name 2, all on the parcel layer.
                                    xxc.Nome = xxc.Nome.Replace("+", "")
                                    xxc.Tipo = 3
                                    xxc.layer = indLayFabAggV
                                ElseIf xxc.Nome.IndexOf("-") >= 0 Then
                                    xxc.Nome = xxc.Nome.Replace("-", "")
                                    xxc.Tipo = 4
                                    xxc.layer = indLayArIAggV
                                Else
                                    If xxc.Nome.ToUpper = "STRADA" Then
                                        xxc.Tipo = 5
                                        xxc.layer = indLayParAggV
                                    ElseIf xxc.Nome.ToUpper = "ACQUA" Then
                                        xxc.Tipo = 6
                                        xxc.layer = indLayParAggV
                                    Else
                                        xxc.Tipo = 2
                                        xxc.layer = indLayParAggV
                                    End If
                                End If

                                ' ind restarts at -1 for each new contour and ColTl is sized for
                                ' indices 0 to NumVert; continuation lines keep counting ind from
                                ' where the opening line stopped.
                                ind = -1
                                ReDim xxc.ColTl(NumVert)
                                For I3 = 2 To Ultimo


                                    'memorizza lo stringone dei punti
                                    ind = ind + 1
                                    ' Each point entry is appended to StriPunti with a '|'
                                    ' terminator, and ColTl receives one colour code per entry at
                                    ' the same index.
                                    xxc.StriPunti = xxc.StriPunti & StrEstr(I3) & "|"

                                    ColCorrTl = 1
                                    ' Label codes map to colours 1 to 9 and an unknown code keeps
                                    ' the default 1. The label type is one field per line, so
                                    ' every point entry on a line gets the same colour.
                                    Select Case Tipotarg

                                        Case "NC"
                                            ColCorrTl = 1
                                        Case "RC"
                                            ColCorrTl = 2
                                        Case "VC"
                                            ColCorrTl = 3
                                        Case "NT"
                                            ColCorrTl = 4
                                        Case "RT"
                                            ColCorrTl = 5
                                        Case "VT"
                                            ColCorrTl = 6
                                        Case "NP"
                                            ColCorrTl = 7
                                        Case "RP"
                                            ColCorrTl = 8
                                        Case "VP"
                                            ColCorrTl = 9
                                    End Select
                                    xxc.ColTl(ind) = ColCorrTl

                                Next
                            ElseIf NumVert = 0 Then
                                'calcolo delle tl
                                'creazioneoggetto contorno
                                'trovo l'ultimo contorno inserito
                                Dim xxc As CubeDoc.Contorno = AllContorni.ContornoByIndex(NumCont)

                                ' Continuation lines carry no name, parent or area fields: fields
                                ' 2 to I2-2 are points and field I2-1 is the label type, so with
                                ' I2 = 6 the points are fields 2 to 4.
                                Dim Ultimo As Short = I2 - 2
                                For I3 = 2 To Ultimo

                                    'memorizza lo stringone dei punti
                                    ind = ind + 1
                                    xxc.StriPunti = xxc.StriPunti & StrEstr(I3) & "|"

                                    'memorizza lo stringone dei colori delle tl
                                    Dim Tipotarg As String = StrEstr(I2 - 1)
                                    ColCorrTl = 1

                                    Select Case Tipotarg

                                        Case "NC"
                                            ColCorrTl = 1
                                        Case "RC"
                                            ColCorrTl = 2
                                        Case "VC"
                                            ColCorrTl = 3
                                        Case "NT"
                                            ColCorrTl = 4
                                        Case "RT"
                                            ColCorrTl = 5
                                        Case "VT"
                                            ColCorrTl = 6
                                        Case "NP"
                                            ColCorrTl = 7
                                        Case "RP"
                                            ColCorrTl = 8
                                        Case "VP"
                                            ColCorrTl = 9
                                    End Select
                                    xxc.ColTl(ind) = ColCorrTl
                                Next
                            End If
                    End Select
                End If
            End If
        Loop

        Finally
        Filein.Close()
        Filein.Dispose()

        IO.File.Delete(ThpTempDir & "\proagg.tmp")
        End Try

    End Sub



    ''' <summary>
    ''' Writes one owner record to dittaedm.tdl in ThpTempDir, replacing any earlier file. It reads
    ''' fields 2 to 5 of the shared StrEstr array, which must already be filled, and may shorten
    ''' field 3 in place.
    ''' </summary>
    Private Sub MemorizzaDittaEDM()
        If IO.File.Exists(ThpTempDir & "\dittaedm.tdl") Then IO.File.Delete(ThpTempDir & "\dittaedm.tdl")
        'inserisco lo stringone in un file di testo
        Dim wrt As New StreamWriter(ThpTempDir & "\dittaedm.tdl", False, System.Text.Encoding.Default)
        Try
        ' When the last two characters of field 3 parse as a number above zero, birth place and
        ' date are its last two comma-separated parts read from the right, and both are cut off
        ' field 3 so the written field keeps only what precedes them. A missing comma, or one at
        ' index 0, gives 'errore'. Otherwise place and date come from the tax code in field 4.
        Dim DataNascita As String = ""
        Dim luogonascita As String = ""
        'modifica 31/01/2014 prima di estrarre il codice fiscale devo verificare se il codice fiscale esiste


        If Val(StrEstr(3).Substring(StrEstr(3).Length - 2)) > 0 Then
            Dim pos As Short = StrEstr(3).LastIndexOf(",")
            If pos > 0 Then
                luogonascita = StrEstr(3).Substring(pos + 1).Trim
                StrEstr(3) = StrEstr(3).Substring(0, pos)
            Else
                luogonascita = "errore"
            End If

            pos = StrEstr(3).LastIndexOf(",")
            If pos > 0 Then
                DataNascita = StrEstr(3).Substring(pos + 1).Trim
                StrEstr(3) = StrEstr(3).Substring(0, pos)
            Else
                DataNascita = "errore"
            End If
        Else
            'ricavo la data di nascita e il luogo a partire dal codice fiscale
            CodFisc_Comune(StrEstr(4), luogonascita, DataNascita)
        End If

        ' The line holds fields 2, 3, 4 and 5, then the birth date and the birth place, each
        ' followed by '|'.
        wrt.WriteLine(StrEstr(2) & "|" & StrEstr(3) & "|" & StrEstr(4) & "|" & StrEstr(5) & "|" & DataNascita & "|" & luogonascita & "|")
        Finally
        wrt.Close()
        wrt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills Comune and DataN from a tax code through the ByRef parameters. A code shorter than 16
    ''' characters is reported as a legal person with no birth date, and nothing else is read.
    ''' </summary>
    Private Sub CodFisc_Comune(ByVal CodFisc As String, ByRef Comune As String, ByRef DataN As String)
        'recupera il nome del comune a partire dal codice fiscale
        Dim Coda, Line As String
        Dim MeseN, GiornoN As Short

        If Len(CodFisc) < 16 Then
            Comune = "Persona giuridica"
            DataN = "nessuna"
            Exit Sub
        End If
        ' Characters 12 to 15 hold the municipality code. It is matched against columns 56 to 60
        ' of comuni.dat, whose columns 6 to 55 hold the name, and the first matching line wins.
        ' Every line read must be at least 60 characters for these Substring calls.
        Coda = CodFisc.Substring(11, 4).ToUpper()
        ' These defaults are what comes back when comuni.dat is missing or no line matches. The
        ' date default is replaced below only if the file was found.
        Comune = "Non trovato"
        DataN = "gg/mm/aaaa"

        If FileReady(ThpResDir & "\misurate\comuni.dat") = False Then
            MessageBox.Show("Impossibile trovare il codice Catastale del comune inserito, manca il file dei Codici Comunali. Ripetere l'installazione del programma", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Using flin = New StreamReader(ThpResDir & "\misurate\comuni.dat", System.Text.Encoding.Default)

            'estrazione del comune
            Do While flin.EndOfStream() = False
                Line = flin.ReadLine()
                If Coda = Line.Substring(55, 5).ToUpper().Trim() Then
                    'restituisce il nome del comune corrispondente al codice
                    Comune = Line.Substring(5, 50).ToUpper().Trim
                    Exit Do
                End If
            Loop

            flin.Close()

        End Using

        'ricerca dell'anno
        Dim AnnoN As Short = Val(CodFisc.Substring(6, 2))

        ' Two-digit years up to the last two digits of the current year are read as 20xx;
        ' higher values become 19xx, so 85 gives 1985 and 03 gives 2003.
        If AnnoN <= Now.Year Mod 100 Then
            AnnoN = 2000 + AnnoN
        Else
            AnnoN = 1900 + AnnoN
        End If


        'mese di nascita
        Dim LetteraMese As String = CodFisc.Substring(8, 1).ToUpper
        ' The birth month comes from the letter at position 9. A letter outside this list leaves
        ' MeseN at 0, which prints as 00.
        Select Case LetteraMese
            Case "A"
                MeseN = 1
            Case "B"
                MeseN = 2
            Case "C"
                MeseN = 3
            Case "D"
                MeseN = 4
            Case "E"
                MeseN = 5
            Case "H"
                MeseN = 6
            Case "L"
                MeseN = 7
            Case "M"
                MeseN = 8
            Case "P"
                MeseN = 9
            Case "R"
                MeseN = 10
            Case "S"
                MeseN = 11
            Case "T"
                MeseN = 12
        End Select

        'giorni di nascita
        GiornoN = Val(CodFisc.Substring(9, 2))
        ' The day is positions 10 and 11; values above 40 are reduced by 40, so 45 gives 5.
        If GiornoN > 40 Then GiornoN = GiornoN - 40

        ' Day and month are zero-padded to two digits, giving dd/mm/yyyy: day 45, letter M and
        ' year 85 produce 05/08/1985.
        If GiornoN <= 9 Then
            DataN = "0" & GiornoN.ToString.Trim & "/"
        Else
            DataN = GiornoN.ToString.Trim & "/"
        End If

        If MeseN <= 9 Then
            DataN = DataN & "0" & MeseN.ToString.Trim & "/"
        Else
            DataN = DataN & MeseN.ToString.Trim & "/"
        End If

        DataN = DataN & AnnoN.ToString.Trim

    End Sub

    ''' <summary>
    ''' Scans every point from index 1 to the current count and returns True on the first match,
    ''' False when none is found or the document holds no points.
    ''' </summary>
    Private Function PuntoEsistente(ByVal NomePunto As String, ByVal idLibretto As Short, Optional ByVal IdPto As Integer = 0) As Boolean
        Dim IndDocAtt As CubeDoc.CubeDocument = getActiveDocument()
        Dim AllLayers = IndDocAtt.GetLayers
        Dim AllPuntiTopo = IndDocAtt.GetPuntiTopo()
        Dim NumP As Integer = AllPuntiTopo.GetCount
        For I1 = 1 To NumP
            Dim xxp As CubeDoc.CubePuntoTopo = AllPuntiTopo.PointByIndex(I1)

            If Not IsNothing(xxp.Nome) Then
                ' Names are compared case-insensitively, without their duplicate number, and only
                ' within the same libretto. A non-zero IdPto excludes that point index from the match,
                ' so a point does not collide with itself. Points with no name are skipped.
                If String.Compare(New CubeDoc.PointStdName(xxp.Nome).ResetDuplicateNumber().ToString(), New CubeDoc.PointStdName(NomePunto).ResetDuplicateNumber().ToString(), True) = 0 And xxp.idLibretto = idLibretto Then
                    If IdPto <> 0 Then
                        If I1 <> IdPto Then
                            Return True
                        End If
                    Else
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reports whether an earlier proposal import is in memory. It returns True on the first named
    ''' point ending in '*' whose layer is named 'punti propagg' in any case, the layer
    ''' ImportaPropostaAgg puts its points on.
    ''' </summary>
    Private Function VerificaPresenzaProAgg() As Boolean
        Dim IndDocAtt As CubeDoc.CubeDocument = getActiveDocument()
        Dim AllLayers = IndDocAtt.GetLayers
        Dim AllPuntiTopo = IndDocAtt.GetPuntiTopo()
        Dim NumP As Integer = AllPuntiTopo.GetCount
        For I1 = 1 To NumP
            Dim xxp As CubeDoc.CubePuntoTopo = AllPuntiTopo.PointByIndex(I1)
            Dim xxl As CubeDoc.Types.Layer = AllLayers.LayerByIndex(xxp.Layer)
            If Not IsNothing(xxp.Nome) AndAlso xxp.Nome.EndsWith("*") And xxl.Nome.ToLower = "punti propagg" Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Shows the import dialog modally and acts on its Tipo. 0 imports named topographic points
    ''' with descriptions and codes, and 1 imports bare CAD points from the coordinates alone.
    ''' Cancel or any other Tipo returns False, and the wait cursor is shown only around the import
    ''' call.
    ''' </summary>
    Public Function ImportaASCII_SuGrafica() As Boolean
        Dim nomiP(0) As String
        Dim cx(0), cy(0), cz(0) As Double
        Dim descr(0) As String
        Dim codeP(0) As String 'temporaneamentevuoto
        Dim FrmImpASCII As New FrmImpASCII_graf
        FrmImpASCII.ShowDialog()

        If FrmImpASCII.Annulla Then
            FrmImpASCII.Close()
            FrmImpASCII.Dispose()
            Return False
        Else
            If FrmImpASCII.Tipo = 0 Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ImportaTabellaComePuntiTopo(FrmImpASCII.NomiP, FrmImpASCII.Cx, FrmImpASCII.Cy, FrmImpASCII.Cz, FrmImpASCII.Descr, FrmImpASCII.CodeP)
                FrmImpASCII.Close()
                FrmImpASCII.Dispose()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Return True
            ElseIf FrmImpASCII.Tipo = 1 Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ImportaTabellaPuntiCAD(FrmImpASCII.Cx, FrmImpASCII.Cy, FrmImpASCII.Cz)
                FrmImpASCII.Close()
                FrmImpASCII.Dispose()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Return True
            Else
                FrmImpASCII.Close()
                FrmImpASCII.Dispose()
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds one topographic point for each GPS point of the current booklet AttualeTotLib, walking
    ''' its stations and their points from index 1; index 0 of both arrays is never read.
    ''' </summary>
    Public Sub importaGpsComePuntiTopo()
        Dim d As CubeDoc.CubeDocument = getActiveDocument()
        Dim AllLayers = d.GetLayers
        Dim AllPuntiTopo = d.GetPuntiTopo()
        Dim nP As Integer = AllPuntiTopo.GetCount
        Dim nPT As Integer = nP

        Try
            Dim I1, I2, L1 As Integer
            'Rilievi con picchettamento

            For I1 = 1 To LibrettiMisure(AttualeTotLib).PuntiGPS.GetUpperBound(0)
                nP = nP + LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsNomiP.GetUpperBound(0)

                For I2 = 1 To LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsNomiP.GetUpperBound(0)
                    nPT += 1

                    ' nPT starts at the document's point count and rises by one per GPS point, so
                    ' GpsValido records the running number given to the point made from it.
                    LibrettiMisure(AttualeTotLib).PuntiGPS(I1).GpsValido(I2) = nPT
                    Dim xxp As CubeDoc.CubePuntoTopo = AllPuntiTopo.AddNewPoint
                    ' A name the job already holds gets a duplicate number (S1 becomes S1(2)); the
                    ' common-points table then merges or renames the point.
                    xxp.Nome = AllPuntiTopo.FindUniqueDuplicateName(LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsNomiP(I2))
                    xxp.Pos = New CubeDoc.Types.co3d(LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsCoord(I2).x, xxp.Pos.y, xxp.Pos.z)
                    xxp.Pos = New CubeDoc.Types.co3d(xxp.Pos.x, LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsCoord(I2).y, xxp.Pos.z)
                    xxp.Pos = New CubeDoc.Types.co3d(xxp.Pos.x, xxp.Pos.y, LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsCoord(I2).z)

                    xxp.Code = ""
                    xxp.Descrizione = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsCodeP(I2)
                    xxp.Tipo = 1

                    xxp.Layer = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsLayer(I2)

                    xxp.Risorsa = ""

                    xxp.NomeFont = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsNomeFont(I2)
                    xxp.HFont = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsHFont(I2)
                    xxp.OffsetX = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsOffset(I2).x
                    xxp.OffsetY = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsOffset(I2).y
                    xxp.ColoreTxt = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsColoreTxt(I2)
                    xxp.ColoreSimb = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsColoreSimb(I2)
                    xxp.DimSimb = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsDimSimb(I2)
                    xxp.RotSimb = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsRotSimb(I2)

                    xxp.Simbolo = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsSimbolo(I2)
                    xxp.sqmX = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).GpsErr(I2).x
                    xxp.sqmY = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).GpsErr(I2).y
                    xxp.sqmZ = LibrettiMisure(AttualeTotLib).PuntiGPS(I1).GpsErr(I2).z
                    xxp.Sel = False
                    xxp.Etichetta = "[nome]"

                    ' idLibretto, idStaz and idPoint link the new point back to its booklet,
                    ' station and point index.
                    xxp.idLibretto = AttualeTotLib
                    xxp.idStaz = I1
                    xxp.idPoint = I2
                    Try
                        ' For a GPS point flagged with a photo, the first non-deleted GPSPhoto
                        ' entry with the same booklet, station and point supplies Risorsa. An
                        ' error in this lookup leaves Risorsa empty and the loop goes on with the
                        ' next point.
                        If LibrettiMisure(AttualeTotLib).PuntiGPS(I1).gpsPhoto(I2) > 0 Then
                            For L1 = 1 To GPSPhoto.GetUpperBound(0)
                                If GPSPhoto(L1).Delete = 0 Then
                                    If GPSPhoto(L1).IndLibretto = AttualeTotLib And GPSPhoto(L1).IndBase = I1 And GPSPhoto(L1).IndPunto = I2 Then
                                        xxp.Risorsa = GPSPhoto(L1).Photo
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    Catch ex As Exception

                    End Try

                Next
            Next
            ' Salvato is cleared so the document counts as changed. It is not reached when an
            ' exception leaves the loops, because the outer Catch goes straight past it.
            Salvato = False
        Catch ex As Exception

        End Try
        nP = 0
    End Sub

End Class
