' Implements interactive drawing commands of the rito form as step machines: each call receives
' one input string, reads it with EstraiCoordinate, and acts according to the shared step counter
' VarCmdS. Values needed by later steps survive between calls only in form fields such as P1Click,
' P2Click and LocalVarDouble, because the locals start over on every call. RasterCarica places an
' image as a raster entity, takes position and scale from a world file when one is accepted, and
' otherwise asks for the X and Y scale in two more steps. The three arc commands each reduce their
' input to a centre, radius, start direction and sweep, and append an Arc entity. Each adding path
' writes an undo record to MemUndo and sets the next prompt in LblIstruz.
Imports CubeDoc
Imports CubeDoc.Types

Imports CubeADriver.CubeAutocad
Imports CubeADriver.CubeAutocad.entityProp

Imports MappeInternet

Imports System.Drawing.Imaging.ColorMatrix
Imports System.Drawing.Imaging.ImageAttributes
Imports System.Data.SqlClient
Imports Pregeo
Imports Pregeo.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Raster loading command in three steps: insertion point plus image file (1), X scale (2), Y
    ''' scale (3). Steps 2 and 3 are skipped when a complete world file is accepted.
    ''' </summary>
    Private Sub RasterCarica(ByVal StriCmd As String)
        Dim cdoc As CubeDocument = getActiveDocument()
        cdoc.GetLayers()
        Dim entRasters As CubeEntRaster = cdoc.GetEntRaster

        Dim Vert As co3d
        Dim TipoV As Short

        Dim PathFileWorld As String = ""
        Dim PathFileVar As String = ""
        Dim IndexRaster As Short

        Dim Stato As Short

        Dim st As String
        Dim NumCampi As Short
        Dim ScalaRaster As Single
        Dim ScalaRasterY As Single
        Dim PtIns As co2d
        Dim FlagInvScY As Boolean

        Dim DoubleVar As Double

        ' Step 1: a point must parse, or nothing happens and the step stays at 1.
        If VarCmdS = 1 Then
            'richiede punto di inserimento------------------------------------------------------------------------------------------------------------------
            If EstraiCoordinate(StriCmd, Vert, TipoV, 0.0, "") Then
                P1Click = Vert
                DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)

                Dim apriFile As New OpenFileDialog
                apriFile.FileName = ""
                apriFile.Filter = MsgLoader.GetMsg(1702) & "|*.bmp;*.gif;*.exif;*.jpg;*.png;*.tif;*.tiff" & _
                                  "|" & MsgLoader.GetMsg(1404) & " (*.bmp)|*.bmp" & _
                                  "|" & MsgLoader.GetMsg(1405) & " (*.gif)|*.gif" & _
                                  "|" & MsgLoader.GetMsg(1406) & " (*.exif)|*.exif" & _
                                  "|" & MsgLoader.GetMsg(1407) & " (*.jpg)|*.jpg" & _
                                  "|" & MsgLoader.GetMsg(1408) & " (*.png)|*.png" & _
                                  "|" & MsgLoader.GetMsg(1409) & " (*.tif)|*.tif"
                apriFile.FilterIndex = 0

                If apriFile.ShowDialog() = DialogResult.OK Then
                    st = apriFile.FileName
                    If IO.File.Exists(st) Then
                        Try
                            Cursor.Current = Cursors.WaitCursor

                            ' The image is loaded from a copy in ThpTempDir, while FileRaster
                            ' keeps the original path. Prefixing the copy's name with the length
                            ' of the full source path keeps copies of same-named files from
                            ' folders with different path lengths apart. Copy overwrites an older
                            ' copy of the same name.
                            Dim currentImage = entRasters.AddNewEntRaster()
                            ' The count taken right after the add is used as the index of the new
                            ' raster. It goes into the undo record and is used later by
                            ' EntRasterByIndex.
                            IndexRaster = entRasters.GetCount
                            PathFileVar = IO.Path.Combine(ThpTempDir, st.Length.ToString.Trim & IO.Path.GetFileName(st))
                            IO.File.Copy(st, PathFileVar, True)
                            currentImage.Bmp = New Bitmap(PathFileVar, True)
                            currentImage.FileRaster = st
                            currentImage.FattScalaX = 1
                            currentImage.FattScalaY = 1
                            currentImage.Origine.x = Vert.x
                            currentImage.Origine.y = Vert.y
                            currentImage.Layer = LayerActive
                            currentImage.PaletteByLayer = False
                            currentImage.TraspON = False
                            currentImage.TraspColor = Color.White

                            'scrittura azione effettuata in MemUndo
                            ReindirFileUndo()
                            ' Undo records here follow one pattern: ReindirFileUndo, then an
                            ' action code (12 for a raster, 1 for the arcs below), ThpFinCAD and
                            ' an index, then Close.
                            MemUndo.Write(System.Convert.ToInt16(12))
                            MemUndo.Write(ThpFinCAD)
                            MemUndo.Write(IndexRaster)
                            MemUndo.Close()
                            Cursor.Current = Cursors.Default

                        Catch ex As Exception
                            MessageBox.Show(MsgLoader.GetMsg(1597) & " " & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ' On any failure the index drops by one and every raster after it is
                            ' deleted, so the partly built raster goes away. The command stays at
                            ' step 1.
                            IndexRaster = IndexRaster - 1
                            'cancella tutto
                            entRasters.DeleteAllEntRasterAfterIndex(IndexRaster)
                            apriFile.Dispose()
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End Try
                        apriFile.Dispose()

                        'Legge il file di World------------------------------------------------------------------------------------------------------------------------------------

                        If IO.File.Exists(st.Substring(0, st.Length - 3) & "tfw") Or _
                            IO.File.Exists(st.Substring(0, st.Length - 3) & "bpw") Or _
                            IO.File.Exists(st.Substring(0, st.Length - 3) & "jgw") Or _
                            IO.File.Exists(st.Substring(0, st.Length - 3) & "gfw") Or _
                            IO.File.Exists(st.Substring(0, st.Length - 4) & "exw") Or _
                            IO.File.Exists(st.Substring(0, st.Length - 3) & "pngw") Then

                            If MessageBox.Show(MsgLoader.GetMsg(1703), MsgLoader.GetMsg(1704), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                                ' When several world files exist, the last matching check wins, so
                                ' pngw beats exw, gfw, jgw, bpw and tfw in that order.
                                If IO.File.Exists(st.Substring(0, st.Length - 3) & "tfw") Then PathFileWorld = st.Substring(0, st.Length - 3) & "tfw"
                                If IO.File.Exists(st.Substring(0, st.Length - 3) & "bpw") Then PathFileWorld = st.Substring(0, st.Length - 3) & "bpw"
                                If IO.File.Exists(st.Substring(0, st.Length - 3) & "jgw") Then PathFileWorld = st.Substring(0, st.Length - 3) & "jgw"
                                If IO.File.Exists(st.Substring(0, st.Length - 3) & "gfw") Then PathFileWorld = st.Substring(0, st.Length - 3) & "gfw"
                                If IO.File.Exists(st.Substring(0, st.Length - 4) & "exw") Then PathFileWorld = st.Substring(0, st.Length - 4) & "exw"
                                If IO.File.Exists(st.Substring(0, st.Length - 3) & "pngw") Then PathFileWorld = st.Substring(0, st.Length - 3) & "pngw"

                                Using SR As New IO.StreamReader(PathFileWorld, System.Text.Encoding.Default)
                                    Stato = 0
                                    While Not SR.EndOfStream
                                        Stato = Stato + 1
                                        st = SR.ReadLine

                                        ' A line that still holds line feeds is split by estrai
                                        ' into StrEstr. Six or more fields give all four values at
                                        ' once (fields 0, 3, 4 and 5) and end reading with Stato
                                        ' 6. Fewer fields set Stato to the field count.
                                        If st.IndexOf(vbLf) >= 0 Then
                                            NumCampi = estrai(vbLf, st)
                                            If NumCampi >= 6 Then
                                                ScalaRaster = Val(StrEstr(0))
                                                ScalaRasterY = Math.Abs(Val(StrEstr(3)))
                                                If Val(StrEstr(3)) < 0 Then FlagInvScY = True
                                                PtIns.x = Val(StrEstr(4))
                                                PtIns.y = Val(StrEstr(5))
                                                Stato = 6
                                                Exit While
                                            Else
                                                Stato = NumCampi
                                            End If
                                        End If

                                        'RowSpace
                                        If Stato = 1 Then ScalaRaster = Val(st)

                                        'RotY
                                        If Stato = 4 Then ScalaRasterY = Math.Abs(Val(st))
                                        ' A negative Y value is kept only as a flag, and the scale
                                        ' itself is stored as positive.
                                        If Stato = 4 And Val(st) < 0 Then FlagInvScY = True

                                        'PtInsX
                                        If Stato = 5 Then PtIns.x = Val(st)

                                        'PtInsY
                                        If Stato = 6 Then PtIns.y = Val(st)
                                    End While
                                    SR.Close()
                                End Using

                                ' Fewer than six values: a warning is shown, the raster keeps
                                ' scale 1 at the clicked point, and control falls through to the
                                ' manual scale prompt below.
                                If Stato < 6 Then
                                    ' Scala 1:1
                                    MessageBox.Show(MsgLoader.GetMsg(1705), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Else
                                    Dim currentImage = entRasters.EntRasterByIndex(IndexRaster)
                                    currentImage.FattScalaX = ScalaRaster
                                    currentImage.FattScalaY = ScalaRasterY
                                    currentImage.Origine.x = PtIns.x
                                    If FlagInvScY Then
                                        ' With a flipped Y scale the world file's Y is moved down
                                        ' by the image height in drawing units. Example: height
                                        ' 1000 px, scale 0.5, PtIns.y 2000 gives an origin Y of
                                        ' 1500.
                                        currentImage.Origine.y = PtIns.y - (currentImage.Bmp.Height * currentImage.FattScalaY)
                                    Else
                                        currentImage.Origine.y = PtIns.y
                                    End If
                                    InviaComando(MsgLoader.GetMsg(1088), True)
                                    AggiornaAutoGestioneProgetto()
                                    LblIstruz.Text = MsgLoader.GetMsg(1260)

                                    ' The georeferenced path ends the command here, skipping the
                                    ' manual scale steps.
                                    VarCmdS = 1
                                    VarCmdOpDef = ""
                                    Exit Sub
                                End If
                            End If
                        End If

                        ' Reached when there is no world file, the user declined it, or it was
                        ' incomplete. The next step asks for the X scale, with "1" offered as the
                        ' default.
                        LblIstruz.Text = MsgLoader.GetMsg(1706)
                        VarCmdS = 2
                        VarCmdOpDef = "1"
                    Else
                        MessageBox.Show(MsgLoader.GetMsg(1707), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        apriFile.Dispose()
                        Cursor.Current = Cursors.Default
                        Cursor.Show()
                    End If
                Else
                    apriFile.Dispose()
                    Cursor.Current = Cursors.Default
                    Cursor.Show()
                End If
            End If
            'richiede la scala in direzione X------------------------------------------------------------------------------------------------------------------

        ElseIf VarCmdS = 2 Then
            ' Step 2: DoubleVar receives the typed number. Zero or a negative value is rejected
            ' and the step stays at 2.
            EstraiCoordinate(StriCmd, Vert, TipoV, DoubleVar, "")
            If DoubleVar <= 0 Then
                MessageBox.Show(MsgLoader.GetMsg(1708), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                ' The last raster is taken as the one added in step 1, so nothing may add a raster
                ' between the steps.
                IndexRaster = entRasters.GetCount

                Dim currentImage = entRasters.EntRasterByIndex(IndexRaster)
                currentImage.FattScalaX = DoubleVar
                ' Y is set too, so one entry gives a uniform scale. The Y prompt then offers the
                ' same value as its default.
                currentImage.FattScalaY = DoubleVar

                LblIstruz.Text = MsgLoader.GetMsg(1709) & " {" & MyOutFormat(DoubleVar, dec_coord, 0) & "}"
                VarCmdS = 3
                VarCmdOpDef = MyOutFormat(DoubleVar, dec_coord, 0)
            End If

            'richiede la scala in direzione Y------------------------------------------------------------------------------------------------------------------
        ElseIf VarCmdS = 3 Then
            EstraiCoordinate(StriCmd, Vert, TipoV, DoubleVar, "")
            If DoubleVar <= 0 Then
                MessageBox.Show(MsgLoader.GetMsg(1708), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                ' Step 3: only the Y scale changes, and the view is regenerated because no redraw
                ' happened in step 2.
                IndexRaster = entRasters.GetCount

                Dim currentImage = entRasters.EntRasterByIndex(IndexRaster)
                currentImage.FattScalaY = DoubleVar

                RigeneraGrafica(False)
                AggiornaAutoGestioneProgetto()
                LblIstruz.Text = MsgLoader.GetMsg(1260)
                VarCmdS = 1
                VarCmdOpDef = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Arc through three clicked points in three steps. The first and third points are the ends,
    ''' and the second fixes which side of the circle the arc takes.
    ''' </summary>
    Private Sub DisegnaArco3P(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim Vert As co3d
        Dim TipoV As Short
        Dim numat As Integer

        Dim CentroCerchio As co2d
        Dim RaggioCerchio As Double
        Dim Az1 As Double
        Dim Az2 As Double
        Dim AzM As Double

        Dim dx As Double
        Dim dy As Double

        If VarCmdS = 1 Then
            'richiede punto1------------------------------------------------------------------------------------------------------------------
            If EstraiCoordinate(StriCmd, Vert, TipoV, 0.0, "") Then
                P1Click = Vert
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(834)

            End If
        ElseIf VarCmdS = 2 Then
            'richiede punto2------------------------------------------------------------------------------------------------------------------
            If EstraiCoordinate(StriCmd, Vert, TipoV, 0.0, "") Then
                ' For a point of type 0, ControlloDirezione is applied against P1 before the point
                ' is kept.
                If TipoV = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Vert.x, Vert.y, Vert.z, 0)

                P2Click = Vert

                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(836)

            End If
        ElseIf VarCmdS = 3 Then
            'richiede punto3------------------------------------------------------------------------------------------------------------------
            If EstraiCoordinate(StriCmd, Vert, TipoV, 0.0, "") Then
                If TipoV = 0 Then ControlloDirezione(P2Click.x, P2Click.y, P2Click.z, Vert.x, Vert.y, Vert.z, 0)
                ' CerchioPer3Pti returns the centre and radius through its arguments. A radius not
                ' above zero adds nothing and leaves the step at 3, so another third point can be
                ' given.
                fCAD.CerchioPer3Pti(P1Click.x, P1Click.y, P2Click.x, P2Click.y, Vert.x, Vert.y, CentroCerchio.x, CentroCerchio.y, RaggioCerchio)
                If RaggioCerchio > 0 Then
                    ' Az1 is the direction from the centre to P1, and Az2 becomes the sweep from
                    ' it to the third point, wrapped into 0..2π. Example: Az1 = 3π/2 and an end
                    ' direction of π/2 give -π, which wraps to π.
                    dx = P1Click.x - CentroCerchio.x
                    dy = P1Click.y - CentroCerchio.y
                    fCAD.Azimut(dx, dy, Az1)
                    fCAD.AzimutToDirez(Az1)
                    dx = Vert.x - CentroCerchio.x
                    dy = Vert.y - CentroCerchio.y
                    fCAD.Azimut(dx, dy, Az2)
                    fCAD.AzimutToDirez(Az2)
                    Az2 = Az2 - Az1
                    If Az2 < 0 Then Az2 = (2 * Math.PI) + Az2
                    ' When P2 lies outside the sweep from P1, the arc through it starts at the
                    ' third point and takes the rest of the circle.
                    fCAD.Azimut(P2Click.x - CentroCerchio.x, P2Click.y - CentroCerchio.y, AzM)
                    fCAD.AzimutToDirez(AzM)
                    If AzM < Az1 Then AzM = AzM + (2 * Math.PI)
                    ' Example: Az1 = 0 and sweep π/2 with P2 at π give AzM - Az1 = π > π/2. The
                    ' arc then starts at π/2 and sweeps 3π/2.
                    If AzM - Az1 > Az2 Then
                        Az1 = Az1 + Az2
                        If Az1 >= 2 * Math.PI Then Az1 = Az1 - (2 * Math.PI)
                        Az2 = (2 * Math.PI) - Az2
                    End If

                    ' The count before the add goes into the undo record. After the increment it
                    ' is the new entity count, which UpgradeBuffer receives.
                    numat = entGrafiche.GetCount

                    'scrittura azione effettuata in MemUndo
                    ReindirFileUndo()
                    MemUndo.Write(System.Convert.ToInt16(1))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Write(numat)
                    MemUndo.Close()

                    numat = numat + 1
                    Dim currentEnt = entGrafiche.AddNewEntityOfType(EntityTypeEnum.Arc)
                    currentEnt.Num = 2
                    currentEnt.Layer = LayerActive
                    currentEnt.Colore = ImpostDis(1)
                    currentEnt.TipoLin = ImpostDis(2)
                    currentEnt.Spessore = ImpostDis(3)
                    ' Arc layout shared by all three arc commands: Vertex(1) holds the centre
                    ' (here with the third point's Z), and Vertex(2) packs radius, start direction
                    ' and sweep into x, y and z. Index 0 is left unused.
                    currentEnt.Vertex = New co3d(2) {}
                    currentEnt.Vertex(1).x = CentroCerchio.x
                    currentEnt.Vertex(1).y = CentroCerchio.y
                    currentEnt.Vertex(1).z = Vert.z
                    currentEnt.Vertex(2).x = RaggioCerchio
                    currentEnt.Vertex(2).y = Az1
                    currentEnt.Vertex(2).z = Az2
                    UpgradeBuffer(numat)

                    VarCmdS = 1
                    'torna in aiuto-----------------------------------------------
                    LblIstruz.Text = MsgLoader.GetMsg(435)

                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Arc from a start point and an end point, with either a radius or a third point given in step
    ''' 3.
    ''' </summary>
    Private Sub DisegnaArcoInizioFineRaggio(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim Vert As co3d
        Dim TipoV As Short
        Dim numat As Integer

        Dim CentroCerchio As co2d
        Dim RaggioCerchio As Double
        Dim Az1 As Double
        Dim Az2 As Double

        Dim dx As Double
        Dim dy As Double

        Dim l As Double
        Dim Ang As Double
        Dim AzM As Double
        Dim ConPunto As Boolean

        If VarCmdS = 1 Then
            'richiede punto1------------------------------------------------------------------------------------------------------------------
            If EstraiCoordinate(StriCmd, Vert, TipoV, 0.0, "") Then
                P1Click = Vert
                If ThpFinCAD = CAD_PIANTA Then DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                VarCmdS = 2

                LblIstruz.Text = MsgLoader.GetMsg(1701)

            End If
        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, Vert, TipoV, 0.0, "") Then
                If TipoV = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Vert.x, Vert.y, Vert.z, 0)
                P2Click = Vert
                If ThpFinCAD = CAD_PIANTA Then DisegnaCrocetta(P2Click.x, P2Click.y, BufferGraphicPianta)
                VarCmdS = 3

                LblIstruz.Text = MsgLoader.GetMsg(836) & "/" & MsgLoader.GetMsg(10342)

            End If
        ElseIf VarCmdS = 3 Then
            ' RaggioCerchio starts at 0 and receives a typed number. A point input leaves it at 0,
            ' which picks the three-point branch.
            If EstraiCoordinate(StriCmd, Vert, TipoV, RaggioCerchio, "") Then
                If RaggioCerchio = 0 Then
                    ' A zero radius means a point was given instead. That point becomes the middle
                    ' of three, and P1 and P2 stay the ends of the arc.
                    fCAD.CerchioPer3Pti(P1Click.x, P1Click.y, Vert.x, Vert.y, P2Click.x, P2Click.y, CentroCerchio.x, CentroCerchio.y, RaggioCerchio)
                    ConPunto = True
                Else
                    dx = P2Click.x - P1Click.x
                    dy = P2Click.y - P1Click.y
                    fCAD.Azimut(dx, dy, Ang)
                    l = (dx * dx) + (dy * dy)
                    l = Math.Sqrt(l)
                    ' The chord must be shorter than the diameter, and equality is rejected too.
                    ' The message is shown and the step stays at 3 for a new value.
                    If l >= 2 * RaggioCerchio Then
                        MessageBox.Show(MsgLoader.GetMsg(1696), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' In the isosceles triangle with sides r, r and chord l, cos Beta = (l/2)/r is
                    ' the angle between the chord and the line from P1 to the centre. Example: l =
                    ' 2 and r = 2 give Beta = acos(0.5) = π/3. The centre is always taken on the
                    ' +Beta side, so a typed radius yields only one of the two possible centres.
                    Dim Beta As Double = Math.Acos(l / (2 * RaggioCerchio))
                    Ang = Ang + Beta
                    If Ang > 2 * Math.PI Then Ang = Ang - (2 * Math.PI)
                    ' The centre is placed at angle Ang from P1, with X taken from Sin and Y from
                    ' Cos, the same convention Azimut's result is used with here.
                    CentroCerchio.x = P1Click.x + RaggioCerchio * Math.Sin(Ang)
                    CentroCerchio.y = P1Click.y + RaggioCerchio * Math.Cos(Ang)
                End If
                'acquisito il raggio del cerchio


                If RaggioCerchio <= 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(1696), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                dx = P1Click.x - CentroCerchio.x
                dy = P1Click.y - CentroCerchio.y
                fCAD.Azimut(dx, dy, Az1)
                fCAD.AzimutToDirez(Az1)
                dx = P2Click.x - CentroCerchio.x
                dy = P2Click.y - CentroCerchio.y
                fCAD.Azimut(dx, dy, Az2)
                fCAD.AzimutToDirez(Az2)
                Az2 = Az2 - Az1
                If Az2 < 0 Then Az2 = (2 * Math.PI) + Az2
                ' When the given middle point lies outside the sweep from P1, the arc through it
                ' starts at P2 and takes the rest of the circle.
                If ConPunto Then
                    fCAD.Azimut(Vert.x - CentroCerchio.x, Vert.y - CentroCerchio.y, AzM)
                    fCAD.AzimutToDirez(AzM)
                    If AzM < Az1 Then AzM = AzM + (2 * Math.PI)
                    If AzM - Az1 > Az2 Then
                        Az1 = Az1 + Az2
                        If Az1 >= 2 * Math.PI Then Az1 = Az1 - (2 * Math.PI)
                        Az2 = (2 * Math.PI) - Az2
                    End If
                End If
                ' A sweep below the tolerance Teta is rejected rather than stored as an empty arc.
                If Math.Abs(Az2) < Teta Then
                    MessageBox.Show(MsgLoader.GetMsg(1699), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                numat = entGrafiche.GetCount

                'scrittura azione effettuata in MemUndo
                ReindirFileUndo()
                MemUndo.Write(System.Convert.ToInt16(1))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(numat)
                MemUndo.Close()

                numat = numat + 1
                Dim currentEnt = entGrafiche.AddNewEntityOfType(EntityTypeEnum.Arc)
                currentEnt.Num = 2
                currentEnt.Layer = LayerActive
                currentEnt.Colore = ImpostDis(1)
                currentEnt.TipoLin = ImpostDis(2)
                currentEnt.Spessore = ImpostDis(3)
                currentEnt.Vertex = New co3d(2) {}
                currentEnt.Vertex(1).x = CentroCerchio.x
                currentEnt.Vertex(1).y = CentroCerchio.y
                ' The arc takes its Z from the start point, not from the last input.
                currentEnt.Vertex(1).z = P1Click.z
                currentEnt.Vertex(2).x = RaggioCerchio
                currentEnt.Vertex(2).y = Az1
                currentEnt.Vertex(2).z = Az2
                UpgradeBuffer(numat)

                VarCmdS = 1
                'torna in aiuto-----------------------------------------------
                LblIstruz.Text = MsgLoader.GetMsg(1240)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Arc from centre, radius, start point and opening in four steps. The start point sets only
    ''' the start direction, because the stored radius is always used.
    ''' </summary>
    Private Sub DisegnaArcoCentroRaggioInizioFine(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim Vert As co3d
        Dim TipoV As Short
        Dim arg1 As Double
        Dim numat As Integer

        Dim RaggioCerchio As Double
        Dim Az1 As Double
        Dim Az2 As Double

        Dim dx As Double
        Dim dy As Double

        If VarCmdS = 1 Then
            'richiede punto1------------------------------------------------------------------------------------------------------------------
            If EstraiCoordinate(StriCmd, Vert, TipoV, 0.0, "") Then
                P1Click = Vert
                If ThpFinCAD = CAD_PIANTA Then DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(1695)

            End If
        ElseIf VarCmdS = 2 Then
            'richiede raggio------------------------------------------------------------------------------------------------------------------
            If EstraiCoordinate(StriCmd, Vert, TipoV, RaggioCerchio, "") Then
                If TipoV = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Vert.x, Vert.y, Vert.z, 0)
                ' A point instead of a number sets the radius to its planar distance from the
                ' centre P1.
                If RaggioCerchio = 0 Then RaggioCerchio = Math.Sqrt((Vert.x - P1Click.x) ^ 2 + (Vert.y - P1Click.y) ^ 2)
                If Math.Abs(RaggioCerchio) < Teta Then
                    MessageBox.Show(MsgLoader.GetMsg(1696), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' The radius lives in a local that is lost when this call returns, so it is kept
                ' in LocalVarDouble(0) for step 4.
                LocalVarDouble(0) = RaggioCerchio

                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(1697)

            End If
        ElseIf VarCmdS = 3 Then
            'richiede punto2------------------------------------------------------------------------------------------------------------------
            If EstraiCoordinate(StriCmd, Vert, TipoV, 0.0, "") Then
                If TipoV = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Vert.x, Vert.y, Vert.z, 0)

                P2Click = Vert

                VarCmdS = 4
                LblIstruz.Text = MsgLoader.GetMsg(1698)

            End If
        ElseIf VarCmdS = 4 Then
            'richiede angolo di apertura------------------------------------------------------------------------------------------------------------------
            If EstraiCoordinate(StriCmd, Vert, TipoV, arg1, "") Then
                If TipoV = 0 Then
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Vert.x, Vert.y, Vert.z, 0)
                End If

                ' The start direction is taken from the centre P1 toward P2, so how far P2 lies
                ' from the centre does not matter.
                dx = P2Click.x - P1Click.x
                dy = P2Click.y - P1Click.y
                fCAD.Azimut(dx, dy, Az1)
                fCAD.AzimutToDirez(Az1)

                ' A zero number means a point was given. The sweep then runs from the start
                ' direction to the point's direction, wrapped into 0..2π. Example: start π/2 and a
                ' point at 0 give -π/2, which wraps to 3π/2.
                If arg1 = 0 Then
                    'richiesto punto
                    dx = Vert.x - P1Click.x
                    dy = Vert.y - P1Click.y
                    fCAD.Azimut(dx, dy, Az2)
                    fCAD.AzimutToDirez(Az2)

                    Az2 = Az2 - Az1
                    If Az2 < 0 Then Az2 = (2 * Math.PI) + Az2
                    If Math.Abs(Az2) < Teta Then
                        MessageBox.Show(MsgLoader.GetMsg(1699), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                Else
                    ' A typed opening is converted from the user's angle unit by UAngToRad and is
                    ' used without the Teta check or wrapping.
                    Az2 = UAngToRad(arg1)
                End If

                numat = entGrafiche.GetCount

                'scrittura azione effettuata in MemUndo
                ReindirFileUndo()
                MemUndo.Write(System.Convert.ToInt16(1))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(numat)
                MemUndo.Close()

                numat = numat + 1
                Dim currentEnt = entGrafiche.AddNewEntityOfType(EntityTypeEnum.Arc)
                currentEnt.Num = 2
                currentEnt.Layer = LayerActive
                currentEnt.Colore = ImpostDis(1)
                currentEnt.TipoLin = ImpostDis(2)
                currentEnt.Spessore = ImpostDis(3)
                currentEnt.Vertex = New co3d(2) {}
                ' Here the centre stored in Vertex(1) is P1 itself, and the radius comes from
                ' LocalVarDouble(0) set in step 2.
                currentEnt.Vertex(1).x = P1Click.x
                currentEnt.Vertex(1).y = P1Click.y
                currentEnt.Vertex(1).z = P1Click.z
                currentEnt.Vertex(2).x = LocalVarDouble(0)
                currentEnt.Vertex(2).y = Az1
                currentEnt.Vertex(2).z = Az2
                UpgradeBuffer(numat)

                VarCmdS = 1
                'torna in aiuto-----------------------------------------------
                LblIstruz.Text = MsgLoader.GetMsg(1238)

            End If
        Else
            ' Any step value other than 1 to 4 shows a warning and restarts the command at step 1.
            MessageBox.Show(MsgLoader.GetMsg(1700), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            VarCmdS = 1
            'torna in aiuto-----------------------------------------------
            LblIstruz.Text = MsgLoader.GetMsg(1238)

        End If
    End Sub

End Class
