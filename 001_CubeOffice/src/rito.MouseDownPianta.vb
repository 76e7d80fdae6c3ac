Imports CubeDoc.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm


    'Buffer per il Cad
    'Buffer x la pianta

    'Usato per il comando Pan

    'Usati al momento per il Pan

#Region "Mouse"

    ''' <summary>
    ''' The first click while ThpFinCAD is not 1 only activates the plan view and redraws it. The
    ''' click itself is not handled.
    ''' </summary>
    Private Sub PicCADPianta_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCADPianta.MouseDown

        'Inizializzo il CAD ed in base alla modalità chiamo la routine apposita

        If ThpFinCAD <> CAD_PIANTA Then '<============ SOLO PIANTA

            If ThpFinCAD = 2 Then '<============ VERIFICO SE CI SONO UNA O PIU' FIN IN MODALITA COMANDO
                ResettaComandi()
            End If

            ThpFinCAD = CAD_PIANTA '<============ SOLO PIANTA
            FattoreGraficaPianta()
            InizializzaVista(0)
            DisegnaGrafica(BufferGraphicPianta, False, False) '<===== Interattiva = False, i reticoli vengono gestiti diversamente in modalità grafica
            Exit Sub

        End If

        'Else THP FIN CAD = 1  OVVERO PIANTA
        If e.Button = System.Windows.Forms.MouseButtons.Middle Or (e.Button = System.Windows.Forms.MouseButtons.Left And VarCmdP = MsgLoader.GetMsg(1095)) Then
            ' The current extents are saved so that panning is measured from where the drag
            ' started.
            PanDin = True
            PZoom.x = e.X
            PZoom.y = e.Y
            minX_din = minX
            minY_din = minY
            maxX_din = maxX
            maxY_din = maxY
            Me.PicCADPianta.Cursor = Windows.Forms.Cursors.Hand

        ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then

            Dim Comando As String

            ' The decimal separator is forced to "." because "," separates X from Y. For example,
            ' 12,5 and 3,25 become "12.5,3.25".
            Comando = Me.ScreenToRealX(e.X).ToString.Replace(",", ".") & "," & Me.ScreenToRealY(e.Y).ToString.Replace(",", ".")

            If VarCmdP = "" Then
                'posso gestire gli oggetti elementari
                GestioneGrips(e)

            ElseIf VarCmdP = MsgLoader.GetMsg(492) And VarCmdS = 4 Then
                ' Text typed in the command line is sent before the clicked point, so it is
                ' handled first.
                Comando = Me.RigaComando.Text.Trim

                'AGGIUNTO 26 FEB 09 - VEDERE PUNTO ZERO PER ALLINEAMENTI
                If Comando <> "" Then

                    Me.ScrClick.X = e.X
                    Me.ScrClick.Y = e.Y
                    Me.InviaComando(Comando, False) 'prima non c'era il <FALSE>

                    Comando = ""
                    Me.RigaComando.Text = ""
                End If

                ' The clicked point is rebuilt here because Comando was overwritten by the typed
                ' text.
                Comando = Me.ScreenToRealX(e.X).ToString.Replace(",", ".") & "," & Me.ScreenToRealY(e.Y).ToString.Replace(",", ".")

                Dim P1corr As co3d
                Dim P1bull As Short
                Dim coo As Double = 0
                Dim offset As String = ""

                If EstraiCoordinate(Comando, P1corr, P1bull, coo, offset) Then
                    P1Click = P1corr
                    ' The cross is drawn only when P1bull is 0.
                    If P1bull = 0 Then
                        DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                    End If
                End If

            ElseIf VarCmdS > 0 Then
                ' ScrClick is set before InviaComando, so it holds this click's pixel position
                ' during the call.
                Me.ScrClick.X = e.X
                Me.ScrClick.Y = e.Y
                Me.InviaComando(Comando, False) 'prima non c'era il <FALSE>

            End If

        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
            TastoDestroMouse(e)
        End If

    End Sub


#End Region

End Class
