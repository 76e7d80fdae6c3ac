''' <summary>
''' Shows the Sfondo bitmap as a preview under the LblAnte caption, sets ClickForm when the form is
''' clicked, and closes itself on the second mouse move after opening, since aperto absorbs the
''' first.
''' </summary>
Public Class frm_anteTHP

    Private _Sfondo As Bitmap
    Private _ClickForm As Boolean = False
    Private aperto As Boolean = False

#Region "Property"
    Public Property Sfondo() As Bitmap
        Get
            Return _Sfondo
        End Get
        Set(ByVal value As Bitmap)
            _Sfondo = value
        End Set
    End Property

    Public Property ClickForm() As Boolean
        Get
            Return _ClickForm
        End Get
        Set(ByVal value As Boolean)
            _ClickForm = value
        End Set
    End Property
#End Region


    Private Sub frm_anteTHP_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick

        ClickForm = True

    End Sub

    Private Sub frm_anteTHP_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ' The first move only sets aperto; any later move closes the form.
        If aperto Then

            Me.Close()

        Else

            aperto = True

        End If

    End Sub

    Private Sub frm_anteTHP_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Sfondo must be set before the form paints; it is drawn at its own size, one pixel in and
        ' just below LblAnte.
        e.Graphics.DrawImage(Sfondo, 1, LblAnte.Height + 1, Sfondo.Width, Sfondo.Height)
    End Sub

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Label texts are looked up by message number, after InitializeComponent has created the
        ' labels.
        ApplicaMessaggi()

    End Sub

    Private Sub frm_anteTHP_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        LblAnte.Width = Me.Width - 2
        LblNomeFile.Width = Me.Width - 2

        ' For example, LblAnte.Top 0, form height 200 and label height 20 give Top 178.
        LblNomeFile.Top = LblAnte.Top + Me.Height - LblNomeFile.Height - 2

    End Sub

    Private Sub frm_anteTHP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ApplicaMessaggi()

        LblNomeFile.Text = MsgLoader.GetMsg(1355)
        LblAnte.Text = MsgLoader.GetMsg(1354)

    End Sub

End Class
