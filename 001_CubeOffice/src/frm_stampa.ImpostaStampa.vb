Imports System.Drawing.Printing

Partial Public Class frm_stampa
    Inherits System.Windows.Forms.Form

    'variabili private per la stampa
    Dim MyPrinterSetting As New PrinterSettings

    'Proprieta dei punti da stampare
    ''' <summary>
    ''' An upper bound of 255 gives 256 entries, indexed 0 to 255.
    ''' </summary>
    Dim ColorPrint(255) As Short
    Dim WidthPrint(255) As Short
    Dim CapsPrint(255) As Short
    Dim JoinPrint(255) As Short

    Public Sub New()
        InitializeComponent()
        ' This runs after InitializeComponent so that the controls already exist.
        ApplicaMessaggi()
    End Sub

    Private Sub MemorizzaLimiti()
        ' The current limits are kept in the _St copies before the text boxes show them.
        MaxX_St = MaxX
        MinX_St = MinX
        MaxY_St = MaxY
        MinY_St = MinY
        txt_maxX.Text = MyOutFormat(MaxX_St, dec_coord, 0)
        txt_minX.Text = MyOutFormat(MinX_St, dec_coord, 0)
        txt_maxY.Text = MyOutFormat(MaxY_St, dec_coord, 0)
        txt_minY.Text = MyOutFormat(MinY_St, dec_coord, 0)
    End Sub

    Private Function ImpostaLimitiStampa() As Boolean
        'funzione che imposta i limiti della finestra se i margini sono validi
        'imposta le variabili globali per i futuri controlli
        If Val(txt_minX.Text) >= Val(txt_maxX.Text) Then
            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(14037), MsgLoader.GetMsg(14038), _
                   MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return (False)
        End If
        If Val(txt_minY.Text) >= Val(txt_maxY.Text) Then
            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(14039), MsgLoader.GetMsg(14038), _
                   MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return (False)
        End If
        'memorizza
        MaxX = Val(txt_maxX.Text)
        MinX = Val(txt_minX.Text)
        MaxY = Val(txt_maxY.Text)
        MinY = Val(txt_minY.Text)
        Return (True)
    End Function

    Private Sub ImpostaScala()
        Dim S As String
        If op_finestra.Checked = True Then
            ' Invalid window limits stop here, before the scale is read or the page is redrawn.
            If ImpostaLimitiStampa() = False Then
                Exit Sub
            End If
        End If

        S = ListScale.Text.Trim
        If S.StartsWith("1:") = False Then
            MessageBox.Show(MsgLoader.GetMsg(14040), MsgLoader.GetMsg(14038), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' A scale without the "1:" prefix is replaced and the page is not redrawn.
            ListScale.Text = "1:200"
        Else
            S = S.Substring(2)
            ScalaStampa = CSng(Val(S))
            ' A text such as "1:abc" gives 0 here, and the coordinate mapping divides by
            ' ScalaStampa.
            If ScalaStampa <= 0 Then ScalaStampa = 1.0F

            DisegnaPagina()
        End If
    End Sub

    Private Function PreparePrintDocument(ByVal Setting As PrinterSettings) As PrintDocument
        Me.Cursor = Cursors.WaitCursor
        Dim PrintDoc As New PrintDocument
        PrintDoc.PrinterSettings = Setting
        AddHandler PrintDoc.PrintPage, New System.Drawing.Printing.PrintPageEventHandler(AddressOf Print_PrintPage)

        Me.Cursor = Cursors.Default
        Return (PrintDoc)
    End Function

    Private Sub Print_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim OriginX As PointF
        'imposta le coordinate del punto di riferimento
        OriginX.X = CSng(Val(txt_orX.Text))
        OriginX.Y = CSng(Val(txt_orY.Text))

        'imposto le unita' di misura di stampa con il mm
        e.Graphics.PageUnit = GraphicsUnit.Millimeter

        If OpLimitFin.Checked = True Then
            'imposto la clip in funzione della grandezza del riferimento della finestra
            Dim myrettangle As Rectangle = New Rectangle(CInt(OriginX.X), CInt(OriginX.Y), CInt((MaxX - MinX) / ScalaStampa * FattUniMis), CInt((MaxY - MinY) / ScalaStampa * FattUniMis))
            ' The clip is read in millimetres only because PageUnit was set above, so keep that
            ' order.
            e.Graphics.Clip = New Region(myrettangle)
        End If
        'GESTIONE STAMPA FILTRANDO LE ENTITA'
        'carico la struttura con i punti
        If ThpFinCAD = 1 Then
            StampaPagina(getActiveDocument.GetEntDisPianta(), OriginX, e)
        End If
        ' The output always fits on a single page.
        e.HasMorePages = False

    End Sub

    Private Function RealToPrinterX(ByVal CoordX As Double, _
                                 ByVal OrigX As Single) As Single
        ' With scale 1:200 and FattUniMis 1000, a point 50 units right of MinX lands 250 mm right
        ' of the origin.
        RealToPrinterX = CSng(OrigX + ((CoordX - MinX) / ScalaStampa) * FattUniMis)
    End Function

    Private Function RealToPrinterY(ByVal CoordY As Double, _
                                 ByVal OrigY As Single) As Single
        ' Y is measured down from MaxY because page Y grows downward, so the top edge of the
        ' limits sits on the origin.
        RealToPrinterY = CSng(OrigY + ((MaxY - CoordY) / ScalaStampa) * FattUniMis)
    End Function

End Class
