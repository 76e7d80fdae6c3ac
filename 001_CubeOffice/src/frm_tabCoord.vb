' Shows the active document's named topographic points in a details ListView, one row per point
' with coordinates, description, code, layer, three sqm values, symbol size, font height and the
' point's 1-based document index. The constructor builds the columns and the Load handler fills
' the rows through CostruisciTabella, so the order of added sub-items must match the order of the
' columns. Column clicks sort the list with the shared sorter. The select button marks the points
' of checked rows as selected by reading back the stored index. The print button writes the first
' five columns to a command file in the temp directory and opens it in ShowEditor.
Imports System.IO
Imports ThEditor
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class frm_tabCoord
    ''' <summary>
    ''' Declared As Object, so SortColumn and Order in ListPunti_ColumnClick are late-bound. The
    ''' same instance is set as ListPunti.ListViewItemSorter when a column is clicked.
    ''' </summary>
    Private lvwColumnSorter As Object = New ListViewColumnSorter

    Private Sub frm_tabCoord_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dispose()
    End Sub

    ''' <summary>
    ''' Walks every point from 1 to GetCount but adds a row only for points with a non-empty name. j
    ''' counts only the added rows, so Items(j - 1) is the row just added. That holds because no
    ''' sorter is set while the table is built.
    ''' </summary>
    Private Sub CostruisciTabella()
        Dim CdDoc As CubeDoc.CubeDocument
        Dim Lay As CubeDoc.CubeLayers
        Dim PT As CubeDoc.CubePuntiTopo
        Dim PuntoTopo As CubeDoc.CubePuntoTopo
        Dim Layer As CubeDoc.Types.Layer
        ' i and j are Integer, so the loop covers every point in the document.
        Dim i As Integer, j As Integer
        Dim n As Integer

        CdDoc = getActiveDocument()
        Lay = CdDoc.GetLayers()
        PT = CdDoc.GetPuntiTopo()

        Cursor.Current = Cursors.WaitCursor

        rito.ProgBar.Visible = True
        ListPunti.SuspendLayout()
        ListPunti.Items.Clear()

        j = 0
        n = PT.GetCount
        For i = 1 To n
            PuntoTopo = PT.PointByIndex(i)
            ' The point's Layer value is an index into the layer collection. The layer's
            ' visibility picks the "on" or "off" image key registered in the constructor.
            Layer = Lay.LayerByIndex(PuntoTopo.Layer)

            If PuntoTopo.Nome <> "" Then
                j += 1
                If Layer.visibile = True Then
                    ListPunti.Items.Add(PuntoTopo.Nome, "on")
                Else
                    ListPunti.Items.Add(PuntoTopo.Nome, "off")
                End If

                ' IEEERemainder rounds the quotient to the nearest even number, so this is
                ' positive only when i mod 4 is 1. For i = 1 the remainder is 1 and the bar is
                ' updated; for i = 3 it is -1 and the bar is skipped. With n = 4 and i = 1 the bar
                ' shows 25.
                If Math.IEEERemainder(i, 2) > 0 Then
                    rito.ProgBar.Value = CShort((i / n) * 100.0)
                End If

                ListPunti.Items(j - 1).SubItems.Add(MyOutFormat(PuntoTopo.Pos.x, dec_coord, 0))
                ListPunti.Items(j - 1).SubItems.Add(MyOutFormat(PuntoTopo.Pos.y, dec_coord, 0))
                ListPunti.Items(j - 1).SubItems.Add(MyOutFormat(PuntoTopo.Pos.z, dec_coord, 0))
                ListPunti.Items(j - 1).SubItems.Add(PuntoTopo.Descrizione)
                ListPunti.Items(j - 1).SubItems.Add(PuntoTopo.Code)

                ListPunti.Items(j - 1).SubItems.Add(Layer.Nome)
                ListPunti.Items(j - 1).SubItems.Add(MyOutFormat(PuntoTopo.sqmX, dec_scarti, 0))
                ListPunti.Items(j - 1).SubItems.Add(MyOutFormat(PuntoTopo.sqmY, dec_scarti, 0))
                ListPunti.Items(j - 1).SubItems.Add(MyOutFormat(PuntoTopo.sqmZ, dec_scarti, 0))

                ListPunti.Items(j - 1).SubItems.Add(MyOutFormat(PuntoTopo.DimSimb, dec_coord, 0))
                ListPunti.Items(j - 1).SubItems.Add(MyOutFormat(PuntoTopo.HFont, dec_coord, 0))

                ' The hidden last column stores the document index i. btnSel_Click uses it to find
                ' the point again after the rows have been sorted.
                ListPunti.Items(j - 1).SubItems.Add(i.ToString.Trim)
            End If
        Next

        ' The title shows how many named points were listed, not the document's total point count.
        Me.Text = MsgLoader.GetMsg(11806) & " (" & j.ToString.Trim & " " & MsgLoader.GetMsg(11807) & ")"

        rito.ProgBar.Visible = False
        ListPunti.PerformLayout()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btn_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_close.Click
        lvwColumnSorter = Nothing
        Close()
        Dispose()
    End Sub

    ''' <summary>
    ''' The columns are added in the same order as the sub-items written by CostruisciTabella. The
    ''' last column has width 0, so the index column is kept but not visible.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ApplicaMessaggi()

        ImgList.Images.Add("on", My.Resources.layer_on)
        ImgList.Images.Add("off", My.Resources.layer_off)

        ListPunti.View = View.Details
        ListPunti.FullRowSelect = True
        ListPunti.GridLines = True
        ListPunti.MultiSelect = True
        ListPunti.Columns.Add(MsgLoader.GetMsg(11808), 140, HorizontalAlignment.Left)
        ' SistCat only chooses between two sets of header labels for the three coordinate columns.
        ' The values shown in them are Pos.x, Pos.y and Pos.z either way.
        If SistCat = False Then
            ListPunti.Columns.Add(MsgLoader.GetMsg(11809), 120, HorizontalAlignment.Left)
            ListPunti.Columns.Add(MsgLoader.GetMsg(11810), 120, HorizontalAlignment.Left)
            ListPunti.Columns.Add(MsgLoader.GetMsg(11811), 120, HorizontalAlignment.Left)
        Else
            ListPunti.Columns.Add(MsgLoader.GetMsg(11812), 120, HorizontalAlignment.Left)
            ListPunti.Columns.Add(MsgLoader.GetMsg(11813), 120, HorizontalAlignment.Left)
            ListPunti.Columns.Add(MsgLoader.GetMsg(11814), 120, HorizontalAlignment.Left)
        End If

        ListPunti.Columns.Add(MsgLoader.GetMsg(11815), 140, HorizontalAlignment.Left)
        ListPunti.Columns.Add(MsgLoader.GetMsg(11816), 120, HorizontalAlignment.Left)
        ListPunti.Columns.Add(MsgLoader.GetMsg(11817), 150, HorizontalAlignment.Left)
        ListPunti.Columns.Add(MsgLoader.GetMsg(11818) & " " & MsgLoader.GetMsg(11823), 100, HorizontalAlignment.Left)
        ListPunti.Columns.Add(MsgLoader.GetMsg(11818) & " " & MsgLoader.GetMsg(11824), 100, HorizontalAlignment.Left)
        ListPunti.Columns.Add(MsgLoader.GetMsg(11818) & " " & MsgLoader.GetMsg(11825), 100, HorizontalAlignment.Left)

        ListPunti.Columns.Add(MsgLoader.GetMsg(11819), 60, HorizontalAlignment.Left)
        ListPunti.Columns.Add(MsgLoader.GetMsg(11820), 60, HorizontalAlignment.Left)
        ListPunti.Columns.Add(MsgLoader.GetMsg(11821), 0)

        ' Rows are added with the image keys "on" and "off", which resolve against this list.
        ListPunti.SmallImageList = ImgList
    End Sub

    Private Sub frm_tabCoord_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If TabletMode Then Me.WindowState = FormWindowState.Maximized
        CostruisciTabella()
    End Sub

    ''' <summary>
    ''' Keeps the list's left and top offsets as margins: with Location.X = 10 and a client width of
    ''' 800, the list is 780 wide. The height leaves room for three vertical margins plus one button
    ''' height.
    ''' </summary>
    Private Sub frm_tabCoord_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ListPunti.Width = ClientSize.Width - (ListPunti.Location.X * 2)
        ListPunti.Height = ClientSize.Height - (ListPunti.Location.Y * 3) - btn_close.Height
        ' All buttons sit one margin below the list, right-aligned to its edge. btn_close and
        ' btnSel get the same position.
        btn_close.Top = ListPunti.Location.Y + ListPunti.Height + ListPunti.Location.Y
        btn_close.Left = ListPunti.Location.X + ListPunti.Width - btn_close.Width

        btnSel.Top = ListPunti.Location.Y + ListPunti.Height + ListPunti.Location.Y
        btnSel.Left = ListPunti.Location.X + ListPunti.Width - btnSel.Width

        btnAnnulla.Top = ListPunti.Location.Y + ListPunti.Height + ListPunti.Location.Y
        ' btnAnnulla sits 6 pixels to the left of btnSel, and btnStampa another 6 pixels further
        ' left (12 in total).
        btnAnnulla.Left = ListPunti.Location.X + ListPunti.Width - btnSel.Width - btnAnnulla.Width - 6

        btnStampa.Top = ListPunti.Location.Y + ListPunti.Height + ListPunti.Location.Y
        btnStampa.Left = ListPunti.Location.X + ListPunti.Width - btnSel.Width - btnAnnulla.Width - btnStampa.Width - 12
    End Sub

    Private Sub ListPunti_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListPunti.ColumnClick
        ' Clicking the current sort column flips its direction, while a new column always starts
        ' ascending. SortColumn is the ListView column index, so 0 is the name column.
        If e.Column = lvwColumnSorter.SortColumn Then
            If lvwColumnSorter.Order = SortOrder.Ascending Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options. The sorter is set here, not before the rows
        ' are added: Mono sorts the rows on each add, and with no column chosen scrambles their order.
        ListPunti.ListViewItemSorter = lvwColumnSorter
        ListPunti.Sort()
    End Sub

    Private Sub btnAnnulla_Click(sender As System.Object, e As System.EventArgs) Handles btnAnnulla.Click
        ' Sets the shared Annulla flag before closing, so other code can tell this form was
        ' dismissed by cancelling.
        Annulla = True
        Close()
        Dispose()
    End Sub

    ''' <summary>
    ''' For each checked row, reads the document index stored in SubItems(12) and sets Sel on that
    ''' point. Because the index is stored in the row, this works whatever the current sort order.
    ''' </summary>
    Private Sub btnSel_Click(sender As System.Object, e As System.EventArgs) Handles btnSel.Click
        Dim cdDoc As CubeDoc.CubeDocument
        Dim POint As CubeDoc.CubePuntoTopo
        Dim idx As Integer
        Dim j As Integer
        Dim nItems As Integer
        Dim PT As CubeDoc.CubePuntiTopo

        cdDoc = getActiveDocument()
        cdDoc.GetLayers()
        PT = cdDoc.GetPuntiTopo()

        nItems = ListPunti.Items.Count
        For idx = 1 To nItems
            If ListPunti.Items(idx - 1).Checked = True Then
                ' SubItems(12) is the thirteenth column, the hidden index column, since sub-item 0
                ' is the row's own text.
                j = Convert.ToInt32(ListPunti.Items(idx - 1).SubItems(12).Text)

                POint = PT.PointByIndex(j)
                POint.Sel = True
            End If
        Next
        Close()
        Dispose()
    End Sub

    ''' <summary>
    ''' Writes a line-based command file in which each keyword line is followed by its argument
    ''' lines. Only the name, X, Y, Z and description columns are printed, in the list's current
    ''' order, so a sorted list prints sorted.
    ''' </summary>
    Private Sub StampaTabella()
        Dim PrtFile As StreamWriter
        Dim nRows As Integer
        Dim i As Integer
        Dim j As Short
        Dim k As Short

        PrtFile = New StreamWriter(ThpTempDir & "\tabcoord.prt")

        ' Two rows are added to the item count: row 1 holds the title and row 2 holds the column
        ' headers.
        nRows = ListPunti.Items.Count + 2

        ' Corpo del file di stampa
        k = 1

        ' Set formato pagina
        PrtFile.WriteLine("PAGESIZE")
        PrtFile.WriteLine("210")
        PrtFile.WriteLine("297")

        PrtFile.WriteLine("PAGEMARGIN")
        PrtFile.WriteLine("15")
        PrtFile.WriteLine("15")
        PrtFile.WriteLine("10")
        PrtFile.WriteLine("15")

        PrtFile.WriteLine("ADDTABLE")
        ' The ADDTABLE arguments are the row count, 5 columns and k + 10.
        PrtFile.WriteLine(nRows.ToString.Trim)
        PrtFile.WriteLine("5")
        PrtFile.WriteLine((k + 10).ToString.Trim)

        ' Row 1 is merged so the title set in column 1 can span the table.
        PrtFile.WriteLine("ROWMERGE")
        PrtFile.WriteLine(1)

        PrtFile.WriteLine("ROWFORMAT")
        PrtFile.WriteLine("1") 'riga
        PrtFile.WriteLine("Verdana") 'font
        PrtFile.WriteLine("320") 'altezza
        PrtFile.WriteLine("&HFF0000FF") 'colore
        PrtFile.WriteLine("1") 'grassetto
        PrtFile.WriteLine("0") 'corsivo
        PrtFile.WriteLine("0") 'sottolineato
        PrtFile.WriteLine("ce") 'allineamento

        PrtFile.WriteLine("CELLTEXT")
        PrtFile.WriteLine("1")
        PrtFile.WriteLine("1") 'colonna
        PrtFile.WriteLine(MsgLoader.GetMsg(11822)) 'testo

        PrtFile.WriteLine("ROWFORMAT")
        PrtFile.WriteLine("2") 'riga
        PrtFile.WriteLine("Verdana") 'font
        PrtFile.WriteLine("220") 'altezza
        PrtFile.WriteLine("&HFF000000") 'colore
        PrtFile.WriteLine("1") 'grassetto
        PrtFile.WriteLine("0") 'corsivo
        PrtFile.WriteLine("0") 'sottolineato
        PrtFile.WriteLine("sx") 'allineamento

        PrtFile.WriteLine("CELLTEXT")
        PrtFile.WriteLine("2")
        PrtFile.WriteLine("1") 'colonna
        PrtFile.WriteLine(MsgLoader.GetMsg(11808)) 'testo

        PrtFile.WriteLine("CELLTEXT")
        PrtFile.WriteLine("2")
        PrtFile.WriteLine("2") 'colonna
        ' The X, Y and Z headers are fixed text, unlike the list's headers, which depend on
        ' SistCat.
        PrtFile.WriteLine("X") 'testo

        PrtFile.WriteLine("CELLTEXT")
        PrtFile.WriteLine("2")
        PrtFile.WriteLine("3") 'colonna
        PrtFile.WriteLine("Y") 'testo

        PrtFile.WriteLine("CELLTEXT")
        PrtFile.WriteLine("2")
        PrtFile.WriteLine("4") 'colonna
        PrtFile.WriteLine("Z") 'testo

        PrtFile.WriteLine("CELLTEXT")
        PrtFile.WriteLine("2")
        PrtFile.WriteLine("5") 'colonna
        PrtFile.WriteLine(MsgLoader.GetMsg(11815)) 'testo


        For i = 1 To ListPunti.Items.Count
            ' Data starts at row 3, so item i goes to row j + 2. With three items, the rows are 3,
            ' 4 and 5, matching nRows = 5.
            j += 1

            PrtFile.WriteLine("CELLTEXT")
            PrtFile.WriteLine((j + 2).ToString.Trim)
            PrtFile.WriteLine("1") 'colonna
            PrtFile.WriteLine(ListPunti.Items(i - 1).Text) 'testo

            PrtFile.WriteLine("CELLTEXT")
            PrtFile.WriteLine((j + 2).ToString.Trim)
            PrtFile.WriteLine("2") 'colonna
            PrtFile.WriteLine(ListPunti.Items(i - 1).SubItems(1).Text) 'testo

            PrtFile.WriteLine("CELLTEXT")
            PrtFile.WriteLine((j + 2).ToString.Trim)
            PrtFile.WriteLine("3") 'colonna
            PrtFile.WriteLine(ListPunti.Items(i - 1).SubItems(2).Text) 'testo

            PrtFile.WriteLine("CELLTEXT")
            PrtFile.WriteLine((j + 2).ToString.Trim)
            PrtFile.WriteLine("4") 'colonna
            PrtFile.WriteLine(ListPunti.Items(i - 1).SubItems(3).Text) 'testo

            PrtFile.WriteLine("CELLTEXT")
            PrtFile.WriteLine((j + 2).ToString.Trim)
            PrtFile.WriteLine("5") 'colonna
            PrtFile.WriteLine(ListPunti.Items(i - 1).SubItems(4).Text) 'testo
        Next

        PrtFile.WriteLine("TABLEBORDER")
        PrtFile.WriteLine("15")

        ' The file is closed before the editor opens it, so everything written reaches the disk
        ' first.
        PrtFile.Close()
        PrtFile.Dispose()

        ' Visualizzazione editor
        Dim SE As ShowEditor = New ShowEditor

        ' The editor is opened modeless, so this form stays usable while the print preview is
        ' open.
        SE.VisualizzaEditor(ThpTempDir & "\tabcoord.prt", EditorStartMode.Modeless, Nothing, 0, 0)
    End Sub

    Private Sub btnStampa_Click(sender As System.Object, e As System.EventArgs) Handles btnStampa.Click
        StampaTabella()
    End Sub

    Private Sub ApplicaMessaggi()
        btn_close.Text = MsgLoader.GetMsg(11801)
        btnSel.Text = MsgLoader.GetMsg(11802)
        btnAnnulla.Text = MsgLoader.GetMsg(11804)
        btnStampa.Text = MsgLoader.GetMsg(11803)
        Me.Text = MsgLoader.GetMsg(11805)

    End Sub

End Class
