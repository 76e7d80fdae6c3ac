' Imports a text drawing file into the active document's plan drawing. The file is a sequence of
' records, each opened by a keyword line (MAPPA, BORDO, TESTO, LINEA, SIMBOLO, FIDUCIALE,
' RIFERIMENTO_RASTER) followed by one value per line. Each record becomes lines, polylines, texts
' or a raster reference on named layers. A companion file with the same name and a "sup" extension
' is read first through leggi_aree; its parcel areas are written next to parcel numbers, and its
' parcel and building totals are checked against what the main file produced. Scratch variables
' such as SizeChar, Rot, PuntoInse and EntColor are shared across records, so a value set by one
' record can be seen by a later one.
Imports System
Imports CubeDoc.DBFunction
Imports CubeDoc.Types
Imports System.Data.SQLite
Imports System.Windows.Forms
Imports System.Text
Imports System.IO

Partial Public Class InOutData

#Region "Var"

#End Region

#Region "Import/Export CXF"

    ''' <summary>
    ''' Runs in four steps. It locates and reads the companion area file, prepares the layers, and
    ''' reads the main file in one forward pass, dispatching on each keyword line. It then reports
    ''' count mismatches and recoverable read errors. An unexpected exception inside any record
    ''' shows a message and ends the import at once. Entities already added stay in the drawing, and
    ''' the final count and error checks are skipped.
    ''' </summary>
    Public Sub ImportaFileCXF(ByVal NomeCXF As String)
        ' Every entity built directly in this method is appended to this drawing of the active
        ' document.
        Dim Disegno As CubeDoc.CubeEntDisPianta = getActiveDocument.GetEntDisPianta
        ' File
        Dim NomeCxfSup As String
        ' Dati
        Dim superfici() As sup_part
        ' Vertex buffer reused by each BORDO and LINEA record. It is resized per record and filled
        ' from index 1, so index 0 is never used.
        Dim vertici() As co2d
        Dim NomeLayoutCXF As String = ""
        ' Parcel and building totals declared by the area file. They are compared with iPart and
        ' iFab only after the whole main file has been read.
        Dim numParticelleSup As Short
        Dim numFabbricatiSup As Short
        ' Variabili comuni
        Dim i, n, n1 As Integer
        ' Local Shorts start at zero. iPart counts parcels that received an area label, and iFab
        ' counts building descriptors ending in "+".
        Dim iPart, iFab As Short
        ' Set when a field line fails controllo_riga. The record is abandoned and a single summary
        ' warning is shown at the end, instead of stopping the import.
        Dim ErroreLettura As Boolean
        ' Variabili CXF
        Dim Linea, Sezione As String
        ' Text size shared by all records. BORDO and TESTO overwrite it from their own scale line
        ' before using it, and FIDUCIALE resets it to 0.003.
        Dim SizeChar As Single
        Dim Rot As Single
        Dim PuntoInse, PuntoFin As co2d
        ' Flag classifies a BORDO descriptor: 1 building (trailing "+"), 2 parcel (default), 3
        ' "ACQUA", 4 "STRADA". Only values 1 and 2 produce a connector line and labels.
        Dim GeomType, NumVertici, Flag As Short
        ' Attr(1) holds the vertex count, and Attr(2) onward hold the extra per-record values read
        ' after it. GeomType is adjusted to equal the number of filled entries.
        Dim Attr() As Short
        ' Set only by LINEA records but also passed to costruisce_bordi. A BORDO record therefore
        ' uses the colour of the most recent LINEA before it, or 0 if none has been read yet.
        Dim EntColor As Short
        Dim NomeRaster As String
        ' Declared with upper bound 4 so the four raster corners can be stored at indices 1 to 4.
        Dim verticiRaster(4) As co2d
        ' Stays True only if the companion file exists. Its name is built below by replacing the
        ' last three characters of NomeCXF with "sup", e.g. "C:\map\A123.cxf" becomes
        ' "C:\map\A123.sup". This assumes a three-character extension.
        Dim SiFileSup As Boolean = True

        'formatto i vari nomi dei file
        NomeCxfSup = Left(NomeCXF, Len(NomeCXF) - 3) & "sup"

        'apro i vari flussi di lettura
        If System.IO.File.Exists(NomeCxfSup) = False Then
            'se non esiste avviso ma importo comunque il file senza i riferimenti ai numeri sugli edifici e alberi
            MessageBox.Show("Il file delle superfici :" & vbCrLf & NomeCxfSup & vbCrLf &
                            "che dovrebbe essere presente nella stessa cartella del file .CXF, non è stato trovato." &
                            " Impossibile importare le superfici", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Without the area file, the import still runs, but parcels get no area labels and the
            ' final count checks are skipped.
            SiFileSup = False
        End If

        'inizializzo le variabili
        ErroreLettura = False
        ' Default text size. It only matters until the first BORDO or TESTO record supplies its
        ' own.
        SizeChar = 0.003
        'compatibilizzo i diversi Layers
        ImpostaLayerCXF()


        ' Gives the areas array a valid element 0 even when the area file is missing. The lookup
        ' loop reads only indices 1 to numParticelleSup, and only when SiFileSup is True.
        ReDim superfici(0)

        ' Must run before the main pass. The MAPPA header is compared with NomeLayoutCXF, and
        ' parcel labels are matched against superfici while the main file is being read.
        If SiFileSup = True Then
            'leggo l'area delle particelle
            leggi_aree(superfici, NomeCxfSup, numParticelleSup, NomeLayoutCXF, numFabbricatiSup)
        End If

        ' Reads with the system's default ANSI code page, so accented characters in labels are
        ' decoded with the machine's regional encoding.
        Dim FilePianta As New System.IO.StreamReader(NomeCXF, System.Text.Encoding.Default)

        ' The Finally block disposes the reader on every exit path. This includes the Exit Sub
        ' inside each record's Catch, which has already disposed it once.
        Try
            ' Each pass reads one line and treats it as a possible record keyword. Lines matching
            ' no Case, such as unread fields of skipped symbols, are silently passed over.
            Do While FilePianta.EndOfStream = False
                'stabilisco qual'è la sezione corrente
                Sezione = FilePianta.ReadLine()

' Target for recovery. When a field line fails controllo_riga, that same line is re-tested here as
' a keyword. A truncated record can thus resynchronise on the next record header, and if the line
' is not a keyword, the loop reads on.
SelectSezione:
                ' Keywords are matched exactly and case-sensitively. Each one is also accepted
                ' with a trailing backslash.
                Select Case Sezione
                    Case "MAPPA"
                        Try
                            'leggo l'intestazione
                            Sezione = FilePianta.ReadLine()
                            ' The second line of MAPPA is a header code. When an area file was
                            ' loaded, a mismatch with its code only warns, because the areas may
                            ' belong to a different sheet.
                            If controllo_riga(Sezione) Then
                                If SiFileSup And Sezione <> NomeLayoutCXF Then
                                    MessageBox.Show("Il file .sup trovato non dispone dello stesso codice del file .cxf, probabile che le aree delle particelle siano errate.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End If
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                'determino lo scale factor
                                n = Val(Sezione)
                                ' Zero or a non-numeric line leaves the drawing scale unchanged.
                                If n > 0 Then
                                    'porto lo scale factor dell'applicativo uguale a quello del file .CXF
                                    MessageBox.Show("Per una corretta visualizzazione dei testi, la grafica verrà portata in scala 1 :" & n.ToString.Trim & " , ovvero la stessa scala presente nel file CXF.", "Imposta scala", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' The message above tells the user that the scale will become
                                    ' 1:n. This call passes n to the host command with code 23.
                                    rito.ExternalCommand(23, n)
                                End If
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                        Catch ex As Exception
                            ' Shown for any unexpected exception in this record. The same handler
                            ' is repeated for every record type.
                            MessageBox.Show("Errore inaspettato nella lettura del file CXF " & vbCrLf &
                                                ex.Message, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            ' Leaving here bypasses the area count checks and the ErroreLettura
                            ' summary at the end of the method.
                            FilePianta.Dispose()
                            Exit Sub
                        End Try
                    ' A BORDO record carries a descriptor, a text scale, an angle, a label point,
                    ' a second point, an attribute count, a vertex count, optional attribute
                    ' values, and then the vertex coordinates.
                    Case "BORDO", "BORDO\"
                        Try
                            'leggo il descrittore
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                Linea = Sezione.Trim
                                ' A plain descriptor is a parcel number.
                                Flag = 2
                                ' A trailing "+" marks a building. For example, "45+" becomes
                                ' Linea "45" with Flag 1, and iFab is incremented even if a later
                                ' field of this record fails.
                                If Sezione.Trim.EndsWith("+") Then
                                    Linea = Left(Linea, Len(Linea) - 1)
                                    Flag = 1
                                    iFab = iFab + 1
                                End If
                                ' These fixed descriptors override the default parcel flag, which
                                ' suppresses the connector line and the labels.
                                If Linea = "ACQUA" Then Flag = 3
                                If Linea = "STRADA" Then Flag = 4
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            'leggo lo scale factor
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                ' Scale value divided by 6000. For example, 18 gives 0.003, the
                                ' default size.
                                SizeChar = CSng(Val(Sezione) / 6000)
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            'leggo l'angolazzione del testo
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                ' Used directly with Math.Cos and Math.Sin below, so the angle in
                                ' the file is taken as radians.
                                Rot = CSng(Val(Sezione))
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            'leggo il punto di inserimento
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                PuntoInse.x = Val(Sezione)
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                PuntoInse.y = Val(Sezione)
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            'leggo il punto finale
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                PuntoFin.x = Val(Sezione)
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                ' For ACQUA and STRADA records, the y line is still consumed to
                                ' keep the record aligned, but it is not stored. PuntoFin.y keeps
                                ' its previous value and nothing is drawn.
                                If Flag <= 2 Then
                                    PuntoFin.y = Val(Sezione)
                                    ' A connector line from the label point to the second point is
                                    ' drawn only when the two points differ by more than Teta on
                                    ' at least one axis.
                                    If Math.Abs(PuntoInse.x - PuntoFin.x) > Teta Or Math.Abs(PuntoInse.y - PuntoFin.y) > Teta Then
                                        Dim NewEnt As Integer = Disegno.GetCount + 1
                                        Dim DxfEntity As CubeDoc.Types.Disegno
                                        DxfEntity = Disegno.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
                                        ' Entity vertex arrays are used from index 1. Num gives
                                        ' how many entries are valid.
                                        ReDim DxfEntity.Vertex(2)
                                        DxfEntity.Num = 2
                                        DxfEntity.StriNomi = ""
                                        DxfEntity.Stri = ""
                                        DxfEntity.Vertex(1).x = PuntoInse.x
                                        DxfEntity.Vertex(1).y = PuntoInse.y
                                        DxfEntity.Vertex(2).x = PuntoFin.x
                                        DxfEntity.Vertex(2).y = PuntoFin.y
                                        DxfEntity.Colore = -1
                                        DxfEntity.TipoLin = -1
                                        DxfEntity.Spessore = -1
                                        DxfEntity.Layer = LayerByName("LINEE_GENERICHE", False)
                                    End If
                                    'compongo il punto di inserimento del testo
                                    PuntoInse.x = PuntoInse.x - (SizeChar * CharFact * Math.Cos(Rot))
                                    ' Together with the x line above, moves the label point back
                                    ' by SizeChar*CharFact along the original angle. For Rot = 0,
                                    ' only x decreases, by that amount.
                                    PuntoInse.y = PuntoInse.y - (SizeChar * CharFact * Math.Sin(Rot))
                                    ' Converts the angle to the opposite rotation sense before it
                                    ' is used for text. For example, 0.5 becomes about 5.783; zero
                                    ' is left as zero rather than becoming 2π.
                                    If Rot <> 0.0F Then Rot = CSng((2 * Math.PI) - Rot)
                                    ' Parcels and buildings get their number on separate layers.
                                    ' Only one of these two calls can run, because Flag is 1 or 2
                                    ' here.
                                    If Flag = 2 Then aggiungi_testo(Linea, PuntoInse, Rot, "NUMERI_PARTICELLE", SizeChar)
                                    If Flag = 1 Then aggiungi_testo(Linea, PuntoInse, Rot, "NUMERI_FABBRICATI", SizeChar)
                                    ' Only parcels get an area label, and only when the area file
                                    ' was loaded.
                                    If SiFileSup And Flag = 2 Then
                                        'se c'è il file con le superfici  cerco il valore da porre accanto al numero di particella
                                        For n1 = 1 To numParticelleSup
                                            ' Linear search that stops at the first match, so a
                                            ' parcel listed twice in the area file uses its first
                                            ' area. A parcel with no entry gets no area label.
                                            If superfici(n1).particella = Linea Then
                                                Linea = superfici(n1).superficie.ToString.Trim
                                                Linea = "(" & Linea & " mq)"
                                                ' 2π minus the converted Rot gives back the original
                                                ' angle. The area label therefore sits a further
                                                ' 2*SizeChar*CharFact back along the same direction
                                                ' as the number.
                                                PuntoInse.x = PuntoInse.x - (2 * SizeChar * CharFact * Math.Cos((2 * Math.PI) - Rot))
                                                PuntoInse.y = PuntoInse.y - (2 * SizeChar * CharFact * Math.Sin((2 * Math.PI) - Rot))
                                                aggiungi_testo(Linea, PuntoInse, Rot, "AREE_PARTICELLE", SizeChar)
                                                ' Counts only parcels whose area was found. The
                                                ' total is compared with the area file's declared
                                                ' count after the import.
                                                iPart = iPart + 1
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            'leggo il file attr
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                ' Number of additional attribute values that follow the vertex
                                ' count.
                                GeomType = CShort(Val(Sezione))
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            'leggo il numero di vertici
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                NumVertici = CShort(Val(Sezione))
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            'leggo il layer
                            If GeomType > 0 Then
                                ' Example: GeomType 2 and NumVertici 20 give Attr indices 0 to 3.
                                ' Attr(1) = 20, the loop reads Attr(2) and Attr(3), and GeomType
                                ' becomes 3.
                                ReDim Attr(GeomType + 1)
                                ' Sezione still holds the vertex-count line at this point, so
                                ' Attr(1) always equals NumVertici.
                                Attr(1) = CShort(Val(Sezione))
                                For i = 2 To GeomType + 1
                                    Sezione = FilePianta.ReadLine
                                    If controllo_riga(Sezione) Then
                                        Attr(i) = CShort(Val(Sezione))
                                    Else
                                        ErroreLettura = True
                                        GoTo SelectSezione
                                    End If
                                Next
                                ' After this, GeomType equals the number of filled Attr entries,
                                ' which is the count passed to costruisce_bordi.
                                GeomType = GeomType + 1
                            Else
                                ReDim Attr(1)
                                Attr(1) = CShort(Val(Sezione))
                                GeomType = 1
                            End If
                            'leggo la lista dei vertici
                            ReDim vertici(NumVertici)
                            ' Each vertex takes two lines, x then y. A failed line abandons the
                            ' record, and the vertices read so far are discarded.
                            For n = 1 To NumVertici
                                Sezione = FilePianta.ReadLine
                                If controllo_riga(Sezione) Then
                                    vertici(n).x = Val(Sezione)
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                Sezione = FilePianta.ReadLine
                                If controllo_riga(Sezione) Then
                                    vertici(n).y = Val(Sezione)
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                            Next
                            ' Outlines with three or fewer vertices are read to keep the file
                            ' aligned but are not drawn.
                            If NumVertici > 3 Then
                                ' EntColor is whatever the last LINEA record set; BORDO records
                                ' never change it.
                                costruisce_bordi(vertici, NumVertici, Attr, GeomType, Flag, EntColor)
                            End If
                        Catch ex As Exception
                            MessageBox.Show("Errore inaspettato nella lettura del file CXF " & vbCrLf &
                                                ex.Message, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            FilePianta.Dispose()
                            Exit Sub
                        End Try
                    ' A TESTO record carries the string, a scale, an angle and the insertion
                    ' point. The point shift and angle conversion are the same as for BORDO
                    ' labels.
                    Case "TESTO", "TESTO\"
                        Try
                            ' Leggo la stringa
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                Linea = Sezione.Trim
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            'leggo lo scale factor
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                SizeChar = CSng(Val(Sezione) / 6000)
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            'leggo l'angolazzione del testo
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                Rot = CSng(Val(Sezione))
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            'leggo il punto di inserimento
                            Sezione = FilePianta.ReadLine()
                            If controllo_riga(Sezione) Then
                                PuntoInse.x = Val(Sezione)
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                PuntoInse.y = Val(Sezione)
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            ' Same back-shift along the original angle as for BORDO labels. It
                            ' must happen before Rot is converted on the next line.
                            PuntoInse.x = PuntoInse.x - (SizeChar * CharFact * Math.Cos(Rot))
                            PuntoInse.y = PuntoInse.y - (SizeChar * CharFact * Math.Sin(Rot))
                            If Rot <> 0.0F Then Rot = CSng((2 * Math.PI) - Rot)
                            ' Free text always goes to the generic text layer, whatever the record
                            ' content.
                            aggiungi_testo(Linea, PuntoInse, Rot, "TESTI_GENERICI", SizeChar)
                        Catch ex As Exception
                            MessageBox.Show("Errore inaspettato nella lettura del file CXF " & vbCrLf &
                                                ex.Message, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            FilePianta.Dispose()
                            Exit Sub
                        End Try
                    ' A LINEA record carries a colour value, a vertex count and x/y lines for each
                    ' vertex.
                    Case "LINEA", "LINEA\"
                        Try
                            'leggo il layout selezionato
                            Sezione = FilePianta.ReadLine
                            If controllo_riga(Sezione) Then
                                ' Stored in the shared EntColor, so it also affects later BORDO
                                ' records.
                                EntColor = CShort(Val(Sezione))
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            'leggo il numero di vertici
                            Sezione = FilePianta.ReadLine()
                            If controllo_riga(Sezione) Then
                                NumVertici = CShort(Val(Sezione))
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            'leggo la lista dei vertici
                            ReDim vertici(NumVertici)
                            For n = 1 To NumVertici
                                Sezione = FilePianta.ReadLine
                                If controllo_riga(Sezione) Then
                                    vertici(n).x = Val(Sezione)
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                Sezione = FilePianta.ReadLine
                                If controllo_riga(Sezione) Then
                                    vertici(n).y = Val(Sezione)
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                            Next
                            ' A single point cannot form a segment, so records with fewer than two
                            ' vertices are read and then dropped.
                            If NumVertici >= 2 Then
                                'importo le linee solo se sono due o più punti
                                CostruisciLinee(vertici, NumVertici, "LINEE_GENERICHE", EntColor)
                            End If
                        Catch ex As Exception
                            MessageBox.Show("Errore inaspettato nella lettura del file CXF " & vbCrLf &
                                                ex.Message, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            FilePianta.Dispose()
                            Exit Sub
                        End Try
                    ' The first line is a symbol code. Codes not handled below consume only that
                    ' line. Their remaining lines are then met by the main loop as non-keywords
                    ' and skipped.
                    Case "SIMBOLO", "SIMBOLO\"
                        Try
                            Sezione = FilePianta.ReadLine()
                            If controllo_riga(Sezione) Then
                                Linea = Trim(Sezione)
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            ' Codes 1 and 3 draw a cross of two lines on PARAMETRI, each of
                            ' half-length CharFact*0.004 and centred on the point. The angle is
                            ' read but not applied, so the cross is always axis-aligned.
                            If Linea = "3" Or Linea = "1" Then
                                'lettura angolo
                                Sezione = FilePianta.ReadLine()
                                If controllo_riga(Sezione) Then
                                    Rot = CSng(Val(Sezione))
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                'lettura punto
                                Sezione = FilePianta.ReadLine()
                                If controllo_riga(Sezione) Then
                                    PuntoInse.x = Val(Sezione)
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                Sezione = FilePianta.ReadLine()
                                If controllo_riga(Sezione) Then
                                    PuntoInse.y = Val(Sezione)
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                n = Disegno.GetCount + 1
                                Dim DxfEntity As CubeDoc.Types.Disegno
                                DxfEntity = Disegno.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
                                ReDim DxfEntity.Vertex(2)
                                DxfEntity.Num = 2
                                DxfEntity.StriNomi = ""
                                DxfEntity.Stri = ""
                                ' The horizontal arm runs from x - 0.004*CharFact to x +
                                ' 0.004*CharFact at the point's y.
                                DxfEntity.Vertex(1).x = PuntoInse.x - (CharFact * 0.004)
                                DxfEntity.Vertex(1).y = PuntoInse.y
                                DxfEntity.Vertex(2).x = PuntoInse.x + (CharFact * 0.004)
                                DxfEntity.Vertex(2).y = PuntoInse.y
                                DxfEntity.Colore = -1
                                DxfEntity.TipoLin = -1
                                DxfEntity.Spessore = -1
                                DxfEntity.Layer = LayerByName("PARAMETRI", False)
                                'creo il parametro verticale
                                n = Disegno.GetCount + 1
                                Dim DxfEntity1 As CubeDoc.Types.Disegno
                                DxfEntity1 = Disegno.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
                                ReDim DxfEntity1.Vertex(2)
                                DxfEntity1.Num = 2
                                DxfEntity1.StriNomi = ""
                                DxfEntity1.Stri = ""
                                DxfEntity1.Vertex(1).x = PuntoInse.x
                                DxfEntity1.Vertex(1).y = PuntoInse.y - (CharFact * 0.004)
                                DxfEntity1.Vertex(2).x = PuntoInse.x
                                DxfEntity1.Vertex(2).y = PuntoInse.y + (CharFact * 0.004)
                                DxfEntity1.Colore = -1
                                DxfEntity1.TipoLin = -1
                                DxfEntity1.Spessore = -1
                                DxfEntity1.Layer = LayerByName("PARAMETRI", False)
                            End If
                            ' Code 14 draws a six-vertex zigzag polyline on GRAFFE, rotated by Rot
                            ' and symmetric about the point.
                            If Linea = "14" Then
                                'lettura angolo
                                Sezione = FilePianta.ReadLine()
                                If controllo_riga(Sezione) Then
                                    Rot = CSng(Val(Sezione))
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                'lettura punto
                                Sezione = FilePianta.ReadLine()
                                If controllo_riga(Sezione) Then
                                    PuntoInse.x = Val(Sezione)
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                Sezione = FilePianta.ReadLine()
                                If controllo_riga(Sezione) Then
                                    PuntoInse.y = Val(Sezione)
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                n = Disegno.GetCount + 1
                                Dim DxfEntity As CubeDoc.Types.Disegno
                                DxfEntity = Disegno.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
                                ReDim DxfEntity.Vertex(6)
                                DxfEntity.Num = 6
                                DxfEntity.StriNomi = ""
                                DxfEntity.Stri = ""
                                DxfEntity.Colore = -1
                                DxfEntity.TipoLin = -1
                                DxfEntity.Spessore = -1
                                DxfEntity.Layer = LayerByName("GRAFFE", False)
                                ' Along Rot, the vertices fall at -2.414, -1.707, -0.707, +0.707,
                                ' +1.707 and +2.414 thousandths (times CharFact). Across Rot, they
                                ' fall at 0, +0.707, +0.707, -0.707, -0.707 and 0.
                                DxfEntity.Vertex(1).x = PuntoInse.x + CharFact * 0.002414 * Math.Cos(Rot + Math.PI)
                                DxfEntity.Vertex(1).y = PuntoInse.y + CharFact * 0.002414 * Math.Sin(Rot + Math.PI)
                                DxfEntity.Vertex(2).x = DxfEntity.Vertex(1).x + CharFact * 0.001 * Math.Cos(Rot + Math.PI / 4)
                                DxfEntity.Vertex(2).y = DxfEntity.Vertex(1).y + CharFact * 0.001 * Math.Sin(Rot + Math.PI / 4)
                                DxfEntity.Vertex(3).x = DxfEntity.Vertex(2).x + CharFact * 0.001 * Math.Cos(Rot)
                                DxfEntity.Vertex(3).y = DxfEntity.Vertex(2).y + CharFact * 0.001 * Math.Sin(Rot)
                                DxfEntity.Vertex(4).x = DxfEntity.Vertex(3).x + CharFact * 0.002 * Math.Cos(Rot - Math.PI / 4)
                                DxfEntity.Vertex(4).y = DxfEntity.Vertex(3).y + CharFact * 0.002 * Math.Sin(Rot - Math.PI / 4)
                                DxfEntity.Vertex(5).x = DxfEntity.Vertex(4).x + CharFact * 0.001 * Math.Cos(Rot)
                                DxfEntity.Vertex(5).y = DxfEntity.Vertex(4).y + CharFact * 0.001 * Math.Sin(Rot)
                                ' The end point is set directly from the insertion point, not from
                                ' vertex 5. 0.002414 = 0.001 + 2*0.000707, so the last segment
                                ' repeats the first, at 45° with length 0.001.
                                DxfEntity.Vertex(6).x = PuntoInse.x + CharFact * 0.002414 * Math.Cos(Rot)
                                DxfEntity.Vertex(6).y = PuntoInse.y + CharFact * 0.002414 * Math.Sin(Rot)
                                DxfEntity.Flag = 0
                            End If
                            ' Code 9 draws the same zigzag as code 14 at three quarters of its
                            ' size.
                            If Linea = "9" Then
                                'lettura angolo
                                Sezione = FilePianta.ReadLine()
                                If controllo_riga(Sezione) Then
                                    Rot = CSng(Val(Sezione))
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                'lettura punto
                                Sezione = FilePianta.ReadLine()
                                If controllo_riga(Sezione) Then
                                    PuntoInse.x = Val(Sezione)
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                Sezione = FilePianta.ReadLine()
                                If controllo_riga(Sezione) Then
                                    PuntoInse.y = Val(Sezione)
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                n = Disegno.GetCount + 1
                                Dim DxfEntity As CubeDoc.Types.Disegno
                                DxfEntity = Disegno.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
                                ReDim DxfEntity.Vertex(6)
                                DxfEntity.Num = 6
                                DxfEntity.StriNomi = ""
                                DxfEntity.Stri = ""
                                DxfEntity.Colore = -1
                                DxfEntity.TipoLin = -1
                                DxfEntity.Spessore = -1
                                DxfEntity.Layer = LayerByName("GRAFFE", False)
                                ' 0.00181 is about 0.00075 + 2*0.00075*0.7071, so both ends keep
                                ' the 45° segment of length 0.00075.
                                DxfEntity.Vertex(1).x = PuntoInse.x + CharFact * 0.00181 * Math.Cos(Rot + Math.PI)
                                DxfEntity.Vertex(1).y = PuntoInse.y + CharFact * 0.00181 * Math.Sin(Rot + Math.PI)
                                DxfEntity.Vertex(2).x = DxfEntity.Vertex(1).x + CharFact * 0.00075 * Math.Cos(Rot + Math.PI / 4)
                                DxfEntity.Vertex(2).y = DxfEntity.Vertex(1).y + CharFact * 0.00075 * Math.Sin(Rot + Math.PI / 4)
                                DxfEntity.Vertex(3).x = DxfEntity.Vertex(2).x + CharFact * 0.00075 * Math.Cos(Rot)
                                DxfEntity.Vertex(3).y = DxfEntity.Vertex(2).y + CharFact * 0.00075 * Math.Sin(Rot)
                                DxfEntity.Vertex(4).x = DxfEntity.Vertex(3).x + CharFact * 0.0015 * Math.Cos(Rot - Math.PI / 4)
                                DxfEntity.Vertex(4).y = DxfEntity.Vertex(3).y + CharFact * 0.0015 * Math.Sin(Rot - Math.PI / 4)
                                DxfEntity.Vertex(5).x = DxfEntity.Vertex(4).x + CharFact * 0.00075 * Math.Cos(Rot)
                                DxfEntity.Vertex(5).y = DxfEntity.Vertex(4).y + CharFact * 0.00075 * Math.Sin(Rot)
                                DxfEntity.Vertex(6).x = PuntoInse.x + CharFact * 0.00181 * Math.Cos(Rot)
                                DxfEntity.Vertex(6).y = PuntoInse.y + CharFact * 0.00181 * Math.Sin(Rot)
                                DxfEntity.Flag = 0
                            End If
                            ' Codes 5, 6 and 7 draw one segment on LINEE_GENERICHE, centred on the
                            ' point along Rot, with half-length 0.0025*CharFact.
                            If Linea = "5" Or Linea = "6" Or Linea = "7" Then
                                'lettura angolo
                                Sezione = FilePianta.ReadLine()
                                If controllo_riga(Sezione) Then
                                    Rot = CSng(Val(Sezione))
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                'lettura punto
                                Sezione = FilePianta.ReadLine()
                                If controllo_riga(Sezione) Then
                                    PuntoInse.x = Val(Sezione)
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                Sezione = FilePianta.ReadLine()
                                If controllo_riga(Sezione) Then
                                    PuntoInse.y = Val(Sezione)
                                Else
                                    ErroreLettura = True
                                    GoTo SelectSezione
                                End If
                                n = Disegno.GetCount + 1
                                Dim DxfEntity As CubeDoc.Types.Disegno
                                DxfEntity = Disegno.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
                                ReDim DxfEntity.Vertex(2)
                                DxfEntity.Num = 2
                                DxfEntity.StriNomi = ""
                                DxfEntity.Stri = ""
                                DxfEntity.Vertex(1).x = PuntoInse.x - 0.0025 * CharFact * Math.Cos(Rot)
                                DxfEntity.Vertex(1).y = PuntoInse.y - 0.0025 * CharFact * Math.Sin(Rot)
                                DxfEntity.Vertex(2).x = PuntoInse.x + 0.0025 * CharFact * Math.Cos(Rot)
                                DxfEntity.Vertex(2).y = PuntoInse.y + 0.0025 * CharFact * Math.Sin(Rot)
                                DxfEntity.Colore = -1
                                DxfEntity.TipoLin = -1
                                DxfEntity.Spessore = -1
                                DxfEntity.Layer = LayerByName("LINEE_GENERICHE", False)
                            End If
                        Catch ex As Exception
                            MessageBox.Show("Errore inaspettato nella lettura del file CXF " & vbCrLf &
                                                ex.Message, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            FilePianta.Dispose()
                            Exit Sub
                        End Try
                    ' A FIDUCIALE record carries a number, an unused line, and the point. It
                    ' produces a text entity created here and a label added through
                    ' aggiungi_testo, both on FIDUCIALI.
                    Case "FIDUCIALE", "FIDUCIALE\"
                        Try
                            Sezione = FilePianta.ReadLine()
                            If controllo_riga(Sezione) Then
                                Linea = Trim(Sezione)
                                ' Pads single-character numbers to two characters. For example,
                                ' "7" becomes "PF07", "12" becomes "PF12", and "123" stays as
                                ' "PF123".
                                If Len(Linea) = 1 Then Linea = "0" & Linea
                                Linea = "PF" & Linea
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            ' This line is validated but its value is discarded.
                            Sezione = FilePianta.ReadLine()
                            If controllo_riga(Sezione) = False Then
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            Sezione = FilePianta.ReadLine()
                            If controllo_riga(Sezione) Then
                                PuntoInse.x = Val(Sezione)
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            Sezione = FilePianta.ReadLine()
                            If controllo_riga(Sezione) Then
                                PuntoInse.y = Val(Sezione)
                            Else
                                ErroreLettura = True
                                GoTo SelectSezione
                            End If
                            n = Disegno.GetCount + 1
                            Dim DxfEntity As CubeDoc.Types.Disegno
                            ' The text entity stores the point in Vertex(1) and 0.003*CharFact in
                            ' Vertex(2).x.
                            DxfEntity = Disegno.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Text)
                            ReDim DxfEntity.Vertex(2)
                            DxfEntity.Num = 2
                            DxfEntity.StriNomi = ""
                            DxfEntity.Stri = ""
                            DxfEntity.Vertex(1).x = PuntoInse.x
                            DxfEntity.Vertex(1).y = PuntoInse.y
                            DxfEntity.Vertex(2).x = 0.003 * CharFact
                            DxfEntity.Colore = -1
                            DxfEntity.TipoLin = -1
                            DxfEntity.Spessore = -1
                            DxfEntity.Layer = LayerByName("FIDUCIALI", False)
                            ' Fixed angle and size for these labels. The shared SizeChar stays at
                            ' 0.003 until the next BORDO or TESTO record.
                            Rot = 0.0F
                            SizeChar = 0.003
                            'aggiungo il testo fiduciale
                            aggiungi_testo(Linea, PuntoInse, Rot, "FIDUCIALI", SizeChar)
                        Catch ex As Exception
                            MessageBox.Show("Errore inaspettato nella lettura del file CXF " & vbCrLf &
                                                ex.Message, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            FilePianta.Dispose()
                            Exit Sub
                        End Try
                    ' A RIFERIMENTO_RASTER record carries a file name and four corner points.
                    ' Unlike the other records, none of its lines pass through controllo_riga.
                    Case "RIFERIMENTO_RASTER", "RIFERIMENTO_RASTER\"
                        Try
                            ' Leggo il nome del raster
                            Sezione = FilePianta.ReadLine
                            ' The name is resolved against the folder of the main file, including
                            ' its trailing backslash. For example, "C:\map\A.cxf" plus "img.tif"
                            ' gives "C:\map\img.tif".
                            NomeRaster = Left(NomeCXF, InStrRev(NomeCXF, "\", , CompareMethod.Binary)) & Sezione
                            If Not System.IO.File.Exists(NomeRaster) Then
                                MessageBox.Show("Il file raster non è stato trovato." & " Copiare il file raster nella stessa cartella del file CXF", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                ' The eight coordinate lines are left unread. The main loop then
                                ' takes them as non-keyword lines and skips them.
                                Continue Do
                            End If
                            ' Leggo le  coordinate dei 4 bordi
                            Sezione = FilePianta.ReadLine
                            ' An empty or non-numeric line yields 0 from Val, so a malformed
                            ' corner becomes 0 instead of raising an error.
                            verticiRaster(1).x = Val(Sezione)
                            Sezione = FilePianta.ReadLine
                            verticiRaster(1).y = Val(Sezione)
                            Sezione = FilePianta.ReadLine
                            verticiRaster(2).x = Val(Sezione)
                            Sezione = FilePianta.ReadLine
                            verticiRaster(2).y = Val(Sezione)
                            Sezione = FilePianta.ReadLine
                            verticiRaster(3).x = Val(Sezione)
                            Sezione = FilePianta.ReadLine
                            verticiRaster(3).y = Val(Sezione)
                            Sezione = FilePianta.ReadLine
                            verticiRaster(4).x = Val(Sezione)
                            Sezione = FilePianta.ReadLine
                            verticiRaster(4).y = Val(Sezione)
                            ' Corners are passed in file order at indices 1 to 4.
                            CaricaRasterCXF(NomeRaster, verticiRaster)
                        Catch ex As Exception
                            MessageBox.Show("Errore inaspettato nella lettura del file CXF " & vbCrLf &
                                                ex.Message, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            FilePianta.Dispose()
                            Exit Sub
                        End Try
                End Select
            Loop
        Finally
            ' Runs after normal completion and after each Catch, so the reader is released on
            ' every path out of the loop.
            If Not FilePianta Is Nothing Then DirectCast(FilePianta, IDisposable).Dispose()
        End Try

        ' The count checks run only when the area file was loaded, because both totals come from
        ' it.
        If SiFileSup = True Then
            ' A shortfall means some parcels had no matching entry in the area file, or the file's
            ' declared total differs from its contents.
            If iPart <> numParticelleSup Then
                MessageBox.Show("Il numero di particelle dichiarato nel file .SUP non corrisponde al numero di particelle effettivamente trovato nel file .CXF." &
                                            " Probabile che qualche particella risulti priva del valore dell'area.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            ' iFab counts every "+" descriptor, including those in records abandoned later, so a
            ' partly read record still counts here.
            If iFab <> numFabbricatiSup Then
                MessageBox.Show("Il numero di fabricati inserito nel file .SUP " & numFabbricatiSup.ToString.Trim & " non corrisponde al numero di fabbricati effettivamente trovato nel file .CXF " & iFab.ToString.Trim, "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

        ' A single warning covers all abandoned records. The entities that were read successfully
        ' remain in the drawing.
        If ErroreLettura Then
            MessageBox.Show("L'importazione è avvenuta con alcuni errori, probabile che nella grafica manchi qualche entità (particella, fabbricato, ecc.)", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

#End Region

End Class
