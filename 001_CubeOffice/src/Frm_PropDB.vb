''' <summary>
''' Mostra le schede del database raccolte in campo per un punto GPS: una riga per ogni campo
''' (scheda, titolo, risposta). Il punto è il punto LabelIdk della stazione LabelIdj nel
''' libretto idLibretto; valgono le schede di tipo 0 non cancellate.
''' </summary>
Public Class Frm_PropDB

    Private idLibretto As Integer

    Public Sub New(ByVal idLibretto As Integer)
        InitializeComponent()
        Me.idLibretto = idLibretto
    End Sub

    Private Sub Frm_PropDB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Le etichette portano solo gli indici del punto.
        LabelIdj.Visible = False
        LabelIdk.Visible = False
        CaricaSchede()
    End Sub

    ''' <summary>
    ''' Riempie la griglia con i campi delle schede del punto; titoli e risposte sono separati da
    ''' "|" nello stesso ordine. Restituisce il numero di righe.
    ''' </summary>
    Public Function CaricaSchede() As Integer
        Dim idBase As Integer = CInt(Val(LabelIdj.Text))
        Dim idPunto As Integer = CInt(Val(LabelIdk.Text))
        GridSchede.Rows.Clear()
        If var_globalGPS.GPSDataBase Is Nothing Then Return 0
        For i As Integer = 1 To var_globalGPS.GPSDataBase.GetUpperBound(0)
            With var_globalGPS.GPSDataBase(i)
                If .Tipo = 0 And .Delete = 0 And .IndLibretto = idLibretto And .IndBase = idBase And .IndPunto = idPunto Then
                    Dim Titoli() As String = (.Titolo & "").Split("|"c)
                    Dim Risposte() As String = (.Risposta & "").Split("|"c)
                    For k As Integer = 0 To Titoli.GetUpperBound(0)
                        GridSchede.Rows.Add(.NomeScheda, Titoli(k), If(k <= Risposte.GetUpperBound(0), Risposte(k), ""))
                    Next
                End If
            End With
        Next
        Return GridSchede.Rows.Count
    End Function

    Private Sub btn_chiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_chiudi.Click
        Me.Hide()
    End Sub

End Class
