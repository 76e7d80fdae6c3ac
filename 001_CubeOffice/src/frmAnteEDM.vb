Imports System.IO
Imports CubeDoc.Types

''' <summary>
''' Anteprima di un estratto di mappa digitale EMP: disegna i punti (record 8) e le linee dei
''' contorni (record 7, che elencano i nomi dei punti) senza caricarli nel lavoro.
''' </summary>
Public Class frmAnteEDM

    Public FileEMP As String

    ''' <summary>
    ''' Punti dell'estratto per nome (x dal campo 3, y dal campo 2 come nell'importazione).
    ''' </summary>
    Public Punti As New Dictionary(Of String, co2d)
    ''' <summary>
    ''' Ogni linea è l'elenco dei nomi dei suoi punti.
    ''' </summary>
    Public Linee As New List(Of List(Of String))

    Private Sub frmAnteEDM_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lbl_file.Text = FileEMP
        Try
            LeggiEMP(FileEMP)
        Catch ex As Exception
            MessageBox.Show(ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Legge punti e linee con le regole di InOutData.ImportaFileEMP: nei record 7 il campo 1 è il
    ''' numero dei vertici (positivo apre una linea, 0 continua l'ultima); se il penultimo campo è
    ''' un codice di linea (NC, RC, VC, NT, RT, VT, NP, RP, VP) i nomi arrivano al terzultimo,
    ''' altrimenti seguono codice, madre e nome del contorno e i nomi finiscono cinque campi prima.
    ''' </summary>
    Public Sub LeggiEMP(ByVal NomeFile As String)
        Dim CodiciLinea() As String = {"NC", "RC", "VC", "NT", "RT", "VT", "NP", "RP", "VP"}
        Punti.Clear()
        Linee.Clear()
        Using Lettore As New StreamReader(NomeFile, System.Text.Encoding.Default)
            Do Until Lettore.EndOfStream
                Dim Campi() As String = Lettore.ReadLine().Split("|"c)
                Dim LenLinea As Integer = Campi.GetUpperBound(0)
                If LenLinea < 2 Then Continue Do
                Select Case Campi(0)
                    Case "8"
                        If LenLinea >= 3 Then
                            Dim P As co2d
                            P.x = Val(Campi(3))
                            P.y = Val(Campi(2))
                            Punti(Campi(1)) = P
                        End If
                    Case "7"
                        Dim NumV As Integer = CInt(Val(Campi(1)))
                        Dim Ultimo As Integer
                        If NumV > 0 Then
                            If Array.IndexOf(CodiciLinea, Campi(LenLinea - 1)) >= 0 Then Ultimo = LenLinea - 2 Else Ultimo = LenLinea - 5
                            Linee.Add(New List(Of String))
                        ElseIf NumV = 0 And Linee.Count > 0 Then
                            Ultimo = LenLinea - 2
                        Else
                            Continue Do
                        End If
                        For j As Integer = 2 To Ultimo
                            Linee(Linee.Count - 1).Add(Campi(j))
                        Next
                End Select
            Loop
        End Using
    End Sub

    Private Sub PicAnteprima_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicAnteprima.Paint
        If Punti.Count = 0 Then Exit Sub
        Dim MinX As Double = Double.MaxValue, MinY As Double = Double.MaxValue
        Dim MaxX As Double = Double.MinValue, MaxY As Double = Double.MinValue
        For Each P As co2d In Punti.Values
            MinX = Math.Min(MinX, P.x) : MaxX = Math.Max(MaxX, P.x)
            MinY = Math.Min(MinY, P.y) : MaxY = Math.Max(MaxY, P.y)
        Next
        ' Stessa scala in x e in y, con 10 pixel di margine; la y dello schermo cresce verso il basso.
        Dim Fatt As Double = Math.Min((PicAnteprima.Width - 20) / Math.Max(MaxX - MinX, 0.001), (PicAnteprima.Height - 20) / Math.Max(MaxY - MinY, 0.001))
        Dim Schermo = Function(P As co2d) New PointF(CSng(10 + (P.x - MinX) * Fatt), CSng(PicAnteprima.Height - 10 - (P.y - MinY) * Fatt))
        Using PennaLinee As New Pen(Color.Blue), PennaPunti As New Pen(Color.Red)
            For Each Linea As List(Of String) In Linee
                Dim Vertici As New List(Of PointF)
                For Each Nome As String In Linea
                    If Punti.ContainsKey(Nome) Then Vertici.Add(Schermo(Punti(Nome)))
                Next
                If Vertici.Count > 1 Then e.Graphics.DrawLines(PennaLinee, Vertici.ToArray)
            Next
            For Each P As co2d In Punti.Values
                Dim S As PointF = Schermo(P)
                e.Graphics.DrawLine(PennaPunti, S.X - 2, S.Y, S.X + 2, S.Y)
                e.Graphics.DrawLine(PennaPunti, S.X, S.Y - 2, S.X, S.Y + 2)
            Next
        End Using
    End Sub

    Private Sub btn_chiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_chiudi.Click
        Me.Hide()
    End Sub

End Class
