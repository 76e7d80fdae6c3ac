' Builds colour tables, drives an owner-drawn symbol picker, loads symbol geometry, and orders
' ListView rows by column text. MappeTerr fills palettes either as a clamped linear blend between
' two colours or as fixed 2, 16, 256 or 1280 entry ramps. DrawSimbManager lists sixteen built-in
' symbol names followed by names read from a symbol file, and draws each item with an icon. It
' separately parses the same file into EntSimb, setting SimbLoaded. ListViewColumnSorter is an
' IComparer that compares ListViewItems by the case-insensitive text of one sub-item.
#Region "Imports"

Imports System.IO
Imports System.Drawing
Imports System.Text
Imports System.Resources
Imports System.Environment
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging.ImageAttributes
Imports CubeDoc.Types
Imports CubeDoc.Types.ProjectTP
Imports ProiezioneUTM
Imports TrasfSistemiRif
Imports AppShared

#End Region

Public Class MappeTerr
    ''' <summary>
    ''' Fills the caller-sized Palette with a ramp from the back colour to the fore colour at full
    ''' opacity. The step is (fore - back) / upper bound and is added before each entry is stored.
    ''' So entry 0 is one step past the back colour, and the last entry is one step past the fore
    ''' colour. Example: 11 entries, BackR 0 and ForeR 100 give a step of 10, red 10 in entry 0 and
    ''' red 110 in entry 10. A one-entry palette makes the divisor zero.
    ''' </summary>
    Public Sub CreateGradateColors(ByRef Palette As Color(), ByVal BackR As Short, ByVal BackG As Short, ByVal BackB As Short, ByVal ForeR As Short, ByVal ForeG As Short, ByVal ForeB As Short)
        Dim ct As Integer
        Dim R1 As Double = BackR
        Dim G1 As Double = BackG
        Dim B1 As Double = BackB
        Dim Rf As Double = ForeR
        Dim Gf As Double = ForeG
        Dim Bf As Double = ForeB
        Dim Rinc As Double
        Dim Ginc As Double
        Dim Binc As Double
        Dim Transp As Short
        Rinc = (Rf - R1) / Palette.GetUpperBound(0)
        Ginc = (Gf - G1) / Palette.GetUpperBound(0)
        Binc = (Bf - B1) / Palette.GetUpperBound(0)
        Transp = 255
        For ct = 0 To Palette.GetUpperBound(0)
            R1 = R1 + Rinc
            G1 = G1 + Ginc
            B1 = B1 + Binc
            ' Clamping keeps each channel within 0..255, the range Color.FromArgb accepts, and
            ' cuts any overshoot past the fore colour.
            If R1 > 255.0 Then R1 = 255.0
            If G1 > 255.0 Then G1 = 255.0
            If B1 > 255.0 Then B1 = 255.0
            If R1 < 0.0 Then R1 = 0
            If G1 < 0.0 Then G1 = 0
            If B1 < 0.0 Then B1 = 0
            Palette(ct) = Drawing.Color.FromArgb(Transp, CType(R1, Integer), CType(G1, Integer), CType(B1, Integer))
        Next
    End Sub
    ''' <summary>
    ''' Returns NCol colours with alpha Trasp, which must be 0..255 for Color.FromArgb. Only counts
    ''' 2, 16, 256 and 1280 are filled. Any other count returns default Color values, and zero
    ''' returns an empty array.
    ''' </summary>
    Public Function TabellaColori(ByVal NCol As Short, ByVal Trasp As Short) As Color()
        Dim ct As Integer
        Dim ct1 As Integer
        Dim RedElem As Integer
        Dim GreenElem As Integer
        Dim BlueElem As Integer
        Dim Colori() As Color
        '
        ReDim Colori(NCol - 1)
        Select Case NCol
            Case 2
                Colori(0) = Drawing.Color.White
                Colori(1) = Drawing.Color.Gray
            Case 16   '16 colori
                For ct = 0 To 15
                    ' Red grows with the square root of the index and blue is its complement.
                    ' Green rises to full over the first half and falls back over the second.
                    ' Example: ct = 7 gives red 174, green 255, blue 81, and ct = 15 gives pure
                    ' red.
                    RedElem = 255 * (Math.Sqrt(ct) / Math.Sqrt(15))
                    If ct < 8 Then
                        GreenElem = 255 * (Math.Sqrt(ct) / Math.Sqrt(7))
                    Else
                        GreenElem = 255 * (Math.Sqrt(15 - ct) / Math.Sqrt(7))
                    End If
                    BlueElem = 255 * (1 - (Math.Sqrt(ct) / Math.Sqrt(15)))
                    Colori(ct) = Drawing.Color.FromArgb(Trasp, RedElem, GreenElem, BlueElem)
                Next
            Case 256  '256 colori
                For ct = 0 To 255
                    ' Same curve as the 16-colour case stretched over 256 entries, with green at
                    ' 255 for both 127 and 128.
                    RedElem = 255 * (Math.Sqrt(ct) / Math.Sqrt(255))
                    If ct < 128 Then
                        GreenElem = 255 * (Math.Sqrt(ct) / Math.Sqrt(127))
                    Else
                        GreenElem = 255 * (Math.Sqrt(255 - ct) / Math.Sqrt(127))
                    End If
                    BlueElem = 255 * (1 - (Math.Sqrt(ct) / Math.Sqrt(255)))
                    Colori(ct) = Drawing.Color.FromArgb(Trasp, RedElem, GreenElem, BlueElem)
                Next
            Case 1280  '1280 colori
                ' Five consecutive 256-step ramps indexed by ct1: magenta to blue, blue to cyan,
                ' cyan to green, green to yellow, and yellow to red. Interaction.Switch returns
                ' the value paired with the first true condition, so each ct picks one fixed,
                ' rising or falling value per channel.
                ct1 = 0
                For ct = 0 To 4
                    For j As Integer = 0 To 255
                        RedElem = Interaction.Switch(ct = 0, 255 - j, ct = 1, 0, ct = 2, 0, ct = 3, j, ct = 4, 255)
                        GreenElem = Interaction.Switch(ct = 0, 0, ct = 1, j, ct = 2, 255, ct = 3, 255, ct = 4, 255 - j)
                        BlueElem = Interaction.Switch(ct = 0, 255, ct = 1, 255, ct = 2, 255 - j, ct = 3, 0, ct = 4, 0)
                        Colori(ct1) = Drawing.Color.FromArgb(Trasp, RedElem, GreenElem, BlueElem)
                        ct1 = ct1 + 1
                    Next
                Next
        End Select
        Return (Colori)
    End Function
