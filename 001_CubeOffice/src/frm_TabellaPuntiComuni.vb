' Shows the survey job's common points, held in the shared PuntiComuni array, grouped by name. The
' user can either give each group its mean position or rename the current libretto's points, and
' the result is written to the drawing and the libretti when the user confirms. AnalisiPuntiComuni
' builds the groups and stores each group's mean and spread in MediaPunti. MediaLibretto,
' MediaTutto and ScriveNuovaTabella redraw the grid from that state for the chosen command.
' ComandoUscita records the last command and decides what Avanti writes, through MediaFinale or
' the rename loop. Each command first saves a numbered snapshot file through PreparaUndo, and
' LeggeUndo restores the newest snapshot and replays its command.
Imports CubeDoc

''' <summary>
''' Reads and writes the shared PuntiComuni, ContaPuntiComuni, LibrettiMisure, AttualeTotLib and
''' Annulla besides its own fields, so the array contents seen by the caller after closing are the
''' ones left here.
''' </summary>
Public Class frm_TabellaPuntiComuni

    ''' <summary>
    ''' Holds one name group, filled by AnalisiPuntiComuni. The Media fields are the mean of the
    ''' group's active entries. The Sqm fields hold the square root of the summed squared deviations
    ''' divided by the count, or by the count minus one when the group has more than two active
    ''' entries.
    ''' </summary>
    Private Structure Medium
        Public Nome As String
        Public MediaEst As Double
        Public MediaNord As Double
        Public MediaQuota As Double
        Public SqmEst As Double 'Sqm al quadrato della variazione dalla media punti
        Public SqmNord As Double 'Sqm al quadrato della variazione dalla media punti
        Public SqmQuota As Double 'Sqm al quadrato della variazione dalla media punti
    End Structure

    ''' <summary>
    ''' Only the first ContaMedia entries are read. MediaLibretto, MediaTutto and MediaFinale find a
    ''' group here by comparing names without regard to case, so AnalisiPuntiComuni must have run
    ''' first; Load runs it before any menu can be used.
    ''' </summary>
    Dim MediaPunti() As Medium
    Dim ContaMedia As Short

    ''' <summary>
    ''' Path of the snapshot file most recently written, read or deleted; every method rebuilds it
    ''' from a number before use, so its old value never matters.
    ''' </summary>
    Dim FileUndo As String
    ''' <summary>
    ''' Tag of the command whose result the grid shows. It is set by Load and the menu handlers and
    ''' restored from the first line of an undo file. MessaggioLista, LeggeUndo, btnAvanti and the
    ''' cell editor all branch on its text, so the strings must match exactly.
    ''' </summary>
    Dim ComandoUscita As String
    ''' <summary>
    ''' Number of the newest snapshot file, CommonPoint_N.tmp; file 1 is the starting state written
    ''' by Load.
    ''' </summary>
    Dim ContaUndo As Short
    ''' <summary>
    ''' Value of ContaUndo when a rename result was shown; while ContaUndo stays at or above it,
    ''' MessaggioLista keeps the rename command disabled.
    ''' </summary>
    Dim UndoCambiato As Short

    Private Sub frm_TabellaPuntiComuni_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call ApplicaMessaggi()

        ' The menu texts combine a localized message with the title of the current libretto,
        ' LibrettiMisure(AttualeTotLib).
        Rototrasla_1_MenuItem.Text = MsgLoader.GetMsg(1659) & " " & LibrettiMisure(AttualeTotLib).Titolo & " " & MsgLoader.GetMsg(1660)

        Rototrasla_2_MenuItem.Text = MsgLoader.GetMsg(1661) & " " & LibrettiMisure(AttualeTotLib).Titolo

        CambiaNomeMenuItem.Text = MsgLoader.GetMsg(1652) & " " & LibrettiMisure(AttualeTotLib).Titolo
        MediaLibrettoMenuItem.Text = MsgLoader.GetMsg(1726) & " " & LibrettiMisure(AttualeTotLib).Titolo


        ' When isCubeLink is true, both roto-translation commands are disabled; otherwise they are
        ' enabled again explicitly.
        If ModuleAppID.isCubeLink() Then

            Rototrasla_1_MenuItem.Enabled = False
            Rototrasla_2_MenuItem.Enabled = False

        Else

            Rototrasla_1_MenuItem.Enabled = True
            Rototrasla_2_MenuItem.Enabled = True

        End If

        ' Annulla stays False unless btnAnnulla sets it to True just before closing.
        Annulla = False
        ' Aggiorna punti per allinemaneto e controllo errore nomi uguali
        Call AnalisiPuntiComuni()
        ' AnalisiPuntiComuni runs first so the snapshot holds the IdTopo links and coordinates it
        ' just set. ContaUndo is then zeroed and the tag set before PreparaUndo, so that snapshot
        ' becomes file 1 with "situazionepartenza" on its first line. RecuperaInizio later reads
        ' exactly this file.
        ContaUndo = 0
        ComandoUscita = "situazionepartenza"
        Call PreparaUndo()
        Call MessaggioLista()

    End Sub

    ''' <summary>
    ''' Sets the status message for the current tag and decides whether renaming is allowed.
    ''' Example: a rename shown with ContaUndo 3 sets UndoCambiato to 3 and disables the command. An
    ''' undo lowers ContaUndo to 2, which enables it again and clears the mark. A mean command after
    ''' the rename raises ContaUndo to 4 against mark 3, so renaming stays disabled. Tags with no
    ''' case, such as the roto-translation ones, leave the label empty.
    ''' </summary>
    Public Sub MessaggioLista()

        Dim MsgStr As String = ""

        Select Case ComandoUscita
            Case "situazionepartenza"
                MsgStr = MsgLoader.GetMsg(1642)
            Case "assegnamedialibretto"
                MsgStr = MsgLoader.GetMsg(1727) & " " & LibrettiMisure(AttualeTotLib).Titolo
            Case "assegnamediatutti"
                MsgStr = MsgLoader.GetMsg(1728)
            Case "cambianomepuntilibretto"
                MsgStr = MsgLoader.GetMsg(1729) & " " & LibrettiMisure(AttualeTotLib).Titolo
                UndoCambiato = ContaUndo
        End Select
        Lbl_messaggio.Text = MsgStr
        If UndoCambiato > 0 Then
            If ContaUndo >= UndoCambiato Then
                CambiaNomeMenuItem.Enabled = False
            Else
                CambiaNomeMenuItem.Enabled = True
                UndoCambiato = 0
            End If
        Else
            CambiaNomeMenuItem.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Draws a white band 40 pixels high from y = 20 across the client area and gives both labels
    ''' the same white so they blend into it. It then draws the 30 by 30 icon at (10, 25) on the
    ''' band. The brush is created on every paint, so it is disposed here.
    ''' </summary>
    Private Sub frm_TabellaPuntiComuni_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        Dim Evidenziato As New SolidBrush(Color.White)

        'creo sfondo opaco al testo
        e.Graphics.FillRectangle(Evidenziato, 0, 20, Me.ClientRectangle.Width, 40)

        lbl_istruz.BackColor = Evidenziato.Color

        Lbl_messaggio.BackColor = Evidenziato.Color

        e.Graphics.DrawImage(My.Resources.opz_calcolo, 10, 25, 30, 30)

        Evidenziato.Dispose()

    End Sub


    ''' <summary>
    ''' Saves PuntiComuni and the current tag to a new snapshot numbered one above ContaUndo. Each
    ''' handler calls it before changing ComandoUscita, so the first line holds the command that was
    ''' showing before the change, which LeggeUndo replays. The file has one line per entry, from 0
    ''' to ContaPuntiComuni - 1.
    ''' </summary>
    Public Sub PreparaUndo()

        Dim sw As System.IO.StreamWriter
        Dim carattere_sep As String

        ContaUndo += 1
        ' Example: with ContaUndo raised to 2 the file is ThpTempDir\CommonPoint_2.tmp; passing
        ' False to the writer overwrites any file already left under that number.
        FileUndo = ThpTempDir & "\CommonPoint_" & ContaUndo.ToString & ".tmp"

        sw = New System.IO.StreamWriter(FileUndo, False, System.Text.Encoding.Default)
        carattere_sep = Chr(1) ' CARATTERE DI CONTROLLO CHR(1) CHE SICURAMENTE NULLA HA A CHE VEDERE CON UN NOME DI UNO PUNTO
        sw.WriteLine(ComandoUscita)

        For i As Integer = 1 To ContaPuntiComuni

            ' The field order (Nome, NuovoNome, IdTopo, Attivo, coord x y z, dC x y z) must match
            ' the positions LeggeUndo reads. Decimal commas become dots because Val only accepts a
            ' dot, so "1234,56" is stored as "1234.56" and read back as 1234.56.
            sw.WriteLine(PuntiComuni(i - 1).Nome & carattere_sep & PuntiComuni(i - 1).NuovoNome & carattere_sep & _
            PuntiComuni(i - 1).IdTopo.ToString & carattere_sep & PuntiComuni(i - 1).Attivo.ToString & _
            carattere_sep & _
            PuntiComuni(i - 1).coord.x.ToString.Replace(",", ".") & carattere_sep & _
            PuntiComuni(i - 1).coord.y.ToString.Replace(",", ".") & carattere_sep & _
            PuntiComuni(i - 1).coord.z.ToString.Replace(",", ".") & carattere_sep & _
            PuntiComuni(i - 1).dC.x.ToString.Replace(",", ".") & carattere_sep & _
            PuntiComuni(i - 1).dC.y.ToString.Replace(",", ".") & carattere_sep & _
            PuntiComuni(i - 1).dC.z.ToString.Replace(",", "."))

        Next

        ' The writer is closed before returning, so LeggeUndo or a later delete can open the file
        ' at once.
        sw.Close()
        sw.Dispose()

    End Sub

    ''' <summary>
    ''' Restores snapshot number ContaUndo into PuntiComuni and replays its command to redraw the
    ''' grid. If that file does not exist, nothing changes at all. Lines are written back from index
    ''' 0 in file order, and ContaPuntiComuni itself is not changed, so the array must still hold at
    ''' least as many entries as the snapshot.
    ''' </summary>
    Public Sub LeggeUndo()

        FileUndo = ThpTempDir & "\CommonPoint_" & ContaUndo.ToString & ".tmp"

        If System.IO.File.Exists(FileUndo) <> False Then ' se esiste l'undo

            Dim sr As System.IO.StreamReader
            Dim testo_letto As String
            Dim carattere_sep As String
            Dim conta_punto As Integer

            Me.Cursor = Cursors.WaitCursor

            sr = New System.IO.StreamReader(FileUndo, System.Text.Encoding.Default)
            carattere_sep = Chr(1)
            conta_punto = 0

            ' The first line is the tag that was showing when the snapshot was taken, and it
            ' becomes the current tag again.
            ComandoUscita = sr.ReadLine

            While Not (sr.EndOfStream)

                testo_letto = sr.ReadLine
                ' The line is split on Chr(1) into var_global.StrEstr, and positions 0 to 9 are
                ' read in the order PreparaUndo wrote them.
                estrai(carattere_sep, testo_letto)

                conta_punto += 1
                PuntiComuni(conta_punto - 1).Nome = var_global.StrEstr(0)
                PuntiComuni(conta_punto - 1).NuovoNome = var_global.StrEstr(1)
                PuntiComuni(conta_punto - 1).IdTopo = Val(var_global.StrEstr(2))
                PuntiComuni(conta_punto - 1).Attivo = Val(var_global.StrEstr(3))

                ' The comma replacement repeats the one done on writing, so a value stored with a
                ' comma is still read whole by Val.
                PuntiComuni(conta_punto - 1).coord.x = Val(var_global.StrEstr(4).Replace(",", "."))
                PuntiComuni(conta_punto - 1).coord.y = Val(var_global.StrEstr(5).Replace(",", "."))
                PuntiComuni(conta_punto - 1).coord.z = Val(var_global.StrEstr(6).Replace(",", "."))
                PuntiComuni(conta_punto - 1).dC.x = Val(var_global.StrEstr(7).Replace(",", "."))
                PuntiComuni(conta_punto - 1).dC.y = Val(var_global.StrEstr(8).Replace(",", "."))
                PuntiComuni(conta_punto - 1).dC.z = Val(var_global.StrEstr(9).Replace(",", "."))

            End While

            sr.Close()
            sr.Dispose()

            Me.Cursor = Cursors.Default

            ' Snapshot 1 is never deleted here, so repeated undo stops at the starting state.
            ' Example: ContaUndo 3 reads file 3, deletes it and drops to 2; the next undo goes
            ' from 2 to 1; any further undo reads file 1 again and keeps it.
            If ContaUndo > 1 Then
                System.IO.File.Delete(FileUndo) ' cancellazioo undo precedente
                ContaUndo -= 1
            End If

            ' Replaying redraws the grid for the restored command. MediaLibretto and MediaTutto
            ' reset Attivo and NuovoNome themselves, "situazionepartenza" reruns the full
            ' analysis, and a rename only redraws using the restored NuovoNome values.
            Select Case ComandoUscita
                Case "assegnamedialibretto"
                    Call MediaLibretto()
                Case "assegnamediatutti"
                    Call MediaTutto()
                Case "cambianomepuntilibretto"
                    Call ScriveNuovaTabella()
                Case "situazionepartenza"
                    Call AnalisiPuntiComuni()
            End Select
            ' This runs after the tag and ContaUndo are restored, so the rename mark is compared
            ' against the lowered ContaUndo.
            Call MessaggioLista()

        End If

    End Sub

    ''' <summary>
    ''' Deletes the snapshot files from ContaUndo down to Fine and ignores any error while deleting,
    ''' then sets ContaUndo to 1. Fine = 1 removes every file (Avanti, Annulla), while Fine = 2
    ''' keeps the starting snapshot (RecuperaInizio). If ContaUndo is below Fine, no file is touched
    ''' but ContaUndo still becomes 1.
    ''' </summary>
    Public Sub CancellaFileUndo(ByVal Fine As Short)

        Dim i As Short

        For i = ContaUndo To Fine Step -1

            FileUndo = ThpTempDir & "\CommonPoint_" & i.ToString & ".tmp"

            Try

                If System.IO.File.Exists(FileUndo) <> False Then ' se esiste l'undo
                    System.IO.File.Delete(FileUndo)
                End If

            Catch ex As Exception
            End Try

        Next

        ContaUndo = 1

    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click      ' esce da tabella senza applicare

        Dim i As Short

        ' DialogResult is set to None so the form stays open while the question is asked and after
        ' a No.
        Me.DialogResult = DialogResult.None
        ' Any answer other than No is taken as confirming the cancel.
        If MessageBox.Show(LibrettiMisure(AttualeTotLib).Titolo & ": " & MsgLoader.GetMsg(1662), MsgLoader.GetMsg(464), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> vbNo Then

            Try
                ' Drops the last element of LibrettiMisure by shrinking the array by one; any
                ' exception raised here is swallowed and the cancel goes on.
                i = LibrettiMisure.GetUpperBound(0)
                i = i - 1
                ReDim Preserve LibrettiMisure(i)
            Catch ex As Exception
            End Try

            ' All undo files are removed and Annulla is set before closing, so the shared flag is
            ' already True when the form closes.
            i = 1
            Call CancellaFileUndo(i)

            Annulla = True
            Close()

            Dispose()
            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Applies the group means to the drawing points and the libretti. First every PuntiComuni
    ''' entry gets the mean of the MediaPunti group with the same name, compared without regard to
    ''' case and whether or not the entry is active; entries without a group keep their coordinates.
    ''' Then each drawing point linked through IdTopo takes the new name and those coordinates,
    ''' which are also written into its libretto slot chosen by idLibretto, idStaz and idPoint.
    ''' </summary>
    Public Sub MediaFinale(ByVal Voce As String)

        Dim doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = doc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo()

        Dim LayerName As String = "commonpoint"
        Dim conta_layer As Short = 0
        Dim Nome_layer As String = LayerName
        Dim IndLayer As Int16

        ' Only the per-libretto mean needs a fresh layer. Example: if "commonpoint" and
        ' "commonpoint_1" exist, LayerByName first returns -1 for "commonpoint_2", which is then
        ' requested with True, and its index receives the moved points below.
        If Voce = "assegnamedialibretto" Then
            Do
                IndLayer = LayerByName(Nome_layer, False)
                If IndLayer <> -1 Then
                    conta_layer += 1
                    Nome_layer = LayerName & "_" & conta_layer.ToString.Trim
                End If
            Loop While IndLayer <> -1 ' cerca il primo disponibile non esistente

            IndLayer = LayerByName(Nome_layer, True)
        End If

        Dim NomePunto As String
        Me.Cursor = Cursors.WaitCursor

        ' Copies each group's mean onto every entry of that name, so all members of a group end
        ' with the same coordinates.
        For i = 1 To ContaPuntiComuni
            NomePunto = PuntiComuni(i - 1).Nome
            For m = 1 To ContaMedia
                If String.Compare(MediaPunti(m - 1).Nome, NomePunto, True) = 0 Then
                    PuntiComuni(i - 1).coord.x = MediaPunti(m - 1).MediaEst
                    PuntiComuni(i - 1).coord.y = MediaPunti(m - 1).MediaNord
                    PuntiComuni(i - 1).coord.z = MediaPunti(m - 1).MediaQuota
                End If
            Next m
        Next i

        Dim IndLibretto, IndStaz, IndPunto As Integer

        ' Drawing points are numbered from 1, the same numbering AnalisiPuntiComuni stores in
        ' IdTopo.
        For i = 1 To PuntiTopo.GetCount()

            Dim PuntoSrc As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(i)
            Dim LayerToDeactivate As CubeDoc.Types.Layer
            ' The layer is read before the point can be moved, so the layer hidden below is the
            ' one the point came from.
            LayerToDeactivate = Layers.LayerByIndex(PuntoSrc.Layer)
            NomePunto = PuntoSrc.Nome
            For n = 1 To ContaPuntiComuni
                If PuntiComuni(n - 1).IdTopo = i Then

                    ' A point whose name another point already holds is merged into it: the empty
                    ' name takes it out of the job, and the other keeps the mean.
                    PuntoSrc.Nome = If(PuntiTopo.PointExistsByNameExcludeOne(PuntiComuni(n - 1).NuovoNome, PuntoSrc), "", PuntiComuni(n - 1).NuovoNome)
                    ' Pos is rebuilt three times with one axis changed each time, so after the
                    ' third assignment it holds all three averaged coordinates.
                    PuntoSrc.Pos = New CubeDoc.Types.co3d(PuntiComuni(n - 1).coord.x, PuntoSrc.Pos.y, PuntoSrc.Pos.z)
                    PuntoSrc.Pos = New CubeDoc.Types.co3d(PuntoSrc.Pos.x, PuntiComuni(n - 1).coord.y, PuntoSrc.Pos.z)
                    PuntoSrc.Pos = New CubeDoc.Types.co3d(PuntoSrc.Pos.x, PuntoSrc.Pos.y, PuntiComuni(n - 1).coord.z)

                    IndLibretto = PuntoSrc.idLibretto
                    IndStaz = PuntoSrc.idStaz
                    IndPunto = PuntoSrc.idPoint

                    ' Type 1 libretti keep coordinates in FieldBook, where idPoint 0 is the
                    ' station itself and any other value indexes CoordinatePunto; every other type
                    ' writes gpsCoord of PuntiGPS(idStaz). Index errors are swallowed, so a point
                    ' with no matching slot changes only in the drawing.
                    Select Case LibrettiMisure(IndLibretto).TipoTrasfGPS
                        Case 1 ' misure total station
                            If IndPunto = 0 Then ' stazione
                                Try
                                    LibrettiMisure(IndLibretto).FieldBook(IndStaz).CoordinateStazione.x = PuntiComuni(n - 1).coord.x
                                    LibrettiMisure(IndLibretto).FieldBook(IndStaz).CoordinateStazione.y = PuntiComuni(n - 1).coord.y
                                    LibrettiMisure(IndLibretto).FieldBook(IndStaz).CoordinateStazione.z = PuntiComuni(n - 1).coord.z
                                Catch ex As Exception
                                End Try
                            Else
                                Try
                                    LibrettiMisure(IndLibretto).FieldBook(IndStaz).CoordinatePunto(IndPunto).x = PuntiComuni(n - 1).coord.x
                                    LibrettiMisure(IndLibretto).FieldBook(IndStaz).CoordinatePunto(IndPunto).y = PuntiComuni(n - 1).coord.y
                                    LibrettiMisure(IndLibretto).FieldBook(IndStaz).CoordinatePunto(IndPunto).z = PuntiComuni(n - 1).coord.z
                                Catch ex As Exception
                                End Try

                            End If

                        Case Else
                            Try
                                LibrettiMisure(IndLibretto).PuntiGPS(IndStaz).gpsCoord(IndPunto).x = PuntiComuni(n - 1).coord.x
                                LibrettiMisure(IndLibretto).PuntiGPS(IndStaz).gpsCoord(IndPunto).y = PuntiComuni(n - 1).coord.y
                                LibrettiMisure(IndLibretto).PuntiGPS(IndStaz).gpsCoord(IndPunto).z = PuntiComuni(n - 1).coord.z
                            Catch ex As Exception
                            End Try
                    End Select

                    ' With the per-libretto mean, points of libretti other than the current one
                    ' move to the new layer and their former layer is hidden; points of the
                    ' current libretto stay where they are.
                    If Voce = "assegnamedialibretto" Then
                        If IndLibretto <> AttualeTotLib Then ' sposta layer
                            PuntoSrc.Layer = IndLayer
                            LayerToDeactivate.visibile = False
                        End If
                    End If

                End If
            Next n
        Next i
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The undo files are deleted first because the changes now become final. The two mean tags go
    ''' to MediaFinale and the rename is done inline. Any other tag, such as the starting or
    ''' roto-translation ones, matches no case, so the form only closes.
    ''' </summary>
    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click 'procede: salva nuove coord con media o nuovi nomi
        Dim doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = doc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo()

        Dim i As Short

        Call CancellaFileUndo(1)

        Select Case ComandoUscita
            Case "assegnamedialibretto"
                Call MediaFinale(ComandoUscita)
            Case "assegnamediatutti"
                Call MediaFinale(ComandoUscita)

            Case "cambianomepuntilibretto"
                Dim IndLibretto, IndStaz, IndPunto As Integer

                ' Walks the drawing points from the last one down and stops at the first point not
                ' in the current libretto, so only the trailing run of that libretto's points is
                ' renamed. Example: with ten points where 7 to 10 belong to AttualeTotLib, points
                ' 10, 9, 8 and 7 are checked and the loop stops at 6.
                For i = PuntiTopo.GetCount To 1 Step -1

                    Dim PuntoSrc As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(i)

                    If PuntoSrc.idLibretto <> AttualeTotLib Then
                        Exit For
                    End If

                    ' The first entry whose IdTopo equals the point's index gives the new name,
                    ' which is written both to the drawing point and to the libretto, as station
                    ' name, point name or GPS point name; index errors are swallowed.
                    For m = 1 To ContaPuntiComuni
                        If PuntiComuni(m - 1).IdTopo = i Then

                            PuntoSrc.Nome = PuntiComuni(m - 1).NuovoNome

                            IndLibretto = PuntoSrc.idLibretto
                            IndStaz = PuntoSrc.idStaz
                            IndPunto = PuntoSrc.idPoint

                            Select Case LibrettiMisure(IndLibretto).TipoTrasfGPS
                                Case 1 ' misure total station
                                    If IndPunto = 0 Then ' stazione
                                        Try
                                            LibrettiMisure(IndLibretto).FieldBook(IndStaz).NomeStazione = PuntiComuni(m - 1).NuovoNome
                                        Catch ex As Exception
                                        End Try

                                    Else
                                        Try
                                            LibrettiMisure(IndLibretto).FieldBook(IndStaz).NomePunto(IndPunto) = PuntiComuni(m - 1).NuovoNome
                                        Catch ex As Exception
                                        End Try
                                    End If

                                Case Else
                                    Try
                                        LibrettiMisure(IndLibretto).PuntiGPS(IndStaz).gpsNomiP(IndPunto) = PuntiComuni(m - 1).NuovoNome
                                    Catch ex As Exception
                                    End Try

                            End Select

                            Exit For
                        End If

                    Next

                Next i
        End Select

        Me.Close()
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Assumes that entries with the same name sit next to each other in PuntiComuni. For each
    ''' group it links the first entry to a drawing point, takes that entry's coordinates from the
    ''' current libretto, finds where the group ends, and computes the mean, spread and corrections.
    ''' The group is appended to MediaPunti and its rows are written to the grid. Only the first
    ''' entry of each group is looked up, so the other entries keep the coordinates they already
    ''' hold.
    ''' </summary>
    Public Sub AnalisiPuntiComuni() ' analisi e controllo allineamento punti e nomi uguali

        Dim doc As CubeDocument = getActiveDocument()
        Call doc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo()
        Dim i, m, n, k As Short
        Dim j As Integer
        Dim NomePuntoSrc As String
        Dim IndicePuntoSrc, Ultimo, IndPunto As Short

        Dim ContaPunti As Integer
        Dim LibrettoSrc, Staz As Short
        Dim RigaVuota As Boolean

        With DataGridViewPunti

            .Visible = True
            .Rows.Clear()
            .BringToFront()

        End With

        Dim MediaEst, MediaNord, MediaQuota As Double
        Dim DetaEst, DetaNord, DetaQuota As Double
        Dim SqmEst, SqmNord, SqmQuota As Double ' scarto qadratico medio
        Dim ContaPR As Short

        ' ContaPunti counts the grid rows added so far, so ContaPunti - 1 is always the index of
        ' the row just added to the cleared grid.
        ContaPunti = 0
        ContaMedia = 0
        RigaVuota = True
        Me.Cursor = Cursors.WaitCursor

        For k = 1 To ContaPuntiComuni
            ' For an active entry, k is set to Ultimo at the end of the pass, so Next continues at
            ' the first entry after the group just handled.
            If PuntiComuni(k - 1).Attivo > -10 Then
                NomePuntoSrc = PuntiComuni(k - 1).Nome
                IndicePuntoSrc = k
                Ultimo = k
                ' Searched from the last drawing point down, leaving out the duplicate number that
                ' the import gave the new point (S1(2) counts as S1), so the newest point wins. If
                ' no name matches, IdTopo keeps the value it already had.
                For j = PuntiTopo.GetCount To 1 Step -1
                    If String.Compare(New PointStdName(PuntiTopo.PointByIndex(j).Nome).ResetDuplicateNumber().ToString(), NomePuntoSrc, True) = 0 Then
                        PuntiComuni(k - 1).IdTopo = j
                        Exit For
                    End If
                Next j

                ' attribuzione coordinate
                Select Case LibrettiMisure(AttualeTotLib).TipoTrasfGPS
                    ' GPS libretti are searched from index 1 of PuntiGPS and of each gpsNomiP,
                    ' with names compared exactly and with case. If nothing matches, coord keeps
                    ' the value it already had.
                    Case 0, 2
                        For m = 1 To LibrettiMisure(AttualeTotLib).PuntiGPS.GetUpperBound(0)
                            ' A base station match leaves only the m loop and still falls through
                            ' to EstratteCoord. The base takes the position of its drawing point:
                            ' gpsBCoord holds geocentric values.
                            If NomePuntoSrc = LibrettiMisure(AttualeTotLib).PuntiGPS(m).gpsBase Then
                                PuntiComuni(k - 1).coord.x = PuntiTopo.PointByIndex(PuntiComuni(k - 1).IdTopo).Pos.x
                                PuntiComuni(k - 1).coord.y = PuntiTopo.PointByIndex(PuntiComuni(k - 1).IdTopo).Pos.y
                                PuntiComuni(k - 1).coord.z = PuntiTopo.PointByIndex(PuntiComuni(k - 1).IdTopo).Pos.z
                                Exit For
                            End If
                            For n = 1 To LibrettiMisure(AttualeTotLib).PuntiGPS(m).gpsNomiP.GetUpperBound(0)
                                If NomePuntoSrc = LibrettiMisure(AttualeTotLib).PuntiGPS(m).gpsNomiP(n) Then
                                    PuntiComuni(k - 1).coord.x = LibrettiMisure(AttualeTotLib).PuntiGPS(m).gpsCoord(n).x
                                    PuntiComuni(k - 1).coord.y = LibrettiMisure(AttualeTotLib).PuntiGPS(m).gpsCoord(n).y
                                    PuntiComuni(k - 1).coord.z = LibrettiMisure(AttualeTotLib).PuntiGPS(m).gpsCoord(n).z
                                    GoTo EstratteCoord
                                End If
                            Next n
                        Next m
                    ' For total station libretti, a station name match takes CoordinateStazione
                    ' and leaves the m loop, which still reaches EstratteCoord; a point name match
                    ' jumps there directly.
                    Case 1
                        For m = 1 To LibrettiMisure(AttualeTotLib).FieldBook.GetUpperBound(0)
                            If NomePuntoSrc = LibrettiMisure(AttualeTotLib).FieldBook(m).NomeStazione Then
                                PuntiComuni(k - 1).coord.x = LibrettiMisure(AttualeTotLib).FieldBook(m).CoordinateStazione.x
                                PuntiComuni(k - 1).coord.y = LibrettiMisure(AttualeTotLib).FieldBook(m).CoordinateStazione.y
                                PuntiComuni(k - 1).coord.z = LibrettiMisure(AttualeTotLib).FieldBook(m).CoordinateStazione.z
                                Exit For
                            End If
                            For n = 1 To LibrettiMisure(AttualeTotLib).FieldBook(m).NomePunto.GetUpperBound(0)
                                If NomePuntoSrc = LibrettiMisure(AttualeTotLib).FieldBook(m).NomePunto(n) Then
                                    PuntiComuni(k - 1).coord.x = LibrettiMisure(AttualeTotLib).FieldBook(m).CoordinatePunto(n).x
                                    PuntiComuni(k - 1).coord.y = LibrettiMisure(AttualeTotLib).FieldBook(m).CoordinatePunto(n).y
                                    PuntiComuni(k - 1).coord.z = LibrettiMisure(AttualeTotLib).FieldBook(m).CoordinatePunto(n).z
                                    GoTo EstratteCoord
                                End If
                            Next n
                        Next m
                End Select


EstratteCoord:
                ' FA MEDIA PER RIPORTO TUTTI I PUNTI IN OTTICA DI CONTROLLO ENTRO TOLLERANZA
                For i = (k + 1) To ContaPuntiComuni
                    ' Ultimo becomes the last index before the first later active entry with a
                    ' different name, or ContaPuntiComuni when the last index has the same name.
                    If (PuntiComuni(i - 1).Attivo > -10 And (NomePuntoSrc <> PuntiComuni(i - 1).Nome Or i = ContaPuntiComuni)) Then ' scelto un punto comune: da rifare con controllo dist orizz se mette estr inserisce in elenco
                        ' Example: names A, A, B, all active, with ContaPuntiComuni 3 and k = 1: i
                        ' = 2 has the same name, i = 3 differs, so Ultimo becomes 2. With A, A, A,
                        ' i = 3 is the last entry and has the same name, so Ultimo becomes 3. When
                        ' k is already the last index the loop does not run and Ultimo stays k.
                        Ultimo = i - 1
                        If i <> ContaPuntiComuni Then
                            Exit For
                        Else
                            If NomePuntoSrc = PuntiComuni(i - 1).Nome Then Ultimo = ContaPuntiComuni
                            Exit For
                        End If
                    End If
                Next i

                ' somme e sqm gruppo punti comuni del punto i-ultimo
                If IndicePuntoSrc > 0 And Ultimo > 0 Then

                    ' Sums the coordinates of the group's active entries only; ContaPR counts them
                    ' and becomes the divisor.
                    MediaEst = 0
                    MediaNord = 0
                    MediaQuota = 0
                    ContaPR = 0

                    For i = IndicePuntoSrc To Ultimo
                        If PuntiComuni(i - 1).Attivo > -10 Then
                            MediaEst = MediaEst + PuntiComuni(i - 1).coord.x
                            MediaNord = MediaNord + PuntiComuni(i - 1).coord.y
                            MediaQuota = MediaQuota + PuntiComuni(i - 1).coord.z
                            ContaPR = ContaPR + 1
                        End If
                    Next i

                    ' The check on ContaPR keeps the divisions from running on a group with no
                    ' active entry.
                    If ContaPR > 0 Then

                        MediaEst = MediaEst / ContaPR
                        MediaNord = MediaNord / ContaPR
                        MediaQuota = MediaQuota / ContaPR

                        ' Sqm o quadr med (vs media) dal punto all ultimo xunto
                        SqmEst = 0
                        SqmNord = 0
                        SqmQuota = 0
                        For i = IndicePuntoSrc To Ultimo
                            If PuntiComuni(i - 1).Attivo > -10 Then
                                DetaEst = PuntiComuni(i - 1).coord.x - MediaEst
                                DetaNord = PuntiComuni(i - 1).coord.y - MediaNord
                                DetaQuota = PuntiComuni(i - 1).coord.z - MediaQuota
                                SqmEst = SqmEst + (DetaEst * DetaEst)
                                SqmNord = SqmNord + (DetaNord * DetaNord)
                                SqmQuota = SqmQuota + (DetaQuota * DetaQuota)
                            End If
                        Next i

                        ' Example for east values 100 and 102: the mean is 101 and the squared
                        ' deviations sum to 2; with ContaPR 2 this is divided by 2, giving 1. For
                        ' 100, 101 and 105 the mean is 102 and the sum is 4 + 1 + 9 = 14, divided
                        ' by 2, giving about 2.646. A lone entry gives 0.
                        If ContaPR > 2 Then ' - 1 per medie con più di due punti
                            SqmEst = Math.Sqrt(SqmEst / (ContaPR - 1))
                            SqmNord = Math.Sqrt(SqmNord / (ContaPR - 1))
                            SqmQuota = Math.Sqrt(SqmQuota / (ContaPR - 1))
                        Else
                            SqmEst = Math.Sqrt(SqmEst / ContaPR)
                            SqmNord = Math.Sqrt(SqmNord / ContaPR)
                            SqmQuota = Math.Sqrt(SqmQuota / ContaPR)
                        End If

                        ' The array grows by one slot per group, so MediaPunti(ContaMedia - 1) is
                        ' the group just computed.
                        ContaMedia += 1
                        ReDim Preserve MediaPunti(ContaMedia - 1)
                        MediaPunti(ContaMedia - 1).Nome = NomePuntoSrc
                        MediaPunti(ContaMedia - 1).MediaEst = MediaEst
                        MediaPunti(ContaMedia - 1).MediaNord = MediaNord
                        MediaPunti(ContaMedia - 1).MediaQuota = MediaQuota
                        MediaPunti(ContaMedia - 1).SqmEst = SqmEst
                        MediaPunti(ContaMedia - 1).SqmNord = SqmNord
                        MediaPunti(ContaMedia - 1).SqmQuota = SqmQuota

                        For i = IndicePuntoSrc To Ultimo
                            If PuntiComuni(i - 1).Attivo > -10 Then
                                ' The correction is the mean minus the entry's own value, so
                                ' adding it moves the entry onto the mean: 100 with mean 101 gives
                                ' +1.
                                PuntiComuni(i - 1).dC.x = MediaEst - PuntiComuni(i - 1).coord.x
                                PuntiComuni(i - 1).dC.y = MediaNord - PuntiComuni(i - 1).coord.y
                                PuntiComuni(i - 1).dC.z = MediaQuota - PuntiComuni(i - 1).coord.z

                            End If
                        Next i

                        For i = IndicePuntoSrc To Ultimo

                            If PuntiComuni(i - 1).Attivo > -10 Then
                                With DataGridViewPunti
                                    .Rows.Add()
                                    ContaPunti = ContaPunti + 1
                                    ' An IdTopo of 0 means no drawing point matched the name, and
                                    ' then the libretto and station columns stay empty for that
                                    ' row.
                                    IndPunto = PuntiComuni(i - 1).IdTopo
                                    If IndPunto <> 0 Then
                                        Dim PtSrc As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(IndPunto)
                                        LibrettoSrc = PtSrc.idLibretto
                                        Staz = PtSrc.idStaz
                                        .Rows(ContaPunti - 1).Cells(0).Value() = LibrettiMisure(LibrettoSrc).Titolo
                                        Select Case LibrettiMisure(LibrettoSrc).TipoTrasfGPS

                                            Case 0, 2 ' non è più sincrono...
                                                ' Staz is the drawing point's idStaz, which picks
                                                ' the GPS base name or the total station name shown
                                                ' in the second column.
                                                .Rows(ContaPunti - 1).Cells(1).Value() = LibrettiMisure(LibrettoSrc).PuntiGPS(Staz).gpsBase
                                            Case 1
                                                .Rows(ContaPunti - 1).Cells(1).Value() = LibrettiMisure(LibrettoSrc).FieldBook(Staz).NomeStazione

                                        End Select

                                    End If

                                    .Rows(ContaPunti - 1).Cells(2).Value() = PuntiComuni(i - 1).Nome

                                    .Rows(ContaPunti - 1).Cells(3).Value() = MyOutFormat(PuntiComuni(i - 1).coord.x, dec_coord, 0)

                                    .Rows(ContaPunti - 1).Cells(4).Value() = MyOutFormat(PuntiComuni(i - 1).coord.y, dec_coord, 0)
                                    .Rows(ContaPunti - 1).Cells(5).Value() = MyOutFormat(PuntiComuni(i - 1).coord.z, dec_quota, 0)
                                    ' The mean goes only on the group's first row, while every row
                                    ' shows its own corrections in columns 9 to 11.
                                    If i = IndicePuntoSrc Then   ' solo qyuesta riga con media e sqm picchiati
                                        .Rows(ContaPunti - 1).Cells(6).Value() = MyOutFormat(MediaEst, dec_coord, 0)
                                        .Rows(ContaPunti - 1).Cells(7).Value() = MyOutFormat(MediaNord, dec_coord, 0)
                                        .Rows(ContaPunti - 1).Cells(8).Value() = MyOutFormat(MediaQuota, dec_quota, 0)
                                    Else    ' per righe succ solo variaz in x e y
                                        .Rows(ContaPunti - 1).Cells(6).Value() = ""
                                        .Rows(ContaPunti - 1).Cells(7).Value() = ""
                                        .Rows(ContaPunti - 1).Cells(8).Value() = ""

                                    End If
                                    .Rows(ContaPunti - 1).Cells(9).Value() = MyOutFormat(PuntiComuni(i - 1).dC.x, dec_coord, 0)

                                    .Rows(ContaPunti - 1).Cells(10).Value() = MyOutFormat(PuntiComuni(i - 1).dC.y, dec_coord, 0)

                                    .Rows(ContaPunti - 1).Cells(11).Value() = MyOutFormat(PuntiComuni(i - 1).dC.z, dec_coord, 0)



                                    'coloro grigio chiaro le aree interne al contorno
                                    If RigaVuota Then
                                        ' RigaVuota is switched only after a whole group, so all
                                        ' rows of one group share a colour and the groups
                                        ' alternate between white and yellow.
                                        .Rows(ContaPunti - 1).DefaultCellStyle.BackColor = Color.White
                                    Else
                                        .Rows(ContaPunti - 1).DefaultCellStyle.BackColor = Color.Yellow
                                    End If

                                End With

                            End If

                        Next i

                        If RigaVuota Then
                            RigaVuota = False
                        Else
                            RigaVuota = True
                        End If


                    End If

                End If

            End If

            ' Skips the rest of the group; together with Next this resumes at index Ultimo + 1.
            k = Ultimo
        Next k

        Me.Cursor = Cursors.Default

        With DataGridViewPunti
            ' Scrolls the grid back to its first row after it has been refilled.
            .FirstDisplayedScrollingRowIndex = 0
        End With


    End Sub

    ''' <summary>
    ''' Shows one row per name group. It first reactivates every entry and resets NuovoNome to Nome,
    ''' then sets Attivo to -10 on each later adjacent entry with the same name, compared without
    ''' regard to case; the scan stops at the first active entry with another name. Example: A, A, B
    ''' leaves entries 1 and 3 active and gives two rows. Columns 3 to 5 show "-", and columns 9 to
    ''' 11 show the group spread instead of corrections.
    ''' </summary>
    Public Sub MediaLibretto() ' Computa solo punti già comuni ad un libretto
        Dim doc As CubeDocument = getActiveDocument()
        Call doc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo()
        Dim i, n As Short
        Dim NomePuntoSrc As String
        Dim AttuPunto As Short

        Dim ContaPunti As Integer
        Dim LibrettoSrc, Staz As Short
        Dim AssPultimoMedia As Short
        Dim RigaVuota As Boolean

        Me.Cursor = Cursors.WaitCursor

        For i = 1 To ContaPuntiComuni
            PuntiComuni(i - 1).Attivo = 0
            PuntiComuni(i - 1).NuovoNome = PuntiComuni(i - 1).Nome
        Next i

        For i = 1 To ContaPuntiComuni
            If PuntiComuni(i - 1).Attivo > -10 Then

                For n = (i + 1) To ContaPuntiComuni
                    If PuntiComuni(n - 1).Attivo > -10 Then
                        If String.Compare(PuntiComuni(i - 1).Nome, PuntiComuni(n - 1).Nome, True) = 0 Then
                            PuntiComuni(n - 1).Attivo = -10
                        Else
                            Exit For
                        End If
                    End If
                Next

            End If

        Next

        With DataGridViewPunti
            .Visible = True
            .Rows.Clear()
            .BringToFront()
        End With

        ContaPunti = 0
        RigaVuota = True
        For i = 1 To ContaPuntiComuni
            If PuntiComuni(i - 1).Attivo > -10 Then

                NomePuntoSrc = PuntiComuni(i - 1).Nome
                ' The group is found in MediaPunti as left by the last AnalisiPuntiComuni run;
                ' this view does not compute means again.
                For n = 1 To ContaMedia
                    If String.Compare(MediaPunti(n - 1).Nome, NomePuntoSrc, True) = 0 Then
                        AssPultimoMedia = n
                        Exit For
                    End If
                Next n
                With DataGridViewPunti
                    .Rows.Add()
                    ContaPunti = ContaPunti + 1
                    AttuPunto = PuntiComuni(i - 1).IdTopo
                    ' The drawing point is taken from the entry's IdTopo to fill the libretto and
                    ' station columns.
                    Dim PtSrc As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(AttuPunto)
                    LibrettoSrc = PtSrc.idLibretto
                    Staz = PtSrc.idStaz
                    .Rows(ContaPunti - 1).Cells(0).Value() = LibrettiMisure(LibrettoSrc).Titolo
                    Select Case LibrettiMisure(LibrettoSrc).TipoTrasfGPS
                        Case 0, 2
                            .Rows(ContaPunti - 1).Cells(1).Value() = LibrettiMisure(LibrettoSrc).PuntiGPS(Staz).gpsBase
                        Case 1
                            .Rows(ContaPunti - 1).Cells(1).Value() = LibrettiMisure(LibrettoSrc).FieldBook(Staz).NomeStazione
                    End Select

                    .Rows(ContaPunti - 1).Cells(2).Value() = NomePuntoSrc

                    .Rows(ContaPunti - 1).Cells(3).Value() = "-"
                    .Rows(ContaPunti - 1).Cells(4).Value() = "-"
                    .Rows(ContaPunti - 1).Cells(5).Value() = "-"

                    .Rows(ContaPunti - 1).Cells(6).Value() = MyOutFormat(MediaPunti(AssPultimoMedia - 1).MediaEst, dec_coord, 0)
                    .Rows(ContaPunti - 1).Cells(7).Value() = MyOutFormat(MediaPunti(AssPultimoMedia - 1).MediaNord, dec_coord, 0)
                    .Rows(ContaPunti - 1).Cells(8).Value() = MyOutFormat(MediaPunti(AssPultimoMedia - 1).MediaQuota, dec_quota, 0)

                    .Rows(ContaPunti - 1).Cells(9).Value() = MyOutFormat(MediaPunti(AssPultimoMedia - 1).SqmEst, dec_coord, 0)

                    .Rows(ContaPunti - 1).Cells(10).Value() = MyOutFormat(MediaPunti(AssPultimoMedia - 1).SqmNord, dec_coord, 0)

                    .Rows(ContaPunti - 1).Cells(11).Value() = MyOutFormat(MediaPunti(AssPultimoMedia - 1).SqmQuota, dec_coord, 0)

                    'coloro grigio chiaro le aree interne al contorno
                    If RigaVuota Then
                        ' Each group is a single row here, so the colour alternates from one row
                        ' to the next.
                        .Rows(ContaPunti - 1).DefaultCellStyle.BackColor = Color.White
                        RigaVuota = False
                    Else
                        .Rows(ContaPunti - 1).DefaultCellStyle.BackColor = Color.Yellow
                        RigaVuota = True
                    End If


                End With

            End If

        Next i


        With DataGridViewPunti
            .FirstDisplayedScrollingRowIndex = 0
        End With

        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Shows every entry linked to a drawing point (IdTopo above 0), including repeats of the same
    ''' libretto; unlinked entries are set to -10 and NuovoNome is reset to Nome. Each row shows the
    ''' group's mean and spread from MediaPunti, and the rows of one group share a colour.
    ''' </summary>
    Public Sub MediaTutto() ' Computa punti comuni anche confrontando due volte lo stesso libretto (doppione)
        Dim doc As CubeDocument = getActiveDocument()
        Call doc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo()
        Dim i, n As Short
        Dim NomePuntoSrc As String
        Dim AttuPunto As Short

        Dim ContaPunti As Integer
        Dim LibrettoSrc, Staz As Short
        Dim AssPultimoMedia As Short
        Dim RigaVuota As Boolean

        Me.Cursor = Cursors.WaitCursor

        For i = 1 To ContaPuntiComuni
            If PuntiComuni(i - 1).IdTopo > 0 Then
                PuntiComuni(i - 1).Attivo = 0
            Else
                PuntiComuni(i - 1).Attivo = -10
            End If
            PuntiComuni(i - 1).NuovoNome = PuntiComuni(i - 1).Nome
        Next i

        With DataGridViewPunti
            .Visible = True
            .Rows.Clear()
            .BringToFront()
        End With

        ContaPunti = 0
        RigaVuota = True
        For i = 1 To ContaPuntiComuni
            If PuntiComuni(i - 1).Attivo > -10 Then

                NomePuntoSrc = PuntiComuni(i - 1).Nome
                For n = 1 To ContaMedia
                    If String.Compare(MediaPunti(n - 1).Nome, NomePuntoSrc, True) = 0 Then
                        AssPultimoMedia = n
                        Exit For
                    End If
                Next n
                ' Adds rows while the following entry has the same name, compared with case.
                ' Example: A, A, B with count 3: i = 1 adds a row and moves to 2, which has the
                ' same name and adds a row; i moves to 3, the name differs, the loop ends and i -
                ' 1 brings i back to 2, so Next continues at 3.
                Do
                    With DataGridViewPunti
                        .Rows.Add()
                        ContaPunti = ContaPunti + 1
                        AttuPunto = PuntiComuni(i - 1).IdTopo
                        Dim PtSrc As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(AttuPunto)
                        LibrettoSrc = PtSrc.idLibretto
                        Staz = PtSrc.idStaz
                        .Rows(ContaPunti - 1).Cells(0).Value() = LibrettiMisure(LibrettoSrc).Titolo
                        Select Case LibrettiMisure(LibrettoSrc).TipoTrasfGPS
                            Case 0, 2
                                .Rows(ContaPunti - 1).Cells(1).Value() = LibrettiMisure(LibrettoSrc).PuntiGPS(Staz).gpsBase
                            Case 1
                                .Rows(ContaPunti - 1).Cells(1).Value() = LibrettiMisure(LibrettoSrc).FieldBook(Staz).NomeStazione
                        End Select

                        .Rows(ContaPunti - 1).Cells(2).Value() = NomePuntoSrc

                        .Rows(ContaPunti - 1).Cells(3).Value() = "-"
                        .Rows(ContaPunti - 1).Cells(4).Value() = "-"
                        .Rows(ContaPunti - 1).Cells(5).Value() = "-"

                        .Rows(ContaPunti - 1).Cells(6).Value() = MyOutFormat(MediaPunti(AssPultimoMedia - 1).MediaEst, dec_coord, 0)
                        .Rows(ContaPunti - 1).Cells(7).Value() = MyOutFormat(MediaPunti(AssPultimoMedia - 1).MediaNord, dec_coord, 0)
                        .Rows(ContaPunti - 1).Cells(8).Value() = MyOutFormat(MediaPunti(AssPultimoMedia - 1).MediaQuota, dec_quota, 0)

                        .Rows(ContaPunti - 1).Cells(9).Value() = MyOutFormat(MediaPunti(AssPultimoMedia - 1).SqmEst, dec_coord, 0)

                        .Rows(ContaPunti - 1).Cells(10).Value() = MyOutFormat(MediaPunti(AssPultimoMedia - 1).SqmNord, dec_coord, 0)

                        .Rows(ContaPunti - 1).Cells(11).Value() = MyOutFormat(MediaPunti(AssPultimoMedia - 1).SqmQuota, dec_coord, 0)


                        'coloro grigio chiaro le aree interne al contorno
                        If RigaVuota Then
                            .Rows(ContaPunti - 1).DefaultCellStyle.BackColor = Color.White
                        Else
                            .Rows(ContaPunti - 1).DefaultCellStyle.BackColor = Color.Yellow
                        End If
                        ' At the last index there is no next entry to compare, so the jump skips
                        ' the step back and Next ends the outer loop.
                        If i = ContaPuntiComuni Then GoTo UltimoPunto
                        i += 1
                    End With

                Loop While NomePuntoSrc = PuntiComuni(i - 1).Nome ' stesso nome e diverso libretto: doppione
                i = i - 1
UltimoPunto:
                ' The colour switches once per group, after all of that group's rows are added.
                If RigaVuota Then
                    RigaVuota = False
                Else
                    RigaVuota = True
                End If
            End If
        Next i

        With DataGridViewPunti
            .FirstDisplayedScrollingRowIndex = 0
        End With
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Reactivates every entry, then marks adjacent repeats of a name with -10 as MediaLibretto
    ''' does. Each group's first entry gets as NuovoNome its name plus "_" and the smallest number
    ''' from 1 that no drawing point already uses, compared without regard to case. Example: S1 with
    ''' a drawing point S1_1 already present becomes S1_2. Inactive entries keep their NuovoNome,
    ''' and nothing in the drawing changes until Avanti.
    ''' </summary>
    Public Sub CambiaNome()

        Dim doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = doc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo()
        Dim i, n As Short
        Dim p As Integer
        Dim NomePuntoSoloIniziale As String
        Dim IndPunto As Short

        Dim Nuovosuffissibile As String
        Dim suffisso As Short
        Dim PuntoGiaEsiste As Boolean


        Me.Cursor = Cursors.WaitCursor

        For i = 1 To ContaPuntiComuni
            PuntiComuni(i - 1).Attivo = 0
        Next i

        For i = 1 To ContaPuntiComuni
            If PuntiComuni(i - 1).Attivo > -10 Then

                For n = (i + 1) To ContaPuntiComuni
                    If PuntiComuni(n - 1).Attivo > -10 Then
                        If String.Compare(PuntiComuni(i - 1).Nome, PuntiComuni(n - 1).Nome, True) = 0 Then
                            PuntiComuni(n - 1).Attivo = -10
                        Else
                            Exit For
                        End If
                    End If
                Next

                NomePuntoSoloIniziale = PuntiComuni(i - 1).Nome
                IndPunto = PuntiComuni(i - 1).IdTopo

                PuntoGiaEsiste = False
                suffisso = 0
                ' Each pass tries the next suffix and scans every drawing point; the loop ends on
                ' the first suffix with no match.
                Do
                    suffisso += 1
                    Nuovosuffissibile = NomePuntoSoloIniziale & "_" & suffisso.ToString.Trim
                    PuntoGiaEsiste = False
                    For p = 1 To PuntiTopo.GetCount
                        If String.Compare(PuntiTopo.PointByIndex(p).Nome, Nuovosuffissibile, True) = 0 Then
                            PuntoGiaEsiste = True
                            Exit For
                        End If
                    Next p
                Loop While PuntoGiaEsiste
                PuntiComuni(i - 1).NuovoNome = Nuovosuffissibile

            End If
        Next i

        Me.Cursor = Cursors.Default

        Call ScriveNuovaTabella()

    End Sub

    ''' <summary>
    ''' Shows one row per active entry with its NuovoNome and its own coordinates, leaving columns 6
    ''' to 11 as "-"; the colour alternates per row. It is called after CambiaNome and when an undo
    ''' replays a rename.
    ''' </summary>
    Public Sub ScriveNuovaTabella()

        Dim doc As CubeDocument = getActiveDocument()
        Call doc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo()
        Dim i As Short

        Dim NomePuntoSrc As String
        Dim ContaPunti As Integer
        Dim LibrettoSrc, Staz, AttuPunto As Short

        Dim RigaVuota As Boolean

        With DataGridViewPunti

            .Visible = True
            .Rows.Clear()
            .BringToFront()
        End With

        ContaPunti = 0
        RigaVuota = True

        Me.Cursor = Cursors.WaitCursor

        For i = 1 To ContaPuntiComuni
            If PuntiComuni(i - 1).Attivo > -10 Then

                NomePuntoSrc = PuntiComuni(i - 1).NuovoNome

                With DataGridViewPunti
                    .Rows.Add()
                    ContaPunti = ContaPunti + 1
                    AttuPunto = PuntiComuni(i - 1).IdTopo

                    Dim PtSrc As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(AttuPunto)
                    LibrettoSrc = PtSrc.idLibretto
                    Staz = PtSrc.idStaz
                    .Rows(ContaPunti - 1).Cells(0).Value() = LibrettiMisure(LibrettoSrc).Titolo
                    Select Case LibrettiMisure(LibrettoSrc).TipoTrasfGPS
                        Case 0, 2
                            .Rows(ContaPunti - 1).Cells(1).Value() = LibrettiMisure(LibrettoSrc).PuntiGPS(Staz).gpsBase
                        Case 1
                            .Rows(ContaPunti - 1).Cells(1).Value() = LibrettiMisure(LibrettoSrc).FieldBook(Staz).NomeStazione
                    End Select

                    .Rows(ContaPunti - 1).Cells(2).Value() = NomePuntoSrc

                    .Rows(ContaPunti - 1).Cells(3).Value() = MyOutFormat(PuntiComuni(i - 1).coord.x, dec_coord, 0)
                    .Rows(ContaPunti - 1).Cells(4).Value() = MyOutFormat(PuntiComuni(i - 1).coord.y, dec_coord, 0)
                    .Rows(ContaPunti - 1).Cells(5).Value() = MyOutFormat(PuntiComuni(i - 1).coord.z, dec_quota, 0)

                    .Rows(ContaPunti - 1).Cells(6).Value() = "-"
                    .Rows(ContaPunti - 1).Cells(7).Value() = "-"
                    .Rows(ContaPunti - 1).Cells(8).Value() = "-"
                    .Rows(ContaPunti - 1).Cells(9).Value() = "-"
                    .Rows(ContaPunti - 1).Cells(10).Value() = "-"
                    .Rows(ContaPunti - 1).Cells(11).Value() = "-"

                    'coloro grigio chiaro le aree interne al contorno
                    If RigaVuota Then
                        .Rows(ContaPunti - 1).DefaultCellStyle.BackColor = Color.White
                        RigaVuota = False
                    Else
                        .Rows(ContaPunti - 1).DefaultCellStyle.BackColor = Color.Yellow
                        RigaVuota = True
                    End If

                End With

            End If
        Next i

        With DataGridViewPunti
            .FirstDisplayedScrollingRowIndex = 0
        End With

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub MediaTuttoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MediaTuttoMenuItem.Click

        ' The snapshot is written before the tag changes, so it records the view shown before this
        ' command; one undo then returns to that view.
        Call PreparaUndo()

        Call MediaTutto()
        ComandoUscita = "assegnamediatutti"
        Call MessaggioLista()

    End Sub

    Private Sub RecuperaInizioMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecuperaInizioMenuItem.Click

        ' Deletes snapshots 2 and up, then reads file 1, which LeggeUndo keeps because ContaUndo
        ' is 1. This restores the starting PuntiComuni and replays its analysis; the analysis and
        ' message then run once more with the starting tag. Afterwards only snapshot 1 remains.
        Call CancellaFileUndo(2)
        ContaUndo = 1 'indice attuale per leggere 
        Call LeggeUndo()
        Call AnalisiPuntiComuni()
        ComandoUscita = "situazionepartenza"
        Call MessaggioLista()

    End Sub

    Private Sub MediaLibrettoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MediaLibrettoMenuItem.Click

        Call PreparaUndo()

        Call MediaLibretto()
        ComandoUscita = "assegnamedialibretto"
        Call MessaggioLista()

    End Sub

    Private Sub Rototrasla_1_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rototrasla_1_MenuItem.Click

        ' Only the tag is set: no snapshot is taken, the grid and message stay as they were, and
        ' Avanti has no case for this tag.
        ComandoUscita = "rototraslalibretto"

    End Sub

    Private Sub Rototrasla_2_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rototrasla_2_MenuItem.Click

        ' Same as the other roto-translation command: only the tag changes.
        ComandoUscita = "rototraslalavoro"

    End Sub

    Private Sub CambiaNomeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CambiaNomeMenuItem.Click

        ' The tag is set before MessaggioLista, so the rename mark takes the ContaUndo just raised
        ' by PreparaUndo and the rename command is disabled.
        Call PreparaUndo()

        Call CambiaNome()
        ComandoUscita = "cambianomepuntilibretto"

        Call MessaggioLista()

    End Sub

    Private Sub PictureBoxUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBoxUndo.Click

        ' Each click undoes one step, down to the starting snapshot.
        Call LeggeUndo()

    End Sub

    Private Sub DataGridViewPunti_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPunti.CellContentClick

    End Sub

    ''' <summary>
    ''' Opens the coordinate dialog for the clicked row. A click on the header (row index -1) is
    ''' ignored. The row's name in column 2 selects the first active entry whose Nome or NuovoNome
    ''' matches it, compared without regard to case, so rows renamed by CambiaNome are still found.
    ''' </summary>
    Private Sub DataGridViewPunti_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPunti.CellClick

        Dim doc As CubeDocument = getActiveDocument()
        Dim Layers As CubeLayers = doc.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo()

        Dim Ind, m As Integer
        Dim NomePunto As String
        Dim i As Short
        Dim ModCoord As LibrettoMisure.frm_ModificaCoordinate

        Ind = e.RowIndex
        m = e.ColumnIndex
        If Ind < 0 Then Exit Sub


        NomePunto = DataGridViewPunti.Rows(Ind).Cells(2).Value

        For i = 1 To ContaPuntiComuni
            If (PuntiComuni(i - 1).Attivo > -10 And (String.Compare(PuntiComuni(i - 1).Nome, NomePunto, True) = 0 Or String.Compare(PuntiComuni(i - 1).NuovoNome, NomePunto, True) = 0)) Then
                ModCoord = New LibrettoMisure.frm_ModificaCoordinate
                ModCoord.Dadove = "punticomuni"
                ModCoord.txt_nome_punto.Text = NomePunto
                ModCoord.txt_coord_x.Text = MyOutFormat(PuntiComuni(i - 1).coord.x, dec_coord, 0)
                ModCoord.txt_coord_y.Text = MyOutFormat(PuntiComuni(i - 1).coord.y, dec_coord, 0)
                ModCoord.txt_coord_z.Text = MyOutFormat(PuntiComuni(i - 1).coord.z, dec_quota, 0)
                ModCoord.lbl_info.Visible = False
                ModCoord.txt_info.Visible = False
                ' In the two mean views the dialog only allows changing the name; in the other
                ' views the coordinates can be edited too.
                Select Case ComandoUscita
                    Case "assegnamedialibretto", "assegnamediatutti"
                        ModCoord.txt_coord_x.ReadOnly = True
                        ModCoord.txt_coord_y.ReadOnly = True
                        ModCoord.txt_coord_z.ReadOnly = True
                    Case Else
                        ModCoord.txt_coord_x.ReadOnly = False
                        ModCoord.txt_coord_y.ReadOnly = False
                        ModCoord.txt_coord_z.ReadOnly = False
                End Select
                ModCoord.ShowDialog()
                If ModCoord.Annulla Then
                    ModCoord.Close()
                    ModCoord.Dispose()
                    Exit Sub
                End If
                ' Nothing changes when the name and the three coordinate texts equal the row's
                ' cells. In the mean views columns 3 to 5 hold "-", so this test fails there and
                ' the name check and question always follow.
                If ModCoord.txt_nome_punto.Text.Trim = DataGridViewPunti.Rows(Ind).Cells(2).Value And ModCoord.txt_coord_x.Text.Trim = DataGridViewPunti.Rows(Ind).Cells(3).Value And ModCoord.txt_coord_y.Text.Trim = DataGridViewPunti.Rows(Ind).Cells(4).Value And ModCoord.txt_coord_z.Text.Trim = DataGridViewPunti.Rows(Ind).Cells(5).Value Then
                Else
                    ' A new name already used by any drawing point is refused.
                    For m = 1 To PuntiTopo.GetCount
                        ' A clash counts only when the new name differs from the clicked one,
                        ' ignoring case, so keeping the same name while editing coordinates
                        ' passes; the warning shows the old name.
                        If String.Compare(PuntiTopo.PointByIndex(m).Nome, ModCoord.txt_nome_punto.Text.Trim, True) = 0 And String.Compare(ModCoord.txt_nome_punto.Text.Trim, NomePunto, True) <> 0 Then
                            MessageBox.Show(NomePunto & ": " & MsgLoader.GetMsg(1344), MsgLoader.GetMsg(464), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                            ModCoord.Close()
                            ModCoord.Dispose()
                            Exit Sub
                        End If
                    Next m

                    If MessageBox.Show(NomePunto & ": " & MsgLoader.GetMsg(1734) & " " _
                        & LibrettiMisure(AttualeTotLib).Titolo, MsgLoader.GetMsg(464), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
                        Windows.Forms.DialogResult.No Then

                        ModCoord.Close()
                        ModCoord.Dispose()
                        Exit Sub

                    Else
                        ' The snapshot is taken before the entry changes, so one undo restores it;
                        ' the tag is unchanged, so the undo replays the current view.
                        Call PreparaUndo()

                        PuntiComuni(i - 1).NuovoNome = ModCoord.txt_nome_punto.Text.Trim
                        DataGridViewPunti.Rows(Ind).Cells(2).Value = ModCoord.txt_nome_punto.Text.Trim
                        If ModCoord.txt_coord_x.ReadOnly = False Then
                            ' Commas are turned into dots for Val, so "12,5" is read as 12.5; the
                            ' grid cells keep the text exactly as typed.
                            PuntiComuni(i - 1).coord.x = Val(ModCoord.txt_coord_x.Text.Trim.Replace(",", "."))
                            PuntiComuni(i - 1).coord.y = Val(ModCoord.txt_coord_y.Text.Trim.Replace(",", "."))
                            PuntiComuni(i - 1).coord.z = Val(ModCoord.txt_coord_z.Text.Trim.Replace(",", "."))
                            DataGridViewPunti.Rows(Ind).Cells(3).Value = ModCoord.txt_coord_x.Text.Trim
                            DataGridViewPunti.Rows(Ind).Cells(4).Value = ModCoord.txt_coord_y.Text.Trim
                            DataGridViewPunti.Rows(Ind).Cells(5).Value = ModCoord.txt_coord_z.Text.Trim
                        End If
                    End If

                End If
                ModCoord.Close()
                ModCoord.Dispose()
                Exit Sub

            End If
        Next i

    End Sub

    ''' <summary>
    ''' Fills the instruction label, buttons, column headers and fixed menu items with localized
    ''' texts by message number; the menu items that carry the libretto title are set in Load.
    ''' </summary>
    Private Sub ApplicaMessaggi()

        lbl_istruz.Text = MsgLoader.GetMsg(1642)
        btnAnnulla.Text = MsgLoader.GetMsg(1324)
        btnAvanti.Text = MsgLoader.GetMsg(1634)
        ColonnaStazione.HeaderText = MsgLoader.GetMsg(938)
        ColonnaHstazione.HeaderText = MsgLoader.GetMsg(1557)
        ColonnaNome.HeaderText = MsgLoader.GetMsg(1355)
        ColonnaHpunto.HeaderText = MsgLoader.GetMsg(1643)
        ColonnaLetturaOrizzontale.HeaderText = MsgLoader.GetMsg(1644)
        ColonnaLetturaVerticale.HeaderText = MsgLoader.GetMsg(1645)
        LibrettoMisureToolStripMenuItem.Text = MsgLoader.GetMsg(1646)
        MediaTuttoMenuItem.Text = MsgLoader.GetMsg(1647)
        RecuperaInizioMenuItem.Text = MsgLoader.GetMsg(1650)
        EsceToolStripMenuItem.Text = MsgLoader.GetMsg(1651)

        ColonnaDistanza.HeaderText = MsgLoader.GetMsg(1653)
        ColonnaInformazione.HeaderText = MsgLoader.GetMsg(1654)
        ColonnaQuotamedia.HeaderText = MsgLoader.GetMsg(1655)
        Dest.HeaderText = MsgLoader.GetMsg(1656)
        Dy.HeaderText = MsgLoader.GetMsg(1657)
        CcolonnaDq.HeaderText = MsgLoader.GetMsg(1658)

    End Sub


End Class
