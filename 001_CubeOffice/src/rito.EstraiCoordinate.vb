Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    'variabili globali private

    ''' <summary>
    ''' Hides all option buttons, resets their colour and hides the layer and code lists.
    ''' CreaPulsantiOpzione only makes buttons visible and never hides them.
    ''' </summary>
    Private Sub NascondiPulsantiOpzione()
        'Controllo se già esistono Pulsanti e li nascondo per poi ricrearli successivamente
        btnOpCAD1.Visible = False
        btnOpCAD2.Visible = False
        btnOpCAD3.Visible = False
        btnOpCAD4.Visible = False
        btnOpCAD5.Visible = False

        btnOpCAD1.ForeColor = SystemColors.ControlText
        btnOpCAD2.ForeColor = SystemColors.ControlText
        btnOpCAD3.ForeColor = SystemColors.ControlText
        btnOpCAD4.ForeColor = SystemColors.ControlText
        btnOpCAD5.ForeColor = SystemColors.ControlText

        'rimuovo lista default layer e codici
        LblListDescr.Visible = False
        ListDescrizioni.Visible = False
        LblListCode.Visible = False
        ListCodici.Visible = False

    End Sub

    'esegue lettura raggruppamenti opzione su titolo form per visualizzazione pulsanti menu
    Private Sub CreaPulsantiOpzione(ByVal StriOp As String)
        'Eseguo Controllo Esistenza Pulsante e se necessario lo creo 
        Dim Adef, Bdef As Short

        ' The first option in braces goes to button 1 in the highlight colour, and up to four
        ' options in square brackets go to buttons 2 to 5. For example "{Fine}[Chiudi][Annulla]"
        ' fills buttons 1, 2 and 3.
        If StriOp.IndexOf("{") = -1 And StriOp.IndexOf("[") = -1 Then
            'esco non ho trovato opzioni da visualizzare
        Else
            'ho trovato almeno un delimitatore quindi controllo se è vuoto un extratext∙txt
            Adef = StriOp.IndexOf("{")
            Bdef = StriOp.IndexOf("}")
            If ((Adef >= 0) And (Bdef >= 0)) Then
                If Bdef > Adef Then
                    btnOpCAD1.Text = StriOp.Substring((Adef + 1), Bdef - Adef - 1)
                    btnOpCAD1.ForeColor = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(1)
                    btnOpCAD1.Visible = True
                    ' Each matched option is cut from the string so that the next search finds the
                    ' following bracket pair.
                    StriOp = StriOp.Substring(Bdef + 1)
                End If
            End If
            If StriOp.IndexOf("{") = -1 And StriOp.IndexOf("[") = -1 Then
                'esco non ho trovato opzioni da visualizzare
            Else
                Adef = StriOp.IndexOf("[")
                Bdef = StriOp.IndexOf("]")
                If ((Adef >= 0) And (Bdef >= 0)) Then
                    If Bdef > Adef Then
                        btnOpCAD2.Text = StriOp.Substring((Adef + 1), Bdef - Adef - 1)
                        btnOpCAD2.Visible = True
                        StriOp = StriOp.Substring(Bdef + 1)
                    End If
                End If
                If StriOp.IndexOf("{") = -1 And StriOp.IndexOf("[") = -1 Then
                    'esco non ho trovato opzioni da visualizzare
                Else
                    Adef = StriOp.IndexOf("[")
                    Bdef = StriOp.IndexOf("]")
                    If ((Adef >= 0) And (Bdef >= 0)) Then
                        If Bdef > Adef Then
                            btnOpCAD3.Text = StriOp.Substring((Adef + 1), Bdef - Adef - 1)
                            btnOpCAD3.Visible = True
                            StriOp = StriOp.Substring(Bdef + 1)
                        End If
                    End If
                    If StriOp.IndexOf("{") = -1 And StriOp.IndexOf("[") = -1 Then
                        'esco non ho trovato opzioni da visualizzare
                    Else
                        Adef = StriOp.IndexOf("[")
                        Bdef = StriOp.IndexOf("]")
                        If ((Adef >= 0) And (Bdef >= 0)) Then
                            If Bdef > Adef Then
                                btnOpCAD4.Text = StriOp.Substring((Adef + 1), Bdef - Adef - 1)
                                btnOpCAD4.Visible = True
                                StriOp = StriOp.Substring(Bdef + 1)
                            End If
                        End If
                        If StriOp.IndexOf("{") = -1 And StriOp.IndexOf("[") = -1 Then
                            'esco non ho trovato opzioni da visualizzare
                        Else
                            Adef = StriOp.IndexOf("[")
                            Bdef = StriOp.IndexOf("]")
                            If ((Adef >= 0) And (Bdef >= 0)) Then
                                If Bdef > Adef Then
                                    btnOpCAD5.Text = StriOp.Substring((Adef + 1), Bdef - Adef - 1)
                                    btnOpCAD5.Visible = True
                                    StriOp = StriOp.Substring(Bdef + 1)
                                End If
                            End If
                            ' Options after the fifth are not shown.
                            If StriOp.IndexOf("{") = -1 And StriOp.IndexOf("[") = -1 Then
                            Else
                                'ho ancora opzioni ma non le visualizzo per non ingombrare la form
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub UpdateLogComandi(ByVal StriCmd As String)
        'comincio a fare il log dei comandi da attivare con registrazione automatica su file 
        'della sequenza utilizzata.....sarà utile per i tutorial future
        Dim Comando As String = var_global.ZalvoroTempDir & "\" & MsgLoader.GetMsg(1400) & ".txt"

        ' The log is opened in append mode, so every command adds a line to the same file in the
        ' temp folder.
        Dim STRow As New System.IO.StreamWriter(Comando, True)

        ' An empty StriCmd logs the main command and the prompt; otherwise it logs the prompt and
        ' the typed reply, for example "[14:05:09] prompt -> 10,20".
        If StriCmd = "" Then
            STRow.WriteLine("[" & Format(Now, "HH:mm:ss") & "] " & VarCmdP & " -> " & LblIstruz.Text)
        Else
            STRow.WriteLine("[" & Format(Now, "HH:mm:ss") & "] " & LblIstruz.Text & " -> " & StriCmd)
        End If

        STRow.Close()
        STRow.Dispose()

    End Sub

    ''' <summary>
    ''' Estrae Coordinate e restituisce la corrispondenza
    ''' </summary>
    ''' <param name="StriCmd"></param>
    ''' <param name="CoordImp"></param>
    ''' <param name="ValTipoSnap"></param>
    ''' <param name="DistImp"></param>
    ''' <param name="NomePtoTopo">se definito richiede la restituzione del nome punto topografico</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EstraiCoordinate(ByVal StriCmd As String, ByRef CoordImp As co3d, ByRef ValTipoSnap As Short, _
                                      Optional ByRef DistImp As Double = 0, _
                                      Optional ByRef NomePtoTopo As String = "") As Boolean

        Dim LeggiCordPC As System.Drawing.Point
        Dim RelAbs, Num_Estr, ZValDaImp As Short
        Dim LenRRisul, LenVer, AngDaRotazAssCor As Double
        Dim RelAbs2 As Boolean
        Dim fontSnap As Font
        Dim ValoreCoordRuotate As co2d
        Dim dbProgetto As CubeDoc.CubeDocument
        Dim dbLayers As CubePuntiTopo

        'inizializzo i parametri per l'istruzione seno e coseno
        Dim ZalvoroPrSen As Double = Math.Sin(AngOriz * Math.PI / 200.0)
        Dim ZalvoroPrCos As Double = Math.Cos(AngOriz * Math.PI / 200.0)
        'inizializzo i parametri per il seno e coseno x i nuovi punti 3d
        Dim ZalvoroPdSen As Double = Math.Sin(AngVert * Math.PI / 200.0)
        Dim ZalvoroPdCos As Double = Math.Cos(AngVert * Math.PI / 200.0)

        Dim NumPt As Integer

        dbProgetto = var_global.getActiveDocument
        dbProgetto.GetLayers()

        dbLayers = dbProgetto.GetPuntiTopo

        ' The table keyword is compared in lower case. This branch is the only path that returns
        ' False, when the selection is cancelled (NumPt = 0).
        If StriCmd.ToLower = MsgLoader.GetMsg(1070) Then
            'visualizzo tabella punti e ne seleziono 1
            SelezionaPuntoConTabella(NumPt)
            If NumPt > 0 Then
                Dim PtoTopo1 As CubeDoc.CubePuntoTopo = dbLayers.PointByIndex(NumPt)
                NomePtoTopo = PtoTopo1.Nome
                CoordImp = PtoTopo1.Pos
                EstraiCoordinate = True
            Else
                'scelta annullata 
                EstraiCoordinate = False
            End If
            Exit Function
        Else
            ' View 1 is the plan and view 3 the 3D view. Each reads the cursor relative to its own
            ' picture box; view 2 draws on a flat plane with z = 0.
            If var_global.ZalvoroFinCAD = 1 Then
                LeggiCordPC = Me.PicCADPianta.PointToClient(System.Windows.Forms.Cursor.Position)
            ElseIf var_global.ZalvoroFinCAD = 3 Then
                LeggiCordPC = Me.PicCAD3D.PointToClient(System.Windows.Forms.Cursor.Position)
            End If
            'verifico sintassi del comando immediato
            If StriCmd.StartsWith("@") Then
                ' A leading "@" makes the input relative to P1Click and is removed before parsing.
                StriCmd = StriCmd.Substring(1)
                RelAbs2 = True
            Else
                RelAbs2 = False
            End If
            ' A "<" or ">" turns the input into polar form and is then swapped for the field
            ' separator. It is recognised only when it is not the first character, so "10<50" is
            ' polar but "<50" is not.
            If StriCmd.IndexOf("<") > 0 Then
                StriCmd = StriCmd.Replace("<", ",")
                RelAbs = 1
            ElseIf StriCmd.IndexOf(">") > 0 Then
                StriCmd = StriCmd.Replace(">", ",")
                RelAbs = 2
            Else
                RelAbs = 0
            End If
            'Eseguo estrazione caratteri solo se nn ho già inserito dati da tastiera 
            'in questo caso li controllo estraendoli
            Num_Estr = var_global.estrai(",", StriCmd)
            'resetto valore quota default
            ZValDaImp = 0
            ' Two or more fields mean a point and one field means a distance. Val reads "." as the
            ' decimal separator and returns 0 for text that does not start with a number, so the
            ' comma can only separate fields. DistImp is cleared here so callers can tell a typed
            ' point from a typed distance.
            If Num_Estr >= 2 Then
                'coordinate
                DistImp = 0
                CoordImp.x = Val(var_global.StrEstr(0))
                CoordImp.y = Val(var_global.StrEstr(1))
                If var_global.ZalvoroFinCAD = 1 Or var_global.ZalvoroFinCAD = 3 Then
                    If Num_Estr = 3 Then
                        CoordImp.z = Val(var_global.StrEstr(2))
                    Else
                        ' Without a typed z, the point starts at Elevazione. ModoQuota 1, 3 and 4
                        ' then replace it from a 3D face, the active DEM or the active plane, and
                        ' set ZValDaImp, which chooses the label drawn next to the point further
                        ' down.
                        CoordImp.z = Elevazione
                        If ModoQuota = 1 Then
                            'carico modalita per quota da faccia 3d
                            QuotaDaFaccia3D(CoordImp, ZValDaImp)
                        End If
                        If ModoQuota = 3 Then
                            'carico modalita per quota da piano attivo
                            QuotaDaDEMAttivo(CoordImp, ZValDaImp)
                        End If
                        If ModoQuota = 4 Then
                            'carico modalita per quota da piano attivo
                            QuotaDaPianoAttivo(CoordImp, ZValDaImp)
                        End If
                    End If
                ElseIf var_global.ZalvoroFinCAD = 2 Then
                    'disegno piano
                    CoordImp.z = 0
                End If
                'SE RELATIVO ALL'ULTIMO PUNTO SELEZIONATO
                If RelAbs2 Then
                    ' A relative Cartesian offset is rotated by RotazAssi before it is added to
                    ' P1Click. With RotazAssi = 0, "@3,4" from P1Click (10,20) gives (13,24).
                    If RelAbs = 0 Then
                        ValoreCoordRuotate.x = P1Click.x + CoordImp.x * Math.Cos(-RotazAssi) + CoordImp.y * Math.Sin(-RotazAssi)
                        ValoreCoordRuotate.y = P1Click.y - CoordImp.x * Math.Sin(-RotazAssi) + CoordImp.y * Math.Cos(-RotazAssi)
                        CoordImp.x = ValoreCoordRuotate.x
                        CoordImp.y = ValoreCoordRuotate.y
                        ' With "@", a typed third value is a height difference from P1Click.z.
                        ' Without it the point keeps P1Click.z, which replaces any Elevazione or
                        ' ModoQuota height set above.
                        If Num_Estr = 3 Then
                            CoordImp.z = CoordImp.z + P1Click.z
                        Else
                            CoordImp.z = P1Click.z
                        End If
                    ElseIf RelAbs = 1 Then
                        ' In relative polar input the order is reversed: "@10<50" means distance
                        ' 10 at angle 50. The axis rotation RotazAssi is subtracted from the angle
                        ' so the direction follows the rotated axes.
                        AngDaRotazAssCor = var_global.UAngToRad(CoordImp.y)
                        LenVer = CoordImp.x
                        CoordImp.x = P1Click.x + LenVer * Math.Sin(AngDaRotazAssCor - RotazAssi)
                        CoordImp.y = P1Click.y + LenVer * Math.Cos(AngDaRotazAssCor - RotazAssi)
                        If Num_Estr = 3 Then
                            CoordImp.z = CoordImp.z + P1Click.z
                        Else
                            CoordImp.z = P1Click.z
                        End If
                    ElseIf RelAbs = 2 Then
                        ' ">" negates the angle, so the direction turns the opposite way from "<"
                        ' for the same typed value.
                        AngDaRotazAssCor = var_global.UAngToRad(CoordImp.y) * -1
                        LenVer = CoordImp.x
                        CoordImp.x = P1Click.x + LenVer * Math.Sin(AngDaRotazAssCor - RotazAssi)
                        CoordImp.y = P1Click.y + LenVer * Math.Cos(AngDaRotazAssCor - RotazAssi)
                        If Num_Estr = 3 Then
                            CoordImp.z = CoordImp.z + P1Click.z
                        Else
                            CoordImp.z = P1Click.z
                        End If
                    End If
                Else
                    ' In absolute polar input the angle comes first and the distance second. For
                    ' example "50<10" places the point 10 units from the origin at angle 50, with
                    ' x from Sin and y from Cos, so the angle is measured from the +Y axis.
                    If RelAbs = 1 Then
                        AngDaRotazAssCor = var_global.UAngToRad(CoordImp.x)
                        LenVer = CoordImp.y
                        CoordImp.x = LenVer * Math.Sin(AngDaRotazAssCor)
                        CoordImp.y = LenVer * Math.Cos(AngDaRotazAssCor)
                        'prendo anche valore quota
                        If var_global.ZalvoroFinCAD = 1 Or var_global.ZalvoroFinCAD = 3 Then
                            CoordImp.z = Elevazione
                            If ModoQuota = 1 Then
                                'carico modalita per quota da faccia 3d
                                QuotaDaFaccia3D(CoordImp, ZValDaImp)
                            End If
                            If ModoQuota = 3 Then
                                'carico modalita per quota da piano attivo
                                QuotaDaDEMAttivo(CoordImp, ZValDaImp)
                            End If
                            If ModoQuota = 4 Then
                                'carico modalita per quota da piano attivo
                                QuotaDaPianoAttivo(CoordImp, ZValDaImp)
                            End If
                        ElseIf var_global.ZalvoroFinCAD = 2 Then
                            CoordImp.z = 0
                        End If
                    ElseIf RelAbs = 2 Then
                        AngDaRotazAssCor = var_global.UAngToRad(CoordImp.x) * -1
                        LenVer = CoordImp.y
                        CoordImp.x = LenVer * Math.Sin(AngDaRotazAssCor)
                        CoordImp.y = LenVer * Math.Cos(AngDaRotazAssCor)
                        'prendo anche valore quota
                        If var_global.ZalvoroFinCAD = 1 Or var_global.ZalvoroFinCAD = 3 Then
                            CoordImp.z = Elevazione
                            If ModoQuota = 1 Then
                                'carico modalita per quota da faccia 3d
                                QuotaDaFaccia3D(CoordImp, ZValDaImp)
                            End If
                            If ModoQuota = 3 Then
                                'carico modalita per quota da piano attivo
                                QuotaDaDEMAttivo(CoordImp, ZValDaImp)
                            End If
                            If ModoQuota = 4 Then
                                'carico modalita per quota da piano attivo
                                QuotaDaPianoAttivo(CoordImp, ZValDaImp)
                            End If
                        ElseIf var_global.ZalvoroFinCAD = 2 Then
                            CoordImp.z = 0
                        End If
                    End If
                End If
            Else
                'lunghezza
                LenRRisul = Val(var_global.StrEstr(0))
                ' A single value is a length measured from P1Click toward the mouse position, so
                ' P1Click must already hold the previous point.
                DistImp = LenRRisul

                If var_global.ZalvoroFinCAD = 1 Then
                    'leggo poszioni coordinate x e y reali
                    Dim ValXReale, ValYReale As Double

                    Dim RisAz As Double
                    ValXReale = ScreenToRealX(LeggiCordPC.X)
                    ValYReale = ScreenToRealY(LeggiCordPC.Y)
                    'controllo se angolo è 90° possibile lo tolgo e riposiziono solo la z quota
                    'lo posso fare solo se nn agisco su un punto Volumetrico
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, ValXReale, ValYReale, CoordImp.z, 0)

                    ValXReale -= P1Click.x
                    ValYReale -= P1Click.y
                    ' x uses Sin and y uses Cos, so RisAz is treated as measured from the +Y axis.
                    ' The new point is LenRRisul along the line from P1Click through the cursor.
                    fCAD.Azimut(ValXReale, ValYReale, RisAz)
                    CoordImp.x = P1Click.x + LenRRisul * Math.Sin(RisAz)
                    CoordImp.y = P1Click.y + LenRRisul * Math.Cos(RisAz)
                ElseIf var_global.ZalvoroFinCAD = 3 Then
                    ' In the 3D view the cursor is first projected onto the plan at Elevazione,
                    ' using the viewing distance and the two view angles, before the direction is
                    ' taken.
                    Dim ValXReale, ValYReale, Az3D As Double
                    'considero spostamento lungo la pianta in base alla direzione monitor la rotazione degli assi
                    From2Dto3D(DistPtoVis, ZalvoroPrSen, ZalvoroPdSen, ZalvoroPrCos, ZalvoroPdCos, _
                               ScreenToRealX3D(LeggiCordPC.X), ScreenToRealY3D(LeggiCordPC.Y), Elevazione, _
                               ValXReale, ValYReale, CoordImp.z)
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, ValXReale, ValYReale, CoordImp.z, 0)


                    ValXReale -= P1Click.x
                    ValYReale -= P1Click.y
                    fCAD.Azimut(ValXReale, ValYReale, Az3D)
                    CoordImp.x = P1Click.x + LenRRisul * Math.Sin(Az3D)
                    CoordImp.y = P1Click.y + LenRRisul * Math.Cos(Az3D)
                End If
            End If

            fontSnap = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            If SnapOggetto Then
                'controllo attivazione SnapOggetto 
                If var_global.ZalvoroFinCAD = 1 And SiSimboloOsnap() Then
                    'simbolo presente e pianta attiva
                    NumPt = 0
                    Dim H As Integer = 0
                    ' Object snap in plan searches around the computed point, converted back to
                    ' screen pixels, and not around the mouse.
                    LeggiCordPC.X = CInt(RealToScreenX(CoordImp.x))
                    LeggiCordPC.Y = CInt(RealToScreenY(CoordImp.y))
                    CoordByOsnap(NumPt, H, CoordImp, ValTipoSnap, True, LeggiCordPC)
                    ' ValTipoSnap = 2 means a topographic point was hit, and NumPt is its index,
                    ' which is used to return its name.
                    If ValTipoSnap = 2 Then
                        Dim PtoTopo1 As CubeDoc.CubePuntoTopo = dbLayers.PointByIndex(NumPt)
                        NomePtoTopo = PtoTopo1.Nome
                    End If
                ElseIf var_global.ZalvoroFinCAD = 3 And SiSimboloOsnap() Then
                    'simbolo preente e face 3d attivo
                    NumPt = 0
                    Dim H As Integer = 0
                    ' In 3D the snap search uses the cursor position read at the start, not the
                    ' computed point.
                    CoordByOsnap3D(NumPt, H, CoordImp, ValTipoSnap, True, LeggiCordPC)
                    If ValTipoSnap = 2 Then
                        Dim PtoTopo1 As CubeDoc.CubePuntoTopo = dbLayers.PointByIndex(NumPt)
                        NomePtoTopo = PtoTopo1.Nome
                    End If
                End If
                ' When no snap applied, the plan view labels the height source chosen by
                ' ModoQuota, 10 pixels right of and 15 pixels above the point.
                If ValTipoSnap = 0 Then
                    'significa che la punta della freccia magnetica è attiva in altro modo
                    If var_global.ZalvoroFinCAD = 1 Then
                        If ZValDaImp = 1 Then
                            'considerazione dimensione scritta rispetto a scala 100%
                            BufferGraphicPianta.DrawString(MsgLoader.GetMsg(1663), fontSnap, Brushes.Cyan, _
                                                           RealToScreenX(CoordImp.x) + 10, RealToScreenY(CoordImp.y) - 15)
                        ElseIf ZValDaImp = 2 Then
                            'considerazione dimensione scritta rispetto a scala 100%
                            BufferGraphicPianta.DrawString(MsgLoader.GetMsg(1664), fontSnap, Brushes.Cyan, _
                                                           RealToScreenX(CoordImp.x) + 10, RealToScreenY(CoordImp.y) - 15)
                        ElseIf ZValDaImp = 3 Then
                            'considerazione dimensione scritta rispetto a scala 100%
                            BufferGraphicPianta.DrawString(MsgLoader.GetMsg(1665), fontSnap, Brushes.Cyan, _
                                                           RealToScreenX(CoordImp.x) + 10, RealToScreenY(CoordImp.y) - 15)
                        ElseIf ZValDaImp = 4 Then
                            'considerazione dimensione scritta rispetto a scala 100%
                            BufferGraphicPianta.DrawString(MsgLoader.GetMsg(1666), fontSnap, Brushes.Cyan, _
                                                           RealToScreenX(CoordImp.x) + 10, RealToScreenY(CoordImp.y) - 15)
                        End If
                    End If
                End If
            Else
                'tipovaldasnap = 0 e attivo posizionamento su quota
                ValTipoSnap = 0
                ' With object snap off, ValTipoSnap is always returned as 0.
                If var_global.ZalvoroFinCAD = 1 Then
                    If ZValDaImp = 1 Then
                        'considerazione dimensione scritta rispetto a scala 100%
                        BufferGraphicPianta.DrawString(MsgLoader.GetMsg(1663), fontSnap, Brushes.Cyan, _
                                                       RealToScreenX(CoordImp.x) + 10, RealToScreenY(CoordImp.y) - 15)
                    ElseIf ZValDaImp = 2 Then
                        'considerazione dimensione scritta rispetto a scala 100%
                        BufferGraphicPianta.DrawString(MsgLoader.GetMsg(1664), fontSnap, Brushes.Cyan, _
                                                       RealToScreenX(CoordImp.x) + 10, RealToScreenY(CoordImp.y) - 15)
                    ElseIf ZValDaImp = 3 Then
                        'considerazione dimensione scritta rispetto a scala 100%
                        BufferGraphicPianta.DrawString(MsgLoader.GetMsg(1665), fontSnap, Brushes.Cyan, _
                                                       RealToScreenX(CoordImp.x) + 10, RealToScreenY(CoordImp.y) - 15)
                    ElseIf ZValDaImp = 4 Then
                        'considerazione dimensione scritta rispetto a scala 100%
                        BufferGraphicPianta.DrawString(MsgLoader.GetMsg(1666), fontSnap, Brushes.Cyan, _
                                                       RealToScreenX(CoordImp.x) + 10, RealToScreenY(CoordImp.y) - 15)
                    End If
                End If
            End If
            fontSnap.Dispose()
            EstraiCoordinate = True
        End If

    End Function

    Private Sub AnnullaComando()
        Dim UAAz As undo
        'comincio a fare il log dei comandi da attivare con registrazione automatica su file 
        'della sequenza utilizzata.....sarà utile per i tutorial future
        'SolImp(213)=annulla
        Call UpdateLogComandi(MsgLoader.GetMsg(213))
        ' The undo is logged before it runs, so the log keeps the request even if the undo fails.
        UAAz = New undo

        UAAz.annulla_azione()

        ' Project bookkeeping is refreshed only in the plan and 3D views; the graphics are
        ' regenerated in every view.
        If var_global.ZalvoroFinCAD = 1 Or var_global.ZalvoroFinCAD = 3 Then
            AggiornaAutoGestioneProgetto()
        End If
        RigeneraGrafica(False)
        RefreshScreen()

    End Sub


    Private Sub PolarOnOff()
        ' In each toggle a dark label background means the mode is on and the default colours mean
        ' it is off.
        If PuntPolare = True Then
            PuntPolare = False
            LblPolar.BackColor = SystemColors.Control
            LblPolar.ForeColor = SystemColors.ControlText
        ElseIf PuntPolare = False Then
            PuntPolare = True
            LblPolar.BackColor = SystemColors.ControlDarkDark
            LblPolar.ForeColor = SystemColors.ControlLightLight
        End If
    End Sub

    Private Sub OrtoOnOff()
        If Ortho = True Then
            Ortho = False
            LblOrto.BackColor = SystemColors.Control
            LblOrto.ForeColor = SystemColors.ControlText
        ElseIf Ortho = False Then
            Ortho = True
            LblOrto.BackColor = SystemColors.ControlDarkDark
            LblOrto.ForeColor = SystemColors.ControlLightLight
        End If
    End Sub


    Private Sub OsnapOnOff()
        If SnapOggetto = True Then
            SnapOggetto = False
            LblOsnap.BackColor = SystemColors.Control
            LblOsnap.ForeColor = SystemColors.ControlText
        ElseIf SnapOggetto = False Then
            SnapOggetto = True
            LblOsnap.BackColor = SystemColors.ControlDarkDark
            LblOsnap.ForeColor = SystemColors.ControlLightLight
        End If

    End Sub

    Private Sub SpessVideoOnOff()
        If SpessoriVideo = True Then
            SpessoriVideo = False
            lblSpessVideo.BackColor = SystemColors.Control
            lblSpessVideo.ForeColor = SystemColors.ControlText
            ' Both states regenerate the graphics because the line weights shown depend on this
            ' flag.
            RigeneraGrafica(False)
        ElseIf SpessoriVideo = False Then
            SpessoriVideo = True
            lblSpessVideo.BackColor = SystemColors.ControlDarkDark
            lblSpessVideo.ForeColor = SystemColors.ControlLightLight
            RigeneraGrafica(False)
        End If
    End Sub

    Private Sub ParametraturaOnOff()
        ' The parametric flag lives in var_global, so it is shared beyond this form.
        If var_global.ParamOnOff = False Then
            var_global.ParamOnOff = True
            lblOpParam.BackColor = SystemColors.ControlDarkDark
            lblOpParam.ForeColor = SystemColors.ControlLightLight
            RigeneraGrafica(False)
        ElseIf var_global.ParamOnOff = True Then
            var_global.ParamOnOff = False
            lblOpParam.BackColor = SystemColors.Control
            lblOpParam.ForeColor = SystemColors.ControlText
            RigeneraGrafica(False)
        End If
    End Sub

    Private Sub AttivaDisattivaSnapOggetto()
        'cerco se esiste almeno un valore che è in snap oggetto
        'se lo trovo vuol dire che lo dovrò disabilitare
        'se non lo attivo...
        Dim ZalvoroConta As Short
        ' Slots 1 to 14 are checked and slot 0 is not, so Osnap needs at least 15 elements. Object
        ' snap is on when any one slot is on.
        For ZalvoroConta = 1 To 14
            If Osnap(ZalvoroConta) = True Then
                SnapOggetto = True
                LblOsnap.BackColor = SystemColors.ControlDarkDark
                LblOsnap.ForeColor = SystemColors.ControlLightLight
                Exit Sub
            End If
        Next
        SnapOggetto = False
        LblOsnap.BackColor = SystemColors.Control
        LblOsnap.ForeColor = SystemColors.ControlText
    End Sub


End Class
