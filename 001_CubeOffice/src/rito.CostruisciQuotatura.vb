' Handles the selection menu commands and builds the geometry of dimension entities. The selection
' handlers walk the active document's drawing entities and topographic points, or the EntProgSez
' array when ThpFinCAD is 2. They honour layer visibility and locking, then redraw with
' RigeneraGrafica. For linear dimensions, MemorizzaVariabiliQuotatura copies the current DM
' settings into vertex slots. CostruisciQuotatura then turns the two measured points and a picked
' position into the dimension line, the extension lines and a text anchor, measuring the label
' built by StringaQuotatura and PrecQuotatura. DisegnaQuotaTerreno parses a picked point, composes
' an elevation label, adds a ZDimension entity and has CostruisciQuotaturaAltim lay out its
' symbol.
Imports CubeDoc.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Procedure per impostare selezione"
    ''' <summary>
    ''' Toggles the selection flag of every selectable item in the current view. An item qualifies
    ''' only if its layer is visible and not locked.
    ''' </summary>
    Private Sub InvertiSelezioneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InvertiSelezioneToolStripMenuItem.Click
        Dim ActiveDoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim myCubeLayers As CubeDoc.CubeLayers = ActiveDoc.GetLayers()
        Dim myCubePunti As CubeDoc.CubePuntiTopo = ActiveDoc.GetPuntiTopo()
        Dim myEntGrafiche As CubeDoc.CubeEntDisPianta = ActiveDoc.GetEntDisPianta()

        Dim i As Integer
        Dim tmpEntGrafiche As CubeDoc.Types.Disegno
        Dim tmpPunto As CubeDoc.CubePuntoTopo
        Dim tmpLayer As CubeDoc.Types.Layer

        ' In plan or 3D view both the drawing entities and the topographic points are toggled.
        ' Entities need Tipo > 0 and points need a non-empty Nome, so empty slots are skipped.
        ' Indices run from 1 to GetCount.
        If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
            Dim myCount = myEntGrafiche.GetCount()
            For i = 1 To myCount
                tmpEntGrafiche = myEntGrafiche.EntDisPiantaByIndex(i)
                tmpLayer = myCubeLayers.LayerByIndex(tmpEntGrafiche.Layer)
                If tmpLayer.visibile And tmpLayer.bloccato = False And tmpEntGrafiche.Tipo > 0 Then
                    If tmpEntGrafiche.Sel Then
                        tmpEntGrafiche.Sel = False
                    Else
                        tmpEntGrafiche.Sel = True
                    End If
                End If
            Next i
            Dim myCountPunti = myCubePunti.GetCount()
            For i = 1 To myCountPunti
                tmpPunto = myCubePunti.PointByIndex(i)
                tmpLayer = myCubeLayers.LayerByIndex(tmpPunto.Layer)
                If tmpLayer.visibile And tmpLayer.bloccato = False And tmpPunto.Nome <> "" Then
                    tmpPunto.Sel = Not tmpPunto.Sel
                End If
            Next i
        ElseIf ThpFinCAD = 2 Then
            ' For ThpFinCAD = 2 the EntProgSez array is walked from index 1 to its upper bound, so
            ' element 0 is never touched, and entries need TipoProg > 0. Any other ThpFinCAD value
            ' changes nothing but still redraws.
            Dim myCount = EntProgSez.GetUpperBound(0)
            For i = 1 To myCount
                tmpLayer = myCubeLayers.LayerByIndex(EntProgSez(i).Layer)
                If tmpLayer.visibile And tmpLayer.bloccato = False And EntProgSez(i).TipoProg > 0 Then
                    If EntProgSez(i).Sel Then
                        EntProgSez(i).Sel = False
                    Else
                        EntProgSez(i).Sel = True
                    End If
                End If
            Next i
        End If
        ' Redraws so that the changed flags become visible.
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Uses the same filtering as the invert handler, but sets each qualifying flag to True instead
    ''' of flipping it, so items already selected stay selected.
    ''' </summary>
    Private Sub SelezionaTuttoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelezionaTuttoToolStripMenuItem.Click
        Dim ActiveDoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim myCubeLayers As CubeDoc.CubeLayers = ActiveDoc.GetLayers()
        Dim myCubePunti As CubeDoc.CubePuntiTopo = ActiveDoc.GetPuntiTopo()
        Dim myEntGrafiche As CubeDoc.CubeEntDisPianta = ActiveDoc.GetEntDisPianta()

        Dim i As Integer
        Dim tmpEntGrafiche As CubeDoc.Types.Disegno
        Dim tmpPunto As CubeDoc.CubePuntoTopo
        Dim tmpLayer As CubeDoc.Types.Layer

        If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
            Dim myCount = myEntGrafiche.GetCount()
            For i = 1 To myCount
                tmpEntGrafiche = myEntGrafiche.EntDisPiantaByIndex(i)
                tmpLayer = myCubeLayers.LayerByIndex(tmpEntGrafiche.Layer)
                If tmpLayer.visibile And tmpLayer.bloccato = False And tmpEntGrafiche.Tipo > 0 Then
                    tmpEntGrafiche.Sel = True
                End If
            Next i
            Dim myCountPunti = myCubePunti.GetCount()
            For i = 1 To myCountPunti
                tmpPunto = myCubePunti.PointByIndex(i)
                tmpLayer = myCubeLayers.LayerByIndex(tmpPunto.Layer)
                If tmpLayer.visibile And tmpLayer.bloccato = False And tmpPunto.Nome <> "" Then
                    tmpPunto.Sel = True
                End If
            Next i
        ElseIf ThpFinCAD = 2 Then
            Dim myCount = EntProgSez.GetUpperBound(0)
            For i = 1 To myCount
                tmpLayer = myCubeLayers.LayerByIndex(EntProgSez(i).Layer)
                If tmpLayer.visibile And tmpLayer.bloccato = False And EntProgSez(i).TipoProg > 0 Then
                    EntProgSez(i).Sel = True
                End If
            Next i
        End If
        RigeneraGrafica(False)
    End Sub

    Private Sub AnnullaSelezioneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnnullaSelezioneToolStripMenuItem.Click
        ResetSelezione()
    End Sub

    ''' <summary>
    ''' Quick selection by properties runs only in plan or 3D view. With ThpFinCAD = 2 a warning
    ''' from the message table is shown, and any other value does nothing.
    ''' </summary>
    Private Sub SelezioneRapidaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelezioneRapidaToolStripMenuItem.Click
        If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
            SelezioneConProprieta()
            'selezione rapida
        ElseIf ThpFinCAD = 2 Then
            MessageBox.Show(MsgLoader.GetMsg(1669), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sends a properties command chosen by what is selected. Message 1248 is sent when
    ''' SelezioneAttiva(2) holds; otherwise message 1119 is sent, which is also the fallback when
    ''' neither test holds.
    ''' </summary>
    Private Sub ProprietaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProprietaToolStripMenuItem.Click
        If SelezioneAttiva(2) Then
            InviaComando(MsgLoader.GetMsg(1248), True)
        ElseIf SelezioneAttiva(1) Then
            InviaComando(MsgLoader.GetMsg(1119), True)
        Else
            InviaComando(MsgLoader.GetMsg(1119), True)
        End If
        Exit Sub
    End Sub
#End Region

    ''' <summary>
    ''' Copies the current dimension settings into vertex slots that CostruisciQuotatura and
    ''' StringaQuotatura read back. Vertex(0).x is the gap before the measured point and Vertex(0).y
    ''' the overshoot past the dimension line. Vertex(10).y is the precision, Vertex(11).z the
    ''' suppression mode and Vertex(11).y the text position.
    ''' </summary>
    Private Sub MemorizzaVariabiliQuotatura(ByRef EntCAD As Disegno)

        EntCAD.Vertex(0).x = DMOffSet1
        EntCAD.Vertex(0).y = DMOffSet2
        EntCAD.Vertex(0).z = DMSimb
        EntCAD.Vertex(11).z = DMSopprimi
        EntCAD.StriNomi = DMFont
        EntCAD.TipoLin = DMTipoSimb
        ' Text height is stored divided by 1000; CostruisciQuotatura multiplies it by CharFact to
        ' get the font size, so DMHText 2500 is stored as 2.5.
        EntCAD.Vertex(10).x = DMHText / 1000
        EntCAD.Vertex(10).y = DMPrec
        ' Prefix and suffix are joined by a middle dot so StringaQuotatura can split them and
        ' place the formatted length between them.
        EntCAD.Stri = DMPrefix & "·" & DMSuffix
        EntCAD.Vertex(11).y = DMPosQt
    End Sub

    ''' <summary>
    ''' Rebuilds a linear dimension from its measured points Vertex(7) and Vertex(8) and the picked
    ''' position held in Vertex(1). It writes the dimension line ends 1 and 2, the extension line
    ''' ends 3 to 6, the length in Vertex(10).z, the text size in Vertex(12), the text anchor in
    ''' Vertex(9) and the text angle in Vertex(11).x. The Vertex array needs at least 13 entries,
    ''' and slots 0, 10 and 11 must already hold settings, as MemorizzaVariabiliQuotatura writes
    ''' them.
    ''' </summary>
    Private Sub CostruisciQuotatura(ByRef EntCAD As Disegno)

        Dim xOff As Double
        Dim yOff As Double
        Dim AzmLineBase As Double
        Dim AzmDist As Double
        Dim Proiec1 As co2d
        Dim ProiecRetta As co2d
        Dim a As Double
        Dim b As Double
        Dim myFont As Font
        Dim tmpSngH As Single
        Dim tmpTs As SizeF

        tmpTs = New SizeF

        ' The pick is saved first because Vertex(1) is overwritten below by the projected start of
        ' the dimension line.
        Proiec1.x = EntCAD.Vertex(1).x
        Proiec1.y = EntCAD.Vertex(1).y

        ' Flag 1 gives a horizontal dimension line at the picked y, Flag 2 a vertical one at the
        ' picked x, and Flag 3 one parallel to the measured points. With any other Flag, Vertex(1)
        ' and Vertex(2) keep their incoming values.
        Select Case EntCAD.Flag
            Case 1
                EntCAD.Vertex(1).x = EntCAD.Vertex(7).x
                EntCAD.Vertex(1).y = Proiec1.y
                EntCAD.Vertex(1).z = EntCAD.Vertex(7).z

                EntCAD.Vertex(2).x = EntCAD.Vertex(8).x
                EntCAD.Vertex(2).y = Proiec1.y
                EntCAD.Vertex(2).z = EntCAD.Vertex(8).z
            Case 2
                EntCAD.Vertex(1).x = Proiec1.x
                EntCAD.Vertex(1).y = EntCAD.Vertex(7).y
                EntCAD.Vertex(1).z = EntCAD.Vertex(7).z

                EntCAD.Vertex(2).x = Proiec1.x
                EntCAD.Vertex(2).y = EntCAD.Vertex(8).y
                EntCAD.Vertex(2).z = EntCAD.Vertex(8).z
            Case 3
                a = EntCAD.Vertex(8).x - EntCAD.Vertex(7).x
                b = EntCAD.Vertex(8).y - EntCAD.Vertex(7).y
                Call fCAD.Azimut(a, b, AzmLineBase)

                a = Proiec1.x - EntCAD.Vertex(7).x
                b = Proiec1.y - EntCAD.Vertex(7).y
                Call fCAD.Azimut(a, b, AzmDist)

                Call fCAD.ProiectionPointOnLine(EntCAD.Vertex(7).x, EntCAD.Vertex(7).y, EntCAD.Vertex(8).x, EntCAD.Vertex(8).y, Proiec1.x, Proiec1.y, ProiecRetta.x, ProiecRetta.y)

                a = ProiecRetta.x - Proiec1.x
                b = ProiecRetta.y - Proiec1.y
                ' Both ends move the same distance at right angles to the base line, so the
                ' dimension line stays parallel to it. With the x = sin, y = cos convention used
                ' here, a base line at azimuth pi/2 and an offset of 3 move each end by (0, 3) in
                ' this branch and by (0, -3) in the other.
                If AzmDist <= AzmLineBase Then
                    EntCAD.Vertex(1).x = EntCAD.Vertex(7).x + Math.Sqrt(a * a + b * b) * Math.Sin(AzmLineBase - Math.PI / 2)
                    EntCAD.Vertex(1).y = EntCAD.Vertex(7).y + Math.Sqrt(a * a + b * b) * Math.Cos(AzmLineBase - Math.PI / 2)
                    EntCAD.Vertex(1).z = EntCAD.Vertex(7).z

                    EntCAD.Vertex(2).x = EntCAD.Vertex(8).x + Math.Sqrt(a * a + b * b) * Math.Sin(AzmLineBase - Math.PI / 2)
                    EntCAD.Vertex(2).y = EntCAD.Vertex(8).y + Math.Sqrt(a * a + b * b) * Math.Cos(AzmLineBase - Math.PI / 2)
                    EntCAD.Vertex(2).z = EntCAD.Vertex(8).z
                Else
                    EntCAD.Vertex(1).x = EntCAD.Vertex(7).x + Math.Sqrt(a * a + b * b) * Math.Sin(AzmLineBase + Math.PI / 2)
                    EntCAD.Vertex(1).y = EntCAD.Vertex(7).y + Math.Sqrt(a * a + b * b) * Math.Cos(AzmLineBase + Math.PI / 2)
                    EntCAD.Vertex(1).z = EntCAD.Vertex(7).z

                    EntCAD.Vertex(2).x = EntCAD.Vertex(8).x + Math.Sqrt(a * a + b * b) * Math.Sin(AzmLineBase + Math.PI / 2)
                    EntCAD.Vertex(2).y = EntCAD.Vertex(8).y + Math.Sqrt(a * a + b * b) * Math.Cos(AzmLineBase + Math.PI / 2)
                    EntCAD.Vertex(2).z = EntCAD.Vertex(8).z
                End If
        End Select

        ' The first extension line runs from the dimension line towards Vertex(7). Vertex(3) stops
        ' Vertex(0).x short of the measured point, and Vertex(4) overshoots the dimension line by
        ' Vertex(0).y on the far side. For example, Vertex(1) = (0,10), Vertex(7) = (0,0), gap 1
        ' and overshoot 2 give Vertex(3) = (0,1) and Vertex(4) = (0,12).
        a = EntCAD.Vertex(7).x - EntCAD.Vertex(1).x
        b = EntCAD.Vertex(7).y - EntCAD.Vertex(1).y
        Call fCAD.Azimut(a, b, AzmLineBase)

        EntCAD.Vertex(3).x = EntCAD.Vertex(1).x + (Math.Sqrt(a * a + b * b) - EntCAD.Vertex(0).x) * Math.Sin(AzmLineBase)
        EntCAD.Vertex(3).y = EntCAD.Vertex(1).y + (Math.Sqrt(a * a + b * b) - EntCAD.Vertex(0).x) * Math.Cos(AzmLineBase)
        EntCAD.Vertex(3).z = EntCAD.Vertex(1).z

        ' Subtracting pi reverses the direction, so the overshoot points away from the measured
        ' point.
        AzmLineBase -= Math.PI
        EntCAD.Vertex(4).x = EntCAD.Vertex(1).x + EntCAD.Vertex(0).y * Math.Sin(AzmLineBase)
        EntCAD.Vertex(4).y = EntCAD.Vertex(1).y + EntCAD.Vertex(0).y * Math.Cos(AzmLineBase)
        EntCAD.Vertex(4).z = EntCAD.Vertex(1).z
        '************************************
        a = EntCAD.Vertex(8).x - EntCAD.Vertex(2).x
        b = EntCAD.Vertex(8).y - EntCAD.Vertex(2).y
        Call fCAD.Azimut(a, b, AzmLineBase)

        ' Builds the second extension line the same way, from Vertex(2) towards Vertex(8), into
        ' Vertex(5) and Vertex(6).
        EntCAD.Vertex(5).x = EntCAD.Vertex(2).x + (Math.Sqrt(a * a + b * b) - EntCAD.Vertex(0).x) * Math.Sin(AzmLineBase)
        EntCAD.Vertex(5).y = EntCAD.Vertex(2).y + (Math.Sqrt(a * a + b * b) - EntCAD.Vertex(0).x) * Math.Cos(AzmLineBase)
        EntCAD.Vertex(5).z = EntCAD.Vertex(2).z

        AzmLineBase -= Math.PI
        EntCAD.Vertex(6).x = EntCAD.Vertex(2).x + EntCAD.Vertex(0).y * Math.Sin(AzmLineBase)
        EntCAD.Vertex(6).y = EntCAD.Vertex(2).y + EntCAD.Vertex(0).y * Math.Cos(AzmLineBase)
        EntCAD.Vertex(6).z = EntCAD.Vertex(2).z

        ' Suppression collapses an extension line to a point at its dimension line end. Value 1
        ' removes the first line, 2 the second and 3 both; other values keep both.
        Select Case EntCAD.Vertex(11).z
            Case 1
                EntCAD.Vertex(3) = EntCAD.Vertex(1)
                EntCAD.Vertex(4) = EntCAD.Vertex(1)
            Case 2
                EntCAD.Vertex(5) = EntCAD.Vertex(2)
                EntCAD.Vertex(6) = EntCAD.Vertex(2)
            Case 3
                EntCAD.Vertex(3) = EntCAD.Vertex(1)
                EntCAD.Vertex(4) = EntCAD.Vertex(1)

                EntCAD.Vertex(5) = EntCAD.Vertex(2)
                EntCAD.Vertex(6) = EntCAD.Vertex(2)
        End Select

        ' The length is the distance between the two ends, so for Flag 1 it equals the x
        ' difference of the measured points. StringaQuotatura formats this value, so it must be
        ' set before the text is measured.
        a = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
        b = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
        EntCAD.Vertex(10).z = Math.Sqrt(a * a + b * b)
        Call fCAD.Azimut(a, b, AzmLineBase)
        '*******Valuta misure Testo************
        tmpSngH = EntCAD.Vertex(10).x * CharFact
        ' The font size is the stored text height times CharFact. Vertex(12) keeps the measured
        ' size divided by FattScreen, while the placement below works with tmpTs as returned by
        ' MeasureString.
        myFont = New Font(EntCAD.StriNomi, tmpSngH, FontStyle.Regular)
        tmpTs = BufferGraphicPianta.MeasureString(StringaQuotatura(EntCAD), myFont)
        EntCAD.Vertex(12).x = tmpTs.Width / FattScreen
        EntCAD.Vertex(12).y = tmpTs.Height / FattScreen

        ' For azimuths in [0, pi) the text starts half its width before the midpoint, measured
        ' from Vertex(1); otherwise it starts half its width past the midpoint. Either way the
        ' text is centred on the line: with length 10 and width 4 it starts 3 units from Vertex(1)
        ' here and 7 units in the other branch.
        If AzmLineBase >= 0 And AzmLineBase < Math.PI Then
            Proiec1.x = EntCAD.Vertex(1).x + ((EntCAD.Vertex(10).z / 2) - tmpTs.Width / 2) * Math.Sin(AzmLineBase)
            Proiec1.y = EntCAD.Vertex(1).y + ((EntCAD.Vertex(10).z / 2) - tmpTs.Width / 2) * Math.Cos(AzmLineBase)
            ' verifica se testo stà nello spazio della quota
            If tmpTs.Width > EntCAD.Vertex(10).z Then
                ' When the text is wider than the dimension it moves to the Vertex(2) end. For
                ' Flag 1 it is pulled back by its width when Vertex(2) lies left of Vertex(1). For
                ' Flag 2 it is pulled back by 1.03 times its width when Vertex(2) lies below
                ' Vertex(1).
                Proiec1.x = EntCAD.Vertex(2).x
                Proiec1.y = EntCAD.Vertex(2).y
                Select Case EntCAD.Flag

                    Case 1
                        If EntCAD.Vertex(2).x < EntCAD.Vertex(1).x Then
                            Proiec1.x = EntCAD.Vertex(2).x - tmpTs.Width
                        End If
                    Case 2

                        If EntCAD.Vertex(2).y < EntCAD.Vertex(1).y Then
                            Proiec1.y = EntCAD.Vertex(2).y - tmpTs.Width * 1.03
                        End If
                End Select
            End If
            ' Vertex(11).y sets the perpendicular shift of the anchor. Value 0 moves it 1.03 text
            ' heights off the line, 1 moves it half that and 2 leaves it on the line; any other
            ' value leaves the x and y of Vertex(9) unchanged.
            Select Case EntCAD.Vertex(11).y
                Case 0
                    EntCAD.Vertex(9).x = Proiec1.x + tmpTs.Height * 1.03 * Math.Sin(AzmLineBase - Math.PI / 2)
                    EntCAD.Vertex(9).y = Proiec1.y + tmpTs.Height * 1.03 * Math.Cos(AzmLineBase - Math.PI / 2)
                Case 1
                    EntCAD.Vertex(9).x = Proiec1.x + (tmpTs.Height / 2) * 1.03 * Math.Sin(AzmLineBase - Math.PI / 2)
                    EntCAD.Vertex(9).y = Proiec1.y + (tmpTs.Height / 2) * 1.03 * Math.Cos(AzmLineBase - Math.PI / 2)
                Case 2
                    EntCAD.Vertex(9).x = Proiec1.x
                    EntCAD.Vertex(9).y = Proiec1.y
            End Select
            EntCAD.Vertex(9).z = EntCAD.Vertex(7).z
            ' The azimuth is converted by fCAD.AzimutToDirez before it is stored in Vertex(11).x
            ' as the text rotation.
            Call fCAD.AzimutToDirez(AzmLineBase)
            EntCAD.Vertex(11).x = AzmLineBase
        Else
            ' This branch mirrors the one above: the start is taken half a text width past the
            ' midpoint, and the perpendicular shift uses +pi/2.
            Proiec1.x = EntCAD.Vertex(1).x + ((EntCAD.Vertex(10).z / 2) + tmpTs.Width / 2) * Math.Sin(AzmLineBase)
            Proiec1.y = EntCAD.Vertex(1).y + ((EntCAD.Vertex(10).z / 2) + tmpTs.Width / 2) * Math.Cos(AzmLineBase)

            If tmpTs.Width > EntCAD.Vertex(10).z Then
                Proiec1.x = EntCAD.Vertex(2).x
                Proiec1.y = EntCAD.Vertex(2).y
                Select Case EntCAD.Flag

                    Case 1
                        If EntCAD.Vertex(2).x < EntCAD.Vertex(1).x Then
                            Proiec1.x = EntCAD.Vertex(2).x - tmpTs.Width
                        End If
                    Case 2

                        If EntCAD.Vertex(2).y < EntCAD.Vertex(1).y Then
                            Proiec1.y = EntCAD.Vertex(2).y - tmpTs.Width * 1.03
                        End If
                End Select
            End If

            Select Case EntCAD.Vertex(11).y
                Case 0
                    EntCAD.Vertex(9).x = Proiec1.x + tmpTs.Height * 1.03 * Math.Sin(AzmLineBase + Math.PI / 2)
                    EntCAD.Vertex(9).y = Proiec1.y + tmpTs.Height * 1.03 * Math.Cos(AzmLineBase + Math.PI / 2)
                Case 1
                    EntCAD.Vertex(9).x = Proiec1.x + (tmpTs.Height / 2) * 1.03 * Math.Sin(AzmLineBase + Math.PI / 2)
                    EntCAD.Vertex(9).y = Proiec1.y + (tmpTs.Height / 2) * 1.03 * Math.Cos(AzmLineBase + Math.PI / 2)
                Case 2
                    EntCAD.Vertex(9).x = Proiec1.x
                    EntCAD.Vertex(9).y = Proiec1.y
            End Select
            EntCAD.Vertex(9).z = EntCAD.Vertex(7).z

            ' The direction is turned by pi and negatives are wrapped by adding 2pi, so the stored
            ' rotation stays in the range the first branch produces.
            AzmLineBase = AzmLineBase - Math.PI
            If AzmLineBase < 0 Then AzmLineBase = 2 * Math.PI + AzmLineBase
            Call fCAD.AzimutToDirez(AzmLineBase)
            EntCAD.Vertex(11).x = AzmLineBase

        End If
        ' The font is only needed for measuring, so it is disposed once the layout is done.
        myFont.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out an elevation mark around its base point Vertex(2), using the symbol size
    ''' Vertex(0).y, the text height Vertex(0).x and the label StriQt. The Vertex array needs at
    ''' least eight entries, as DisegnaQuotaTerreno allocates. Here the font size is multiplied by
    ''' FattScreen before measuring, and the measured size is divided by it again.
    ''' </summary>
    Private Sub CostruisciQuotaturaAltim(ByRef EntCAD As Disegno, ByVal StriQt As String)
        Dim myFont As Font
        Dim tmpSngH As Single
        Dim tmpTs As SizeF

        tmpTs = New SizeF
        '*******Valuta misure Testo************
        tmpSngH = EntCAD.Vertex(0).x * CharFact * FattScreen

        myFont = New Font(EntCAD.StriNomi, tmpSngH, FontStyle.Regular)
        tmpTs = BufferGraphicPianta.MeasureString(StriQt, myFont)
        Dim tmpLarg As Single = tmpTs.Width / FattScreen
        Dim tmpAlt As Single = tmpTs.Height / FattScreen

        ' The font is disposed right after measuring because only tmpLarg and tmpAlt are used
        ' below.
        myFont.Dispose()

        ' TipoLin 3 or 4 draws a cross with arms of length Vertex(0).y centred on Vertex(2), with
        ' the text anchor above and to the right. For example, Vertex(2) = (10,20), size 1 and
        ' text height 0.5 give arm ends (11,20), (10,19), (10,21) and (9,20), and anchor Vertex(7)
        ' = (10.5,21). TipoLin values other than 1 to 4 change no vertex.
        Select Case EntCAD.TipoLin
            Case 3, 4
                EntCAD.Vertex(1).x = EntCAD.Vertex(2).x + EntCAD.Vertex(0).y
                EntCAD.Vertex(1).y = EntCAD.Vertex(2).y
                EntCAD.Vertex(1).z = EntCAD.Vertex(2).z

                EntCAD.Vertex(3).x = EntCAD.Vertex(2).x
                EntCAD.Vertex(3).y = EntCAD.Vertex(2).y - EntCAD.Vertex(0).y
                EntCAD.Vertex(3).z = EntCAD.Vertex(2).z

                EntCAD.Vertex(4).x = EntCAD.Vertex(2).x
                EntCAD.Vertex(4).y = EntCAD.Vertex(2).y + EntCAD.Vertex(0).y
                EntCAD.Vertex(4).z = EntCAD.Vertex(2).z

                EntCAD.Vertex(5).x = EntCAD.Vertex(2).x
                EntCAD.Vertex(5).y = EntCAD.Vertex(2).y
                EntCAD.Vertex(5).z = EntCAD.Vertex(2).z

                EntCAD.Vertex(6).x = EntCAD.Vertex(2).x - EntCAD.Vertex(0).y
                EntCAD.Vertex(6).y = EntCAD.Vertex(2).y
                EntCAD.Vertex(6).z = EntCAD.Vertex(2).z

                EntCAD.Vertex(7).x = EntCAD.Vertex(2).x + EntCAD.Vertex(0).y * 0.5
                EntCAD.Vertex(7).y = EntCAD.Vertex(2).y + EntCAD.Vertex(0).y * 0.5 + tmpAlt
                EntCAD.Vertex(7).z = EntCAD.Vertex(2).z
            ' TipoLin 1 or 2 puts Vertex(1) and Vertex(3) one symbol size up and to either side of
            ' the base point, with Vertex(4) straight above it. Vertex(5) and Vertex(6) start at
            ' Vertex(1).
            Case 1, 2
                EntCAD.Vertex(1).x = EntCAD.Vertex(2).x + EntCAD.Vertex(0).y
                EntCAD.Vertex(1).y = EntCAD.Vertex(2).y + EntCAD.Vertex(0).y
                EntCAD.Vertex(1).z = EntCAD.Vertex(2).z

                EntCAD.Vertex(3).x = EntCAD.Vertex(2).x - EntCAD.Vertex(0).y
                EntCAD.Vertex(3).y = EntCAD.Vertex(2).y + EntCAD.Vertex(0).y
                EntCAD.Vertex(3).z = EntCAD.Vertex(2).z

                EntCAD.Vertex(4).x = EntCAD.Vertex(2).x
                EntCAD.Vertex(4).y = EntCAD.Vertex(2).y + EntCAD.Vertex(0).y
                EntCAD.Vertex(4).z = EntCAD.Vertex(2).z

                EntCAD.Vertex(5).x = EntCAD.Vertex(1).x
                EntCAD.Vertex(5).y = EntCAD.Vertex(1).y
                EntCAD.Vertex(5).z = EntCAD.Vertex(1).z

                EntCAD.Vertex(6).x = EntCAD.Vertex(1).x
                EntCAD.Vertex(6).y = EntCAD.Vertex(1).y
                EntCAD.Vertex(6).z = EntCAD.Vertex(1).z

                ' The segment from Vertex(5) to Vertex(6) is lengthened only when the text is
                ' wider than the symbol span 2 * Vertex(0).y. For example, size 1 and text width
                ' 3.5 put Vertex(6).x 1.5 units right of Vertex(1).
                If tmpLarg > EntCAD.Vertex(0).y * 2 Then
                    EntCAD.Vertex(6).x = EntCAD.Vertex(1).x + tmpLarg - EntCAD.Vertex(0).y * 2
                End If

                ' The text anchor sits 1.1 text heights above Vertex(3).
                EntCAD.Vertex(7).x = EntCAD.Vertex(3).x
                EntCAD.Vertex(7).y = EntCAD.Vertex(3).y + tmpAlt * 1.1
                EntCAD.Vertex(7).z = EntCAD.Vertex(3).z
        End Select

    End Sub

    ''' <summary>
    ''' Maps a number of decimals to a format pattern. Values 0 to 8 give that many zeros after the
    ''' point, so 3 gives "0.000"; any other value, including a negative one, falls back to two
    ''' decimals.
    ''' </summary>
    Private Function PrecQuotatura(ByVal nd As Short) As String
        Select Case nd
            Case 0
                PrecQuotatura = "0"
            Case 1
                PrecQuotatura = "0.0"
            Case 2
                PrecQuotatura = "0.00"
            Case 3
                PrecQuotatura = "0.000"
            Case 4
                PrecQuotatura = "0.0000"
            Case 5
                PrecQuotatura = "0.00000"
            Case 6
                PrecQuotatura = "0.000000"
            Case 7
                PrecQuotatura = "0.0000000"
            Case 8
                PrecQuotatura = "0.00000000"
            Case Else
                PrecQuotatura = "0.00"
        End Select
    End Function

    ''' <summary>
    ''' Builds the dimension label from Vertex(10).z and the text in Stri, split on the middle dot
    ''' by estrai. When estrai returns 3, StrEstr(2) alone is the label and no number is shown. When
    ''' it returns 2, the formatted length sits between StrEstr(0) and StrEstr(1); any other result
    ''' gives the bare length. Precision comes from Vertex(10).y, converted to Short.
    ''' </summary>
    Friend Function StringaQuotatura(ByVal EntCAD As Disegno) As String

        Dim NumRit As Short
        NumRit = estrai("·", EntCAD.Stri)
        If NumRit = 3 Then
            StringaQuotatura = StrEstr(2)
            Exit Function
        End If
        StringaQuotatura = MyOutFormat(EntCAD.Vertex(10).z, PrecQuotatura(CShort(EntCAD.Vertex(10).y)), 0)
        If NumRit = 2 Then StringaQuotatura = StrEstr(0) & StringaQuotatura & StrEstr(1)

    End Function

    ''' <summary>
    ''' Places an elevation label at a point parsed from StriCmd, acting only when VarCmdS is 1 and
    ''' EstraiCoordinate succeeds. TipoQt 1 shows the point's z and 2 the active plane's height
    ''' minus z. TipoQt 3 shows z followed by that difference in brackets, and 4 shows the plane
    ''' height followed by the difference.
    ''' </summary>
    Private Sub DisegnaQuotaTerreno(StriCmd As String, entGrafiche As CubeDoc.CubeEntDisPianta, TipoQt As Short)

        Dim ptIn2 As CubeDoc.Types.co3d

        Dim NewZ As Single
        Dim Rit As Short
        Dim nEnt As Integer
        Dim EntCAD As CubeDoc.Types.Disegno
        Dim DeltaZ As Double = 0

        Dim StriQuota As String = ""

        If VarCmdS <> 1 Then Exit Sub

        If Not EstraiCoordinate(StriCmd, ptIn2, Rit, DeltaZ, StriQuota) Then Exit Sub

        'Memorizzazione per undo
        nEnt = entGrafiche.GetCount
        ReindirFileUndo()
        MemUndo.Write(CShort(1))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Write(nEnt)
        MemUndo.Close()

        ' StriQuota is cleared so that text returned by EstraiCoordinate is discarded and the
        ' label comes only from TipoQt. A TipoQt outside 1 to 4 leaves the label empty.
        StriQuota = ""
        Select Case TipoQt
            Case 1
                ' Positive values get an explicit "+" and zero gets "±"; negative values are
                ' written as MyOutFormat returns them.
                If ptIn2.z > 0 Then
                    StriQuota = DMPrefix & "+" & MyOutFormat(ptIn2.z, PrecQuotatura(DMPrec), 0) & DMSuffix
                ElseIf ptIn2.z = 0 Then
                    StriQuota = DMPrefix & "±" & MyOutFormat(ptIn2.z, PrecQuotatura(DMPrec), 0) & DMSuffix
                Else
                    StriQuota = DMPrefix & MyOutFormat(ptIn2.z, PrecQuotatura(DMPrec), 0) & DMSuffix
                End If
            Case 2
                ' Modes 2 to 4 need a plane. ModoQuota 4 is rejected, and so is an active plane
                ' index of 0, an index past the array bound or a plane with an empty Nome. Or and
                ' OrElse evaluate left to right, so Nome is read only when the index is not past
                ' the bound.
                If ModoQuota = 4 Then
                    MessageBox.Show(MsgLoader.GetMsg(1670), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                ElseIf idPianoAttivo = 0 Or idPianoAttivo > PianiProgetto.GetUpperBound(0) OrElse PianiProgetto(idPianoAttivo).Nome = "" Then
                    MessageBox.Show(MsgLoader.GetMsg(1671), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                Else
                    ' The plane height at (x, y) is c1*x + c2*y + c3, and NewZ is that height
                    ' minus z. For example, c1 = c2 = 0, c3 = 100 and z = 98.5 give NewZ = 1.5,
                    ' labelled with "+". NewZ is a Single, so the difference is held at single
                    ' precision before formatting.
                    NewZ = ptIn2.x * PianiProgetto(idPianoAttivo).c1 + ptIn2.y * PianiProgetto(idPianoAttivo).c2 + PianiProgetto(idPianoAttivo).c3 - ptIn2.z
                    If NewZ > 0 Then
                        StriQuota = DMPrefix & "+" & MyOutFormat(NewZ, PrecQuotatura(DMPrec), 0) & DMSuffix
                    ElseIf NewZ = 0 Then
                        StriQuota = DMPrefix & "±" & MyOutFormat(NewZ, PrecQuotatura(DMPrec), 0) & DMSuffix
                    Else
                        StriQuota = DMPrefix & MyOutFormat(NewZ, PrecQuotatura(DMPrec), 0) & DMSuffix
                    End If
                End If
            Case 3
                If ModoQuota = 4 Then
                    MessageBox.Show(MsgLoader.GetMsg(1670), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                ElseIf idPianoAttivo = 0 Or idPianoAttivo > PianiProgetto.GetUpperBound(0) OrElse PianiProgetto(idPianoAttivo).Nome = "" Then
                    MessageBox.Show(MsgLoader.GetMsg(1671), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                Else
                    NewZ = ptIn2.x * PianiProgetto(idPianoAttivo).c1 + ptIn2.y * PianiProgetto(idPianoAttivo).c2 + PianiProgetto(idPianoAttivo).c3 - ptIn2.z
                    If NewZ > 0 Then
                        StriQuota = DMPrefix & MyOutFormat(ptIn2.z, PrecQuotatura(DMPrec), 0) & " (+" & MyOutFormat(NewZ, PrecQuotatura(DMPrec), 0) & ")" & DMSuffix
                    ElseIf NewZ = 0 Then
                        StriQuota = DMPrefix & MyOutFormat(ptIn2.z, PrecQuotatura(DMPrec), 0) & " (±" & MyOutFormat(NewZ, PrecQuotatura(DMPrec), 0) & ")" & DMSuffix
                    Else
                        StriQuota = DMPrefix & MyOutFormat(ptIn2.z, PrecQuotatura(DMPrec), 0) & " (" & MyOutFormat(NewZ, PrecQuotatura(DMPrec), 0) & ")" & DMSuffix
                    End If
                End If

            Case 4
                If ModoQuota = 4 Then
                    MessageBox.Show(MsgLoader.GetMsg(1670), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                ElseIf idPianoAttivo = 0 Or idPianoAttivo > PianiProgetto.GetUpperBound(0) OrElse PianiProgetto(idPianoAttivo).Nome = "" Then
                    MessageBox.Show(MsgLoader.GetMsg(1671), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                Else
                    NewZ = ptIn2.x * PianiProgetto(idPianoAttivo).c1 + ptIn2.y * PianiProgetto(idPianoAttivo).c2 + PianiProgetto(idPianoAttivo).c3 - ptIn2.z
                    If NewZ > 0 Then
                        ' The plane height is recomputed inline for the first part of the label,
                        ' and the difference follows in brackets.
                        StriQuota = DMPrefix & MyOutFormat(ptIn2.x * PianiProgetto(idPianoAttivo).c1 + ptIn2.y * PianiProgetto(idPianoAttivo).c2 + PianiProgetto(idPianoAttivo).c3, PrecQuotatura(DMPrec), 0) & " (+" & MyOutFormat(NewZ, PrecQuotatura(DMPrec), 0) & ")" & DMSuffix
                    ElseIf NewZ = 0 Then
                        StriQuota = DMPrefix & MyOutFormat(ptIn2.x * PianiProgetto(idPianoAttivo).c1 + ptIn2.y * PianiProgetto(idPianoAttivo).c2 + PianiProgetto(idPianoAttivo).c3, PrecQuotatura(DMPrec), 0) & " (±" & MyOutFormat(NewZ, PrecQuotatura(DMPrec), 0) & ")" & DMSuffix
                    Else
                        StriQuota = DMPrefix & MyOutFormat(ptIn2.x * PianiProgetto(idPianoAttivo).c1 + ptIn2.y * PianiProgetto(idPianoAttivo).c2 + PianiProgetto(idPianoAttivo).c3, PrecQuotatura(DMPrec), 0) & " (" & MyOutFormat(NewZ, PrecQuotatura(DMPrec), 0) & ")" & DMSuffix
                    End If
                End If
        End Select

        'Memorizzazione per undo funzione quota terreno
        nEnt = entGrafiche.GetCount
        ' A second record with the same layout is written just before the entity is added, again
        ' holding the count before the addition.
        ReindirFileUndo()
        MemUndo.Write(CShort(1))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Write(nEnt)
        MemUndo.Close()

        ' nEnt is raised by one to match the count after the addition; UpgradeBuffer receives that
        ' value.
        nEnt += 1

        EntCAD = entGrafiche.AddNewEntityOfType(EntityTypeEnum.ZDimension)
        EntCAD.Num = 6
        EntCAD.Layer = LayerActive
        EntCAD.Colore = ImpostDis(1)
        EntCAD.Spessore = ImpostDis(3)
        EntCAD.Flag = 0

        ' The eight slots 0 to 7 are the ones CostruisciQuotaturaAltim writes. Vertex(2) is the
        ' base point, Vertex(0).x the text height (DMHText / 1000) and Vertex(0).y the symbol
        ' size.
        ReDim EntCAD.Vertex(7)
        EntCAD.Vertex(2) = ptIn2
        EntCAD.TipoLin = DMTpSimbQt
        EntCAD.Vertex(0).x = DMHText / 1000
        EntCAD.Vertex(0).y = DMSimbQt
        EntCAD.StriNomi = DMFont
        EntCAD.Stri = StriQuota

        ' The layout needs StriQuota to size the text, so it runs after the label and the settings
        ' are stored.
        CostruisciQuotaturaAltim(EntCAD, StriQuota)

        UpgradeBuffer(nEnt)

    End Sub

End Class
