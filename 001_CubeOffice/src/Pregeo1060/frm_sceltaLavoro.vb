Namespace Global.Pregeo1060

    ''' <summary>
    ''' Scelta di un lavoro dell'archivio Pregeo: Lavori(i) e' il nome, Indice quello scelto (-1 se
    ''' nessuno).
    ''' </summary>
    Friend Class frm_sceltaLavoro

        Public Sub New(ByVal lavori As IEnumerable(Of String), ByVal sceltaPossibile As Boolean)
            InitializeComponent()
            For Each l As String In lavori
                lst_lavori.Items.Add(l)
            Next
            ' The first job is preselected, so confirming without clicking picks the first one.
            If lst_lavori.Items.Count > 0 Then lst_lavori.SelectedIndex = 0
            btn_ok.Visible = sceltaPossibile
        End Sub

        Public ReadOnly Property Indice As Integer
            Get
                ' Any close other than OK, such as the window's close box, gives -1 whatever is
                ' selected.
                If DialogResult <> DialogResult.OK Then Return -1
                Return lst_lavori.SelectedIndex
            End Get
        End Property

        Private Sub lst_lavori_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lst_lavori.DoubleClick
            ' A double-click confirms only when choosing is allowed, so in listing mode it does
            ' nothing.
            If btn_ok.Visible AndAlso lst_lavori.SelectedIndex >= 0 Then
                DialogResult = DialogResult.OK
            End If
        End Sub

    End Class

End Namespace
