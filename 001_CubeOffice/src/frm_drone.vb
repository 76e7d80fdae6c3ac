Imports CubeDoc
Imports CubeDoc.Types
Imports System.Math

''' <summary>
''' Simulazione della missione di volo del drone sul percorso idxP (polilinea creata dal calcolo
''' del percorso: Vertex(0) porta larghezza e lunghezza dell'impronta della foto e quota di
''' volo). Il cursore o il pulsante Avvia muovono il drone lungo il percorso; l'impronta della
''' foto si disegna orientata sul tratto in corso quando il drone è in quota.
''' </summary>
Public Class frm_drone

    ''' <summary>
    ''' Index of the path polyline among the active document's plan entities. Load reads it once, so
    ''' it must be set before the form is loaded.
    ''' </summary>
    Public idxP As Integer
    ''' <summary>
    ''' When greater than 0, the caption gets the title of LibrettiMisure(idxL) appended.
    ''' </summary>
    Public idxL As Short

    ''' <summary>
    ''' Index 0 holds the footprint and altitude data, and indices 1 to NumV hold the path vertices.
    ''' </summary>
    Private Vertici() As co3d
    Private NumV As Integer
    ''' <summary>
    ''' Copy of Vertici(0). Paint uses x as the footprint width across the segment and y as its
    ''' length along the segment.
    ''' </summary>
    Private Impronta As co3d
    ''' <summary>
    ''' Cached once in Load. Paint scales the slider position onto this length.
    ''' </summary>
    Private Lunghezza As Double

    Private Sub frm_drone_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Percorso As Disegno = getActiveDocument().GetEntDisPianta().EntDisPiantaByIndex(idxP)
        NumV = Percorso.Num
        ' ReDim to NumV gives indices 0 to NumV, which holds the header at 0 plus NumV vertices.
        ReDim Vertici(NumV)
        For i As Integer = 0 To NumV
            Vertici(i) = Percorso.Vertex(i)
        Next
        Impronta = Vertici(0)
        Lunghezza = LunghezzaPercorso(Vertici, NumV)
        If idxL > 0 Then Me.Text = Me.Text & " - " & LibrettiMisure(idxL).Titolo
        lbl_info.Text = "Quota di volo: " & MyOutFormat(Impronta.z, dec_quota, 0) & vbCrLf &
                        "Impronta foto: " & MyOutFormat(Impronta.x, dec_coord, 0) & " x " & MyOutFormat(Impronta.y, dec_coord, 0) & vbCrLf &
                        "Lunghezza percorso: " & MyOutFormat(Lunghezza, dec_coord, 0) & vbCrLf &
                        "Vertici: " & NumV.ToString
    End Sub

    ''' <summary>
    ''' Lunghezza in 3D della spezzata Vert(1)..Vert(Num), comprese salita e discesa.
    ''' </summary>
    Public Shared Function LunghezzaPercorso(ByVal Vert() As co3d, ByVal Num As Integer) As Double
        Dim L As Double = 0
        ' The sum starts at vertex 1, so the header vertex is excluded, and fewer than two
        ' vertices give 0. Example: (0,0,0), (0,0,30), (40,30,30) gives 30 + 50 = 80.
        For i As Integer = 1 To Num - 1
            L += Sqrt((Vert(i + 1).x - Vert(i).x) ^ 2 + (Vert(i + 1).y - Vert(i).y) ^ 2 + (Vert(i + 1).z - Vert(i).z) ^ 2)
        Next
        Return L
    End Function

    ''' <summary>
    ''' Posizione dopo Dist lungo la spezzata (Dist limitata a 0..lunghezza) e azimut in pianta
    ''' del tratto, in radianti da +Y in senso orario come ThpCAD.Azimut.
    ''' </summary>
    Public Shared Sub PosizioneSulPercorso(ByVal Vert() As co3d, ByVal Num As Integer, ByVal Dist As Double, ByRef Pos As co3d, ByRef Az As Double)
        Dim Th As New ThpCAD
        ' If Num is below 2 the loop does not run, so the result stays at the first vertex with
        ' azimuth 0.
        Pos = Vert(1)
        Az = 0
        If Dist < 0 Then Dist = 0
        For i As Integer = 1 To Num - 1
            Dim Tratto As Double = Sqrt((Vert(i + 1).x - Vert(i).x) ^ 2 + (Vert(i + 1).y - Vert(i).y) ^ 2 + (Vert(i + 1).z - Vert(i).z) ^ 2)
            Th.Azimut(Vert(i + 1).x - Vert(i).x, Vert(i + 1).y - Vert(i).y, Az)
            ' The last segment absorbs any remaining distance, and t capped at 1 clamps a Dist
            ' past the end to the final vertex. Example on the path above with Dist 50: 30 is used
            ' up on the first segment, then t = 20/50 = 0.4 gives (16, 12, 30).
            If Dist <= Tratto Or i = Num - 1 Then
                Dim t As Double = 0
                ' A zero-length segment keeps t at 0 and avoids dividing by zero.
                If Tratto > 0 Then t = Min(Dist / Tratto, 1)
                Pos.x = Vert(i).x + (Vert(i + 1).x - Vert(i).x) * t
                Pos.y = Vert(i).y + (Vert(i + 1).y - Vert(i).y) * t
                Pos.z = Vert(i).z + (Vert(i + 1).z - Vert(i).z) * t
                Exit Sub
            End If
            Dist -= Tratto
        Next
    End Sub

    Private Sub PicVolo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicVolo.Paint
        ' DrawLines needs at least two points.
        If NumV < 2 Then Exit Sub
        Dim MinXV As Double = Double.MaxValue, MinYV As Double = Double.MaxValue
        Dim MaxXV As Double = Double.MinValue, MaxYV As Double = Double.MinValue
        For i As Integer = 1 To NumV
            MinXV = Min(MinXV, Vertici(i).x) : MaxXV = Max(MaxXV, Vertici(i).x)
            MinYV = Min(MinYV, Vertici(i).y) : MaxYV = Max(MaxYV, Vertici(i).y)
        Next
        ' Margine pari all'impronta, così l'impronta resta nel riquadro anche ai bordi.
        Dim Margine As Double = Max(Impronta.x, Impronta.y)
        MinXV -= Margine : MinYV -= Margine : MaxXV += Margine : MaxYV += Margine
        ' A single factor for both axes keeps plan proportions. The 0.001 floor avoids division by
        ' zero when every vertex shares the same X or Y.
        Dim Fatt As Double = Min(PicVolo.Width / Max(MaxXV - MinXV, 0.001), PicVolo.Height / Max(MaxYV - MinYV, 0.001))
        ' Screen Y grows downward, so world Y is flipped against the picture height.
        Dim Schermo = Function(x As Double, y As Double) New PointF(CSng((x - MinXV) * Fatt), CSng(PicVolo.Height - (y - MinYV) * Fatt))

        Dim Punti(NumV - 1) As PointF
        For i As Integer = 1 To NumV
            Punti(i - 1) = Schermo(Vertici(i).x, Vertici(i).y)
        Next
        Dim Pos As co3d, Az As Double
        ' The slider value as a fraction of its maximum selects the distance along the path.
        PosizioneSulPercorso(Vertici, NumV, Lunghezza * TrakVolo.Value / TrakVolo.Maximum, Pos, Az)
        Using PennaPercorso As New Pen(Color.Blue), PennaImpronta As New Pen(Color.Green), PennaDrone As New Pen(Color.Red, 2)
            e.Graphics.DrawLines(PennaPercorso, Punti)
            ' The footprint is drawn only while the interpolated altitude is above 0.
            If Pos.z > 0 Then
                ' Impronta: dl lungo il tratto, ds di traverso.
                Dim ux As Double = Sin(Az) * Impronta.y / 2, uy As Double = Cos(Az) * Impronta.y / 2
                Dim vx As Double = Sin(Az + PI / 2) * Impronta.x / 2, vy As Double = Cos(Az + PI / 2) * Impronta.x / 2
                e.Graphics.DrawPolygon(PennaImpronta, New PointF() {Schermo(Pos.x + ux + vx, Pos.y + uy + vy), Schermo(Pos.x + ux - vx, Pos.y + uy - vy),
                                                                    Schermo(Pos.x - ux - vx, Pos.y - uy - vy), Schermo(Pos.x - ux + vx, Pos.y - uy + vy)})
            End If
            Dim D As PointF = Schermo(Pos.x, Pos.y)
            ' Draws an 8-pixel circle centred on the drone's screen point.
            e.Graphics.DrawEllipse(PennaDrone, D.X - 4, D.Y - 4, 8, 8)
        End Using
        lbl_posizione.Text = "Quota: " & MyOutFormat(Pos.z, dec_quota, 0)
    End Sub

    Private Sub TrakVolo_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrakVolo.ValueChanged
        ' The repaint reads the new slider value, and timer playback reaches the screen through
        ' this same handler.
        PicVolo.Invalidate()
    End Sub

    Private Sub btn_avvia_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_avvia.Click
        If TimerVolo.Enabled Then
            TimerVolo.Enabled = False
            btn_avvia.Text = "&Avvia"
        Else
            ' Starting again from the end rewinds to the start of the path.
            If TrakVolo.Value = TrakVolo.Maximum Then TrakVolo.Value = 0
            TimerVolo.Enabled = True
            btn_avvia.Text = "&Ferma"
        End If
    End Sub

    Private Sub TimerVolo_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerVolo.Tick
        If TrakVolo.Value < TrakVolo.Maximum Then
            ' Each tick advances one slider step. Setting Value raises ValueChanged, which
            ' repaints.
            TrakVolo.Value += 1
        Else
            TimerVolo.Enabled = False
            btn_avvia.Text = "&Avvia"
        End If
    End Sub

    Private Sub btn_chiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_chiudi.Click
        TimerVolo.Enabled = False
        ' The timer is stopped first so it does not keep advancing while hidden. Hide keeps the
        ' form instance and its fields.
        Me.Hide()
    End Sub

End Class
