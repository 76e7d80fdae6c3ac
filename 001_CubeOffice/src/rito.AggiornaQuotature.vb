' Runs a two-step command on plan entities: in step 1 the user selects them, and in step 2 the
' apply message rebuilds each selected entity of type 12 or 14 from the current settings. Before
' any change it writes an undo header, then fills in the IndRecCad value after the loop, redraws,
' and returns to step 1.
Imports CubeDoc

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Aggiornamento delle quotature e degli elevamenti"

    Private Sub AggiornaQuotature(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)

        If VarCmdS = 1 Then

            'Selezione anche delle quotature sovrapposte
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)

        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then 'applica

            'elaborazione della quotatura
            Dim IndRecCad As Integer
            ReindirFileUndo()
            MemUndo.Write(CShort(55))
            MemUndo.Write(ThpFinCAD)
            ' Leaves four bytes blank to hold the IndRecCad value, which is only known after the
            ' loop.
            MemUndo.Seek(4, System.IO.SeekOrigin.Current)
            IndRecCad = 0
            With entGrafiche
                For I As Integer = 1 To .GetCount
                    Dim EntCorr As CubeDoc.Types.Disegno = .EntDisPiantaByIndex(I)
                    If EntCorr.Sel Then
                        Select Case EntCorr.Tipo
                            Case 12
                                ' Undo data is stored before the entity is modified, so the record
                                ' keeps its previous state.
                                MemorizzaDatiUndoCAD(IndRecCad, EntCorr, I)
                                MemorizzaVariabiliQuotatura(EntCorr)
                                CostruisciQuotatura(EntCorr)
                            Case 14 ' quotatura altimetrica
                                MemorizzaDatiUndoCAD(IndRecCad, EntCorr, I)
                                EntCorr.TipoLin = DMTpSimbQt
                                ' The text height is divided by 1000, so 2500 becomes 2.5.
                                EntCorr.Vertex(0).x = DMHText / 1000
                                EntCorr.Vertex(0).y = DMSimbQt
                                EntCorr.StriNomi = DMFont
                                CostruisciQuotaturaAltim(EntCorr, EntCorr.Stri)

                        End Select
                        ' Every selected entity is deselected, including types other than 12 and
                        ' 14, which are left unchanged.
                        EntCorr.Sel = False
                    End If
                Next
            End With
            ' This has to run before Close, while the stream is still writable.
            MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
            MemUndo.Write(IndRecCad)
            MemUndo.Close()

            RigeneraGrafica(False)

            LblIstruz.Text = MsgLoader.GetMsg(1211)
            VarCmdS = 1
            VarCmdOpDef = MsgLoader.GetMsg(601)
        End If

    End Sub

#End Region

End Class
