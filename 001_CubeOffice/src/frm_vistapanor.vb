' Draws a panoramic view of the active document into an off-screen bitmap the size of a picture
' box, next to a left-docked toolstrip. DisegnaVistaPanoramica reads the picture box size and
' calls TrovaMaxMinVP when asked, or when the document type or active section has changed. It then
' derives a fit scale from MinXVP..MaxYVP, rebuilds the buffers through InizializzaVista, and has
' the plan or oblique routine draw into BufferGraphicVP. From3Dto2DX and From3Dto2DY hold the
' perspective projection, and SetGDIPerformance sets rendering quality on a buffer.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math
Imports CubeDoc
Imports ArchPunti

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_vistapanor
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Dispose runs even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_vistapanor))
        Me.PicView = New System.Windows.Forms.PictureBox()
        Me.ToolStripVista = New System.Windows.Forms.ToolStrip()
        Me.BtnClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnVistaLimiti = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnPan = New System.Windows.Forms.ToolStripButton()
        Me.BtnZoom = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        CType(Me.PicView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripVista.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicView
        '
        Me.PicView.BackColor = System.Drawing.Color.Black
        Me.PicView.Location = New System.Drawing.Point(27, 0)
        Me.PicView.Name = "PicView"
        Me.PicView.Size = New System.Drawing.Size(360, 200)
        Me.PicView.TabIndex = 0
        Me.PicView.TabStop = False
        '
        'ToolStripVista
        '
        Me.ToolStripVista.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStripVista.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripVista.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnClose, Me.ToolStripSeparator1, Me.BtnVistaLimiti, Me.ToolStripSeparator2, Me.BtnPan, Me.BtnZoom, Me.ToolStripButton1})
        Me.ToolStripVista.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripVista.Name = "ToolStripVista"
        Me.ToolStripVista.Size = New System.Drawing.Size(24, 227)
        Me.ToolStripVista.TabIndex = 1
        Me.ToolStripVista.Text = "ToolStripVista"
        '
        'BtnClose
        '
        Me.BtnClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnClose.Image = CType(resources.GetObject("BtnClose.Image"), System.Drawing.Image)
        Me.BtnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(21, 20)
        Me.BtnClose.Text = "ToolStripButton1"
        Me.BtnClose.ToolTipText = "Chiude la vista panoramica"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(21, 6)
        '
        'BtnVistaLimiti
        '
        Me.BtnVistaLimiti.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnVistaLimiti.Image = CType(resources.GetObject("BtnVistaLimiti.Image"), System.Drawing.Image)
        Me.BtnVistaLimiti.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnVistaLimiti.Name = "BtnVistaLimiti"
        Me.BtnVistaLimiti.Size = New System.Drawing.Size(21, 20)
        Me.BtnVistaLimiti.Text = "ToolStripButton2"
        Me.BtnVistaLimiti.ToolTipText = "Ricalcola le estensioni massime della vista panoramica"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(21, 6)
        '
        'BtnPan
        '
        Me.BtnPan.Checked = True
        Me.BtnPan.CheckOnClick = True
        Me.BtnPan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BtnPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnPan.Image = CType(resources.GetObject("BtnPan.Image"), System.Drawing.Image)
        Me.BtnPan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnPan.Name = "BtnPan"
        Me.BtnPan.Size = New System.Drawing.Size(21, 20)
        Me.BtnPan.Text = "BtnPan"
        Me.BtnPan.ToolTipText = "Attiva la modalità PAN"
        '
        'BtnZoom
        '
        Me.BtnZoom.CheckOnClick = True
        Me.BtnZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnZoom.Image = CType(resources.GetObject("BtnZoom.Image"), System.Drawing.Image)
        Me.BtnZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnZoom.Name = "BtnZoom"
        Me.BtnZoom.Size = New System.Drawing.Size(21, 20)
        Me.BtnZoom.Text = "ToolStripButton4"
        Me.BtnZoom.ToolTipText = "Attiva la modalità ZOOM"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(21, 20)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        '
        'frm_vistapanor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(418, 227)
        Me.Controls.Add(Me.ToolStripVista)
        Me.Controls.Add(Me.PicView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frm_vistapanor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Vista panoramica"
        CType(Me.PicView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripVista.ResumeLayout(False)
        Me.ToolStripVista.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PicView As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStripVista As ToolStrip
    Friend WithEvents BtnClose As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents BtnVistaLimiti As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents BtnPan As ToolStripButton
    Friend WithEvents BtnZoom As ToolStripButton
    Friend WithEvents ToolStripButton1 As ToolStripButton

    Public DistProgSez() As Double
    Public QtSez() As Single
    ''' <summary>
    ''' A nonzero value that differs from idSezAttivaAtt makes DisegnaVistaPanoramica call
    ''' TrovaMaxMinVP; 0 never triggers that call by itself.
    ''' </summary>
    Public idSezAttiva As Integer

    Public DistPtoVis As Double ' è la distanza del punto di vista dal piano di osservazione 3D
    Public AngVert As Short             ' angolo verticale di rotazione in gradi
    Public AngOriz As Short
    Public OrigineVista3DX As Double     ' è il centro del piano in assonometria
    Public OrigineVista3DY As Double
    Public OrigineVista3DZ As Double
    Public Elevazione As Single

    Private ElemVista As Integer
    Public dxVP As Double
    Public dyVP As Double

    Public MinXZoom As Double
    Public MinYZoom As Double
    Public MaxXZoom As Double
    Public MaxYZoom As Double
    '##################################
    '### VARIABILI PER L'ALTA RISOLUIZONE DELL'Immagine
    Public MinRiqX As Double
    Public MinRiqY As Double
    Public MaxRiqX As Double
    Public MaxRiqY As Double


    ' Variabili ausiliari buffer grafico (visualizza l'aggiornamento grafico)
    Private BufferBitmapVP As Bitmap
    Private BufferGraphicVP As Graphics
    'Variabili buffer grafico per il pan
    Private BufferBitmapVPTemp As Bitmap
    Private BufferGraphicVPTemp As Graphics
    ''' <summary>
    ''' Scale factor in pixels per drawing unit, recomputed on every DisegnaVistaPanoramica call.
    ''' </summary>
    Private FattScreenVP As Double
    '### ==========================================================
    Private FinYVP As Integer ' risoluzione verticale (in pixel) nella vista panoramica
    Private FinXVP As Integer ' risoluzione orizzontale (in pixel) nella vista panoramica


    '### ==========================================================

    Private MinXVP As Double
    Private MinYVP As Double
    Private MaxXVP As Double
    Private MaxYVP As Double


    'Variabili ausiliarie per i pan
    Private MinXPan As Double 'Vale le min ed i max Visti 3-D
    Private MinYPan As Double
    Private MaxXPan As Double
    Private MaxYPan As Double

    Private modo As Short

    ''' <summary>
    ''' Document type and active section of the last drawing, compared on the next call to decide
    ''' whether TrovaMaxMinVP must run again.
    ''' </summary>
    Private ThpFinCadAtt As Short
    ''' <summary>
    ''' Short, so assigning an Integer idSezAttiva outside -32768..32767 raises an
    ''' OverflowException.
    ''' </summary>
    Private idSezAttivaAtt As Short

    Private PosPrec As PointF
    Private md As Boolean

#Region "VISTA PANORAMICA AGGIORNAMENTO GRAFICO"
    Public Sub DisegnaVistaPanoramica(ByVal Limiti As Boolean)
        Dim LDocCor As CubeEntDisPianta = getActiveDocument.GetEntDisPianta

        FinXVP = PicView.Width
        FinYVP = PicView.Height

        ' A zero-sized picture box, for example when the form is minimised, would make the Bitmap
        ' constructor fail, so drawing stops here.
        If (FinXVP <= 0) Or (FinYVP <= 0) Then
            Exit Sub
        End If

        If Limiti Or (ThpFinCAD <> ThpFinCadAtt) Or ((idSezAttiva <> 0) And idSezAttiva <> idSezAttivaAtt) Then
            TrovaMaxMinVP(ThpFinCAD)
        End If

        ' The smaller of the two axis ratios is kept so both axes fit with a 3-pixel border on
        ' each side. Example: a 360x200 box with extents 100 wide and 50 high gives 354/100 = 3.54
        ' against 194/50 = 3.88, so FattScreenVP = 3.54.
        If (FinXVP - 6) / (MaxXVP - MinXVP) >= (FinYVP - 6) / (MaxYVP - MinYVP) Then
            FattScreenVP = (FinYVP - 6) / (MaxYVP - MinYVP)
        Else
            FattScreenVP = (FinXVP - 6) / (MaxXVP - MinXVP)
        End If

        ' Buffers are recreated on every redraw at fast quality (0), so a resized picture box gets
        ' bitmaps of its new size.
        InizializzaVista(0)
        ' Any other document type leaves the buffer cleared to the background colour.
        Select Case ThpFinCAD
            Case var_global.tipoDoc.Pianta : Call DisegnaGraficaPianta(LDocCor, BufferGraphicVP, False)
            Case var_global.tipoDoc.Oblique : Call DisegnaGrafica3D(LDocCor, BufferGraphicVP, False)
        End Select

        ' Stored only after drawing, so the next call skips the extents search unless something
        ' changed.
        ThpFinCadAtt = ThpFinCAD
        idSezAttivaAtt = idSezAttiva
    End Sub
#End Region

#Region "PROGETTAZIONE ASSONOMETRICA ED ESTENSIONI MASSIME VISTA PANORAMICA"
    ''' <summary>
    ''' Example: with s1=0, c1=1, s2=0, c2=1 and dpv=10, the point (1,0,0) gives 10*1/(0-0-0+20) =
    ''' 0.5. The origin always maps to 0.
    ''' </summary>
    Private Function From3Dto2DX(ByVal dpv As Double, ByVal s1 As Single, ByVal s2 As Single, ByVal c1 As Single, ByVal c2 As Single, ByVal cpX As Double, ByVal cpY As Double, ByVal cpZ As Double) As Double
        ' Trasforma le coordinate 3D in 2D col metodo del punto di vista per piano di osservazione correlabile al piano
        ' Questa routine associa le X-2D alle coordinate 3D
        ' This shares its denominator with From3Dto2DY, so the two formulas must change together.
        From3Dto2DX = dpv * (cpY * s1 + cpX * c1) / (cpY * c1 * s2 - cpX * s1 * s2 - cpZ * c2 + 2 * dpv)
    End Function

    ''' <summary>
    ''' Same denominator as From3Dto2DX. Example: with s1=0, c1=1, s2=0, c2=1 and dpv=10, the point
    ''' (0,1,0) gives 10*1/20 = 0.5.
    ''' </summary>
    Private Function From3Dto2DY(ByVal dpv As Double, ByVal s1 As Single, ByVal s2 As Single, ByVal c1 As Single, ByVal c2 As Single, ByVal cpX As Double, ByVal cpY As Double, ByVal cpZ As Double) As Double
        ' Trasforma le coordinate 3D in 2D col metodo del punto di vista per piano di osservazione correlabile al piano
        ' Questa routine associa le Y-2D alle coordinate 3D
        From3Dto2DY = (dpv * (cpY * c1 * c2 - cpX * s1 * c2 + cpZ * s2)) / (cpY * c1 * s2 - cpX * s1 * s2 - cpZ * c2 + 2 * dpv)
    End Function

#End Region

#Region "AGGIORNAMENTO GRAFICO"


    ''' <summary>
    ''' A Qualita other than 0 or 1 leaves the text, smoothing, compositing and pixel-offset modes
    ''' as they were.
    ''' </summary>
    Private Sub SetGDIPerformance(ByRef BufferGraphic As Graphics, ByVal Qualita As Short)


        Select Case Qualita
            Case 0 'Veloce
                BufferGraphic.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixel
                BufferGraphic.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

                BufferGraphic.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                BufferGraphic.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

            Case 1
                BufferGraphic.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
                BufferGraphic.SmoothingMode = Drawing2D.SmoothingMode.Default

                BufferGraphic.CompositingQuality = Drawing2D.CompositingQuality.Default
                BufferGraphic.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
        End Select

        ' RasterQuality 0..3 chooses the interpolation mode; any other value leaves it unchanged.
        Select Case My.Settings.RasterQuality 'Videoimmagine
            Case 1
                BufferGraphic.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            Case 2
                BufferGraphic.InterpolationMode = Drawing2D.InterpolationMode.Low
            Case 3
                BufferGraphic.InterpolationMode = Drawing2D.InterpolationMode.High
            Case 0
                BufferGraphic.InterpolationMode = Drawing2D.InterpolationMode.Default
        End Select
    End Sub


    ''' <summary>
    ''' Old graphics are disposed before their bitmaps, and all four fields are set to Nothing
    ''' before any new object is created. On an exception, the fields assigned before the failure
    ''' keep their new objects and the rest stay Nothing.
    ''' </summary>
    Private Sub InizializzaVista(ByVal GdiQual As Short)
        Try
            If BufferGraphicVP IsNot Nothing Then BufferGraphicVP.Dispose()
            If BufferBitmapVP IsNot Nothing Then BufferBitmapVP.Dispose()
            If BufferGraphicVPTemp IsNot Nothing Then BufferGraphicVPTemp.Dispose()
            If BufferBitmapVPTemp IsNot Nothing Then BufferBitmapVPTemp.Dispose()
            BufferGraphicVP = Nothing
            BufferBitmapVP = Nothing
            BufferGraphicVPTemp = Nothing
            BufferBitmapVPTemp = Nothing

            ' Both bitmaps take their resolution from the screen Graphics, which Using disposes
            ' once the two buffers exist.
            Using gScreen As Graphics = PicView.CreateGraphics()
                BufferBitmapVP = New Bitmap(PicView.Size.Width, PicView.Size.Height, gScreen)
                BufferGraphicVP = Graphics.FromImage(BufferBitmapVP)

                SetGDIPerformance(BufferGraphicVP, GdiQual)

                BufferGraphicVP.Clear(PicView.BackColor)

                BufferBitmapVPTemp = New Bitmap(PicView.Size.Width, PicView.Size.Height, gScreen)
                BufferGraphicVPTemp = Graphics.FromImage(BufferBitmapVPTemp)
                ' The pan buffer starts as a copy of the freshly cleared main buffer, so both hold
                ' the same image before anything is drawn.
                If Not (BufferBitmapVP Is Nothing) Then BufferGraphicVPTemp.DrawImage(BufferBitmapVP, 0, 0)
            End Using

        Catch ex As Exception
            ' The message box joins two messages loaded by number with the exception text.
            MessageBox.Show(MsgLoader.GetMsg(470) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

#End Region

End Class
