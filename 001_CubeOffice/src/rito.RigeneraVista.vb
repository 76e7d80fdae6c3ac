' Partial form code that moves the dimension-style and print settings between shared fields and
' their dialogs, and manages the off-screen bitmaps that the views are drawn into. LayoutFin
' decides which of the two buffers, Pianta and 3D, each dispatcher touches: highlighting,
' regeneration and per-entity updates draw into the buffer Graphics objects, and
' UpgradeWindowsBitmap then copies the bitmaps onto their controls. InizializzaVista has to build
' a view's bitmap and Graphics before anything can draw into it or copy it to the screen.
' RefreshScreen then copies the active view's buffer into BufferBitmapTemp through a freshly
' created Graphics.
Option Strict Off
Option Explicit On

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    '''''''''''''''''''''''

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''' Stili di quotatura''''''''''''''''''''
    Private Sub StiliQuotatura()


        ' The fields are written into the dialog as text at dec_mis precision and read back with
        ' Val after the dialog closes, so a text box holding no leading number comes back as 0.
        frm_StileQt.txt_offset1.Text = MyOutFormat(DMOffSet1, dec_mis, 0)
        frm_StileQt.txt_offset2.Text = MyOutFormat(DMOffSet2, dec_mis, 0)
        frm_StileQt.txt_DimSimb.Text = MyOutFormat(DMSimb, dec_mis, 0)
        frm_StileQt.txt_DimFont.Text = MyOutFormat(DMHText, dec_mis, 0)
        frm_StileQt.ListFont.Text = DMFont
        frm_StileQt.txt_Prefix.Text = DMPrefix
        frm_StileQt.txt_Suffix.Text = DMSuffix
        ' These stored codes are used directly as list positions, so the list item order must
        ' match the codes; an index outside the list's range makes the assignment throw.
        frm_StileQt.ListPosiz.SelectedIndex = DMPosQt
        frm_StileQt.ListPrecDec.SelectedIndex = DMPrec
        frm_StileQt.ListSimboli.SelectedIndex = DMTipoSimb
        frm_StileQt.ListSopprimi.SelectedIndex = DMSopprimi
        ' Each value from 0 to 4 checks its own option; any other value leaves the options as the
        ' form already had them.
        If DMTpSimbQt = 0 Then frm_StileQt.OpSimbAlti0.Checked = True
        If DMTpSimbQt = 1 Then frm_StileQt.OpSimbAlti1.Checked = True
        If DMTpSimbQt = 2 Then frm_StileQt.OpSimbAlti2.Checked = True
        If DMTpSimbQt = 3 Then frm_StileQt.OpSimbAlti3.Checked = True
        If DMTpSimbQt = 4 Then frm_StileQt.OpSimbAlti4.Checked = True
        frm_StileQt.TxtDimSimbAltim.Text = MyOutFormat(DMSimbQt, dec_mis, 0)
        ' ShowDialog blocks until the dialog closes, so Annulla is read only afterwards; it starts
        ' cleared, so a flag left by another dialog does not discard the values.
        Annulla = False
        frm_StileQt.ShowDialog()
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If Annulla = True Then
            Annulla = False
            Exit Sub
        Else
            ' Val reads only the leading numeric part with '.' as decimal separator, so "12.5mm"
            ' gives 12.5 and "abc" gives 0.
            DMOffSet1 = Val(frm_StileQt.txt_offset1.Text)
            DMOffSet2 = Val(frm_StileQt.txt_offset2.Text)
            DMSimb = Val(frm_StileQt.txt_DimSimb.Text)
            DMHText = Val(frm_StileQt.txt_DimFont.Text)
            DMPrefix = frm_StileQt.txt_Prefix.Text
            DMSuffix = frm_StileQt.txt_Suffix.Text
            DMFont = frm_StileQt.ListFont.Text
            ' SelectedIndex is -1 when nothing is selected, and that -1 is stored as the code.
            DMPosQt = CType(frm_StileQt.ListPosiz.SelectedIndex(), Short)
            DMPrec = CType(frm_StileQt.ListPrecDec.SelectedIndex(), Short)
            DMTipoSimb = CType(frm_StileQt.ListSimboli.SelectedIndex(), Short)
            DMSopprimi = CType(frm_StileQt.ListSopprimi.SelectedIndex(), Short)
            DMSimbQt = Val(frm_StileQt.TxtDimSimbAltim.Text)
            ' If no option is checked, no branch runs and DMTpSimbQt keeps its earlier value.
            If frm_StileQt.OpSimbAlti0.Checked = True Then
                DMTpSimbQt = 0
            ElseIf frm_StileQt.OpSimbAlti1.Checked = True Then
                DMTpSimbQt = 1
            ElseIf frm_StileQt.OpSimbAlti2.Checked = True Then
                DMTpSimbQt = 2
            ElseIf frm_StileQt.OpSimbAlti3.Checked = True Then
                DMTpSimbQt = 3
            ElseIf frm_StileQt.OpSimbAlti4.Checked = True Then
                DMTpSimbQt = 4
            End If
        End If
        ' Reached only on the accept path; the cancel branch returns before Close and Dispose.
        frm_StileQt.Close()
        frm_StileQt.Dispose()
    End Sub

    Private Sub StilidiStampa()

        ' The tab is chosen by its name, so renaming TabPage2 in the designer breaks this lookup.
        frm_stampa.TabControl1.SelectTab("TabPage2")
        ' For example, a ScalaPianta of 100 shows as "1:100".
        frm_stampa.ListScale.Text = "1:" + ScalaPianta.ToString.Trim
        frm_stampa.txt_maxX.Text = MyOutFormat(MaxX, dec_coord, 0)
        frm_stampa.txt_minX.Text = MyOutFormat(MinX, dec_coord, 0)
        frm_stampa.txt_maxY.Text = MyOutFormat(MaxY, dec_coord, 0)
        frm_stampa.txt_minY.Text = MyOutFormat(MinY, dec_coord, 0)
        ' Only the dialog's fields are filled here; nothing is read back after it closes.
        frm_stampa.ShowDialog()
    End Sub

    ''''''''''''''''''''''''''''''''''''
    '''''''' GDI+ performance''''''''''
    Private Sub SetGDIPerformance(ByRef BufferGraphic As Graphics, ByVal Qualita As Short)
        ' Qualita 0 trades text, line and compositing quality for speed; 1 restores the defaults
        ' with a half-pixel offset; any other value leaves the Graphics settings unchanged.
        Select Case Qualita
            Case 0
                BufferGraphic.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SingleBitPerPixel
                BufferGraphic.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed
                BufferGraphic.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed
                BufferGraphic.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighSpeed
            Case 1
                BufferGraphic.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
                BufferGraphic.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.Default
                BufferGraphic.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.Default
                BufferGraphic.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.Half
        End Select
        ' Interpolation is set from the saved setting regardless of Qualita, so it affects scaled
        ' raster drawing; values outside 0 to 3 leave the current mode.
        Select Case My.Settings.RasterQuality
            Case 0
                BufferGraphic.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Default
            Case 1
                BufferGraphic.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor
            Case 2
                BufferGraphic.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Low
            Case 3
                BufferGraphic.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.High
        End Select
    End Sub

    Private Sub EvidenziaSelezione()

        ' LayoutFin 4 and 5 highlight in both buffers, while 2, 10 and any unlisted value
        ' highlight nothing.
        Select Case LayoutFin
            Case 1
                Call EvidenziaSelezione2D(BufferGraphicPianta)
            Case 3
                Call EvidenziaSelezione3D(BufferGraphic3D)
            Case 4, 5
                Call EvidenziaSelezione2D(BufferGraphicPianta)
                Call EvidenziaSelezione3D(BufferGraphic3D)
            Case 6, 7
                Call EvidenziaSelezione2D(BufferGraphicPianta)
            Case 8, 9
                Call EvidenziaSelezione3D(BufferGraphic3D)
            Case 11, 12
                Call EvidenziaSelezione2D(BufferGraphicPianta)
            Case 13, 14
                Call EvidenziaSelezione3D(BufferGraphic3D)
            Case 2, 10

        End Select

        Exit Sub
    End Sub

    Private Sub RigeneraGrafica(ByVal Fast As Boolean)

        ' NoRegenGr stops every redraw here, whatever the layout.
        If Not NoRegenGr Then
            ' This mapping covers fewer layouts than EvidenziaSelezione: LayoutFin 10 to 14, 2 and
            ' other values redraw nothing.
            Select Case LayoutFin
                Case 1
                    Call DisegnaGrafica(BufferGraphicPianta, Fast, False)
                Case 3
                    Call DisegnaGrafica3D(BufferGraphic3D, Fast, False)
                Case 4, 5
                    Call DisegnaGrafica(BufferGraphicPianta, Fast, False)
                    Call DisegnaGrafica3D(BufferGraphic3D, Fast, False)
                Case 6, 7
                    Call DisegnaGrafica(BufferGraphicPianta, Fast, False)
                Case 8, 9
                    Call DisegnaGrafica3D(BufferGraphic3D, Fast, False)
                Case 2

            End Select
        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' idxE is passed unchanged to the 2D and 3D updaters, using the same layout mapping as
    ''' RigeneraGrafica.
    ''' </summary>
    Private Sub UpgradeBuffer(ByVal idxE As Integer)

        Select Case LayoutFin
            Case 1
                Call UpgradeBuffer2D(idxE, BufferGraphicPianta)
            Case 3
                Call UpgradeBuffer3D(idxE, BufferGraphic3D)
            Case 4, 5
                Call UpgradeBuffer2D(idxE, BufferGraphicPianta)
                Call UpgradeBuffer3D(idxE, BufferGraphic3D)
            Case 6, 7
                Call UpgradeBuffer2D(idxE, BufferGraphicPianta)
            Case 8, 9
                Call UpgradeBuffer3D(idxE, BufferGraphic3D)
            Case 2

        End Select

        Exit Sub
    End Sub

    Private Sub UpgradeWindowsBitmap()

        Select Case LayoutFin
            Case 1
                ' The buffers stay Nothing until InizializzaVista has run for that view, so each
                ' copy is guarded.
                If Not BufferBitmapPianta Is Nothing Then
                    Call CopiaBufferSuSchermo(PicCADPianta, BufferBitmapPianta)
                End If
            Case 3
                If Not BufferBitmap3D Is Nothing Then
                    Call CopiaBufferSuSchermo(PicCAD3D, BufferBitmap3D)
                End If
            Case 4, 5
                If Not BufferBitmapPianta Is Nothing Then
                    Call CopiaBufferSuSchermo(PicCADPianta, BufferBitmapPianta)
                End If
                If Not BufferBitmap3D Is Nothing Then
                    Call CopiaBufferSuSchermo(PicCAD3D, BufferBitmap3D)
                End If
            Case 6, 7
                If Not BufferBitmapPianta Is Nothing Then
                    Call CopiaBufferSuSchermo(PicCADPianta, BufferBitmapPianta)
                End If
            Case 8, 9
                If Not BufferBitmap3D Is Nothing Then
                    Call CopiaBufferSuSchermo(PicCAD3D, BufferBitmap3D)
                End If
            Case 11, 12
                If Not BufferBitmapPianta Is Nothing Then
                    Call CopiaBufferSuSchermo(PicCADPianta, BufferBitmapPianta)
                End If
            Case 13, 14
                If Not BufferBitmap3D Is Nothing Then
                    Call CopiaBufferSuSchermo(PicCAD3D, BufferBitmap3D)
                End If
            Case 2, 10

        End Select

    End Sub

    Private Sub CopiaBufferSuSchermo(ByVal Pic As Control, ByVal Buffer As Image)
        ' Using disposes the temporary screen Graphics right after the copy; the buffer image
        ' itself stays owned by the caller.
        Using g As Graphics = Pic.CreateGraphics
            ' The buffer is drawn unscaled at the top-left corner, so it covers exactly the area
            ' it was sized to in InizializzaVista.
            Call g.DrawImage(Buffer, 0, 0)
        End Using
    End Sub

    Private Sub InizializzaVista(ByVal GdiQual As Short)
        Try

            ' Only the active view's buffers are rebuilt; the other view keeps its current bitmap.
            Select Case ThpFinCAD
                Case CAD_PIANTA
                    Dim gSchermo As Graphics = PicCADPianta.CreateGraphics
                    ' The old bitmap and Graphics are held so they can be disposed only after the
                    ' fields point at their replacements.
                    Dim vecchiaBitmap As IDisposable = BufferBitmapPianta
                    Dim vecchioGraphic As IDisposable = BufferGraphicPianta
                    ' Building the bitmap from the control's Graphics gives it the screen
                    ' resolution, so DrawImage at 0,0 later draws it pixel for pixel; a control
                    ' with zero width or height makes this constructor throw, which the Catch
                    ' reports.
                    BufferBitmapPianta = New Bitmap(PicCADPianta.Size.Width, PicCADPianta.Size.Height, gSchermo)
                    BufferGraphicPianta = Graphics.FromImage(BufferBitmapPianta)
                    Call SetGDIPerformance(BufferGraphicPianta, GdiQual)

                    ' The new buffer starts filled with the control's background colour, so
                    ' regions no drawing reaches match the control.
                    Call BufferGraphicPianta.Clear(PicCADPianta.BackColor)
                    ' BufferBitmapTemp is sized to the active view, which RefreshScreen relies on
                    ' when it copies that view into it.
                    BufferBitmapTemp = New Bitmap(PicCADPianta.Size.Width, PicCADPianta.Size.Height, gSchermo)
                    gSchermo.Dispose()
                    ' The Graphics is disposed before the bitmap it was drawing on.
                    If Not vecchioGraphic Is Nothing Then vecchioGraphic.Dispose()
                    If Not vecchiaBitmap Is Nothing Then vecchiaBitmap.Dispose()
                    If Not BufferBitmapPianta Is Nothing Then
                        Call BufferGraphicPianta.DrawImage(BufferBitmapPianta, 0, 0)
                    End If

                    ' The cursor is built from the resource's bytes read through a memory stream.
                    PicCADPianta.Cursor = New Cursor(New System.IO.MemoryStream(My.Resources.sel_norm))
                Case CAD_3D
                    Dim gSchermo As Graphics = PicCAD3D.CreateGraphics
                    Dim vecchiaBitmap As IDisposable = BufferBitmap3D
                    Dim vecchioGraphic As IDisposable = BufferGraphic3D
                    BufferBitmap3D = New Bitmap(PicCAD3D.Size.Width, PicCAD3D.Size.Height, gSchermo)
                    BufferGraphic3D = Graphics.FromImage(BufferBitmap3D)
                    Call SetGDIPerformance(BufferGraphic3D, GdiQual)

                    Call BufferGraphic3D.Clear(PicCAD3D.BackColor)
                    BufferBitmapTemp = New Bitmap(PicCAD3D.Size.Width, PicCAD3D.Size.Height, gSchermo)
                    gSchermo.Dispose()
                    If Not vecchioGraphic Is Nothing Then vecchioGraphic.Dispose()
                    If Not vecchiaBitmap Is Nothing Then vecchiaBitmap.Dispose()
                    If Not BufferBitmap3D Is Nothing Then
                        Call BufferGraphic3D.DrawImage(BufferBitmap3D, 0, 0)
                    End If
                    PicCADPianta.Cursor = Cursors.Default
            End Select

        Catch ex As Exception
            ' Any failure while rebuilding shows a warning with the loaded message text followed
            ' by the exception message, and the method returns normally.
            Call MessageBox.Show(MsgLoader.GetMsg(470) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub


    ''' <summary>
    ''' Returns True once the active view's buffer has been copied into BufferBitmapTemp, and False
    ''' for an unhandled ThpFinCAD value or when any step throws.
    ''' </summary>
    Public Function RefreshScreen() As Boolean
        If ThpFinCAD = CAD_PIANTA Then
            Try
                Dim vecchioTemp As IDisposable = BufferGraphicTemp
                ' The new Graphics is created before the old one is disposed, so if FromImage
                ' throws, for example because BufferBitmapTemp is Nothing, BufferGraphicTemp still
                ' holds the previous object and False is returned.
                BufferGraphicTemp = Graphics.FromImage(BufferBitmapTemp)
                If Not vecchioTemp Is Nothing Then vecchioTemp.Dispose()
                ' Default quality is used whatever GdiQual the view was set up with.
                Call SetGDIPerformance(BufferGraphicTemp, 1)
                Call BufferGraphicTemp.DrawImage(BufferBitmapPianta, 0, 0)
                Return True
            Catch ex As Exception
                Return False
            End Try

        ElseIf ThpFinCAD = 2 Then
            Try
                Dim vecchioTemp As IDisposable = BufferGraphicTemp
                BufferGraphicTemp = Graphics.FromImage(BufferBitmapTemp)
                If Not vecchioTemp Is Nothing Then vecchioTemp.Dispose()
                Call SetGDIPerformance(BufferGraphicTemp, 1)
                ' Mode 2 copies BufferBitmapSez, which is not created in InizializzaVista, so this
                ' branch depends on it being built elsewhere.
                Call BufferGraphicTemp.DrawImage(BufferBitmapSez, 0, 0)
                Return True
            Catch ex As Exception
                Return False
            End Try


        ElseIf ThpFinCAD = CAD_3D Then
            Try
                Dim vecchioTemp As IDisposable = BufferGraphicTemp
                BufferGraphicTemp = Graphics.FromImage(BufferBitmapTemp)
                If Not vecchioTemp Is Nothing Then vecchioTemp.Dispose()
                Call SetGDIPerformance(BufferGraphicTemp, 1)
                Call BufferGraphicTemp.DrawImage(BufferBitmap3D, 0, 0)
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else : Return False
        End If


    End Function

End Class