End Class

''' <summary>
''' EntSimb is filled from index 1 by LoadSimboli, and element 0 is allocated but never written
''' there.
''' </summary>
Class DrawSimbManager
    Implements DrawSimbInterface

    Public EntSimb() As DrawSimbInterface.Simboli
    Private _SimbLoaded As Boolean
    Public Property SimbLoaded As Boolean Implements DrawSimbInterface.SimbLoaded
        Get
            Return (_SimbLoaded)
        End Get
        Set(ByVal value As Boolean)
            _SimbLoaded = value
        End Set
    End Property
    ' precarica  i simboli nella ListBox
    Public Sub CaricaListaSimboli(ByVal lista As ComboBox) Implements DrawSimbInterface.CaricaListaSimboli
        'carica elenco simboli nella combo1 dell'area disegno
        Dim line As String
        Dim FileSimboli As String

        ' OwnerDrawVariable makes the combo raise DrawItem and MeasureItem instead of painting
        ' items itself.
        lista.DrawMode = DrawMode.OwnerDrawVariable ' disegno personale degli elementi
        lista.DropDownStyle = ComboBoxStyle.DropDownList  ' non editabile, solo selezione
        lista.Font = New Font("Arial", 10)
        ' These sixteen entries take indices 0 to 15, which ListSimboli_DrawItem maps to fixed
        ' icons, so their order must match its Select Case.
        lista.Items.Add(MsgLoader.GetMsg(&H2830))    '"Nessuno"
        lista.Items.Add(MsgLoader.GetMsg(&H2831))    '"Crocetta"
        lista.Items.Add(MsgLoader.GetMsg(&H2832))    '"Cerchio"
        lista.Items.Add(MsgLoader.GetMsg(&H2833))    '"Triangolo"
        lista.Items.Add(MsgLoader.GetMsg(&H2834))    '"Quadrato"
        lista.Items.Add(MsgLoader.GetMsg(&H2835))    '"Cerchio + croce"
        lista.Items.Add(MsgLoader.GetMsg(&H2836))    '"Quadrato + croce"
        lista.Items.Add(MsgLoader.GetMsg(&H2837))    '"Triangolo + croce"
        lista.Items.Add(MsgLoader.GetMsg(&H2838))    '"Stella"
        lista.Items.Add(MsgLoader.GetMsg(&H2839))    '"Stella + cerchio"
        lista.Items.Add(MsgLoader.GetMsg(&H283A))    '"Fiocco"
        lista.Items.Add(MsgLoader.GetMsg(&H283B))    '"Cerchio + croce piena"
        lista.Items.Add(MsgLoader.GetMsg(&H283C))    '"Quadrato + croce piena"
        lista.Items.Add(MsgLoader.GetMsg(&H283D))    '"Cerchio doppio"
        lista.Items.Add(MsgLoader.GetMsg(&H283E))    '"Quadrato doppio"
        lista.Items.Add(MsgLoader.GetMsg(&H283F))    '"Triangolo doppio"
        ' A user symbol file takes precedence over the localized catalogue. With neither file,
        ' only the built-in entries are listed.
        If File.Exists(ThpResDir & "\simbpto.user") Then
            FileSimboli = "\simbpto.user"
        ElseIf File.Exists(ThpResDir & GetLocalizedFile("\simbpto.cat")) Then
            ' legge file dei simboli
            FileSimboli = GetLocalizedFile("\simbpto.cat")
        Else
            Exit Sub
        End If

        Using SimbFile As New StreamReader(ThpResDir & FileSimboli, Encoding.Default)
            With SimbFile
                Do Until .EndOfStream
                    line = .ReadLine
                    ' Lines for which estrai returns more than 1 add StrEstr(0) and StrEstr(1)
                    ' joined by "] ". File symbols therefore start at index 16 and are drawn by
                    ' the Case Else branch.
                    If estrai(Chr(1), line) > 1 Then lista.Items.Add(StrEstr(0) & "] " & StrEstr(1))
                Loop
            End With
        End Using
    End Sub
    '   carica la tabellla dei simboli
    '   Esempio record Entsimb:
    '   1 [0592r2]  Pilastro168R    6  0.75 -4 -1 -3 -4 -3 -3 -2 -3 -2 -2
    '
    '   Nel record  Entsimb 
    '   il valore 6 indica il numero di poligonali componenti il singolo simbolo
    '   sono poi indicati 12 valori =2*6 indicano le coordinate in [mm] rispetto al punto di riferimento (centro del simbolo)

    Public Sub LoadSimboli() Implements DrawSimbInterface.LoadSimboli
        ' carica tabella dei Simboli
        Dim NEl As Short
        Dim iniz As Short
        Dim ctScan As Short
        Dim FileSimboli As String
        Dim line As String

        ' Uses the same file choice as CaricaListaSimboli. If neither file exists, SimbLoaded
        ' becomes False and EntSimb is left as it was.
        If File.Exists(ThpResDir & "\simbpto.user") Then
            FileSimboli = "\simbpto.user"
        ElseIf File.Exists(ThpResDir & GetLocalizedFile("\simbpto.cat")) Then
            ' legge file dei simboli
            FileSimboli = GetLocalizedFile("\simbpto.cat")
        Else
            SimbLoaded = False
            Exit Sub
        End If

        Dim DelimSimb As String = Chr(1)
        NEl = 0
        Using SimbFile As New StreamReader(ThpResDir & FileSimboli, Encoding.Default)
            With SimbFile
                Do Until .EndOfStream
                    line = .ReadLine
                    ' iniz is one less than the value estrai returns. Lines with iniz of 5 or less
                    ' are skipped, and each other line grows EntSimb by one slot, numbered from 1.
                    iniz = estrai(DelimSimb, line) - 1
                    If iniz > 5 Then
                        NEl = NEl + 1
                        ReDim Preserve EntSimb(NEl)
                        ' Convert.ToInt16 throws on a non-numeric id or count, ending the load
                        ' before SimbLoaded is set.
                        EntSimb(NEl).id = Convert.ToInt16(StrEstr(0))
                        EntSimb(NEl).Nome = StrEstr(1)
                        EntSimb(NEl).NumL = Convert.ToInt16(StrEstr(2))
                        ' Vert gets indices 0 to NumL*2, and only 1 to NumL*2 are filled.
                        ReDim EntSimb(NEl).Vert(EntSimb(NEl).NumL * 2)
                        ' Coordinates are read only when iniz equals NumL*4+3; otherwise the entry
                        ' keeps id, name and count with zeroed vertices. Example NumL = 2: iniz
                        ' must be 11, X comes from StrEstr 3, 5, 7, 9 and Y from 4, 6, 8, 10. Val
                        ' turns non-numeric text into 0.
                        If iniz = EntSimb(NEl).NumL * 4 + 3 Then
                            For ctScan = 1 To EntSimb(NEl).NumL * 2
                                EntSimb(NEl).Vert(ctScan).X = CType(Val(StrEstr(ctScan * 2 - 1 + 2)), Single)
                                EntSimb(NEl).Vert(ctScan).Y = CType(Val(StrEstr(ctScan * 2 + 2)), Single)
                            Next
                        End If
                    End If
                Loop
            End With
            ' Set whenever a file was read, even if no line qualified as a record.
            SimbLoaded = True
        End Using
    End Sub

    ''' <summary>
    ''' Paints one combo item: it clears the full bounds, draws the icon at the left edge and the
    ''' text 15 pixels to the right, then adds the selection highlight.
    ''' </summary>
    Public Sub ListSimboli_DrawItem(ByVal lista As ComboBox, ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Implements DrawSimbInterface.ListSimboli_DrawItem
        Dim ixSimb As Short
        Dim rect As Rectangle
        Dim isitemselected As Boolean = (e.State And DrawItemState.Selected) <> 0
        Dim isreadonly As Boolean = (e.State And DrawItemState.ComboBoxEdit) <> 0

        ' An index of -1 means there is no item to paint.
        If e.Index = -1 Then Return

        ixSimb = e.Index
        rect = e.Bounds
        rect.Inflate(-1, -1)    ' rettangolo da disegnare

        e.Graphics.FillRectangle(System.Drawing.SystemBrushes.Window, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
        Select Case ixSimb
            Case 0
                e.Graphics.DrawImage(My.Resources.simb_vuoto, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H2830), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 1
                e.Graphics.DrawImage(My.Resources.crocetta, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H2831), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 2
                e.Graphics.DrawImage(My.Resources.cerchietto, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H2832), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 3
                e.Graphics.DrawImage(My.Resources.triangolo, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H2833), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 4
                e.Graphics.DrawImage(My.Resources.quadrato, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H2834), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 5
                e.Graphics.DrawImage(My.Resources.cerchietto_croce, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H2835), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 6
                e.Graphics.DrawImage(My.Resources.quadrato_croce, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H2836), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 7
                e.Graphics.DrawImage(My.Resources.triangolo_croce, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H2837), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 8
                e.Graphics.DrawImage(My.Resources.stella, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H2838), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 9
                e.Graphics.DrawImage(My.Resources.stella_cerchio, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H2839), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 10
                e.Graphics.DrawImage(My.Resources.fiocco, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H283A), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 11
                e.Graphics.DrawImage(My.Resources.cerchietto_p_croce, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H283B), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 12
                e.Graphics.DrawImage(My.Resources.quadrato_p_croce, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H283C), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 13
                e.Graphics.DrawImage(My.Resources.cerchio_doppio, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H283D), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 14
                e.Graphics.DrawImage(My.Resources.quadrato_doppio, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H283E), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            Case 15
                e.Graphics.DrawImage(My.Resources.triangolo_doppio, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(MsgLoader.GetMsg(&H283F), lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
            ' Entries from the symbol file share one generic icon and show the combo's own item
            ' text.
            Case Else
                e.Graphics.DrawImage(My.Resources.vari_simb, e.Bounds.Left, e.Bounds.Top)
                e.Graphics.DrawString(lista.Items.Item(e.Index).ToString, lista.Font, Brushes.Black, New RectangleF(e.Bounds.X + 15, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
        End Select

        ' The highlight is drawn last, as a translucent fill over the icon and text on the
        ' rectangle shrunk by one pixel. The edit portion of the combo is not highlighted.
        If isitemselected = True And isreadonly = False Then
            Using HighlightBrush As New SolidBrush(Color.FromArgb(32, 0, 125, 255))
                e.Graphics.FillRectangle(HighlightBrush, rect)
            End Using
            e.Graphics.DrawRectangle(System.Drawing.Pens.Blue, rect)
        End If
    End Sub
End Class

''' <summary>
''' IComparer over ListViewItem objects that orders them by the text in the SortColumn sub-item.
''' </summary>
Public Class ListViewColumnSorter
    Implements IComparer

    Private ColumnToSort As Integer
    ''' <summary>
    ''' Starts as None, so Compare reports every pair equal until Order is set.
    ''' </summary>
    Private OrderOfSort As SortOrder
    ''' <summary>
    ''' A CaseInsensitiveComparer built with no argument uses the current thread culture.
    ''' </summary>
    Private ObjectCompare As CaseInsensitiveComparer

    Public Sub New()
        ' Initialize the column to '0'.
        ColumnToSort = 0

        ' Initialize the sort order to 'none'.
        OrderOfSort = SortOrder.None

        ' Initialize the CaseInsensitiveComparer object.
        ObjectCompare = New CaseInsensitiveComparer()
    End Sub

    ''' <summary>
    ''' Both arguments must be ListViewItems with a sub-item at SortColumn, otherwise the cast or
    ''' the SubItems lookup throws. Text is compared as strings, so in ascending order "10" comes
    ''' before "9".
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim listviewX As ListViewItem
        Dim listviewY As ListViewItem
        Dim compareResult As Integer
        ' Cast the objects to be compared to ListViewItem objects.
        listviewX = CType(x, ListViewItem)
        listviewY = CType(y, ListViewItem)

        ' Compare the two items.
        compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text, listviewY.SubItems(ColumnToSort).Text)

        ' Calculate the correct return value based on the object
        ' comparison.
        If (OrderOfSort = SortOrder.Ascending) Then
            ' Ascending sort is selected, return normal result of compare
            ' operation.
            Return compareResult
        ElseIf (OrderOfSort = SortOrder.Descending) Then
            ' Descending sort is selected, return negative result of compare
            ' operation.
            Return (-compareResult)
        Else
            ' Return '0' to indicate that they are equal.
            Return 0
        End If
    End Function

    Public Property SortColumn() As Integer
        Set(ByVal Value As Integer)
            ColumnToSort = Value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property

    Public Property Order() As SortOrder
        Set(ByVal Value As SortOrder)
            OrderOfSort = Value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property
End Class
