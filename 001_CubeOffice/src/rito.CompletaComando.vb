' Routes a pending drawing command to the routine that carries it out. CompletaComando compares
' the shared command name VarCmdP against localized message strings, plus a few fixed literal
' names. It handles the three zoom commands inline by changing the visible extent and scale factor
' of the active view: plan, the view whose ThpFinCAD value is 2, or 3D. Every other command goes
' to a dedicated routine, which receives StriCmd and often the plan drawing structure of the
' active document. Many editing commands run only when the plan or 3D view is active.
Imports System.IO
Imports System.IO.Path
Imports System.Double
Imports System.Math
Imports System.Globalization.CultureInfo
Imports AppDraw
Imports ICSharpCode.SharpZipLib.Zip
Imports CaratteristichePuntiGPS
Imports System.Data.SQLite
Imports atc
Imports TVComp
Imports CubeOffice.dati
Imports CubeOffice.Quotatura
Imports Utility.Filepath
Imports Utility.ScreenCapture
Imports Utility.Geo
Imports Utility.GeoPolygon
Imports Utility.GeoLines
Imports Utility.GeoClasses
Imports Utility.Projection
Imports Utility.LocalMetricProjection
Imports Utility.VariaMathLibrary
Imports Utility.WindowSystem


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Finishes the current command. The choice of branch comes from the shared field VarCmdP, not
    ''' from StriCmd; StriCmd is only passed on to the chosen routine. Select Case evaluates the
    ''' case expressions from the top at every call, so each GetMsg lookup above a match runs first.
    ''' If two message ids give the same text in the loaded language, the earlier case wins.
    ''' </summary>
    Private Sub CompletaComando(ByVal StriCmd As String)

        Dim StruttDisPianta As CubeDoc.CubeEntDisPianta

        ' This is fetched before the Select, so an active document must exist even for commands
        ' that never use this structure, such as zooms and raster commands.
        StruttDisPianta = getActiveDocument.GetEntDisPianta


        ' Most command names are localized texts from MsgLoader, so a match depends on the loaded
        ' language. The contour and pregeo names further down are fixed strings and match in any
        ' language.
        Select Case VarCmdP


            ' Zoom all fits the whole extent of the active view into its window. In the 3D view,
            ' TrovaEstremiReali runs first, and then TrovaMaxMin refreshes the Min/Max bounds that
            ' the scale computation below reads.
            Case MsgLoader.GetMsg(1088)   'zoom tutto
                If ThpFinCAD = CAD_3D Then
                    TrovaEstremiReali()
                End If
                ' The plan view gets its scale from FattoreScalaPixel. The other two views compute
                ' their scale inline below.
                If ThpFinCAD = CAD_PIANTA Then
                    TrovaMaxMin(ThpFinCAD)
                    FattoreScalaPixel()
                ElseIf ThpFinCAD = 2 Then
                    TrovaMaxMin(ThpFinCAD)
                    ' This keeps the smaller of the two axis ratios, so the extent fits on both
                    ' axes with a 10-pixel margin. Example: FinXSez=810 and FinYSez=610 with an X
                    ' range of 200 and a Y range of 100 give 800/200=4 and 600/100=6. Since 4 >= 6
                    ' is false, FattScreenSez becomes 4, and the Y axis shows 400 of its 600
                    ' pixels.
                    If (FinXSez - 10) / (MaxXSez - MinXSez) >= (FinYSez - 10) / (MaxYSez - MinYSez) Then
                        FattScreenSez = (FinYSez - 10) / (MaxYSez - MinYSez)
                    Else
                        FattScreenSez = (FinXSez - 10) / (MaxXSez - MinXSez)
                    End If
                ElseIf ThpFinCAD = CAD_3D Then
                    TrovaMaxMin(ThpFinCAD)
                    ' This uses the same smaller-ratio rule as the section branch, applied to the
                    ' 3D window size and bounds.
                    If (FinX3D - 10) / (MaxX3D - MinX3D) >= (FinY3D - 10) / (MaxY3D - MinY3D) Then
                        FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
                    Else
                        FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
                    End If
                End If
            ' Zoom in moves every edge of the visible window inward by FattZoom/FattScreen world
            ' units. That is the distance FattZoom pixels cover at the current scale, so each step
            ' is a fixed on-screen amount at any magnification.
            Case MsgLoader.GetMsg(1092) 'zoom avanti
                If ThpFinCAD = CAD_PIANTA Then
                    ' Example: FattZoom=20 and FattScreen=4 give a step of 5. An X range of 0..100
                    ' becomes 5..95, and the scale grows on the next lines.
                    MaxY -= FattZoom / FattScreen
                    MaxX -= FattZoom / FattScreen
                    MinY += FattZoom / FattScreen
                    MinX += FattZoom / FattScreen

                    ' If the step is wider than half the range, the bounds cross; 0..8 with a step
                    ' of 5 would give 5..3. That axis then gets its step undone, so the window
                    ' never inverts and zooming simply stops shrinking it. Each axis is checked
                    ' separately.
                    If MinY >= MaxY Then
                        MinY -= FattZoom / FattScreen
                        MaxY += FattZoom / FattScreen
                    End If
                    If MinX >= MaxX Then
                        MinX -= FattZoom / FattScreen
                        MaxX += FattZoom / FattScreen
                    End If
                    ' The scale is recomputed from the new bounds with the same smaller-ratio rule
                    ' as zoom all. Drawing and the next zoom step both use this value.
                    If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
                        FattScreen = (FinY - 10) / (MaxY - MinY)
                    Else
                        FattScreen = (FinX - 10) / (MaxX - MinX)
                    End If
                ElseIf ThpFinCAD = 2 Then
                    ' These are the section-view bounds, changed by the same inward step, measured
                    ' with the section scale FattScreenSez.
                    MaxYSez -= FattZoom / FattScreenSez
                    MaxXSez -= FattZoom / FattScreenSez
                    MinYSez += FattZoom / FattScreenSez
                    MinXSez += FattZoom / FattScreenSez

                    ' This guard against crossed bounds works per axis, like the one in the plan
                    ' branch.
                    If MinYSez >= MaxYSez Then
                        MinYSez -= FattZoom / FattScreenSez
                        MaxYSez += FattZoom / FattScreenSez
                    End If
                    If MinXSez >= MaxXSez Then
                        MinXSez -= FattZoom / FattScreenSez
                        MaxXSez += FattZoom / FattScreenSez
                    End If
                    ' The section scale is refreshed with the smaller-ratio rule so that the
                    ' narrowed window fills the section view.
                    If (FinXSez - 10) / (MaxXSez - MinXSez) >= (FinYSez - 10) / (MaxYSez - MinYSez) Then
                        FattScreenSez = (FinYSez - 10) / (MaxYSez - MinYSez)
                    Else
                        FattScreenSez = (FinXSez - 10) / (MaxXSez - MinXSez)
                    End If
                ElseIf ThpFinCAD = CAD_3D Then
                    ' These are the 3D bounds, shrunk by the step measured at the 3D scale.
                    MaxY3D -= FattZoom / FattScreen3D
                    MaxX3D -= FattZoom / FattScreen3D
                    MinY3D += FattZoom / FattScreen3D
                    MinX3D += FattZoom / FattScreen3D

                    ' This undoes the step on any 3D axis whose bounds would meet or cross.
                    If MinY3D >= MaxY3D Then
                        MinY3D -= FattZoom / FattScreen3D
                        MaxY3D += FattZoom / FattScreen3D
                    End If
                    If MinX3D >= MaxX3D Then
                        MinX3D -= FattZoom / FattScreen3D
                        MaxX3D += FattZoom / FattScreen3D
                    End If
                    ' The 3D scale is recomputed from the narrowed bounds.
                    If (FinX3D - 10) / (MaxX3D - MinX3D) >= (FinY3D - 10) / (MaxY3D - MinY3D) Then
                        FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
                    Else
                        FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
                    End If
                End If
            ' Zoom out moves each edge outward by the same FattZoom/FattScreen step, measured at
            ' the scale in use before the change. Because a positive step only widens the range,
            ' this branch needs no check for crossed bounds.
            Case MsgLoader.GetMsg(1094) ' zoom indietro
                If ThpFinCAD = CAD_PIANTA Then
                    ' Example: with a step of 5, a range of 5..95 goes back to 0..100. This is the
                    ' exact inverse of one zoom-in step made at the same scale.
                    MaxY += FattZoom / FattScreen
                    MaxX += FattZoom / FattScreen
                    MinY -= FattZoom / FattScreen
                    MinX -= FattZoom / FattScreen

                    ' This lowers the scale to match the wider window, using the same
                    ' smaller-ratio rule.
                    If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
                        FattScreen = (FinY - 10) / (MaxY - MinY)
                    Else
                        FattScreen = (FinX - 10) / (MaxX - MinX)
                    End If
                ElseIf ThpFinCAD = 2 Then
                    ' The section bounds grow by the step measured at the section scale, and the
                    ' scale is then refreshed.
                    MaxYSez += FattZoom / FattScreenSez
                    MaxXSez += FattZoom / FattScreenSez
                    MinYSez -= FattZoom / FattScreenSez
                    MinXSez -= FattZoom / FattScreenSez
                    If (FinXSez - 10) / (MaxXSez - MinXSez) >= (FinYSez - 10) / (MaxYSez - MinYSez) Then
                        FattScreenSez = (FinYSez - 10) / (MaxYSez - MinYSez)
                    Else
                        FattScreenSez = (FinXSez - 10) / (MaxXSez - MinXSez)
                    End If
                ElseIf ThpFinCAD = CAD_3D Then
                    ' The 3D bounds grow by the step measured at the 3D scale, and the 3D scale is
                    ' then refreshed.
                    MaxY3D += FattZoom / FattScreen3D
                    MaxX3D += FattZoom / FattScreen3D
                    MinY3D -= FattZoom / FattScreen3D
                    MinX3D -= FattZoom / FattScreen3D
                    If (FinX3D - 10) / (MaxX3D - MinX3D) >= (FinY3D - 10) / (MaxY3D - MinY3D) Then
                        FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
                    Else
                        FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
                    End If
                End If
            ' Window zoom, point zoom and pan take the view state from their own routines. They
            ' get only StriCmd, not the drawing structure.
            Case MsgLoader.GetMsg(1089) 'zoom selezione finestra 
                ZoomFinestra(StriCmd)

            Case MsgLoader.GetMsg(1090) 'zoom selezione punto
                ZoomPuntoTopo(StriCmd)
            Case MsgLoader.GetMsg(1095) 'pan  
                PanDinamico(StriCmd)
            ' The drawing commands from here on receive the plan structure, so that each routine
            ' can add the entities it creates to the active document.
            Case MsgLoader.GetMsg(24) 'disegna linea
                DisegnaLinea(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(31) 'disegna punto
                DisegnaPunto(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(23) 'disegna cerchio
                DisegnaCerchio(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1098) 'disegna cerchio su 3 punti
                DisegnaCerchio3P(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1232) 'disegna cerchio su 2 punti
                DisegnaCerchio2P(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1233) 'disegna cerchio tangente a 2 cerchi o linee e raggio
                DisegnaCerchioTanTanRaggio(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(26) 'disegna arco su 3 punti
                DisegnaArco3P(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1237) 'disegna arco su centro raggio inizio fine
                DisegnaArcoCentroRaggioInizioFine(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1239) 'disegna arco su 2 punti raggio
                DisegnaArcoInizioFineRaggio(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(25)
                DisegnaPolilinea(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(2364)
                DisegnaCampitura(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(2368)
                DisegnaCampituraDaPoli(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(27) 'disegna rettangolo
                DisegnaRettangolo(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(28) 'disegna ellisse
                DisegnaEllisse(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1099) 'disegna poligono
                DisegnaPoligono(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1100) 'disegna barbetta 
                DisegnaBarbetta(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1101)
                DisegnaTesto(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(492)
                DisegnaTestoDinamico(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(29)
                DisegnaFaccia3D(StriCmd, StruttDisPianta)
            ' The editing commands in this form run only in the plan or 3D view. In the view whose
            ' value is 2, the case still matches, so nothing happens and the Case Else warning is
            ' not shown either.
            Case MsgLoader.GetMsg(1104)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    CancellaCAD(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(1105)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    SpostaCAD(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(1106)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    CopiaCAD(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(1107)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    RuotaCAD(StriCmd, StruttDisPianta)
                End If


            Case MsgLoader.GetMsg(1108)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    SpecchioCAD(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(1109)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    ScalaCAD(StriCmd, StruttDisPianta)
                End If
            ' Two message ids lead to the same grouping routine, so either command text triggers
            ' it.
            Case MsgLoader.GetMsg(1117), MsgLoader.GetMsg(1182)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    RaggruppaCAD(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(1118)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    SeparaCAD(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(803)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    OffSetCAD(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(1112)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    CimaCAD(StriCmd, StruttDisPianta)
                End If
            ' Fillet, draw order, blocks, property copy and explode have no view check here, so
            ' they reach their routines in every view.
            Case MsgLoader.GetMsg(1111)
                RaccordaCAD(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1114)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    EstendiCAD(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(1115)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    SpezzaCAD(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(1113)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    TagliaCAD(StriCmd, StruttDisPianta)
                End If

            Case MsgLoader.GetMsg(1119)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    PropCAD(StriCmd)
                End If
            Case MsgLoader.GetMsg(1110)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    AllineaCAD(StriCmd, StruttDisPianta)
                End If
            ' These draw-order commands are not limited to the plan or 3D view.
            Case MsgLoader.GetMsg(1176)
                OrdineSecondoPiCAD(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1174)
                OrdinePrimoPiCAD(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(11)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    CopiaAppuntiCAD(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(12)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    IncollaAppuntiCAD(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(1103)
                CreaBloccoTHP(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(8)
                ImportaBloccoTHP(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1120)
                CopiaPropCAD(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1116)
                EsplodiCAD(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1189)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    InserisciVerticePolilinea(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(1192)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    CancellaVerticePolilinea(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(1195)
                UnisciSequenzaLinee(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1197)
                PolilineeToVincolo(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1199)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    ' RaccordaVerticePoli serves two commands. The last argument, 1 or 2, tells it
                    ' which variant to run.
                    RaccordaVerticePoli(StriCmd, StruttDisPianta, 1)
                End If
            Case MsgLoader.GetMsg(1200)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    RaccordaVerticePoli(StriCmd, StruttDisPianta, 2)
                End If
            Case MsgLoader.GetMsg(1203)
                ' Orthogonalize, join and elevation changes for polylines run in every view, like
                ' the join of line sequences above.
                OrtogonalizzaPolilinea(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1204)
                UnisciPolilinee(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1206)
                PolilineeInQuota(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1102)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    CreaSerieRettangolareCAD(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(16)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    LayerDaEntita(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(17)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    SpostaSuLayerCorrente(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(18)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    IsolaLayerSelezionati(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(19)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    SpegniLayerSelezionati(StriCmd, StruttDisPianta)
                End If
            Case MsgLoader.GetMsg(20)
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    BloccaLayerSelezionati(StriCmd, StruttDisPianta)
                End If

            ' Each variable-input command name is the text "var" followed by a localized message,
            ' which keeps it apart from a plain command with the same message text. Every name on
            ' this list goes to the same routine.
            Case "var" + MsgLoader.GetMsg(1448), "var" + MsgLoader.GetMsg(1443), "var" + MsgLoader.GetMsg(1517), "var" + MsgLoader.GetMsg(1445), "var" + MsgLoader.GetMsg(2376),
                "var" + MsgLoader.GetMsg(1441), "var" + MsgLoader.GetMsg(1442), "var" + MsgLoader.GetMsg(2380), "var" + MsgLoader.GetMsg(1444), "var" + MsgLoader.GetMsg(2371),
                "var" + MsgLoader.GetMsg(1518), "var" + MsgLoader.GetMsg(2382), "var" + MsgLoader.GetMsg(2383), "var" + MsgLoader.GetMsg(2378), "var" + MsgLoader.GetMsg(2389), "var" + MsgLoader.GetMsg(2390),
                "var" + MsgLoader.GetMsg(2391), "var" + MsgLoader.GetMsg(2392), "var" + MsgLoader.GetMsg(2393), "var" + MsgLoader.GetMsg(2394), "var" + MsgLoader.GetMsg(2395),
                "var" + MsgLoader.GetMsg(2396), "var" + MsgLoader.GetMsg(2397), "var" + MsgLoader.GetMsg(2398), "var" + MsgLoader.GetMsg(2399), "var" + MsgLoader.GetMsg(1446), "var" + MsgLoader.GetMsg(1447), "var" + MsgLoader.GetMsg(2373),
                 "var" + MsgLoader.GetMsg(2402), "var" + MsgLoader.GetMsg(2403), "var" + MsgLoader.GetMsg(2404), "var" + MsgLoader.GetMsg(2405),
                 "var" + MsgLoader.GetMsg(2406), "var" + MsgLoader.GetMsg(2407), "var" + MsgLoader.GetMsg(2408), "var" + MsgLoader.GetMsg(2409), "var" + MsgLoader.GetMsg(2410),
                "var" + MsgLoader.GetMsg(2381), "var" + MsgLoader.GetMsg(2400), "var" + MsgLoader.GetMsg(2401), "var" + MsgLoader.GetMsg(1420), "var" + MsgLoader.GetMsg(2411),
                "var" + MsgLoader.GetMsg(2384), "var" + MsgLoader.GetMsg(2385), "var" + MsgLoader.GetMsg(2386), "var" + MsgLoader.GetMsg(2387), "var" + MsgLoader.GetMsg(2388)
                ' InputVariabili receives only StriCmd. Any difference between the commands on the
                ' list above must therefore come from StriCmd or from shared state such as
                ' VarCmdP.
                InputVariabili(StriCmd)

            ' The raster commands take only StriCmd and have no view check here.
            Case MsgLoader.GetMsg(868)
                RasterCarica(StriCmd)
            Case MsgLoader.GetMsg(867)
                RasterScan(StriCmd)
            Case MsgLoader.GetMsg(912)
                RasterScala(StriCmd)
            Case MsgLoader.GetMsg(1262)
                RasterGeoreferenzia(StriCmd)
            Case MsgLoader.GetMsg(2369)
                RasterScalaDist(StriCmd)
            Case MsgLoader.GetMsg(890)
                RasterSposta(StriCmd)
            Case MsgLoader.GetMsg(893)
                RasterRuota(StriCmd)
            Case MsgLoader.GetMsg(900)
                RasterRitaglia(StriCmd)
            Case MsgLoader.GetMsg(904)
                RasterRidimensiona(StriCmd)
            Case MsgLoader.GetMsg(884)
                RasterElimina(StriCmd)
            Case MsgLoader.GetMsg(872)
                RasterEsporta(StriCmd)
            Case MsgLoader.GetMsg(876)
                RasterCopiaAppunti(StriCmd)
            Case MsgLoader.GetMsg(880)
                RasterIncollaAppunti(StriCmd)
            Case MsgLoader.GetMsg(887)
                RasterProprieta(StriCmd)
            Case MsgLoader.GetMsg(1084)
                InsertMappaWWW(StriCmd)
            Case MsgLoader.GetMsg(1272)
                ' The integers 1 and 2 choose the variant inside a shared raster routine, first
                ' for the order change and then for the flip.
                RasterCambiaOrdine(StriCmd, 1)
            Case MsgLoader.GetMsg(1274)
                RasterCambiaOrdine(StriCmd, 2)
            Case MsgLoader.GetMsg(1276)
                RasterFlip(StriCmd, 1)
            Case MsgLoader.GetMsg(1278)
                RasterFlip(StriCmd, 2)
            Case MsgLoader.GetMsg(907)
                RasterUnisci(StriCmd)
            Case MsgLoader.GetMsg(1282)
                VettorizzaRaster(StriCmd)

                '--------- quotature

            Case MsgLoader.GetMsg(1127) 'orizzontale
                ' The dimension commands get the plan structure so that they can add dimension
                ' entities to the document.
                DisegnaQuotaturaOriz(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1128) 'verticale
                DisegnaQuotaturaVert(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1129) 'allineata
                DisegnaQuotaturaSelvabex(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1131) 'aggiorna
                AggiornaQuotature(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1212)
                ' The four terrain-elevation commands share one routine. The numbers 1 to 4 choose
                ' which variant it draws.
                DisegnaQuotaTerreno(StriCmd, StruttDisPianta, 1)
            Case MsgLoader.GetMsg(1213)
                DisegnaQuotaTerreno(StriCmd, StruttDisPianta, 2)
            Case MsgLoader.GetMsg(1214)
                DisegnaQuotaTerreno(StriCmd, StruttDisPianta, 3)
            Case MsgLoader.GetMsg(1215)
                DisegnaQuotaTerreno(StriCmd, StruttDisPianta, 4)
            Case MsgLoader.GetMsg(1130) ' quota curve di livello
                QuotaCurveLiv(StriCmd)
            '--------- punti topografici

            Case MsgLoader.GetMsg(1246) 'nuovo punto
                ' The topographic point commands work without the drawing structure, except
                ' associating a block and the characteristic-points command, which both need it.
                NuovoPuntoTopo(StriCmd)
            Case MsgLoader.GetMsg(1248) 'proprietà
                PropPtoTopo(StriCmd)
            Case MsgLoader.GetMsg(1249) 'modifica offset
                ModificaOffSetToponimi(StriCmd)
            Case MsgLoader.GetMsg(1250) 'associa blocco
                AssociaBloccoPunto(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1252) 'immagine punto
                EditaImmaginePunto(StriCmd)
            Case MsgLoader.GetMsg(1254) ' caposaldo
                ImpostaCaposaldo(StriCmd)
            Case MsgLoader.GetMsg(1256) ' proprietà punto da testo
                PropPuntoDaTestoVicino(StriCmd)
            Case MsgLoader.GetMsg(401) ' rinomina punti
                RinominaSequenzaPunti(StriCmd)
            Case MsgLoader.GetMsg(1258) 'nuovi punti caratteristici
                NuoviPuntiCaratteristici(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1306)
                ' The COGO point constructions each have their own routine and take only StriCmd.
                COGO_PuntoMedio(StriCmd)
            Case MsgLoader.GetMsg(1307)
                COGO_PuntoIntersezione(StriCmd)
            Case MsgLoader.GetMsg(1308)
                COGO_PuntoProiezione(StriCmd)
            Case MsgLoader.GetMsg(1309)
                COGO_QuartoRettangolo(StriCmd)
            Case MsgLoader.GetMsg(1310)
                COGO_PuntoProlungamento(StriCmd)
            Case MsgLoader.GetMsg(1345)
                COGO_PuntoSquadro(StriCmd)
            Case MsgLoader.GetMsg(1346)
                COGO_PuntoIrraggiamento(StriCmd)
            Case MsgLoader.GetMsg(1347)
                COGO_SviluppoArco(StriCmd)
            Case MsgLoader.GetMsg(1348)
                COGO_PicchettaCurva(StriCmd)
            Case MsgLoader.GetMsg(1349)
                COGO_InterPend(StriCmd)
            '--------- contorni
            Case "contornonc", "contornorc", "contornovc", "contornont", "contornort", "contornovt", "contornonp", "contornorp", "contornovp", "contornopart",
                "contornofabb", "contornocorte", "contornostrad", "contornoh2o", MsgLoader.GetMsg(2479), MsgLoader.GetMsg(2502)
                ' All contour kinds on this list share DisegnaContorno. It gets only StriCmd, so
                ' the contour kind must come from StriCmd or from shared state. Most of these
                ' names are fixed strings, so they match in any language.
                DisegnaContorno(StriCmd)
            ' The contour-editing commands below use fixed names and take only StriCmd.
            Case "contornocanc"
                CancellaContorno(StriCmd)
            Case "contmodtr"
                ModificaTrattoContorno(StriCmd)
            Case "contornoprop"
                ProprietaContorni(StriCmd)
            Case "continspto"
                InserisciPuntoCont(StriCmd)
            Case "contelimpto"
                RimuoviPuntoCont(StriCmd)
            Case "contaggpti"
                AggiungiPuntiContorno(StriCmd)
            Case "contdiv"
                SpezzaContorno(StriCmd)
                '------------- contorni
                'disegna le monografie dei picchetti
            Case "monografiapf"
                ' The monograph, distance-comparison and pregeo vertex/direction commands use
                ' fixed names and go to routines that take only StriCmd.
                MonografiePF(StriCmd)
            Case "distpfmis"
                ConfrontaDistPFMisurate(StriCmd)
            Case "distpftaf"
                ConforntaDistPFTAF(StriCmd)
            Case "pregeopv"
                ImpostaPuntoVertice(StriCmd)
            Case "pregeopd"
                ImpostaPuntoDirezione(StriCmd)
            Case "cancpvpd"
                AnnullaPVoPD(StriCmd)
            Case MsgLoader.GetMsg(2037)
                ' The drone mission commands receive the plan structure, which is the drawing
                ' their routines read from or write to.
                MissioneDrone(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(2038)
                MissioneDroneSuPolilinea(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(2040)
                SimulaMissioneVolo(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(2045)
                VerificaFotoMissioneDRone(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(491)
                LimitiStampa(StriCmd)
            Case MsgLoader.GetMsg(1121) 'leggi coordinate
                LeggiCoordinate(StriCmd)
            Case MsgLoader.GetMsg(1122) 'misura distanza
                ' Distance and area measurement run only in the plan or 3D view. In the view whose
                ' value is 2, the command does nothing and no warning is shown.
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    MisuraDistanza(StriCmd)
                End If
            Case MsgLoader.GetMsg(1123) 'misura angolo
                MisuraAngolo(StriCmd)
            Case MsgLoader.GetMsg(1124) 'misura area
                If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                    MisuraArea(StriCmd)
                End If
            Case MsgLoader.GetMsg(1125) 'misura volume
                ' Volume measurement, entity listing, export to CAD, triangulation, face inversion
                ' and curve conversions receive the plan structure, while the DEM/SRTM imports do
                ' not.
                MisuraVolume(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1126) 'lista entità
                ListaEntita(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1178) 'esporta punti su file ASCII
                EsportaPuntiSuFileASCII(StriCmd)
            Case MsgLoader.GetMsg(1085) 'trasmette in Cad
                TrasmettiToCAD(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1284) 'triangola punti
                TriangolaPunti(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1286) 'inverti facce 3D
                InvertiFacce3D(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1288) 'DTM da SRTM3
                DTMdaSRTM3(StriCmd)
            Case MsgLoader.GetMsg(1296) 'Importa DEM
                ImportaDEM(StriCmd)
            Case MsgLoader.GetMsg(1304) 'Estrai DTM da DEM
                EstraiDTMdaDEM(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1290) 'trasforma polilinee in spline
                PolilineeToCurve(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(923) 'trasforma curve in polilinee
                CurveToPolilinee(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(925) 'trasforma polilinee in B-Spline
                PolilineeToB_Spline(StriCmd, StruttDisPianta)
            Case MsgLoader.GetMsg(1294) 'regola arrotondamento curve
                RegolaArrotondamentoCurve(StriCmd)
            Case Else
                ' A command name that matches no case gets a localized warning box and is
                ' otherwise ignored. A guarded case whose view check fails never gets this far,
                ' because Select Case stops at the first matching case.
                MessageBox.Show(MsgLoader.GetMsg(1341), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select

    End Sub

End Class
