' Imports a measurement fieldbook into the active drawing. A dialog collects the file, the target
' layers and a list of computed points. The file is parsed into a new entry appended to the global
' var_global.LibrettiMisure array, and each returned point becomes a topo point styled from that
' entry. Fieldbooks and their FieldBook stations are both used from index 1, with index 0 left
' empty, and every point links back to them through idLibretto, idStaz and idPoint. Points whose
' names already exist in the drawing are collected into var_globalGPS.PuntiComuni for a table
' dialog, and cancelling that dialog removes the imported points; only after that step do the line
' building, redraw and layer list refresh run.
Imports System.IO
Imports CubeDoc.Types

Partial Public Class rito
    Inherits RibbonForm


#Region "Gestione libretto m."

    ''' <summary>
    ''' Accoda prendendo le coordinate dal libretto di misura
    ''' </summary>
    Public Sub FormazioneLibrettoMisure(ByVal TipoOperazione As String)
        Dim documento As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim lay As CubeDoc.CubeLayers = documento.GetLayers()
        Dim puntitopo As CubeDoc.CubePuntiTopo = documento.GetPuntiTopo()
        ' SalvaTopoPoint is called before the dialog opens, so it runs even when the user cancels
        ' the import.
        SalvaTopoPoint()
        ' The common-points counter restarts at zero on every import. The first ReDim Preserve
        ' below then sizes PuntiComuni to one element, so entries left from an earlier import are
        ' dropped.
        var_globalGPS.ContaPuntiComuni = 0
        Dim frmLibretto As LibrettoMisure.frm_leggeFileLibretto
        Dim i, N As Integer, k As Short
        ' The form receives the document, and every path property is set before ShowDialog so the
        ' dialog can locate its files and resources.
        frmLibretto = New LibrettoMisure.frm_leggeFileLibretto(documento)
        ' gestione percorso file/resource
        frmLibretto.CartellaLavoroAttuale = var_global.CartellaLavoroAttuale
        frmLibretto.TipoOperazione = TipoOperazione
        frmLibretto.ThpTempDir = var_global.ThpTempDir
        frmLibretto.DefaultResDir = var_globalGPS.GetDataFolder()
        frmLibretto.NomeProdotto = var_globalGPS.NomeProdotto
        frmLibretto.CartellaFoto = var_global.CartellaFoto
        frmLibretto.CartellaDB = var_global.CartellaDB

        'passa le info sui libretti già inseriti
        Try
            ' LibrettiMisure is used from index 1, so its upper bound equals the number of
            ' fieldbooks already loaded. When the array is Nothing, GetUpperBound throws and the
            ' catch treats that as zero fieldbooks.
            k = var_global.LibrettiMisure.GetUpperBound(0)
        Catch ex As Exception
            k = 0
        End Try
        frmLibretto.TotLibretti = k
        Try
            ' NomeLib is 0-based while LibrettiMisure is 1-based. With k = 3, NomeLib(0..2)
            ' receives the titles of entries 1..3. With k = 0, ReDim NomeLib(-1) gives an empty
            ' array and the loop does not run. If a copy fails, the empty catch keeps the titles
            ' copied so far.
            ReDim frmLibretto.NomeLib(k - 1)
            N = k
            For i = 1 To N
                frmLibretto.NomeLib(i - 1) = var_global.LibrettiMisure(i).Titolo
            Next i
        Catch ex As Exception

        End Try
        ' passa i layer esistenti al form
        Dim nlay, indLay As Integer, delay As CubeDoc.Types.Layer
        frmLibretto.ListBoxLayer.Items.Clear()
        ' Layers are walked by 1-based index from 1 to GetCount.
        nlay = lay.GetCount()
        For indLay = 1 To nlay
            delay = lay.LayerByIndex(indLay)
            ' Layers with a blank name are skipped, and each item keeps its real layer index as
            ' its ID. For layers "A", "" and "B" the list shows A with ID 1 and B with ID 3, so
            ' list position and layer index can differ.
            If delay.Nome <> "" Then frmLibretto.ListBoxLayer.Items.Add(New ListBoxItemWithID(delay.Nome, indLay))
        Next
        ' Modal call. Every property read from frmLibretto below was filled in by the dialog
        ' before it closed.
        frmLibretto.ShowDialog()
        ' On cancel the form is released and nothing in the drawing, the fieldbook list or the
        ' settings is changed.
        If frmLibretto.Annulla Then
            frmLibretto.Close()
            frmLibretto.Dispose()
            Return
        End If

        ' The folder chosen in the dialog becomes the working folder both in memory and in the
        ' user setting, even when nothing is then imported.
        var_global.CartellaLavoroAttuale = frmLibretto.CartellaLavoroAttuale
        My.Settings.CartellaLavoroAttuale = var_global.CartellaLavoroAttuale

        Dim linea, linea_old As Integer
        Dim Easting, Northing, Height As Double

        With frmLibretto
            ' When the dialog does not ask for insertion, control skips straight to the final
            ' Close and Dispose.
            If (.InserisciInLavoro) Then
                Dim Nomefile As String = .FileLibretto

                ' The undo record is written and its stream closed before the fieldbook list or
                ' the drawing is touched.
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(Convert.ToInt16(50))
                var_global.MemUndo.Write(var_global.ThpFinCAD)
                var_global.MemUndo.Write(linea)
                var_global.MemUndo.Close()

                Dim FileOK As Boolean = True
                ' An empty or missing file only skips the parsing block. The points the dialog
                ' returned in CoordP are still inserted below.
                If Nomefile = "" Then
                    FileOK = False
                ElseIf File.Exists(Nomefile) = False Then
                    FileOK = False
                End If

                ' gestisce i layers
                InOutData.LayerByName(.LayerPuntiStazione, True)
                InOutData.LayerByName(.LayerPuntiDet, True)
                InOutData.LayerByName(.LayerPuntiNoti, True)
                Dim id_pto_staz, id_pto_det As Integer
                If FileOK Then
                    ' cancella l'eventuale lavoro da sostituire

                    If .LavoroDaCancellare > 0 Then
                        Dim iod As New InOutData
                        iod.CancellaLavoro(.LavoroDaCancellare, True)
                        k = var_global.LibrettiMisure.GetUpperBound(0)
                    End If

                    ' aggiunge un libretto
                    k = k + 1
                    ReDim Preserve var_global.LibrettiMisure(k)

                    ' The new total is published globally, so other code sees the added fieldbook
                    ' as the last one.
                    var_globalGPS.AttualeTotLib = k
                    ' assegna nome e ID al libretto aggiunto
                    var_global.LibrettiMisure(k).Titolo = .NomeLibretto
                    ' The ID equals the array index. Imported points later store this same k in
                    ' idLibretto to find their fieldbook.
                    var_global.LibrettiMisure(k).idLibretto = k
                    var_global.LibrettiMisure(k).Elaborato = False
                    ' assegna i parametri geodetici del libretto
                    var_global.LibrettiMisure(k).TipoTrasfGPS = 1   ' lat/long
                    var_global.LibrettiMisure(k).FusoUTM = 0        ' lat/long
                    var_global.LibrettiMisure(k).Param1 = 0
                    var_global.LibrettiMisure(k).Param2 = 0
                    var_global.LibrettiMisure(k).Param3 = 0
                    var_global.LibrettiMisure(k).Param4 = 0
                    var_global.LibrettiMisure(k).Param5 = 0
                    var_global.LibrettiMisure(k).Param6 = 0
                    var_global.LibrettiMisure(k).Param7 = 0
                    var_global.LibrettiMisure(k).TipoAltiGPS = 0
                    var_global.LibrettiMisure(k).OndulMedia = 0
                    var_global.LibrettiMisure(k).FattScala = 1
                    var_global.LibrettiMisure(k).Rotazione = 0
                    var_global.LibrettiMisure(k).Traslazione.x = 0
                    var_global.LibrettiMisure(k).Traslazione.y = 0
                    var_global.LibrettiMisure(k).Traslazione.z = 0
                    var_global.LibrettiMisure(k).FileGrid = ""
                    var_global.LibrettiMisure(k).idLibPregeo = 0
                    var_global.LibrettiMisure(k).DirImmagini = ""
                    var_global.LibrettiMisure(k).Annotazioni = ""

                    ' The file is read with Encoding.Default, so accented names depend on the
                    ' default encoding of the machine.
                    Dim leggefieldbook As New StreamReader(Nomefile, System.Text.Encoding.Default)
                    Dim Riga As String
                    Dim Nsta As Integer
                    Dim num_sta, Npunt, num_pt As Integer

                    ' Record fields are separated by the control character ChrW(1). Each call to
                    ' var_global.estrai splits one line on it and leaves the parts in
                    ' var_global.StrEstr.
                    Dim sepd As Char = ChrW(1)

                    Riga = leggefieldbook.ReadLine()
                    ' Only a file whose first line is exactly "[filedbook]" is parsed. Any other
                    ' first line leaves the new entry with the defaults set above, and the file is
                    ' still closed and deleted below.
                    If Riga = "[filedbook]" Then          ' file tipo Cube 

                        Riga = leggefieldbook.ReadLine() '3
                        var_global.estrai(sepd, Riga)
                        ' Annotazioni keeps the whole second line, separators included. Only field
                        ' 15 of that line is interpreted, as the angle format.
                        var_global.LibrettiMisure(k).Annotazioni = Riga

                        Try
                            var_globalGPS.ComeRappresento = 0 ' default
                            ' When field 15 cannot be read, the catch leaves the default of 0
                            ' already assigned on the line above.
                            var_globalGPS.ComeRappresento = Val(var_global.StrEstr(15))
                        Catch ex As Exception

                        End Try
                        ' in base alla mia scelta assegno global.rappresentazioneangolare

                        Select Case var_globalGPS.ComeRappresento
                            ' A value of 0 selects grads and 1 selects degrees, minutes and
                            ' seconds. Any other value leaves RappresentazioneAngolare as it was,
                            ' but that value is still written to the settings below.
                            Case 0
                                var_globalGPS.RappresentazioneAngolare = "Grads (g)"
                            Case 1
                                var_globalGPS.RappresentazioneAngolare = "GG° MM' SS.SSSS"""
                        End Select

                        ' The angle format is saved to user settings at once, so it persists even
                        ' if the import fails later.
                        My.Settings.RappresentazioneAngolare = var_globalGPS.RappresentazioneAngolare
                        My.Settings.Save()
                        
                        ' numero staz
                        Riga = leggefieldbook.ReadLine() '4
                        ' The station-count line must split into exactly two fields, the tag "dm"
                        ' and the count. For "dm" and 4, Nsta is 4 and FieldBook is sized 0..4,
                        ' with stations written to 1..4. A line of any other shape leaves the
                        ' fieldbook with no stations.
                        If var_global.estrai(sepd, Riga) = 2 Then
                            If var_global.StrEstr(0) = "dm" Then ' cube ha dm 
                                Nsta = Val(var_global.StrEstr(1))

                                ' This ReDim has no Preserve and replaces any FieldBook array with
                                ' a fresh one.
                                ReDim var_global.LibrettiMisure(k).FieldBook(Nsta)

                                For num_sta = 1 To Nsta

                                    ' 0	Letti
                                    'Codice universale
                                    'HS Stazione
                                    'NUM PUNTI ;Nome Stazione; Descrizione Stazione;Tipo Stazione; X Stazione; Y Stazione; Z Stazione;Stato; Origine 

                                    Riga = leggefieldbook.ReadLine() '5
                                    ' Each station block is laid out as: a "[misurefieldbook]"
                                    ' line, a "dm" line with the point count, a "ds" station line,
                                    ' one line per point, and one trailing line. When the header
                                    ' does not match, only that one line is consumed for this
                                    ' station and its slot keeps default values.
                                    If Riga = "[misurefieldbook]" Then

                                        Riga = leggefieldbook.ReadLine() '6
                                        var_global.estrai(sepd, Riga)

                                        If var_global.StrEstr(0) = "dm" Then
                                            Npunt = Val(var_global.StrEstr(1))
                                            Riga = leggefieldbook.ReadLine() '7
                                            var_global.estrai(sepd, Riga)

                                            If var_global.StrEstr(0) = "ds" Then
                                                ' Val only accepts a dot as the decimal separator,
                                                ' so commas are replaced first. "1234,56" becomes
                                                ' 1234.56, whereas Val("1234,56") would stop at the
                                                ' comma and return 1234.
                                                Easting = Val(Replace(var_global.StrEstr(6), ",", "."))
                                                Northing = Val(Replace(var_global.StrEstr(7), ",", "."))
                                                Height = Val(Replace(var_global.StrEstr(8), ",", "."))

                                                ' Fields 1 to 5 hold the name, HS, info, code and
                                                ' type. Fields 9 to 11 hold geographic coordinates.
                                                ' Fields 12 to 22 hold the display attributes that
                                                ' are reused further down to style points imported
                                                ' as stations.
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).NomeStazione = var_global.StrEstr(1)
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).HsStazione = Val(Replace(var_global.StrEstr(2), ",", "."))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).InfoStazione = var_global.StrEstr(3)
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).CodiceStazione = var_global.StrEstr(4)
                                                ' Val reads a blank or non-numeric field as 0
                                                ' before CShort converts it.
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).TipoStazione = CShort(Val(var_global.StrEstr(5)))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).CoordinateStazione.x = Easting
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).CoordinateStazione.y = Northing
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).CoordinateStazione.z = Height
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).GeograficheStazione.Lat = Val(Replace(var_global.StrEstr(9), ",", "."))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).GeograficheStazione.Lon = Val(Replace(var_global.StrEstr(10), ",", "."))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).GeograficheStazione.Alt = Val(Replace(var_global.StrEstr(11), ",", "."))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).AttivoStazione = Val(var_global.StrEstr(12))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).LayerStazione = Val(var_global.StrEstr(13))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).ColoreSimbStazione = Val(var_global.StrEstr(14))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).ColoreTxtStazione = Val(var_global.StrEstr(15))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).DimSimbStazione = CSng(Val(Replace(var_global.StrEstr(16), ",", ".")))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).RotSimbStazione = CSng(Val(Replace(var_global.StrEstr(17), ",", ".")))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).HFontStazione = CSng(Val(Replace(var_global.StrEstr(18), ",", ".")))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).NomeFontStazione = var_global.StrEstr(19)
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).OffsetStazione.x = Val(Replace(var_global.StrEstr(20), ",", "."))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).OffsetStazione.y = Val(Replace(var_global.StrEstr(21), ",", "."))
                                                var_global.LibrettiMisure(k).FieldBook(num_sta).SimboloStazione = Val(var_global.StrEstr(22))

                                                ' The loop below writes indices 1 to Npunt of this
                                                ' station's point arrays, so this call must run
                                                ' first for the station.
                                                InOutData.RidimensionaPuntoLib(k, num_sta, Npunt)

                                                For num_pt = 1 To Npunt

                                                    ' One line is read for every expected point,
                                                    ' whatever its content. A line not tagged "mi"
                                                    ' leaves that point's slot at default values, and
                                                    ' reading continues with the next line.
                                                    Riga = leggefieldbook.ReadLine() '' 0 Letti: codice 500 pt stn
                                                    var_global.estrai(sepd, Riga)
                                                    If var_global.StrEstr(0) = "mi" Then

                                                        'Letti / Codice universale / Nome punto / Desc Punto	/Tipo Punto	/ X	/ Y	/ Z	/ Stato /Origine/STZ /staz/ Staz 
                                                        'Letti / Codice universale / Nome punto / Tempi	/ Desc Punto /Tipo Punto/ X / Y / Z / Stato / Origine
                                                        Easting = Val(Replace(var_global.StrEstr(28), ",", "."))
                                                        Northing = Val(Replace(var_global.StrEstr(29), ",", "."))
                                                        Height = Val(Replace(var_global.StrEstr(30), ",", "."))

                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).NomePunto(num_pt) = var_global.StrEstr(1)
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).HpPunto(num_pt) = Val(Replace(var_global.StrEstr(2), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).InfoPunto(num_pt) = var_global.StrEstr(3)
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).CodicePunto(num_pt) = var_global.StrEstr(4)
                                                        ' Fields 5 to 9, 10 to 14 and 15 to 19 each fill one
                                                        ' group of five values, always in the order diritta,
                                                        ' rovescia, media, corretta, calcolo.
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).LOdiritta(num_pt) = Val(Replace(var_global.StrEstr(5), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).LOrovescia(num_pt) = Val(Replace(var_global.StrEstr(6), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).LOmedia(num_pt) = Val(Replace(var_global.StrEstr(7), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).LOcorretta(num_pt) = Val(Replace(var_global.StrEstr(8), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).LOcalcolo(num_pt) = Val(Replace(var_global.StrEstr(9), ",", "."))

                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).LVdiritta(num_pt) = Val(Replace(var_global.StrEstr(10), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).LVrovescia(num_pt) = Val(Replace(var_global.StrEstr(11), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).LVmedia(num_pt) = Val(Replace(var_global.StrEstr(12), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).LVcorretta(num_pt) = Val(Replace(var_global.StrEstr(13), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).LVcalcolo(num_pt) = Val(Replace(var_global.StrEstr(14), ",", "."))


                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).DTdiritta(num_pt) = Val(Replace(var_global.StrEstr(15), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).DTrovescia(num_pt) = Val(Replace(var_global.StrEstr(16), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).DTmedia(num_pt) = Val(Replace(var_global.StrEstr(17), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).DTcorretta(num_pt) = Val(Replace(var_global.StrEstr(18), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).DTcalcolo(num_pt) = Val(Replace(var_global.StrEstr(19), ",", "."))

                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).DTorizzontale(num_pt) = Val(Replace(var_global.StrEstr(20), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).Dislivello(num_pt) = Val(Replace(var_global.StrEstr(21), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).Temperatura(num_pt) = CSng(Val(Replace(var_global.StrEstr(22), ",", ".")))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).Pressione(num_pt) = CSng(Val(Replace(var_global.StrEstr(23), ",", ".")))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).ECCtrasversale(num_pt) = CSng(Val(Replace(var_global.StrEstr(24), ",", ".")))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).ECCorizzontale(num_pt) = CSng(Val(Replace(var_global.StrEstr(25), ",", ".")))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).CostantePrisma(num_pt) = CSng(Val(Replace(var_global.StrEstr(26), ",", ".")))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).TipoPunto(num_pt) = Val(var_global.StrEstr(27))


                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).CoordinatePunto(num_pt).x = Easting
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).CoordinatePunto(num_pt).y = Northing
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).CoordinatePunto(num_pt).z = Height

                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).GeografichePunto(num_pt).Lat = Val(Replace(var_global.StrEstr(31), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).GeografichePunto(num_pt).Lon = Val(Replace(var_global.StrEstr(32), ",", "."))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).GeografichePunto(num_pt).Alt = Val(Replace(var_global.StrEstr(33), ",", "."))

                                                        ' Fields 38 to 47 are the display attributes used to
                                                        ' style points imported as detail points. Field 48
                                                        ' is stored as raw text without conversion.
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).SchedaPunto(num_pt) = Val(var_global.StrEstr(34))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).PhotoPunto(num_pt) = Val(var_global.StrEstr(35))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).StratoPunto(num_pt) = Val(var_global.StrEstr(36))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).AttivoPunto(num_pt) = Val(var_global.StrEstr(37))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).LayerPunto(num_pt) = Val(var_global.StrEstr(38))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).ColoreSimbPunto(num_pt) = Val(var_global.StrEstr(39))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).ColoreTxtPunto(num_pt) = Val(var_global.StrEstr(40))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).DimSimbPunto(num_pt) = CSng(Val(Replace(var_global.StrEstr(41), ",", ".")))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).RotSimbPunto(num_pt) = CSng(Val(Replace(var_global.StrEstr(42), ",", ".")))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).HFontPunto(num_pt) = CSng(Val(Replace(var_global.StrEstr(43), ",", ".")))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).NomeFontPunto(num_pt) = var_global.StrEstr(44)
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).OffsetPunto(num_pt).x = Val((Replace(var_global.StrEstr(45), ",", ".")))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).OffsetPunto(num_pt).y = Val((Replace(var_global.StrEstr(46), ",", ".")))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).SimboloPunto(num_pt) = Val(var_global.StrEstr(47))
                                                        var_global.LibrettiMisure(k).FieldBook(num_sta).TempoMisura(num_pt) = var_global.StrEstr(48)

                                                    End If
                                                Next num_pt
                                                ' The trailing line after each station's points is
                                                ' read and discarded, which aligns the reader on the
                                                ' next "[misurefieldbook]" header.
                                                Riga = leggefieldbook.ReadLine() '

                                            End If
                                        End If
                                    End If
                                Next num_sta
                            End If
                        End If

                    End If
                    ' The reader is closed before the delete, because an open file cannot be
                    ' deleted. The import consumes its input file, and a failed delete is ignored,
                    ' leaving the file in place.
                    leggefieldbook.Close()
                    leggefieldbook.Dispose()
                    Try
                        File.Delete(Nomefile)
                    Catch ex As Exception

                    End Try

                End If


                Dim nump As Integer = 0
                Try
                    ' When CoordP is Nothing, reading Length throws and nump stays 0, so no points
                    ' are added.
                    nump = frmLibretto.CoordP.Length   ' uso la lon
                Catch ex As Exception
                    nump = 0
                End Try
                ' linea is the point count before the import. It is the upper limit of the name
                ' search below, which means points added in this loop are never matched against
                ' each other. It is also the cut-off used to delete the import on cancel.
                linea = puntitopo.GetCount()
                linea_old = linea
                Dim ii As Integer
                For ii = 1 To nump
                    ' Only entries whose Tipo is greater than -10 become points. An entry with
                    ' Tipo -10 is skipped entirely, while one with Tipo -9 is imported and
                    ' included in the bounds.
                    If frmLibretto.CoordP(ii - 1).Tipo > -10 Then ' Punto digit.
                        Dim puntotpo As CubeDoc.CubePuntoTopo
                        ' The search only runs when the drawing held points before this import.
                        If linea > 0 Then
                            ' Any error during the search abandons the rest of the search for this
                            ' point, but the point itself is still added below.
                            Try
                                Dim cont As Integer = 0
                                For np = 1 To linea
                                    puntotpo = puntitopo.PointByIndex(np)
                                    If puntotpo.Nome <> "" Then
                                        ' Names are compared ignoring case. An incoming "s1"
                                        ' matches an existing "S1", while blank existing names
                                        ' never match.
                                        If (String.Compare(puntotpo.Nome, frmLibretto.CoordP(ii - 1).Nome, True) = 0) Then ' esiste già qualcosa uguale
                                            cont += 1
                                            ' The first match for an incoming point adds a group
                                            ' row with IdTopo 0. Example: incoming S1 matching
                                            ' existing points 5 and 9 adds three rows, with IdTopo
                                            ' 0, 5 and 9.
                                            If cont = 1 Then
                                                var_globalGPS.ContaPuntiComuni += 1 '
                                                ReDim Preserve var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1)
                                                var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1).IdTopo = 0
                                                var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1).Attivo = 0
                                                var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1).Nome = puntotpo.Nome
                                                var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1).NuovoNome = puntotpo.Nome
                                            End If

                                            ' Every match adds a row holding the existing point's
                                            ' index, name and position, with Attivo 0 and
                                            ' NuovoNome equal to the current name.
                                            var_globalGPS.ContaPuntiComuni += 1 '
                                            ReDim Preserve var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1)
                                            var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1).IdTopo = np
                                            var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1).Attivo = 0
                                            var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1).Nome = puntotpo.Nome
                                            var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1).NuovoNome = puntotpo.Nome
                                            var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1).coord.x = puntotpo.Pos.x
                                            var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1).coord.y = puntotpo.Pos.y
                                            var_globalGPS.PuntiComuni(var_globalGPS.ContaPuntiComuni - 1).coord.z = puntotpo.Pos.z
                                        End If
                                    End If
                                Next np

                            Catch ex As Exception

                            End Try
                        End If
                        linea_old = linea_old + 1
                        ' carica le coordinate del punto da inserire
                        puntotpo = puntitopo.AddNewPoint
                        Easting = frmLibretto.CoordP(ii - 1).Cx
                        Northing = frmLibretto.CoordP(ii - 1).Cy

                        ' A name the job already holds gets a duplicate number (S1 becomes S1(2)); the
                        ' common-points table then merges or renames the point.
                        puntotpo.Nome = puntitopo.FindUniqueDuplicateName(frmLibretto.CoordP(ii - 1).Nome)
                        ' Pos is replaced three times, each time changing one axis and keeping the
                        ' other two as read back. The net result is the position (Cx, Cy, Cz).
                        puntotpo.Pos = New CubeDoc.Types.co3d(Easting, puntotpo.Pos.y, puntotpo.Pos.z)
                        puntotpo.Pos = New CubeDoc.Types.co3d(puntotpo.Pos.x, Northing, puntotpo.Pos.z)
                        puntotpo.Pos = New CubeDoc.Types.co3d(puntotpo.Pos.x, puntotpo.Pos.y, frmLibretto.CoordP(ii - 1).Cz)

                        puntotpo.Descrizione = frmLibretto.CoordP(ii - 1).Info
                        puntotpo.Code = ""
                        ' Every imported point gets Tipo 2 and an empty Code, whatever its source.
                        puntotpo.Tipo = 2

                        id_pto_staz = frmLibretto.CoordP(ii - 1).IndS
                        id_pto_det = frmLibretto.CoordP(ii - 1).IndP

                        ' The style is chosen from the indices: both zero uses the dialog defaults
                        ' and leaves the links at 0; IndP = 0 uses the station attributes of
                        ' FieldBook(IndS); otherwise the detail attributes of point IndP are used.
                        ' Both indices point into fieldbook k, so they must lie within that
                        ' fieldbook's station and point ranges.
                        If id_pto_staz = 0 And id_pto_det = 0 Then
                            ' se non aveva gli indici e la direz libretto da cui proviene allora si tratta
                            '   di un punto appena generato 
                            puntotpo.idLibretto = 0
                            puntotpo.idStaz = 0
                            puntotpo.idPoint = 0

                            puntotpo.Layer = frmLibretto.LayerPunto_1
                            puntotpo.Risorsa = ""
                            puntotpo.NomeFont = frmLibretto.NomeFontPunto_1
                            puntotpo.HFont = frmLibretto.HFontPunto_1
                            puntotpo.OffsetX = frmLibretto.offDxp_1
                            puntotpo.OffsetY = frmLibretto.offDyp_1
                            puntotpo.ColoreTxt = frmLibretto.ColoreTxtPunto_1
                            puntotpo.ColoreSimb = frmLibretto.ColoreSimbPunto_1
                            puntotpo.DimSimb = frmLibretto.DimSimbPunto_1
                            puntotpo.RotSimb = frmLibretto.RotSimbPunto_1
                            puntotpo.Simbolo = frmLibretto.SimboloPunto_1

                        Else
                            If id_pto_det = 0 Then ' punto di stazione o di orientamento allora lavora solo su staz
                                puntotpo.Layer = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).LayerStazione
                                puntotpo.Risorsa = ""
                                puntotpo.NomeFont = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).NomeFontStazione
                                puntotpo.HFont = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).HFontStazione
                                puntotpo.OffsetX = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).OffsetStazione.x
                                puntotpo.OffsetY = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).OffsetStazione.y
                                puntotpo.ColoreTxt = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).ColoreTxtStazione
                                puntotpo.ColoreSimb = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).ColoreSimbStazione
                                puntotpo.DimSimb = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).DimSimbStazione
                                puntotpo.RotSimb = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).RotSimbStazione
                                puntotpo.Simbolo = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).SimboloStazione
                            Else ' è un punto di dettaglio
                                puntotpo.Layer = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).LayerPunto(id_pto_det)
                                puntotpo.Risorsa = ""
                                puntotpo.NomeFont = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).NomeFontPunto(id_pto_det)
                                puntotpo.HFont = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).HFontPunto(id_pto_det)
                                puntotpo.OffsetX = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).OffsetPunto(id_pto_det).x
                                puntotpo.OffsetY = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).OffsetPunto(id_pto_det).y
                                puntotpo.ColoreTxt = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).ColoreTxtPunto(id_pto_det)
                                puntotpo.ColoreSimb = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).ColoreSimbPunto(id_pto_det)
                                puntotpo.DimSimb = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).DimSimbPunto(id_pto_det)
                                puntotpo.RotSimb = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).RotSimbPunto(id_pto_det)
                                puntotpo.Simbolo = var_global.LibrettiMisure(k).FieldBook(id_pto_staz).SimboloPunto(id_pto_det)

                            End If
                            ' Points that came from the fieldbook keep a link back to it:
                            ' fieldbook k, station IndS and point IndP. A station point stores
                            ' idPoint 0.
                            puntotpo.idLibretto = k
                            puntotpo.idStaz = id_pto_staz
                            puntotpo.idPoint = id_pto_det

                        End If

                        ' The standard deviations returned by the dialog are copied per axis.
                        puntotpo.sqmX = frmLibretto.CoordP(ii - 1).dx
                        puntotpo.sqmY = frmLibretto.CoordP(ii - 1).dy
                        puntotpo.sqmZ = frmLibretto.CoordP(ii - 1).dz
                        puntotpo.Sel = False
                        ' Every imported point gets the same label template, "[nome]".
                        puntotpo.Etichetta = "[nome]"
                        ' The bounding box covers X and Y only. The FattoMinMax flag is global and
                        ' is not reset here, so an import extends the existing box. Example: a box
                        ' from (100, 200) to (100, 200) widens to MinX 90 and MaxY 250 after a
                        ' point at (90, 250).
                        If Not (var_globalGPS.FattoMinMax) Then
                            var_global.MinX = Easting
                            var_global.MinY = Northing
                            var_global.MaxX = Easting
                            var_global.MaxY = Northing
                            var_globalGPS.FattoMinMax = True
                        Else
                            If Easting < var_global.MinX Then var_global.MinX = Easting
                            If Northing < var_global.MinY Then var_global.MinY = Northing
                            If Easting > var_global.MaxX Then var_global.MaxX = Easting
                            If Northing > var_global.MaxY Then var_global.MaxY = Northing
                        End If


                    End If
                Next ii

                ' inserimento punti Comuni
                If var_globalGPS.ContaPuntiComuni > 0 Then
                    ' The table opens only when at least one name matched. If var_global.Annulla
                    ' is True when it closes, every point above index linea, meaning all points
                    ' added by this import, is deleted and the method exits.
                    frm_TabellaPuntiComuni.ShowDialog()
                    If var_global.Annulla Then
                        ' elimina quelli inseriti
                        puntitopo.DeleteAllPointsAfterIndex(linea)
                        frmLibretto.Close()
                        frmLibretto.Dispose()
                        Exit Sub
                    End If

                End If

                ' These steps run only after all points exist and any common-point handling has
                ' finished: lines are built first, then the scale is set, the graphics are redrawn
                ' and the layer list is refreshed.
                CostruisceLineeLibretto()
                var_globalGPS.FattoreScalaPixel()
                RigeneraGrafica(False)

                PopolaListaLayer()
                AggiornaAutoGestioneProgetto()
            End If
        End With

        ' This path is reached after an import and also when the dialog did not ask for insertion.
        ' The early returns above release the form themselves.
        frmLibretto.Close()
        frmLibretto.Dispose()
    End Sub


#End Region

End Class
