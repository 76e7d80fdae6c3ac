' Lists the document's named topographic points so the user can pick one, then stores the chosen
' point's 1-based position in the point collection in idxPto. The constructor builds the columns
' and the on/off layer icons, Load sizes the form and fills the list, and the select button reads
' the index back from a hidden column. Cancel leaves idxPto at 0.
Imports CubeDoc
Public Class frm_sel_pto

    Private _idxPto As Integer

    Public Property idxPto() As Integer
        Get
            Return _idxPto
        End Get
        Set(ByVal Value As Integer)
            _idxPto = Value
        End Set
    End Property

#Region " Form"
    Private Sub frm_sel_pto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The gap between outer size and client size is the border and title bar, so the form ends
        ' 6 pixels past BtnAnnulla's right and bottom edges.
        Dim DeltaW As Short = Me.Width - Me.ClientRectangle.Width
        Dim DeltaH As Short = Me.Height - Me.ClientRectangle.Height

        Me.Width = BtnAnnulla.Left + BtnAnnulla.Width + DeltaW + 6
        Me.Height = BtnAnnulla.Top + BtnAnnulla.Height + DeltaH + 6

        CaricaPuntiTopografici()
    End Sub

#End Region

#Region "Carica dati da puntitopo e layer "
    Private Sub CaricaPuntiTopografici()
        Dim doc As CubeDocument = getActiveDocument()
        Dim m_Layers As CubeLayers = doc.GetLayers()
        Dim m_PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo()

        Cursor.Current = Cursors.WaitCursor
        rito.ProgBar.Visible = True
        Me.ListPunti.SuspendLayout()
        Me.ListPunti.Items.Clear()
        Dim i As Short
        ' Counts only the rows actually added, because unnamed points are skipped, so idx - 1 is
        ' always the row just added.
        Dim idx As Short = 0
        Dim nRec As Integer = m_PuntiTopo.GetCount
        For i = 1 To CShort(nRec)
            Dim ptoSearch As CubeDoc.CubePuntoTopo = m_PuntiTopo.PointByIndex(i)
            ' A point's Layer value is used directly as the index into the layer collection.
            Dim lyr_search As Types.Layer = m_Layers.LayerByIndex(ptoSearch.Layer)
            ' idx punto se utile compreso nella lista
            If Not ptoSearch.Nome = "" Then
                idx = idx + 1
                If lyr_search.visibile Then
                    'layer on se punto visibile
                    ListPunti.Items.Add(ptoSearch.Nome, "on")
                Else
                    'layer off se punto non visibile 
                    ListPunti.Items.Add(ptoSearch.Nome, "off")
                End If
                ' IEEERemainder rounds the quotient to the nearest even number, so it is positive
                ' only for i = 1, 5, 9, and so on. For example, i = 5 with nRec = 20 sets the bar
                ' to 25.
                If Math.IEEERemainder(i, 2) > 0 Then
                    rito.ProgBar.Value = Convert.ToInt16(CDbl(i) / CDbl(nRec) * 100.0R)
                End If
                ' Column order must match the headers added in the constructor.
                ListPunti.Items(idx - 1).SubItems.Add(Me.TitoloLibretto(ptoSearch.idLibretto))
                ListPunti.Items(idx - 1).SubItems.Add(lyr_search.Nome)
                ListPunti.Items(idx - 1).SubItems.Add(ptoSearch.Descrizione)
                ' The hidden fifth column keeps the point's position in the collection, which
                ' VerificaSelezione reads back as SubItems(4).
                ListPunti.Items(idx - 1).SubItems.Add(i.ToString.Trim)
            End If
        Next i
        rito.ProgBar.Visible = False
        ListPunti.PerformLayout()
        Cursor.Current = Cursors.Default
    End Sub

    Private Function TitoloLibretto(ByVal idLib As Short) As String
        Dim i As Short

        ' Searches from index 1, so element 0 of LibrettiMisure is never matched. The first entry
        ' with the same id wins.
        For i = 1 To LibrettiMisure.GetUpperBound(0)
            If LibrettiMisure(i).idLibretto = idLib Then
                Return LibrettiMisure(i).Titolo
            End If
        Next

        Return MsgLoader.GetMsg(10288)
    End Function


#End Region

#Region "Costruttore"
    Public Sub New()
        MyBase.New()

        'Inizializzazione necessaria per Progettazione Windows Form
        InitializeComponent()

        ' The keys "on" and "off" are the image keys used when rows are added.
        ImgList.Images.Add("on", My.Resources.layer_on)
        ImgList.Images.Add("off", My.Resources.layer_off)


        ListPunti.View = View.Details
        ListPunti.FullRowSelect = True
        ListPunti.GridLines = True
        ListPunti.MultiSelect = True
        ListPunti.Columns.Add(MsgLoader.GetMsg(2215), 180, HorizontalAlignment.Left)        'nome
        ListPunti.Columns.Add(MsgLoader.GetMsg(938), 200, HorizontalAlignment.Left)         'titolo libretto
        ListPunti.Columns.Add(MsgLoader.GetMsg(251), 160, HorizontalAlignment.Left)         'layer
        ListPunti.Columns.Add(MsgLoader.GetMsg(663), 180, HorizontalAlignment.Left)         'descrizione
        ' Zero width hides this column while still keeping the index text in each row.
        ListPunti.Columns.Add(MsgLoader.GetMsg(2216), 0, HorizontalAlignment.Left)          'idx in puntitopo
        ListPunti.SmallImageList = ImgList
    End Sub
#End Region

#Region "buttons"
    Private Function VerificaSelezione() As Boolean
        Dim idx As Short

        If ListPunti.SelectedItems.Count = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2217), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Returns inside the first pass, so only the first selected row sets idxPto even when
        ' several are selected.
        For idx = 0 To ListPunti.SelectedItems.Count - 1
            idxPto = Convert.ToInt32(ListPunti.SelectedItems(idx).SubItems(4).Text)
            Return True
        Next
        Return False
    End Function

    Private Sub BtnSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSel.Click
        If VerificaSelezione() Then
            ' Hide leaves the instance alive, so idxPto can still be read afterwards.
            Me.Hide()
        End If
    End Sub

    Private Sub BtnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAnnulla.Click
        ' 0 marks a cancel, because real indices start at 1.
        idxPto = 0
        Me.Hide()
    End Sub
#End Region

#Region "Applica Messaggi"
    Private Sub ApplicaMessaggi()
        LblPtoA.Text = MsgLoader.GetMsg(2218)
        BtnSel.Text = MsgLoader.GetMsg(1323)
        BtnAnnulla.Text = MsgLoader.GetMsg(1324)
        Me.Text = MsgLoader.GetMsg(2219)
    End Sub
#End Region
End Class
