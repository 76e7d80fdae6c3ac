' Stand-in for the Windows Forms ribbon control library: the RibbonForm and the Ribbon control, drawn with plain Windows Forms.
' A strip at the top holds the orb (its menu) and the quick access buttons; below, one page per visible tab shows the
' tab's visible panels, each with its buttons (ToolStrip items made from the model) and its text underneath.
Namespace System.Windows.Forms

    Public Class RibbonForm
        Inherits Form
    End Class

    Public Class Ribbon
        Inherits Control

        Public Event OrbClicked As EventHandler

        Private ReadOnly barra As New ToolStrip()
        Private ReadOnly schede As New TabControl()
        Private WithEvents orb As New ToolStripButton()
        Private aggiornamentoInAttesa As Boolean
        Private Shared ReadOnly FontTitolo As New Font(SystemFonts.MenuFont, FontStyle.Bold)
        ''' <summary>The drop-down of a ribbon button now open: under Mono a click elsewhere does not always close it.</summary>
        Private Shared tendinaAperta As ToolStripDropDownItem
        Private _orbText As String = ""
        Private _orbImage As Image

        Public ReadOnly Property Tabs As New RibbonItemCollection(Of RibbonTab)(Me)
        Public ReadOnly Property OrbDropDown As New RibbonOrbDropDown()
        Public ReadOnly Property QuickAcessToolbar As New RibbonQuickAccessToolbar(Me)
        Public Property OrbStyle As RibbonOrbStyle
        Public Property ThemeColor As RibbonTheme
        Public Property TabsMargin As Padding
        Public Property Minimized As Boolean

        Public Sub New()
            Dock = DockStyle.Top
            Height = 150
            barra.GripStyle = ToolStripGripStyle.Hidden
            barra.Dock = DockStyle.Top
            barra.Renderer = New RendererPiatto()
            orb.AutoToolTip = False
            orb.Font = New Font(barra.Font, FontStyle.Bold)
            schede.Dock = DockStyle.Fill
            schede.ShowToolTips = True
            Controls.Add(schede)
            Controls.Add(barra)
            AddHandler schede.SelectedIndexChanged, Sub() CostruisciPagina(schede.SelectedTab)
        End Sub

        Public Property OrbText As String
            Get
                Return _orbText
            End Get
            Set(value As String)
                _orbText = value : Aggiorna()
            End Set
        End Property

        Public Property OrbImage As Image
            Get
                Return _orbImage
            End Get
            Set(value As Image)
                _orbImage = value : Aggiorna()
            End Set
        End Property

        Public Property RibbonTabFont As Font
            Get
                Return schede.Font
            End Get
            Set(value As Font)
                schede.Font = value
            End Set
        End Property

        ''' <summary>Passes a change up from an element (or a list) to the Ribbon that shows it.</summary>
        Friend Shared Sub Segnala(proprietario As Object)
            If TypeOf proprietario Is RibbonItem Then
                DirectCast(proprietario, RibbonItem).Notifica()
            ElseIf TypeOf proprietario Is Ribbon Then
                DirectCast(proprietario, Ribbon).Aggiorna()
            End If
        End Sub

        ''' <summary>Many changes in a row (e.g. enabling a whole set of buttons) give one rebuild, once the messages run.</summary>
        Friend Sub Aggiorna()
            If aggiornamentoInAttesa OrElse Not IsHandleCreated Then Return
            aggiornamentoInAttesa = True
            BeginInvoke(New MethodInvoker(AddressOf Ricostruisci))
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            Aggiorna()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            Aggiorna()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then OrbDropDown.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Private Sub Ricostruisci()
            aggiornamentoInAttesa = False
            If IsDisposed Then Return
            ' strip: orb and quick access buttons
            barra.SuspendLayout()
            For Each v In barra.Items.Cast(Of ToolStripItem)().Where(Function(x) x IsNot orb).ToList()
                v.Dispose()
            Next
            barra.Items.Clear()
            orb.Text = If(String.IsNullOrEmpty(_orbText), "FILE", _orbText)
            orb.Image = _orbImage
            barra.Items.Add(orb)
            For Each it In QuickAcessToolbar.Items
                If it.Visible Then barra.Items.Add(CreaVoce(it, RibbonElementSizeMode.Compact, True))
            Next
            barra.ResumeLayout()
            ' pages: one per visible tab, remade when the set of visible tabs changes
            Dim visibili = Tabs.Where(Function(t) t.Visible).ToList()
            Dim attuali = schede.TabPages.Cast(Of TabPage)().Select(Function(p) p.Tag).ToList()
            If Not visibili.Cast(Of Object)().SequenceEqual(attuali) Then
                Dim scelta = If(schede.SelectedTab IsNot Nothing, schede.SelectedTab.Tag, Nothing)
                For Each p In schede.TabPages.Cast(Of TabPage)().ToList()
                    p.Dispose()
                Next
                schede.TabPages.Clear()
                For Each t In visibili
                    schede.TabPages.Add(New TabPage() With {.Tag = t})
                Next
                If scelta IsNot Nothing AndAlso visibili.Contains(scelta) Then schede.SelectedIndex = visibili.IndexOf(scelta)
            End If
            ' contents: the shown page is made again now, the others when they are chosen
            For Each p As TabPage In schede.TabPages
                Dim t = DirectCast(p.Tag, RibbonTab)
                p.Text = t.Text
                p.ToolTipText = t.TestoSuggerimento
                For Each c In p.Controls.Cast(Of Control)().ToList()
                    c.Dispose()
                Next
            Next
            CostruisciPagina(schede.SelectedTab)
        End Sub

        ''' <summary>Buttons are made as large as their MaxSizeMode lets; while the page is too narrow, the widest panel
        ''' is made again with smaller buttons (not below their MinSizeMode).</summary>
        Private Sub CostruisciPagina(pagina As TabPage)
            If pagina Is Nothing OrElse pagina.Controls.Count > 0 Then Return
            Dim pannelli = DirectCast(pagina.Tag, RibbonTab).Panels.Where(Function(p) p.Visible).ToList()
            Dim livelli = pannelli.Select(Function(p) RibbonElementSizeMode.Large).ToList()
            Dim riquadri = pannelli.Select(Function(p) CreaPannello(p, RibbonElementSizeMode.Large)).ToList()
            Do While riquadri.Sum(Function(c) c.PreferredSize.Width + c.Margin.Horizontal) > schede.DisplayRectangle.Width
                Dim i = -1
                For k = 0 To riquadri.Count - 1
                    If livelli(k) > RibbonElementSizeMode.Compact AndAlso (i < 0 OrElse riquadri(k).PreferredSize.Width > riquadri(i).PreferredSize.Width) Then i = k
                Next
                If i < 0 Then Exit Do
                livelli(i) = CType(livelli(i) - 1, RibbonElementSizeMode)
                riquadri(i).Dispose()
                riquadri(i) = CreaPannello(pannelli(i), livelli(i))
            Loop
            Dim flusso As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .WrapContents = False, .AutoScroll = True, .Font = Font}
            flusso.Controls.AddRange(riquadri.ToArray())
            pagina.Controls.Add(flusso)
        End Sub

        ''' <summary>A panel: its buttons in columns (a large button alone, medium and compact ones three to a column), its text below.</summary>
        Private Function CreaPannello(p As RibbonPanel, livello As RibbonElementSizeMode) As Control
            Dim riquadro As New FlowLayoutPanel() With {.FlowDirection = FlowDirection.TopDown, .WrapContents = False,
                .AutoSize = True, .Margin = New Padding(0, 0, 2, 0), .Padding = New Padding(0, 0, 3, 0), .Enabled = p.Enabled}
            AddHandler riquadro.Paint, Sub(s, e) e.Graphics.DrawLine(SystemPens.ControlDark, riquadro.Width - 1, 2, riquadro.Width - 1, riquadro.Height - 2)
            Dim colonne As New FlowLayoutPanel() With {.WrapContents = False, .AutoSize = True, .Margin = Padding.Empty}
            Dim colonna As ToolStrip = Nothing
            For Each it In p.Items
                If Not it.Visible Then Continue For
                Dim b = TryCast(it, RibbonButton)
                Dim modo = If(b Is Nothing, RibbonElementSizeMode.Compact, CType(Math.Max(Math.Min(b.MaxSizeMode, livello), b.MinSizeMode), RibbonElementSizeMode))
                If colonna Is Nothing OrElse modo = RibbonElementSizeMode.Large OrElse colonna.Items.Count = 3 OrElse
                   DirectCast(colonna.Tag, RibbonElementSizeMode) = RibbonElementSizeMode.Large Then
                    colonna = New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.None, .AutoSize = True,
                        .LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow, .CanOverflow = False, .Renderer = New RendererPiatto(),
                        .Font = Font, .Tag = modo, .Margin = Padding.Empty, .Padding = Padding.Empty}
                    colonne.Controls.Add(colonna)
                End If
                Dim voce = CreaVoce(it, modo, p.Enabled)
                colonna.Items.Add(voce)
            Next
            ' the small buttons of a column, all as wide as the widest and left aligned
            For Each ts In colonne.Controls.OfType(Of ToolStrip)().Where(Function(c) DirectCast(c.Tag, RibbonElementSizeMode) <> RibbonElementSizeMode.Large)
                Dim larga = ts.Items.Cast(Of ToolStripItem)().Max(Function(v) v.GetPreferredSize(Size.Empty).Width)
                For Each v As ToolStripItem In ts.Items
                    Dim alta = v.GetPreferredSize(Size.Empty).Height
                    v.AutoSize = False
                    v.Margin = Padding.Empty
                    v.Size = New Size(larga, alta)
                    v.ImageAlign = ContentAlignment.MiddleLeft
                    v.TextAlign = ContentAlignment.MiddleLeft
                Next
            Next
            ' the text at the bottom of the page, the panel at least as wide as it
            Dim altezzaTesto = Font.Height + 2
            colonne.MinimumSize = New Size(TextRenderer.MeasureText(p.Text, Font).Width, schede.DisplayRectangle.Height - altezzaTesto - 8)
            riquadro.Controls.Add(colonne)
            riquadro.Controls.Add(New Label() With {.Text = p.Text, .AutoSize = False, .Height = altezzaTesto, .Width = 1, .Anchor = AnchorStyles.Left Or AnchorStyles.Right,
                .TextAlign = ContentAlignment.MiddleCenter, .ForeColor = SystemColors.GrayText, .Margin = Padding.Empty})
            Return riquadro
        End Function

        ''' <summary>A button of a panel or of the quick access strip: a plain, drop-down or split button as the model says.</summary>
        Private Shared Function CreaVoce(it As RibbonItem, modo As RibbonElementSizeMode, abilitato As Boolean) As ToolStripItem
            Dim b = TryCast(it, RibbonButton)
            If b Is Nothing Then Return New ToolStripSeparator()
            Dim voce As ToolStripItem
            If b.DropDownItems.Any(Function(x) x.Visible) Then
                Dim tendina As ToolStripDropDownItem
                If b.Style = RibbonButtonStyle.SplitDropDown Then
                    tendina = New ToolStripSplitButton()
                    AddHandler DirectCast(tendina, ToolStripSplitButton).ButtonClick, Sub() Premi(b)
                Else
                    tendina = New ToolStripDropDownButton()
                    AddHandler tendina.Click, Sub() b.EseguiClick()
                End If
                AddHandler tendina.DropDownOpening, Sub()
                                                        If tendinaAperta IsNot tendina Then ChiudiTendina()
                                                        tendinaAperta = tendina
                                                    End Sub
                AggiungiSottovoci(tendina, b)
                voce = tendina
            Else
                voce = New ToolStripButton()
                AddHandler voce.Click, Sub() Premi(b)
            End If
            voce.Text = If(modo = RibbonElementSizeMode.Large, ADueRighe(b.Text), b.Text)
            voce.ImageScaling = ToolStripItemImageScaling.None
            Select Case modo
                Case RibbonElementSizeMode.Large
                    voce.Image = If(b.Image, b.SmallImage)
                    voce.TextImageRelation = TextImageRelation.ImageAboveText
                Case RibbonElementSizeMode.Medium
                    voce.Image = If(b.SmallImage, b.Image)
                Case Else
                    voce.Image = If(b.SmallImage, b.Image)
                    If voce.Image IsNot Nothing Then voce.DisplayStyle = ToolStripItemDisplayStyle.Image
            End Select
            Completa(voce, b, abilitato)
            Return voce
        End Function

        ''' <summary>An entry of a menu (orb menu or a button's drop-down), with its own drop-down entries.</summary>
        Friend Shared Function CreaVoceMenu(it As RibbonItem) As ToolStripItem
            Dim b = TryCast(it, RibbonButton)
            If b Is Nothing Then
                ' a separator with text is a heading of the menu
                If String.IsNullOrEmpty(it.Text) Then Return New ToolStripSeparator()
                Return New ToolStripLabel(it.Text) With {.Font = FontTitolo, .ForeColor = SystemColors.GrayText}
            End If
            Dim voce As New ToolStripMenuItem(b.Text, If(b.SmallImage, b.Image))
            AddHandler voce.Click, Sub() b.EseguiClick()
            AggiungiSottovoci(voce, b)
            Completa(voce, b, True)
            Return voce
        End Function

        Private Shared Sub AggiungiSottovoci(tendina As ToolStripDropDownItem, b As RibbonButton)
            For Each s In b.DropDownItems
                If s.Visible Then tendina.DropDownItems.Add(CreaVoceMenu(s))
            Next
            b.UltimaVoce = tendina
        End Sub

        Private Shared Sub Completa(voce As ToolStripItem, b As RibbonButton, abilitato As Boolean)
            voce.Enabled = b.Enabled AndAlso abilitato
            voce.AutoToolTip = False
            voce.ToolTipText = b.TestoSuggerimento
            voce.Tag = b
            AddHandler voce.MouseHover, Sub()
                                            b.EseguiToolTipPopUp()
                                            voce.ToolTipText = b.TestoSuggerimento
                                        End Sub
        End Sub

        ''' <summary>Long texts of large buttons go on two lines, split at the space nearest the middle.</summary>
        Private Shared Function ADueRighe(testo As String) As String
            If testo Is Nothing OrElse testo.Length < 10 Then Return testo
            Dim meta = testo.Length \ 2, spazio = -1
            For i = 0 To testo.Length - 1
                If testo(i) = " "c AndAlso (spazio < 0 OrElse Math.Abs(i - meta) < Math.Abs(spazio - meta)) Then spazio = i
            Next
            Return If(spazio < 0, testo, testo.Substring(0, spazio) & vbLf & testo.Substring(spazio + 1))
        End Function

        Private Shared Sub Premi(b As RibbonButton)
            ChiudiTendina()
            b.EseguiClick()
        End Sub

        Private Shared Sub ChiudiTendina()
            If tendinaAperta IsNot Nothing AndAlso tendinaAperta.DropDown.Visible Then tendinaAperta.HideDropDown()
            tendinaAperta = Nothing
        End Sub

        Private Sub orb_Click(sender As Object, e As EventArgs) Handles orb.Click
            ChiudiTendina()
            If OrbDropDown.Visible Then
                OrbDropDown.Close()
                Return
            End If
            ' OrbClicked first, so that its handler can fill the menu (e.g. the recent jobs) before it is made
            RaiseEvent OrbClicked(Me, EventArgs.Empty)
            OrbDropDown.Costruisci()
            OrbDropDown.Show(barra, New Point(orb.Bounds.Left, orb.Bounds.Bottom))
        End Sub

        ''' <summary>ToolStrips without their border line, so the columns of a panel look as one.</summary>
        Private Class RendererPiatto
            Inherits ToolStripSystemRenderer

            Protected Overrides Sub OnRenderToolStripBorder(e As ToolStripRenderEventArgs)
            End Sub
        End Class
    End Class

End Namespace
