' Commands of the main ribbon form that link the drawing to web maps and to survey fieldbooks. One
' command converts a clicked grid point to WGS84 latitude and longitude, opens a map dialog
' centred there, and inserts the downloaded image as a raster entity centred on the point's UTM
' position, with an undo record. Other commands export KML/KMZ files and write topographic points
' to a temporary job file. They also let the user pick fieldbooks that feed the fieldbook and
' coordinate-export forms. They share the globally held fieldbook array `LibrettiMisure`, whose
' entries start at index 1, and a shared `Annulla` flag that the selection dialogs leave set when
' the user cancels.
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeADriver.CLSDrv_Visualizza1
Imports System.IO
Imports CaratteristichePuntiGPS
Imports RefSystemDatum
Imports System.Math
Imports TriVinc.TrivExt
Imports LibrettoMisure.FunzioniLibretto
Imports Pregeo1060


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm


    ''' <summary>
    ''' Inserts a web-map raster centred on the point in `StriCmd`. It works only when the
    ''' document's reference system is not of raster-image type and the command step `VarCmdS` is 1.
    ''' If the map dialog returns no usable file, nothing is added. The command state is reset only
    ''' after a successful insertion.
    ''' </summary>
    Private Sub InsertMappaWWW(ByVal StriCmd As String)
        ' ----------------------------------------------------------------------------
        Dim PosizCub As CubeDoc.Types.co3d
        Dim IndiceRaster As Short
        Dim ValoreRead As Short

        Dim FileRaster As String
        Dim FileTmp As String
        Dim FattoreScalaImg As Single

        Dim ParamCubeRef As CubeDoc.CubeRefSys.RefSysParams
        Dim CRef As CubeDoc.CubeRefSys
        Dim ImgRaster As CubeDoc.Types.RasterImage
        Dim ERas As CubeDoc.CubeEntRaster
        Dim documentoCubeADraw As CubeDoc.CubeDocument
        Dim ListaPrevDB As Boolean
        Dim StrCoord As String
        Dim LatRef As Double
        Dim LongRef As Double
        Dim zona As Short
        Dim Google_Map As Boolean

        Dim variato As Boolean

        Dim B1Geo_Lat As Double
        Dim B2Geo_Long As Double

        Dim X_84 As Double
        Dim Y_84 As Double
        Dim Z_84 As Double
        Dim X_Ed As Double
        Dim Y_Ed As Double
        Dim Z_Ed As Double

        Dim Tx, Ty, Tz, Rx, Ry, Rz, Tx1, Ty1, Tz1, Rx1, Ry1, Rz1, K_Roto, K1 As Double
        '----------------------------------------------------

        documentoCubeADraw = getActiveDocument()  'principale
        ERas = documentoCubeADraw.GetEntRaster()
        CRef = documentoCubeADraw.GetRefSys()
        Dim B As Boolean
        B = True
        ParamCubeRef = CRef.GetRefSysParams(B)

        If Not (ParamCubeRef.refSysType = CubeRefSys.RefSysTypeEnum.Immagine_Raster) Then
            ' se è predefino o di utente
            If VarCmdS = 1 Then
                ' The rest of the command runs only when `EstraiCoordinate` accepts `StriCmd`. The
                ' following `estrai` call then splits the same string on commas into `StrEstr`,
                ' whose first two entries are read below as grid X and Y.
                If EstraiCoordinate(StriCmd, PosizCub, IndiceRaster, 0, "") Then

                    estrai(",", StriCmd)

                    'se è predefinito WGS84
                    ' devo portarlo a datum Europeo per determinare i valori in Gauss
                    ' e poi fare il procedimento inverso per ottenere lat e long WGS84
                    variato = True

                    ' ----- qui devo calcolare Lat e Long rif da WGS84 a Datum Europeo
                    ' per determinare posizione su DB e in Gauss sulla mappa
                    Tx = Geodesia.DatumR.Tx
                    Ty = Geodesia.DatumR.Ty
                    Tz = Geodesia.DatumR.Tz
                    ' Datum rotations are stored in arcseconds: dividing by 3600 gives degrees,
                    ' and multiplying by PI/180 gives radians. For example, 1" becomes about
                    ' 4.848e-6 rad.
                    Rx = (Geodesia.DatumR.Rx / 3600) * (PI / 180.0#)
                    Ry = (Geodesia.DatumR.Ry / 3600) * (PI / 180.0#)
                    Rz = (Geodesia.DatumR.Rz / 3600) * (PI / 180.0#)
                    ' The scale term is in parts per million, so Fs = 2 gives K_Roto = 1.000002
                    ' and K1 ≈ 0.999998. The reciprocal scale and the negated shifts and rotations
                    ' below drive the inverse transformation from the European datum to WGS84.
                    K_Roto = 1.0# + (Geodesia.DatumR.Fs / 1000000.0#)
                    K1 = 1.0# / K_Roto
                    Rx1 = -Rx
                    Ry1 = -Ry
                    Rz1 = -Rz
                    Tx1 = -Tx
                    Ty1 = -Ty
                    Tz1 = -Tz
                    Dim PuntoGrigliatiX, PuntoGrigliatiY As Double

                    Dim Ea As Double = Geodesia.AsseMaggiore
                    Dim Ba As Double = Geodesia.AsseMinore
                    Dim eN As Double = Geodesia.eNinCorso
                    ' è predefino ma verso l'Europeo

                    'datumUsed 0 WGS84; 1 Europeo
                    Dim datumUsed As Boolean = True
                    ' The datum round trip is skipped only when the predefined ellipsoid name is
                    ' exactly "WGS 84", because the grid coordinates are then already on WGS84.
                    If ParamCubeRef.gps_predef.Ellissoide = "WGS 84" Then
                        datumUsed = False
                    End If

                    ' i punti trovati sulla mappa (easto-nord e long-lat) sono relativi
                    ' al Datum utilizzato ad es. WGS84
                    PuntoGrigliatiX = Val(var_global.StrEstr(0).Replace(",", "."))
                    ' `Val` reads only a dot as decimal separator, so commas are replaced first;
                    ' otherwise "12,5" would parse as 12.
                    PuntoGrigliatiY = Val(var_global.StrEstr(1).Replace(",", "."))

                    ' determinazione lat long rif
                    Call Da_Cartografiche_a_Geografiche(ParamCubeRef.gps_predef, PuntoGrigliatiX, PuntoGrigliatiY, B1Geo_Lat, B2Geo_Long)
                    If datumUsed Then
                        ' determinazione punto centrale WGS84
                        Dim h11 As Double = 0
                        ' The point is lifted to geocentric XYZ on the current ellipsoid with zero
                        ' height. It then goes through the inverse seven-parameter transformation
                        ' and back to geographic coordinates on the WGS84 axes, overwriting
                        ' `B1Geo_Lat` and `B2Geo_Long`.
                        Call Da_Geografiche_a_Geocentriche(B1Geo_Lat, B2Geo_Long, h11, X_Ed, Y_Ed, Z_Ed, Ea, eN)

                        Call Calcola_con_7Parametri_Inverso(X_Ed, Y_Ed, Z_Ed, X_84, Y_84, Z_84, K1, Tx1, Ty1, Tz1, Rx1, Ry1, Rz1)
                        Call Da_Geocentriche_a_Geografiche(X_84, Y_84, Z_84, B1Geo_Lat, B2Geo_Long, h11, eWGS, AsseMinoreWGS, AsseMaggioreWGS)
                    End If

                    CmdTrasp = False

                    LatRef = B1Geo_Lat * (180.0# / PI)
                    LongRef = B2Geo_Long * (180.0# / PI)

                    ListaPrevDB = False
                    Dim ChiediCoord As Integer = 0
                    If ListaPrevDB Then
                        StrCoord = InputBox(MsgLoader.GetMsg(1592), MsgLoader.GetMsg(1593), "")
                    Else
                        ' Builds a "lat long" text in degrees with dot decimals. The later split
                        ' on a space yields exactly two parts that `Val` parses back independently
                        ' of the culture settings.
                        StrCoord = LatRef.ToString.Replace(",", ".") & " " & LongRef.ToString.Replace(",", ".")
                    End If

                    If ChiediCoord <> 0 Then
                        StrCoord = InputBox(MsgLoader.GetMsg(1592) & " " & MsgLoader.GetMsg(2477), MsgLoader.GetMsg(1593), "")

                        If StrCoord.Trim = "" Then
                            'Annullo tutto
                            If MessageBox.Show(MsgLoader.GetMsg(1594), MsgLoader.GetMsg(541), MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> Windows.Forms.DialogResult.Yes Then Exit Sub
                            Google_Map = True
                        End If
                    End If

                    If Google_Map = False Then

                        ' Anything other than exactly two space-separated values cancels the
                        ' command with a message. The two values are turned back to radians for
                        ' the UTM calculation.
                        If estrai(" ", StrCoord) = 2 Then
                            'se l'utente esporta su foglio senza cubeADraw come Setting
                            LatRef = Val(StrEstr(0).Replace(",", ".")) * (Math.PI / 180.0#)
                            LongRef = Val(StrEstr(1).Replace(",", ".")) * (Math.PI / 180.0#)
                        Else
                            'Annullo tutto
                            MessageBox.Show(MsgLoader.GetMsg(1595), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                    End If


                    If Google_Map = True Then
                        Try
                            Dim proc As New System.Diagnostics.Process()
                            ' The external program receives a tilde-separated argument list and is
                            ' waited on. Its result file must hold latitude and then longitude on
                            ' the first two lines. If the file is absent, the command ends
                            ' silently.
                            proc.StartInfo.FileName = "ge_exe.exe"
                            proc.StartInfo.UseShellExecute = True
                            proc.StartInfo.Arguments = " 1" & "~" & ThpResDir & "\Grigliati\grid_it.e08" & "~" & ThpTempDir & "\coordge.tmp"
                            proc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                            proc.Start()
                            proc.WaitForExit()
                            proc.Dispose()
                            If File.Exists(ThpTempDir & "\coordge.tmp") Then
                                Using sw As StreamReader = New StreamReader(ThpTempDir & "\coordge.tmp", System.Text.Encoding.Default)
                                    LatRef = Val(sw.ReadLine)
                                    LongRef = Val(sw.ReadLine)
                                    sw.Close()
                                End Using
                            Else
                                Exit Sub
                            End If


                        Catch ex As system.Exception
                            MessageBox.Show(MsgLoader.GetMsg(1596) & Chr(13) & Chr(10) & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End Try

                        Try
                            ' Brings this form back to the foreground by its window title after
                            ' the external program closes; failure to do so is ignored.
                            AppActivate(Me.Text)
                        Catch exc As system.Exception
                        End Try

                    End If

                    Dim Explorer As New MappeInternet.frm_mappe
                    Dim CalcGPS2 As New CalcGPS

                    ' The zone and the UTM conversion take the radian values; the UTM result is
                    ' written into `P1Click`, which later centres the raster.
                    zona = CalcGPS2.DeterminaFuso(LongRef)

                    CalcGPS2.GeograficheToUTM(LatRef, LongRef, P1Click.x, P1Click.y, 3, zona)

                    ' The map dialog expects degrees, so the radians are converted back here.
                    LatRef = LatRef * 180 / Math.PI
                    LongRef = LongRef * 180 / Math.PI
                    FileRaster = ""
                    Explorer.ThoposTempDir = ThpTempDir
                    Explorer.CenterLat = LatRef
                    Explorer.CenterLong = LongRef
                    Explorer.FileRas = ""

                    ' The dialog is modal. `FileRas` and `FactImg` are read only after it closes,
                    ' and an empty `FileRas` means no image was chosen.
                    Explorer.ShowDialog()

                    FileRaster = Explorer.FileRas
                    FattoreScalaImg = Explorer.FactImg
                    Explorer.Dispose()

                    If FileReady(FileRaster) Then

                        Try
                            Windows.Forms.Cursor.Current = Cursors.WaitCursor

                            ' `GetCount` is read after the new entity is added, so `ValoreRead` is
                            ' the count that includes it. The undo record and the failure cleanup
                            ' both rely on this value.
                            ImgRaster = ERas.AddNewEntRaster()
                            ValoreRead = ERas.GetCount()

                            ' The working copy is prefixed with the length of the full source
                            ' path, so same-named files from different folders are less likely to
                            ' overwrite each other. For example, "C:\a\m.png" (10 characters)
                            ' becomes "10m.png". The bitmap is loaded from this copy, so GDI+
                            ' holds the copy open rather than the user's file.
                            FileTmp = IO.Path.Combine(ThpTempDir, FileRaster.Length.ToString.Trim & IO.Path.GetFileName(FileRaster))
                            File.Copy(FileRaster, FileTmp, True)

                            ImgRaster.Bmp = New Bitmap(FileTmp, True)

                            ' The entity keeps the original path, not the temporary copy's.
                            ImgRaster.FileRaster = FileRaster

                            ImgRaster.Layer = LayerActive
                            ImgRaster.PaletteByLayer = False
                            ImgRaster.TraspON = False
                            ImgRaster.TraspColor = Color.White
                            ImgRaster.FattScalaX = FattoreScalaImg
                            ImgRaster.FattScalaY = FattoreScalaImg

                            ' The origin is moved left and down by half the scaled image size so
                            ' the image is centred on the click point. For example, a width of 800
                            ' px at scale 0.5 shifts X by 200 units.
                            ImgRaster.Origine.x = P1Click.x - ((ImgRaster.Bmp.Width / 2) * ImgRaster.FattScalaX)
                            ImgRaster.Origine.y = P1Click.y - ((ImgRaster.Bmp.Height / 2) * ImgRaster.FattScalaY)

                            ' salvo il file per undo
                            ReindirFileUndo()
                            ' scrivo gli oggetti
                            MemUndo.Write(CShort(12))
                            ' The undo record is written as a type code, then `ThpFinCAD`, then
                            ' the raster count that includes the new entity. The stream is closed
                            ' right after, so this order is all the record holds.
                            MemUndo.Write(ThpFinCAD)
                            MemUndo.Write(ValoreRead)

                            MemUndo.Close()

                            Windows.Forms.Cursor.Current = Cursors.Default

                        Catch ex As Exception
                            MessageBox.Show(MsgLoader.GetMsg(1597) & Chr(13) & Chr(10) & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)

                            ' On failure the count is stepped back to the value before the
                            ' insertion, and every raster after that index is deleted. This
                            ' removes the half-built entity.
                            ValoreRead = ValoreRead - 1
                            ERas.DeleteAllEntRasterAfterIndex(ValoreRead)

                            Windows.Forms.Cursor.Current = Cursors.Default
                            Exit Sub
                        End Try

                        'Rigenero grafica
                        RigeneraGrafica(False)

                        'disegno la griglia
                        AggiornaAutoGestioneProgetto()

                        ' Leaves the command ready at step 1 with no pending default operation.
                        LblIstruz.Text = MsgLoader.GetMsg(1598)
                        VarCmdS = 1
                        VarCmdOpDef = ""

                    End If

                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Opens the map output form in mode `Tipo`, but only if a fieldbook is active. Tipos 1 and 2
    ''' set the window title to their message plus the program name read from the registry, falling
    ''' back to `NomeProdotto`. Any other value keeps the form's current title.
    ''' </summary>
    Private Sub DisegnaRilievoSuMappa(ByVal Tipo As Short)
        ' ----------------------------------------------------------------------------
        Dim CalcGPS1 As New CalcGPS

        If IndexLibrettoAttivo = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(1995), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        With frm_MappeOut
            .tipo = Tipo
            If Tipo = 1 Then
                .Text = MsgLoader.GetMsg(1996) + " " + GetSetting(ChiaveRegistroN, "generale", "nomeprg", NomeProdotto)
            ElseIf Tipo = 2 Then
                .Text = MsgLoader.GetMsg(1997) + " " + GetSetting(ChiaveRegistroN, "generale", "nomeprg", NomeProdotto)
            End If
            .ShowDialog()
        End With

    End Sub

    ''' <summary>
    ''' Shows the shape export dialog modally, then closes and disposes it.
    ''' </summary>
    Private Sub CreaSHAPE()
        ' -------------------------------------------------------
        Dim frmS As New frmExpShape()
        frmS.ShowDialog()
        frmS.Close()
        frmS.Dispose()
    End Sub

    ''' <summary>
    ''' Exports the fieldbooks to a KML file and offers to open the KMZ. Fieldbooks start at index
    ''' 1, so an upper bound of 0 or an unset array means nothing to export.
    ''' </summary>
    Private Sub CreaKMLGoogle()
        ' -------------------------------------------------------
        Dim SoloPuntiTopo As Boolean = False
        Dim cod As String
        Dim CodColor As String
        Dim NumLib As Short
        Dim PDExec As Boolean
        Dim b As Boolean, c As Boolean, d As Boolean, CAD As Boolean

        'Determino se mostrare tutti i LIBRI o riferimenti a quello attivo
        Try
            If LibrettiMisure.GetUpperBound(0) = 0 Then
                SoloPuntiTopo = True
            End If

        Catch ex As Exception
            SoloPuntiTopo = True
        End Try

        If SoloPuntiTopo Then
            'Se è attivo
            MessageBox.Show(MsgLoader.GetMsg(812), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        b = True
        c = True
        d = True
        CAD = False

        Dim frmG As New frmExpGoogle()

        frmG.CheckBoxDB.Checked = True
        frmG.CheckBoxFotografie.Checked = True
        frmG.CheckBoxGPS.Checked = True
        frmG.CheckBoxCAD.Checked = False

        frmG.ShowDialog()


        ' On cancel the form is released before leaving. Otherwise its options are copied out
        ' before disposal, because the checkboxes can't be read afterwards.
        If frmG.Annulla = True Then
            frmG.Close()
            frmG.Dispose()
            Exit Sub
        End If


        Dim NomeFile As String = frmG.txt_file.Text
        ' Forces a .kmz name and derives the .kml name from its lowercased form. For example,
        ' "Rilievo" gives "Rilievo.kmz" and "rilievo.kml".
        If Not (NomeFile.ToLower.EndsWith(".kmz")) Then NomeFile = NomeFile & ".kmz"

        Dim filekml As String = Replace(NomeFile.ToLower, ".kmz", ".kml")

        b = frmG.CheckBoxGPS.Checked
        c = frmG.CheckBoxDB.Checked
        d = frmG.CheckBoxFotografie.Checked
        CAD = frmG.CheckBoxCAD.Checked

        frmG.Close()
        frmG.Dispose()

        cod = "FF"
        CodColor = "2" 'BGR

        NumLib = 1

        PDExec = False

        ' estrazione degli elementi del libretto
        Dim iODa As New InOutData

        ' Only a True return leads to the offer to open the file. Opening uses the shell
        ' association of the .kmz name, and any error is shown in full.
        Dim VarCheck As Boolean = iODa.CreaFileKML(filekml, b, c, d, CAD, cod, CodColor, NumLib, IndexLibrettoAttivo, PDExec, False)

        If VarCheck Then


            'Avvio Browser
            Dim tmp As DialogResult = MessageBox.Show(MsgLoader.GetMsg(15112), MsgLoader.GetMsg(15113), MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Question)

            If tmp = Windows.Forms.DialogResult.Yes Then
                Try
                    Process.Start(NomeFile)
                Catch ex As Exception
                    MessageBox.Show(ex.ToString, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If


        End If

    End Sub

    ''' <summary>
    ''' Lists only fieldbooks whose `TipoTrasfGPS` is 1, each tagged with its array index. Entries
    ''' that still need reprocessing get an extra marker in their label. The fieldbook routine is
    ''' called with "fromfieldbook" only when at least one such fieldbook exists and the user does
    ''' not cancel.
    ''' </summary>
    Public Sub RicercaLibrettoMisure()

        Dim Contalib As Short
        Dim A As Integer
        Dim B As Short


        Try
            ' An unset array raises here, which gives 0 and an empty loop.
            Contalib = LibrettiMisure.GetUpperBound(0)
        Catch ex_err As Exception
            Contalib = 0
        End Try


        ' Creo il libretto SE esiste 
        B = 0
        Dim ListaLibretti As New frm_selezionaLibretto
        ListaLibretti.ListBoxLibretti.Items.Clear()


        For A = 1 To Contalib
            Dim nomeL As String = LibrettiMisure(A).Titolo
            If LibrettiMisure(A).TipoTrasfGPS = 1 Then
                B = B + 1
                If LibrettiMisure(A).daRielaborare Then
                    nomeL = nomeL + " " + MsgLoader.GetMsg(2367)
                End If

                ListaLibretti.ListBoxLibretti.Items.Add(New frm_selezionaLibretto.ListElement(nomeL, A))
            End If
        Next A

        'Se non ho libretti SE di rilievo topografico
        If B = 0 Then
            ListaLibretti.Close()
            ListaLibretti.Dispose()
            MessageBox.Show(MsgLoader.GetMsg(1614), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If


        ' Apre la finestra di selezione del libretto SE
        ListaLibretti.ShowDialog()

        If Annulla Then
            ListaLibretti.Close()
            ListaLibretti.Dispose()
            Exit Sub
        Else
            ListaLibretti.Close()
            ListaLibretti.Dispose()
        End If

        Me.FormazioneLibrettoMisure("fromfieldbook")

    End Sub

    ''' <summary>
    ''' Writes the named points on visible layers to TopoPointJob.tmp in the temp folder, one point
    ''' per line. Each line holds the name, X, Y and Z separated by Chr(1), with dot decimals; for
    ''' example, "P1", 10.5, 20, 3 becomes P1·10.5·20·3, where · stands for Chr(1). The file is
    ''' rewritten from scratch each time.
    ''' </summary>
    Public Sub SalvaTopoPoint()
        ' procedura per salavre e convertre i punti topo in coordinate e nomi validi per l'uso su palmari
        Dim Inf_Cubo As CubeDoc.CubeDocument = getActiveDocument()
        Dim Livelli As CubeDoc.CubeLayers = Inf_Cubo.GetLayers()

        Dim PuntiTopo As CubeDoc.CubePuntiTopo = Inf_Cubo.GetPuntiTopo()

        Dim ptTopoGsi As CubeDoc.CubePuntoTopo
        Dim LayerPT As CubeDoc.Types.Layer

        Dim IndicePT As Integer
        Dim ContaPunti As Integer
        Dim strPos As String
        Dim pathFinCAD As String
        Dim objStreamWriter As System.IO.StreamWriter = Nothing

        pathFinCAD = ThpTempDir & "\" & "TopoPointJob.tmp"

        objStreamWriter = New StreamWriter(pathFinCAD, False, System.Text.Encoding.Default)


        Me.Cursor = Cursors.WaitCursor

        Try
            ContaPunti = PuntiTopo.GetCount()


            For IndicePT = 1 To ContaPunti
                'Leggo tutto il contenuto
                ptTopoGsi = PuntiTopo.PointByIndex(IndicePT)

                ' The point's layer index selects the layer, and the point is written only if that
                ' layer is visible, its name is not empty and its type is not below zero.
                LayerPT = Livelli.LayerByIndex(ptTopoGsi.Layer)
                'Poi controllo cosa devo scrivere fra i visibili
                If LayerPT.visibile And ptTopoGsi.Nome <> "" And ptTopoGsi.Tipo > -1 Then
                    ' se il layer è visibile e se il punto topo ha nome metto in FinCAD anche i punti di stazione
                    strPos = ptTopoGsi.Nome & Chr(1)
                    ' `ToString` follows the current culture, so commas are turned into dots to
                    ' keep the file independent of it.
                    strPos = strPos & ptTopoGsi.Pos.x.ToString.Replace(",", ".") & Chr(1) & ptTopoGsi.Pos.y.ToString.Replace(",", ".") & Chr(1) & ptTopoGsi.Pos.z.ToString.Replace(",", ".")

                    ' alla fine scrivo il contenuto
                    objStreamWriter.WriteLine(strPos)

                End If
            Next IndicePT

        Catch ex As Exception
            ' On error the partial file is closed and deleted before the message, so no truncated
            ' job file remains.
            Me.Cursor = Cursors.Default
            objStreamWriter.Close()
            File.Delete(pathFinCAD)
            MessageBox.Show(ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Me.Cursor = Cursors.Default

        objStreamWriter.Close()
        objStreamWriter.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the coordinate-export form with `TipoOperazione` when the drawing has topographic
    ''' points. If fieldbooks exist, the user first chooses between all points and points from
    ''' selected fieldbooks.
    ''' </summary>
    Public Sub EsportaCoordinateInLibretto(ByVal TipoOperazione As String)

        Dim PuntiTopo As CubeDoc.CubePuntiTopo = getActiveDocument.GetPuntiTopo
        Dim conta As Integer
        Dim Libretti As Boolean

        Try
            conta = PuntiTopo.GetCount
        Catch ex As Exception
            conta = 0
        End Try

        ' A failing count is treated like an empty one: the user gets a message and no form opens.
        If conta = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2429), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If


        Try
            If LibrettiMisure.GetUpperBound(0) > 0 Then
                Libretti = True
            End If
        Catch ex As Exception
            Libretti = False
        End Try

        Dim frm_EC As New Frm_EsportaCoordinateLibretto

        If Libretti Then
            ' se esistono libretti chiedo quali punti topo esportare
            ' 1) tutti i Punti topo

            'Form di selezzione del Libretto da cui rilevare le coordinate per riempire il libretto attivo
            Dim frmlibrettiSel As New frm_SelezionaPuntiTopo
            frmlibrettiSel.ShowDialog()

            If Annulla Then
                frmlibrettiSel.Close()
                frmlibrettiSel.Dispose()
                frm_EC.Dispose()
                Exit Sub
            End If
            frm_EC.TuttiPuntiTopo = frmlibrettiSel.chk_tuttipunti.Checked
            frm_EC.listBook.Clear()

            'se voglio punti topo seleionati in vari libretti
            If Not frm_EC.TuttiPuntiTopo Then
                Dim IndLibretto As Integer
                For IndLibretto = 1 To LibrettiMisure.GetUpperBound(0)
                    ' Grid row `IndLibretto - 1` stands for fieldbook `IndLibretto`, because the
                    ' rows start at 0 and the fieldbooks at 1. The checked fieldbook indices are
                    ' passed to the export form as strings.
                    If frmlibrettiSel.DataGridViewLibretti.Rows(IndLibretto - 1).Cells(0).Value = True Then
                        frm_EC.listBook.Add(IndLibretto.ToString)
                    End If
                Next
            End If

            frmlibrettiSel.Close()
            frmlibrettiSel.Dispose()

        Else
            ' With no fieldbooks the export always covers all topographic points.
            frm_EC.TuttiPuntiTopo = True
        End If

        frm_EC.TipoOperazione = TipoOperazione
        frm_EC.ShowDialog()


    End Sub

End Class
