Imports System.Text
Imports AppShared

Partial Public Class frm_leggeFileLibretto
    Inherits System.Windows.Forms.Form

#Region "Dichiarazione variabili"
    '-----------------------------------------------------------------------------------
#End Region

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public Sub EsportaLIbrettoInIDX()
        Dim NFile As String = ""
        NomeLibrettoEsportato("idx", NFile)
        ' An empty NFile means no file was chosen, so nothing is written.
        If NFile = "" Then Exit Sub
        ' All the numbering depends on boxPoint, so it is filled before anything else when it
        ' is empty.
        If boxPoint.Count = 0 Then
            RiempieBoxPoint()
        End If
        'Ora mi trovo il numero dei punti massimo
        Dim im As Integer
        ' K ends one wider than the digit count of boxPoint.Count and sets the PadLeft width
        ' of every PointNo column. For example, 250 points gives 250, 25, 2.5, 0.25, so K = 4.
        ' With no points, K = 2.
        Dim ia As Single = boxPoint.Count
        Dim K As Integer = 1
        Do
            K = K + 1
            ia = ia / 10
        Loop Until ia < 1

        Dim NumerrStaz As Integer
        Dim numMisure As Integer
        ' If FieldBook is Nothing, the Length call throws. The export then ends before any
        ' file is opened.
        Try
            NumerrStaz = FieldBook.Length
        Catch ex As Exception
            Exit Sub
        End Try
        Dim c5 As String = vbTab
        ' False overwrites an existing file. Encoding.Default writes in the system ANSI code
        ' page.
        Dim sw As New IO.StreamWriter(NFile, False, Encoding.Default)

        sw.WriteLine("HEADER")
        sw.WriteLine(c5 & "VERSION 1.0 ")
        If Strumento <> "" Then
            sw.WriteLine(vbTab & "SYSTEM" & c5 & """" & Strumento & """")
        End If
        sw.WriteLine(c5 & "UNITS")
        Dim UnitaAngolare As String = "GRADS"
        ' Any value other than 1 declares angles in gradians.
        If (ComeRappresento = 1) Then UnitaAngolare = "DMS"
        sw.WriteLine(c5 & c5 & "ANGULAR" & c5 & UnitaAngolare)
        sw.WriteLine(c5 & c5 & "LINEAR" & c5 & "METRE")
        sw.WriteLine(c5 & c5 & "TEMP" & c5 & "CELSIUS")
        sw.WriteLine(c5 & c5 & "PRESS" & c5 & "MMHG")
        sw.WriteLine(c5 & c5 & "TIME" & c5 & "DMY")
        sw.WriteLine(c5 & "END UNITS")
        'Mi trovo un tempo misura per il progetto.....
        TempoMisura = ""
        Dim i1 As Integer
        i1 = 0
        ' This picks the CREATION_DATE. It is the first non-empty measurement time found in
        ' station order. If there is none, the date stays empty.
        Do
            i1 = i1 + 1
            If i1 > NumerrStaz Then Exit Do
            ' Names made only of blanks are skipped here. The later loops compare without
            ' Trim, so those stations still get written there.
            If FieldBook(i1 - 1).NomeStazione.Trim <> "" Then   'solo se il nome della stazione è non vuoto
                Try
                    ' If NomePunto is Nothing, Length throws. The station is then treated as
                    ' having no measurements.
                    numMisure = FieldBook(i1 - 1).NomePunto.Length 'numero di misure di quella stazione
                Catch ex As Exception
                    numMisure = 0
                End Try
                For j = 1 To numMisure 'questo è il ciclo delle misure della stazione
                    ' In Visual Basic a Nothing string compares equal to "", so missing point
                    ' names are skipped the same way as empty ones.
                    If FieldBook(i1 - 1).NomePunto(j - 1) <> "" Then 'se la misura è vuota non si prende in considerazione.
                        If FieldBook(i1 - 1).TempoMisura(j - 1).Trim <> "" Then
                            TempoMisura = FieldBook(i1 - 1).TempoMisura(j - 1)
                            Exit Do
                        End If
                    End If
                Next 'fine ciclo misure della stazione
            End If
        Loop      'fine ciclo stazioni

        'Adesso comincio a scrivere...
        sw.WriteLine(c5 & "PROJECT")
        sw.WriteLine(c5 & c5 & "NAME" & c5 & """" & NomeLibretto & """")
        sw.WriteLine(c5 & c5 & "OPERATOR" & c5 & """" & Operatore & """")
        ' Every time TempoMisura is assigned, this call runs before the value is written. Keep
        ' that order wherever a date field is added.
        ComponeTempoMisura()
        sw.WriteLine(c5 & c5 & "CREATION_DATE" & c5 & TempoMisura)
        sw.WriteLine(c5 & "END PROJECT")
        sw.WriteLine("END HEADER")
        ' This list holds every name already written to POINTS, stations and targets together.
        ' Each name gets one line only, so a target named like an earlier station is not
        ' written again.
        Dim ArrListStazioni As New ArrayList
        ArrListStazioni.Clear()
        sw.WriteLine("DATABASE")
        sw.WriteLine(c5 & "POINTS(PointNo, PointID, East, North, Elevation, Code, Date, CLASS)")
        ' Each exit below puts the cursor back to the default.
        Me.Cursor = Cursors.WaitCursor
        Dim T1 As String = ""
        Dim i As Long = 0
        For i1 = 1 To NumerrStaz 'ciclo che costruisce le stazioni
            If FieldBook(i1 - 1).NomeStazione <> "" Then 'solo se il nome della stazione è non vuoto
                'se la stazione non c'è nella lista allora scrivo, se no no... ricerco nell'arraylist
                Dim NonInLista As Boolean = True
                ' Only a match matters here, so the scan direction does not change the result.
                For im = ArrListStazioni.Count To 1 Step -1
                    If FieldBook(i1 - 1).NomeStazione = ArrListStazioni(im - 1) Then
                        NonInLista = False
                        Exit For
                    End If
                Next
                If NonInLista = True Then  'stazione non presente nell'Array List
                    'Estrapolo il numero della stazione
                    i = 0
                    ' PointNo is the 1-based position of the name in boxPoint. SETUP and SLOPE
                    ' search boxPoint the same way, so their numbers match the POINTS lines. A
                    ' result of 0 means the name is missing, and the export stops.
                    For im = 1 To boxPoint.Count
                        If FieldBook(i1 - 1).NomeStazione = boxPoint(im - 1) Then
                            i = im
                            Exit For
                        End If
                    Next
                    If i = 0 Then
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    'cerco una data/ora da mettere nel file IDX.......
                    TempoMisura = ""
                    'individuo tempo misure
                    im = 0
                    Do
                        im = im + 1
                        If im > NumerrStaz Then Exit Do
                        ' A station's date is taken from another station that sighted it as a
                        ' target, never from its own measurements. If no station sighted it,
                        ' TempoMisura stays empty and the Date field is written blank.
                        If im = i1 Then Continue Do 'Questo punto è importante
                        If FieldBook(im - 1).NomeStazione.Trim <> "" Then   'solo se il nome della stazione è non vuoto
                            Try
                                numMisure = FieldBook(im - 1).NomePunto.Length 'numero di misure di quella stazione
                            Catch ex As Exception
                                numMisure = 0
                            End Try
                            For j = 1 To numMisure 'questo è il ciclo delle misure della stazione
                                If FieldBook(im - 1).NomePunto(j - 1) = FieldBook(i1 - 1).NomeStazione Then
                                    If FieldBook(im - 1).TempoMisura(j - 1).Trim <> "" Then
                                        TempoMisura = FieldBook(im - 1).TempoMisura(j - 1)
                                        Exit Do
                                    End If
                                End If
                            Next 'fine ciclo misure della stazione
                        End If
                    Loop      'fine ciclo stazioni

                    Dim tp As String = ""
                    ' Type 0 or 1 becomes MEAS and type 2 becomes FIX. Any other value leaves
                    ' the CLASS field empty.
                    Select Case FieldBook(i1 - 1).TipoStazione
                        Case 0, 1
                            tp = "MEAS"
                        Case Is = 2
                            tp = "FIX"
                    End Select
                    ' The name is cut to 16 characters, quoted, and right-aligned in 18
                    ' columns. For example, S1 becomes 14 spaces followed by "S1".
                    T1 = Mid(FieldBook(i1 - 1).NomeStazione, 1, 16)
                    T1 = """" & T1 & """"
                    T1 = T1.PadLeft(18, " ")
                    ComponeTempoMisura()
                    sw.WriteLine(c5 & c5 & CStr(i).PadLeft(K, " ") & ", " & T1 & "," & c5 & _
                                MyOutFormat(FieldBook(i1 - 1).CoordinateStazione.x, "0.000000", 0) & "," & c5 & _
                                MyOutFormat(FieldBook(i1 - 1).CoordinateStazione.y, "0.000000", 0) & "," & c5 & _
                                MyOutFormat(FieldBook(i1 - 1).CoordinateStazione.z, "0.000000", 0) & "," & c5 & _
                                """" & Mid(FieldBook(i1 - 1).InfoStazione, 1, 8) & """" & "," & c5 & _
                                TempoMisura & "," & c5 & _
                                tp & ";")
                    ArrListStazioni.Add(FieldBook(i1 - 1).NomeStazione)
                End If

                'Adesso passo ai POINT
                'estrapolo il numero di misure di ciascuna stazione
                Try
                    numMisure = FieldBook(i1 - 1).NomePunto.Length 'numero di misure di quella stazione
                Catch ex As Exception
                    numMisure = 0
                End Try
                For j = 1 To numMisure 'questo è il ciclo delle misure della stazione
                    If FieldBook(i1 - 1).NomePunto(j - 1) <> "" Then 'solo se il nome del punto è non vuoto
                        'se il punto non c'è nella lista allora scrivo, se no no... ricerco nell'arraylist
                        NonInLista = True
                        For im = ArrListStazioni.Count To 1 Step -1
                            If FieldBook(i1 - 1).NomePunto(j - 1) = ArrListStazioni(im - 1) Then
                                NonInLista = False
                                Exit For
                            End If
                        Next
                        If NonInLista Then  'punto non presente nell'Array List
                            'Estrapolo il numero del punto
                            i = 0
                            For im = 1 To boxPoint.Count
                                If FieldBook(i1 - 1).NomePunto(j - 1) = boxPoint(im - 1) Then
                                    i = im
                                    Exit For
                                End If
                            Next
                            If i = 0 Then
                                Me.Cursor = Cursors.Default
                                Exit Sub
                            End If
                            Dim tp As String = ""
                            Select Case FieldBook(i1 - 1).TipoPunto(j - 1)
                                Case 0, 1
                                    tp = "MEAS"
                                Case Is = 2
                                    tp = "FIX"
                            End Select
                            T1 = Mid(FieldBook(i1 - 1).NomePunto(j - 1), 1, 16)
                            T1 = """" & T1 & """"
                            T1 = T1.PadLeft(18, " ")
                            ' A target uses the time of its own measurement, unlike a station,
                            ' which uses a sighting from elsewhere.
                            TempoMisura = FieldBook(i1 - 1).TempoMisura(j - 1)
                            ComponeTempoMisura()
                            sw.WriteLine(c5 & c5 & CStr(i).PadLeft(K, " ") & ", " & T1 & "," & c5 & _
                                        MyOutFormat(FieldBook(i1 - 1).CoordinatePunto(j - 1).x, "0.000000", 0) & "," & c5 & _
                                        MyOutFormat(FieldBook(i1 - 1).CoordinatePunto(j - 1).y, "0.000000", 0) & "," & c5 & _
                                        MyOutFormat(FieldBook(i1 - 1).CoordinatePunto(j - 1).z, "0.000000", 0) & "," & c5 & _
                                        """" & Mid(FieldBook(i1 - 1).InfoPunto(j - 1), 1, 8) & """" & "," & c5 & _
                                        TempoMisura & "," & c5 & _
                                        tp & ";")
                            ArrListStazioni.Add(FieldBook(i1 - 1).NomePunto(j - 1))
                        End If
                    End If
                Next    'fine ciclo misure della stazione
            End If
        Next  'fine ciclo stazioni

        sw.WriteLine(c5 & "END POINTS")
        sw.WriteLine("END DATABASE")
        sw.WriteLine("METEO")
        sw.WriteLine(c5 & "ELEMENTS (StnNo, StnID, Date, DryTemp, AtmPress, RefCoeff)")
        For i1 = 1 To NumerrStaz
            If FieldBook(i1 - 1).NomeStazione <> "" Then 'solo se il nome della stazione è non vuoto
                'Estrapolo il numero della stazione
                i = 0
                For im = 1 To boxPoint.Count
                    If FieldBook(i1 - 1).NomeStazione = boxPoint(im - 1) Then
                        i = im
                        Exit For
                    End If
                Next
                If i = 0 Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                'cerco una data/ora da mettere nel file IDX....... e una temperatura
                TempoMisura = ""
                ' These defaults are written when the station has no measurement with a point
                ' name. Otherwise the first such measurement supplies date, temperature and
                ' pressure. The values are in the CELSIUS and MMHG units declared in the
                ' header.
                Temperatura = 20.0
                Pressione = 760
                Try
                    numMisure = FieldBook(i1 - 1).NomePunto.Length 'numero di misure di quella stazione
                Catch ex As Exception
                    numMisure = 0
                End Try
                For j = 1 To numMisure 'questo è il ciclo delle misure della stazione
                    If FieldBook(i1 - 1).NomePunto(j - 1) = "" Then
                        'se la misura è vuota non si prende in considerazione.
                        Continue For
                    End If
                    TempoMisura = FieldBook(i1 - 1).TempoMisura(j - 1)
                    Temperatura = FieldBook(i1 - 1).Temperatura(j - 1)
                    Pressione = FieldBook(i1 - 1).Pressione(j - 1)
                    Exit For
                Next 'fine ciclo misure della stazione
                T1 = Mid(FieldBook(i1 - 1).NomeStazione, 1, 16)
                T1 = """" & T1 & """"
                T1 = T1.PadLeft(18, " ")
                ComponeTempoMisura()
                sw.WriteLine(c5 & c5 & CStr(i).PadLeft(K, " ") & ", " & T1 & "," & c5 & TempoMisura & "," & c5 & MyOutFormat(Temperatura, "0.000000", 0) & "," & c5 &
                             MyOutFormat(Pressione, "0.000000", 0) & "," & c5 & MyOutFormat(RifrazioneAtmosferica, "0.000000", 0) & ";")
            End If
        Next
        sw.WriteLine(c5 & "END ELEMENTS")
        sw.WriteLine("END METEO")
        sw.WriteLine("THEODOLITE")
        sw.WriteLine(c5 & "INSTRUMENTS (Name, TheoNo, EDMNo, V_TYPE)")
        Dim riga As String = Strumento 'Name
        ' An empty instrument name is written as NN so the Name field is never blank.
        If riga = "" Then riga = "NN"
        riga = c5 & c5 & """" & riga & """," & c5
        riga = riga & SerialNumber & "," & c5 & "0," & c5 & "ZENITH;"
        sw.WriteLine(riga)
        sw.WriteLine(c5 & "END INSTRUMENTS")
        '-----------------------------------------------------------------------------------------------------
        'Adesso Setup, Slope delle Stazioni
        '-----------------------------------------------------------------------------------------------------
        For i1 = 1 To NumerrStaz 'ciclo che costruisce le stazioni
            If FieldBook(i1 - 1).NomeStazione <> "" Then 'solo se il nome della stazione è non vuoto
                'Calcolo il numero di misure riferite a quella stazione se sono 0 non scrivo niente....
                Try
                    numMisure = FieldBook(i1 - 1).NomePunto.Length 'numero di misure di quella stazione
                Catch ex As Exception
                    numMisure = 0
                End Try
                ' A station with no measurements gets no SETUP or SLOPE block, but it still
                ' appears in POINTS and METEO.
                If numMisure <= 0 Then Continue For
                'Estrapolo il numero della stazione
                i = 0
                For im = 1 To boxPoint.Count
                    If FieldBook(i1 - 1).NomeStazione = boxPoint(im - 1) Then
                        i = im
                        Exit For
                    End If
                Next
                If i = 0 Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                sw.WriteLine(c5 & "SETUP")
                sw.WriteLine(c5 & c5 & "STN_NO" & c5 & i.ToString)
                sw.WriteLine(c5 & c5 & "STN_ID" & c5 & """" & Mid(FieldBook(i1 - 1).NomeStazione, 1, 16) & """")
                sw.WriteLine(c5 & c5 & "INST_HT" & c5 & MyOutFormat(FieldBook(i1 - 1).HsStazione, Dec_HP, 0) & ";")
                sw.WriteLine(c5 & "END SETUP")
                sw.WriteLine(c5 & "SLOPE (TgtNo, TgtID, Hz, Vz, SDist, RefHt, Code)")
                For j = 1 To numMisure 'questo è il ciclo delle misure della stazione
                    If FieldBook(i1 - 1).NomePunto(j - 1) = "" Then
                        Continue For 'se la misura è vuota non si prende in considerazione.
                    End If 'Estrapolo il numero del punto
                    i = 0
                    For im = 1 To boxPoint.Count
                        If FieldBook(i1 - 1).NomePunto(j - 1) = boxPoint(im - 1) Then
                            i = im
                            Exit For
                        End If
                    Next
                    If i = 0 Then
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    T1 = Mid(FieldBook(i1 - 1).NomePunto(j - 1), 1, 16)
                    T1 = """" & T1 & """"
                    T1 = T1.PadLeft(18, " ")
                    sw.WriteLine(c5 & c5 & CStr(i).PadLeft(K, " ") & ", " & T1 & "," & c5 & _
             MyOutFormat(FieldBook(i1 - 1).LOmedia(j - 1), "0.000000", 0) & "," & c5 & _
             MyOutFormat(FieldBook(i1 - 1).LVmedia(j - 1), "0.000000", 0) & "," & c5 & _
             MyOutFormat(FieldBook(i1 - 1).DTmedia(j - 1), "0.000000", 0) & "," & c5 & _
             MyOutFormat(FieldBook(i1 - 1).HpPunto(j - 1), "0.000000", 0) & "," & c5 & _
             """" & Mid(FieldBook(i1 - 1).InfoPunto(j - 1), 1, 26) & """;")
                Next 'fine ciclo misure della stazione
                sw.WriteLine(c5 & "END SLOPE")
            End If
        Next 'fine ciclo stazioni

        sw.WriteLine("END THEODOLITE")
        ' The file is closed before the message is shown, so the saved file is complete when
        ' the user reads it.
        sw.Close()
        sw.Dispose()
        MessageBox.Show(MsgLoader.GetMsg(1397) & " " & NFile, "OK", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ToolStripMenuItemExpIDX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EsportaLIbrettoInIDX()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The Finally block makes sure the base Dispose runs even if disposing the
            ' components throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
