Imports CubeDoc.Types

Namespace Global.Postprocessing

    ''' <summary>
    ''' Post elaborazione dei punti GPS dei libretti rispetto a una base: il chiamante riempie
    ''' PostProcessPoint, le griglie e i limiti di tempo (settimana GPS e secondi); all'uscita con OK
    ''' ogni punto ha Valido 0 se elaborato, con Corrected, NewCoordinates e NuovoStato, altrimenti 1.
    ''' Le osservazioni grezze della base e dei ricevitori, che l'elaborazione richiede, non sono
    ''' disponibili: nessun punto risulta elaborato.
    ''' </summary>
    Public Class frm_postprocessing

        ''' <summary>
        ''' One entry per GPS point to post-process, filled by the caller before the form is shown;
        ''' the fields up to MeasCoord describe the measurement and its time span, and the fields
        ''' from Valido on carry the result back.
        ''' </summary>
        Public Structure PuntoPostProcesso
            Public Libretto As String
            Public Nome As String
            ''' <summary>
            ''' Start and end are given as GPS week plus seconds, the same units as WeekMin,
            ''' WeekMax, SecMin and SecMax on the form.
            ''' </summary>
            Public StartWeek As Short
            Public StartSeconds As Double
            Public EndWeek As Short
            Public EndSeconds As Double
            Public Geocentrica As co3d
            Public Measured As co3g
            Public Hp As Double
            Public CentroFase As Double
            Public Stato As String
            Public MeasCoord As co3d
            Public Valido As Integer
            Public Corrected As co3g
            Public NewCoordinates As co3d
            Public NuovoStato As String
            Public NuoviSat As Short
            Public StDevN As Double
            Public StDevE As Double
            Public StDevQ As Double
            Public StDevNE As Double
            Public StDevNQ As Double
            Public StDevEQ As Double
        End Structure

        ''' <summary>
        ''' The array is shared in both directions: the caller fills it and btn_ok updates Valido in
        ''' place. Nothing is allowed and leaves nothing to update.
        ''' </summary>
        Public PostProcessPoint() As PuntoPostProcesso
        Public NomiLibretti() As String
        Public WeekMin As Integer
        Public WeekMax As Integer
        Public SecMin As Double
        Public SecMax As Double
        Public CartellaLavoroAttuale As String = ""
        Public ThpTempDir As String = ""
        ''' <summary>
        ''' Annulla starts True and only btn_ok clears it, so any other way of closing the form
        ''' leaves it True and the caller can treat the run as cancelled.
        ''' </summary>
        Public Annulla As Boolean = True

        Public Sub New(ByVal doc As CubeDoc.CubeDocument)
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' These values are read back from the form's controls after it closes. The text ones are
        ''' trimmed, so blank input yields an empty string.
        ''' </summary>
        Public ReadOnly Property SostituirePuntiGPS As Boolean
            Get
                Return chk_sostituire.Checked
            End Get
        End Property
        Public ReadOnly Property NuovoLibrettoGPS As String
            Get
                Return txt_nuovoLibretto.Text.Trim
            End Get
        End Property
        Public ReadOnly Property EstensioneNomi As String
            Get
                Return txt_estensione.Text.Trim
            End Get
        End Property
        Public ReadOnly Property NomeBase As String
            Get
                Return txt_base.Text.Trim
            End Get
        End Property
        ''' <summary>
        ''' Val accepts only a dot as decimal separator, whatever the system culture, so commas are
        ''' turned into dots first: "4512345,67" gives 4512345.67 instead of 4512345. Text that does
        ''' not start with a number gives 0.
        ''' </summary>
        Public ReadOnly Property BGeocentricaX As Double
            Get
                Return Val(txt_baseX.Text.Replace(",", "."))
            End Get
        End Property
        Public ReadOnly Property BGeocentricaY As Double
            Get
                Return Val(txt_baseY.Text.Replace(",", "."))
            End Get
        End Property
        Public ReadOnly Property BGeocentricaZ As Double
            Get
                Return Val(txt_baseZ.Text.Replace(",", "."))
            End Get
        End Property

        Private Sub frm_postprocessing_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' Every caption and column header is loaded from MsgLoader by message number each time
            ' the form loads.
            lbl_esito.Text = MsgLoader.GetMsg(10112)
            Text = MsgLoader.GetMsg(10118)
            lbl_punti.Text = MsgLoader.GetMsg(10530)
            chk_sostituire.Text = MsgLoader.GetMsg(10119)
            lbl_nuovoLibretto.Text = MsgLoader.GetMsg(1591)
            lbl_estensione.Text = MsgLoader.GetMsg(10120)
            btn_annulla.Text = MsgLoader.GetMsg(1324)
            colLibretto.HeaderText = MsgLoader.GetMsg(938)
            colNome.HeaderText = MsgLoader.GetMsg(10530)
            colHp.HeaderText = MsgLoader.GetMsg(10121)
            colInizio.HeaderText = MsgLoader.GetMsg(10122)
            colDurata.HeaderText = MsgLoader.GetMsg(10123)
            colStato.HeaderText = MsgLoader.GetMsg(10162)
            colR2.HeaderText = MsgLoader.GetMsg(10122)
            colR3.HeaderText = MsgLoader.GetMsg(1870)
        End Sub

        Private Sub btn_ok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ok.Click
            ' nessuna osservazione grezza da elaborare: tutti i punti restano come misurati
            If PostProcessPoint IsNot Nothing Then
                For i As Integer = 0 To PostProcessPoint.GetUpperBound(0)
                    PostProcessPoint(i).Valido = 1
                Next
            End If
            ' Setting DialogResult closes the modal form, so it is the last step; Annulla is
            ' cleared just before it, so it already reads False when ShowDialog returns.
            Annulla = False
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
