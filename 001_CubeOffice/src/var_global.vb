' Holds the program-wide state shared by forms and routines: the single active CubeDocument, which
' is created, replaced and disposed only through the functions here, plus loaded data arrays,
' active indices, folders, display settings and number-format patterns. Helpers convert angles
' between radians and the unit chosen by UniMisAngle, format numbers with a dot decimal separator,
' split strings into StrEstr, and rotate the numbered undo files in ThpTempDir. OpzioniDiCalcolo
' and OpzioniDiElaborazione configure the shared frm_OpCalc and frm_Elaborazioni forms for an
' operation code, size each form around the chosen panel and show it modally, returning False on
' cancel. Other helpers rename points inside a LibrettiMisure entry and check whether any entry is
' flagged for reprocessing.
Imports CubeDoc
Imports System.IO

Module var_global

    ''' <summary>
    ''' The one active document, owned by this module: it is only assigned in
    ''' createAndActivateDocument and only cleared in DestroyActiveDocument, so at most one instance
    ''' is alive at a time.
    ''' </summary>
    Private mDocument As CubeDoc.CubeDocument

    Public BufferBitmapTemp As System.Drawing.Bitmap
    Public BufferGraphicTemp As System.Drawing.Graphics
    ''' <summary>
    ''' Three slots, indices 0 to 2; OpzioniDiCalcolo reads slot 0 as the raster index for Tipo 2,
    ''' so callers must set it before that call.
    ''' </summary>
    Public PubInteger(2) As Integer
    Public Teta As Double
    ''' <summary>
    ''' Result of the last estrai call, overwritten on every call.
    ''' </summary>
    Public StrEstr() As String
    Public ImpostDis(3) As Short
    Public LibrettiMisure() As LibrettoMisureTot
    Public Nuvole() As CubeDoc.Types.NuvolaPunti
    Public ThpDEM() As CubeDoc.Types.DEM
    Public MappaDTM() As CubeDoc.CubeMappaTerreno
    Public LayerMappa As Short
    Public PianiProgetto() As CubeDoc.CubePianoCalcolo
    Public ProgettiSez() As CubeDoc.Types.ProgSez
    Public EntProgSez() As CubeDoc.CubePoliProgSez
    Public Simb As String = "c"
    Public idPianoAttivo As Short
    Public IndexLibrettoAttivo As Short
    Public LayerActive As Short
    Public idProgSezAttivo As Short
    Public ThpTempDir As String
    Public ThpResDir As String
    Public CartellaFoto As String
    Public CartellaDB As String
    Public CartellaLavoroAttuale As String
    Public FinX, FinY As Integer
    Public FattScreen As Double
    Public MinX, MinY, MaxX, MaxY As Double
    Public CharFact As Single
    Public UniMisDist As Single
    ''' <summary>
    ''' Angle unit code read by UAngToRad, RadToUAng and TxtUAng: 0 gon, 1 degrees (180 per pi), 2
    ''' radians; any other value is handled as gon.
    ''' </summary>
    Public UniMisAngle As Short
    Public PubPoint As CubeDoc.Types.co3d
    Public ThpFinCAD As Short
    Public SfondoGrafica As Short
    Public FinestraZoom As Boolean
    Public VistaPanoramica As Boolean
    Public SistCat As Boolean
    Public TabletMode As Boolean
    ''' <summary>
    ''' Cancel flag that OpzioniDiElaborazione reads after its dialog closes and resets to False.
    ''' </summary>
    Public Annulla As Boolean
    Public FileThpAperto As String
    Public NumeroVersioneSoftware As Integer
    Public Salvato As Boolean
    Public Parametratura As Short
    Public ParamPassoX, ParamPassoY, ParamMinX, ParamMinY, ParamMaxX, ParamMaxY As Double
    Public ParamLayer, ParamDmFont As Short, ParamNomeFont As String, ParamDmCroce As Single, ParamOnOff As Boolean
    ''' <summary>
    ''' Format patterns handed to MyOutFormat, e.g. dec_coord for coordinates and dec_scarti for
    ''' scale factors.
    ''' </summary>
    Public dec_mis, dec_ang, dec_coord, dec_scarti, dec_angSessag, dec_quota, dec_quotaScreen, dec_coordScreen As String
    ''' <summary>
    ''' Writer on ThpTempDir\thundo1.tmp, opened fresh by ReindirFileUndo after the older undo files
    ''' have been shifted up.
    ''' </summary>
    Public MemUndo As BinaryWriter
    Public InfoRipetitiva As String

    Public Function isDocumentValid() As Boolean
        Return (Not IsNothing(mDocument))
    End Function

    ''' <summary>
    ''' Returns Nothing when no document exists; callers such as OpzioniDiCalcolo dereference the
    ''' result directly, so they need isDocumentValid to be True first.
    ''' </summary>
    Public Function getActiveDocument() As CubeDoc.CubeDocument
        Return mDocument
    End Function

    ''' <summary>
    ''' Disposes any current document before building the new one, so switching documents never
    ''' leaves the old instance alive and undisposed.
    ''' </summary>
    Public Function createAndActivateDocument(ByRef options As CubeDoc.CubeDocument.CreateCubeDocumentOptions) As CubeDoc.CubeDocument
        DestroyActiveDocument()
        mDocument = New CubeDoc.CubeDocument(options)
        Return mDocument
    End Function

    ''' <summary>
    ''' Does nothing when no document exists; clearing the field after Dispose makes isDocumentValid
    ''' return False and keeps a second call from disposing the same object twice.
    ''' </summary>
    Public Sub DestroyActiveDocument()
        If (Not IsNothing(mDocument)) Then
            mDocument.Dispose()
            mDocument = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns True only for a non-blank name of an existing file; as a side effect it removes the
    ''' read-only attribute so the caller can then write to the file.
    ''' </summary>
    Public Function FileReady(ByVal NomeFile As String) As Boolean
        Dim attribute As FileAttribute
        If NomeFile.Trim = "" Then
            FileReady = False
            Exit Function
        End If
        Try
            If File.Exists(NomeFile) = False Then
                FileReady = False
                Exit Function
            Else
                attribute = GetAttr(NomeFile)
                ' vbNormal replaces the whole attribute set, so any other attributes on the file
                ' are cleared along with read-only.
                If (attribute And vbReadOnly) = vbReadOnly Then
                    SetAttr(NomeFile, vbNormal)
                End If
                FileReady = True
            End If
        Catch ex As Exception
            ' Any failure while checking or changing attributes is reported as not ready rather
            ' than raised.
            FileReady = False
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Rotates the numbered undo files so thundo1 becomes free for a new snapshot: with NumUndo 3,
    ''' thundo2 moves to thundo3 (replacing it) and then thundo1 moves to thundo2, so the oldest
    ''' snapshot is dropped. The previous MemUndo writer must be closed first, since moving
    ''' thundo1.tmp while it is open fails.
    ''' </summary>
    Public Sub ReindirFileUndo()
        ' Walking downward moves each file before its target slot is reused; walking upward would
        ' push the same file along every slot. With NumUndo of 1 or less the loop does not run.
        For i As Short = My.Settings.NumUndo - 1 To 1 Step -1
            If File.Exists(ThpTempDir & "\thundo" & i.ToString.Trim & ".tmp") Then
                If File.Exists(ThpTempDir & "\thundo" & (i + 1).ToString.Trim & ".tmp") Then
                    File.Delete(ThpTempDir & "\thundo" & (i + 1).ToString.Trim & ".tmp")
                End If
                File.Move(ThpTempDir & "\thundo" & i.ToString.Trim & ".tmp", ThpTempDir & "\thundo" & (i + 1).ToString.Trim & ".tmp")
            End If
        Next
        ' Normally already moved away by the loop; this covers NumUndo values that skip the loop.
        If File.Exists(ThpTempDir & "\thundo1.tmp") Then
            File.Delete(ThpTempDir & "\thundo1.tmp")
        End If
        ' FileMode.Create truncates or creates the file, so the new snapshot always starts empty.
        MemUndo = New BinaryWriter(File.Open(ThpTempDir & "\thundo1.tmp", FileMode.Create))
    End Sub

    ''' <summary>
    ''' Splits StriTot on the whole string cr, not on its single characters, and keeps empty pieces:
    ''' estrai(";", "a;b;;c") fills StrEstr with "a", "b", "", "c" and returns 4. An empty StriTot
    ''' yields one empty piece and returns 1.
    ''' </summary>
    Public Function estrai(ByVal cr As String, ByVal StriTot As String) As Short
        Dim stringa(0) As String
        stringa(0) = cr
        StrEstr = StriTot.Split(stringa, StringSplitOptions.None)
        Try
            ' The count is the upper bound plus one because StrEstr is zero-based.
            estrai = StrEstr.GetUpperBound(0) + 1
        Catch ex As Exception
            estrai = 0
        End Try
    End Function

    ''' <summary>
    ''' Formats with the VB Format pattern and then turns every comma into a dot, so output is the
    ''' same under a comma-decimal locale: Format(3.14159, "0.000") giving "3,142" becomes "3.142".
    ''' Thousands separators, if the pattern produces them, become dots too.
    ''' </summary>
    Public Function MyOutFormat(ByVal MyValue As Object, ByVal MyDecimal As String, Optional ByVal Campo As Integer = 0) As String
        MyOutFormat = Format(MyValue, MyDecimal).Replace(",", ".")
        ' Pads on the right to Campo characters but never truncates: "3.142" with Campo 8 becomes
        ' "3.142" plus three spaces, while longer text is returned whole.
        If MyOutFormat.Length < Campo Then MyOutFormat &= Space(Campo - MyOutFormat.Length)
    End Function

    ''' <summary>
    ''' Converts a value in the current unit to radians, e.g. with UniMisAngle 0 an input of 100 gon
    ''' gives 100 * pi / 200 = pi/2.
    ''' </summary>
    Public Function UAngToRad(ByVal Angolo As Double) As Double
        Select Case UniMisAngle
            Case 0
                UAngToRad = Angolo * Math.PI / 200
            Case 1
                UAngToRad = Angolo * Math.PI / 180
            Case 2
                UAngToRad = Angolo
            ' Unknown unit codes fall back to gon, matching RadToUAng and TxtUAng so conversions
            ' stay reversible.
            Case Else
                UAngToRad = Angolo * Math.PI / 200
        End Select
    End Function

    ''' <summary>
    ''' Inverse of UAngToRad: pi/2 gives 100 with UniMisAngle 0 and 90 with UniMisAngle 1.
    ''' </summary>
    Public Function RadToUAng(ByVal Angolo As Double) As Double
        Select Case UniMisAngle
            Case 0
                RadToUAng = Angolo * 200 / Math.PI
            Case 1
                RadToUAng = Angolo * 180 / Math.PI
            Case 2
                RadToUAng = Angolo
            Case Else
                RadToUAng = Angolo * 200 / Math.PI
        End Select
    End Function

    ''' <summary>
    ''' Returns the unit label matching UniMisAngle, with the same gon fallback for unknown codes.
    ''' </summary>
    Public Function TxtUAng() As String
        Select Case UniMisAngle
            Case 0
                TxtUAng = "gon"
            Case 1
                TxtUAng = "grad"
            Case 2
                TxtUAng = "rad"
            Case Else
                TxtUAng = "gon"
        End Select
    End Function

    ''' <summary>
    ''' Fills the shared frm_OpCalc for the operation code Tipo, resizes it around that case's panel
    ''' and shows it modally. Returns False when the user cancels or when Tipo 1 finds no folder; on
    ''' True the form is left undisposed so the caller can read what was entered. Tipo values not
    ''' listed only set the title and instructions and show the form unsized.
    ''' </summary>
    Public Function OpzioniDiCalcolo(ByVal Tipo As Short, ByVal Titolo As String, ByVal Istruzioni As String, Optional ByVal idEnt As Integer = 0, Optional ByVal ArrayIndex() As Integer = Nothing) As Boolean

        ' An active document is required here, because its layers, points and rasters are fetched
        ' without a null check.
        Dim doc As CubeDoc.CubeDocument = getActiveDocument()

        Dim LayersLyr As CubeDoc.CubeLayers = doc.GetLayers()
        Dim PuntiTopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()
        Dim RasterImages As CubeDoc.CubeEntRaster = doc.GetEntRaster()

        frm_OpCalc.Text = Titolo
        frm_OpCalc.lbl_istruz.Text = Istruzioni
        Dim l As DirectoryInfo: Dim z As Short
        Dim infile As FileInfo, files() As FileInfo
        Select Case Tipo
            Case 1  'importa Disegni 
                RidimensionaFormOpzioni(frm_OpCalc.Pannello1)
                ' Without the folder the form is disposed before ever being shown and False is
                ' returned.
                If Directory.Exists(ThpResDir & "\misurate") = False Then
                    MessageBox.Show(MsgLoader.GetMsg(20066), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    OpzioniDiCalcolo = False
                    frm_OpCalc.Dispose()
                    Exit Function
                Else
                    frm_OpCalc.ListDis.View = Windows.Forms.View.Details
                    frm_OpCalc.ListDis.FullRowSelect = True
                    frm_OpCalc.ListDis.GridLines = True
                    frm_OpCalc.ListDis.MultiSelect = False
                    frm_OpCalc.ListDis.Columns.Add("Archivio", 140, HorizontalAlignment.Left)
                    frm_OpCalc.ListDis.Columns.Add("Data e Ora", 150, HorizontalAlignment.Left)
                    l = New DirectoryInfo(ThpResDir & "\misurate")
                    files = l.GetFiles("*.dis")
                    frm_OpCalc.ListDis.Items.Clear()
                    ' z counts items added so far, so Items(z - 1) is the row just added and
                    ' receives the file creation time as its second column.
                    z = 0
                    For Each infile In files
                        z = z + 1
                        frm_OpCalc.ListDis.Items.Add(infile.Name)
                        frm_OpCalc.ListDis.Items(z - 1).SubItems.Add(infile.CreationTime)
                    Next
                End If
            Case 2  'proprietà entita raster
                RidimensionaFormOpzioni(frm_OpCalc.Pannello2)
                ' The raster to describe comes from PubInteger(0), not from idEnt.
                Dim r As CubeDoc.Types.RasterImage = RasterImages.EntRasterByIndex(PubInteger(0))

                frm_OpCalc.lbl_file_img.Text = r.FileRaster

                Dim layer As CubeDoc.Types.Layer = LayersLyr.LayerByIndex(r.Layer)
                frm_OpCalc.lbl_layer_ras.Text = layer.Nome

                frm_OpCalc.txt_ras_orig_x.Text = MyOutFormat(r.Origine.x, dec_coord)
                frm_OpCalc.txt_ras_orig_y.Text = MyOutFormat(r.Origine.y, dec_coord)
                ' Appending "00" shows two more decimals than the residual pattern, e.g. "0.000"
                ' becomes "0.00000".
                frm_OpCalc.txt_ras_scalaX.Text = MyOutFormat(r.FattScalaX, dec_scarti & "00")
                frm_OpCalc.txt_ras_scalaY.Text = MyOutFormat(r.FattScalaY, dec_scarti & "00")

                ' The top edge is origin Y plus pixel height times the Y scale, and the extents
                ' are pixel sizes times scale: a 1000 by 500 pixel image at scale 0.1 with origin
                ' (100, 200) reports top 250, width 100 mt and height 50 mt.
                frm_OpCalc.RasLblInfoGen.Text = MsgLoader.GetMsg(20067) & " " & MyOutFormat(r.Origine.x, dec_coord) & " ; " & MsgLoader.GetMsg(20068) & " " & MyOutFormat(r.Origine.y + r.Bmp.Height * r.FattScalaY, dec_coord) & vbCrLf & MsgLoader.GetMsg(20069) & " " & MyOutFormat(r.Bmp.Width * r.FattScalaX, dec_coord) & " mt ; " & MsgLoader.GetMsg(20070) & MyOutFormat(r.Bmp.Height * r.FattScalaY, dec_coord) & " mt"

            Case 4  'creazione pto topo E P segnati
                RidimensionaFormOpzioni(frm_OpCalc.Pannello4)
            Case 5  'creazione pto topo E P segnati da ENTITA PUNTUALI
                RidimensionaFormOpzioni(frm_OpCalc.Pannello5)
            Case 6  'creazione pto topo E P segnati 
                RidimensionaFormOpzioni(frm_OpCalc.Pannello6)
            Case 7  'Esporta Punti-NMEA-CSV-
                frm_OpCalc.CheckedListBoxSelezione.Items.Clear()
                ' The first four fields start checked and all later ones unchecked.
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10530), True)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10157) & "/" & MsgLoader.GetMsg(10158), True)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10159), True)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10262), True)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10263), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10155) & "/" & MsgLoader.GetMsg(10182), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10207), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10206), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10160), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10162), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add("PDOP", False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add("HDOP", False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add("VDOP", False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add("GDOP", False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add("TDOP", False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add("LatStDev", False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add("LonStDev", False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add("AltStDev", False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10163), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10164), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10165), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10167), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10168), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10170), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10171), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10166), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(1392) & " dx/dy/dz", False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10161), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(1395), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10175), False)
                frm_OpCalc.CheckedListBoxSelezione.Items.Add(MsgLoader.GetMsg(10396), False)
                frm_OpCalc.RadioButtonSessaG.Checked = True
                RidimensionaFormOpzioni(frm_OpCalc.Pannello7)
            Case 11 'modalita paionazzo vista altimetrica
                ' idEnt is an index into ThpDEM and is also stored on the form for use after the
                ' dialog closes.
                Dim layer As CubeDoc.Types.Layer = LayersLyr.LayerByIndex(ThpDEM(idEnt).Layer)
                RidimensionaFormOpzioni(frm_OpCalc.Pannello11)
                frm_OpCalc.idEnt = idEnt
                frm_OpCalc.LblLayerDEM.Text = layer.Nome
                frm_OpCalc.LblInfoDEM.Text = MsgLoader.GetMsg(20071) & " " & ThpDEM(idEnt).NColonne.ToString.Trim & " " & MsgLoader.GetMsg(20072) & " " & ThpDEM(idEnt).NRighe.ToString.Trim & " " & MsgLoader.GetMsg(20073)
                frm_OpCalc.TxtNomeDEM.Text = ThpDEM(idEnt).Nome
                frm_OpCalc.LblFileDEM.Text = ThpDEM(idEnt).FileTDE
                frm_OpCalc.ListTraspDEM.Text = ThpDEM(idEnt).Trasp.ToString.Trim
            Case 14 'Estrai da gomito file BMP
                RidimensionaFormOpzioni(frm_OpCalc.Pannello14)
            Case 15  'Creazione griglia progetto per troncoconi
                RidimensionaFormOpzioni(frm_OpCalc.Pannello15)
            Case 19
                RidimensionaFormOpzioni(frm_OpCalc.Pannello19)
                ' The proposed starting name is the last point name passed through
                ' IncrementaNomePq with step 1; the layer shown is always the one at index 1.
                Dim NomeInizio As String = PuntiTopo.GetLastPtName()
                IncrementaNomePq(NomeInizio, 1)
                frm_OpCalc.TxtStartPtiCar.Text = NomeInizio
                Dim layer As CubeDoc.Types.Layer = LayersLyr.LayerByIndex(1)
                frm_OpCalc.LblLayerPtiCar.Text = layer.Nome
        End Select

        frm_OpCalc.ShowDialog()

        ' The cancel state comes from the form's own Annulla field, not the module-level flag used
        ' by OpzioniDiElaborazione.
        If frm_OpCalc.Annulla = True Then
            OpzioniDiCalcolo = False
            frm_OpCalc.Close()
            frm_OpCalc.Dispose()
        Else
            OpzioniDiCalcolo = True
        End If

    End Function

    ''' <summary>
    ''' Puts the two buttons 6 pixels below the panel, right-aligned with its right edge and 6
    ''' pixels apart, then sizes the form so the margins match the panel's left offset on both
    ''' sides. Border and title sizes are measured as the difference between outer size and client
    ''' area: panel Left 10, Width 300 and 16 pixels of border give a form width of 336.
    ''' </summary>
    Private Sub RidimensionaFormOpzioni(ByVal Pannello As System.Windows.Forms.GroupBox)
        Dim diffBordiWth As Integer = frm_OpCalc.Size.Width - frm_OpCalc.ClientRectangle.Width() ''calculate the diff of the Borders Width  
        Dim diffBordiHgt As Integer = frm_OpCalc.Size.Height - frm_OpCalc.ClientRectangle.Height() ''calculate the diff of the Borders Hight
        frm_OpCalc.btn_sel.Top = Pannello.Top + Pannello.Height + 6
        frm_OpCalc.btn_annulla.Left = Pannello.Left + Pannello.Width - frm_OpCalc.btn_annulla.Width
        frm_OpCalc.btn_annulla.Top = frm_OpCalc.btn_sel.Top
        frm_OpCalc.btn_sel.Left = Pannello.Left + Pannello.Width - frm_OpCalc.btn_annulla.Width - frm_OpCalc.btn_sel.Width - 6
        frm_OpCalc.Width = Pannello.Width + (Pannello.Left * 2) + diffBordiWth
        frm_OpCalc.Height = frm_OpCalc.btn_sel.Top + frm_OpCalc.btn_sel.Height + diffBordiHgt + 6
        Pannello.Visible = True
        ' A fixed border stops the user from resizing the layout computed above.
        frm_OpCalc.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
    End Sub

    Private Sub CaricaUltimeOpzioni(ByVal Tipo As Short)
    End Sub

    ''' <summary>
    ''' Returns True at the first open form whose Name equals NomeForm, False if none matches.
    ''' </summary>
    Public Function FormCaricato(ByVal NomeForm As String) As Boolean
        Dim f As System.Windows.Forms.Form
        For Each f In My.Application.OpenForms
            If f.Name = NomeForm Then
                FormCaricato = True
                Exit Function
            End If
        Next
        FormCaricato = False
    End Function

    ''' <summary>
    ''' Same pattern as OpzioniDiCalcolo for frm_Elaborazioni: sizes it around the panel for Tipo,
    ''' sets the action button caption, shows it modally and returns False on cancel after disposing
    ''' it.
    ''' </summary>
    Public Function OpzioniDiElaborazione(ByVal Tipo As Short, ByVal Titolo As String, ByVal Istruzioni As String, Optional ByVal idEnt As Integer = 0) As Boolean
        frm_Elaborazioni.Text = Titolo
        frm_Elaborazioni.lbl_istruz.Text = Istruzioni
        Select Case Tipo
            Case 5  'Finestra analisi DEM
                RidimensionaFormElaborazioni(frm_Elaborazioni.Pannello5)
            Case 7  'Finestra calcolo volume
                RidimensionaFormElaborazioni(frm_Elaborazioni.Pannello7)
                frm_Elaborazioni.idEnt = idEnt
                frm_Elaborazioni.BtnElabora.Text = MsgLoader.GetMsg(2328)
            Case 9  'Finestra visuale DEM
                RidimensionaFormElaborazioni(frm_Elaborazioni.Pannello9)
                frm_Elaborazioni.idEnt = idEnt
                frm_Elaborazioni.BtnElabora.Text = MsgLoader.GetMsg(2252)
        End Select
        frm_Elaborazioni.ShowDialog()
        ' Cancellation is read from the module-level Annulla flag, which is reset here so the next
        ' dialog does not inherit it.
        If Annulla = True Then
            Annulla = False
            OpzioniDiElaborazione = False
            frm_Elaborazioni.Dispose()
        Else
            OpzioniDiElaborazione = True
        End If

    End Function

    ''' <summary>
    ''' Same layout rules as RidimensionaFormOpzioni, with BtnElabora in place of btn_sel.
    ''' </summary>
    Private Sub RidimensionaFormElaborazioni(ByVal Pannello As System.Windows.Forms.GroupBox)
        Dim diffBordiWth As Integer = frm_Elaborazioni.Size.Width - frm_Elaborazioni.ClientRectangle.Width() ''calculate the diff of the Borders Width  
        Dim diffBordiHgt As Integer = frm_Elaborazioni.Size.Height - frm_Elaborazioni.ClientRectangle.Height() ''calculate the diff of the Borders Hight 
        frm_Elaborazioni.BtnElabora.Top = Pannello.Top + Pannello.Height + 6
        frm_Elaborazioni.btn_annulla.Left = Pannello.Left + Pannello.Width - frm_Elaborazioni.btn_annulla.Width
        frm_Elaborazioni.btn_annulla.Top = frm_Elaborazioni.BtnElabora.Top
        frm_Elaborazioni.BtnElabora.Left = Pannello.Left + Pannello.Width - frm_Elaborazioni.BtnElabora.Width - frm_Elaborazioni.btn_annulla.Width - 6
        frm_Elaborazioni.Width = Pannello.Width + (Pannello.Left * 2) + diffBordiWth
        frm_Elaborazioni.Height = frm_Elaborazioni.BtnElabora.Top + frm_Elaborazioni.BtnElabora.Height + diffBordiHgt + 6
        Pannello.Visible = True
        frm_Elaborazioni.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Starts the touch keyboard executable from a fixed path; if it cannot be started, the error
    ''' text is shown in a message instead of being raised.
    ''' </summary>
    Public Sub MostraTastiera()
        Try
            System.Diagnostics.Process.Start("C:\Program Files\Common Files\Microsoft Shared\ink\TabTip.exe")
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(20061) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces every case-insensitive match of oldname with newname in entry idlib of
    ''' LibrettiMisure. Codes 0 and 2 rename inside the GPS point name lists; code 1 renames station
    ''' names and observed point names; other codes change nothing.
    ''' </summary>
    Public Sub rinominaPunti(ByVal idlib As Integer, ByVal oldname As String, ByVal newname As String)
        Select Case LibrettiMisure(idlib).TipoTrasfGPS
            Case 0, 2 ' Oggetti.GpsObblG, Oggetti.GpsBase
                With LibrettiMisure(idlib)
                    ' The arrays are used from index 1, so slot 0 of each is never checked or
                    ' renamed.
                    For i As Integer = 1 To .PuntiGPS.GetUpperBound(0)
                        For j As Integer = 1 To .PuntiGPS(i).gpsNomiP.GetUpperBound(0)
                            If String.Compare(.PuntiGPS(i).gpsNomiP(j), oldname, True) = 0 Then .PuntiGPS(i).gpsNomiP(j) = newname
                        Next j
                    Next i
                End With
            Case 1 ' Oggetti.TerrestreLib
                With LibrettiMisure(idlib)
                    For i As Integer = 1 To .FieldBook.GetUpperBound(0)
                        ' A station and the points observed from it are checked separately, so a
                        ' name used in both places is renamed in both.
                        If String.Compare(.FieldBook(i).NomeStazione, oldname, True) = 0 Then .FieldBook(i).NomeStazione = newname
                        For j As Integer = 1 To .FieldBook(i).NomePunto.GetUpperBound(0)
                            If String.Compare(.FieldBook(i).NomePunto(j), oldname, True) = 0 Then .FieldBook(i).NomePunto(j) = newname
                        Next j
                    Next i
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Returns True as soon as any entry from index 1 upward is flagged daRielaborare; slot 0 is
    ''' ignored, and with no entries above it the result is False.
    ''' </summary>
    Public Function verificaLibrettiDaRielaborare() As Boolean
        For i As Integer = 1 To LibrettiMisure.GetUpperBound(0)
            If LibrettiMisure(i).daRielaborare = True Then Return True
        Next i
        Return False
    End Function

    ' Nomi precedenti della cartella temporanea, della grafica attiva e del documento attivo,
    ' ancora usati da alcune parti del programma.
    Public ReadOnly Property ZalvoroTempDir As String
        Get
            Return ThpTempDir
        End Get
    End Property

    Public ReadOnly Property ZalvoroFinCAD As Short
        Get
            Return ThpFinCAD
        End Get
    End Property

    Public ReadOnly Property ActiveDocument As CubeDoc.CubeDocument
        Get
            Return getActiveDocument()
        End Get
    End Property

    ''' <summary>
    ''' Valori di ThpFinCAD per la vista da disegnare: pianta o vista 3D.
    ''' </summary>
    Public Enum tipoDoc As Short
        Pianta = 1
        Oblique = 3
    End Enum

End Module
