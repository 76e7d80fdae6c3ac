Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    'modo di selezione del comando attivo, dato da EseguiComandoInviato: è il Flag di SelezioneAttiva
    '(0 nessuna selezione, 1 entità CAD, 2 punti topografici, 3 entrambi, 5 sezioni)
    Private TipoSelAttiva As Short

    'variabili impostabili dalla riga comando col loro nome: CompletaComando le passa a InputVariabili
    Private ReadOnly VariabiliRigaComando() As Integer = {1448, 1443, 1517, 1445, 2376, 1441, 1442, 2380, 1444, 2371,
        1518, 2382, 2383, 2378, 2389, 2390, 2391, 2392, 2393, 2394, 2395, 2396, 2397, 2398, 2399, 1446, 1447, 2373,
        2402, 2403, 2404, 2405, 2406, 2407, 2408, 2409, 2410, 2381, 2400, 2401, 1420, 2411, 2384, 2385, 2386, 2387, 2388}

    '************************ Procedura INVIA_COMANDO **************************
    'Scopo: smista il testo scritto sulla riga comando o inviato da pulsanti, menu, mouse e tastiera.
    'Note: un comando passa il controllo dell'edizione (ComandoLinkAttivo) e della vista CAD
    '      (ComandoValido); i comandi immediati eseguono la loro procedura, gli zoom, il pan e le
    '      variabili sospendono il comando in corso (CmdTrasp), gli altri preparano lo stato della
    '      riga comando con EseguiComandoInviato. Il testo che non è un comando è l'input del
    '      comando in corso e va a CompletaComando.
    '      SiReset = True (pulsanti e menu): il testo è un comando e chiude quello in corso;
    '      SiReset = False (riga comando, mouse, tastiera): a comando in corso il testo è il suo input.
    'Valore di ritorno: True se il testo è stato preso come comando o come input
    Public Function InviaComando(ByVal StriCmd As String, ByVal SiReset As Boolean) As Boolean
        If StriCmd Is Nothing OrElse StriCmd.Trim = "" Then Return False

        If VarCmdP <> "" AndAlso Not SiReset AndAlso (AspettaStringa OrElse Not ComandoTrasparente(StriCmd, False)) Then
            InputComando(StriCmd)
            Return True
        End If

        'controllo edizione e vista
        Dim cmd As New ClsCmd
        If CubeDoc.ModuleAppID.isCubeLink AndAlso Not cmd.ComandoLinkAttivo(StriCmd) Then Return False
        If Not cmd.ComandoValido(StriCmd) Then Return False

        If ComandoTrasparente(StriCmd, True) OrElse ComandoImmediato(StriCmd) Then
            RigaComando.Text = ""
            Return True
        End If

        'comando interattivo: stato della riga comando
        Dim NuovoCmdP As String = ""
        Dim Istruz As String = MsgLoader.GetMsg(124)
        Dim NuovoCmdS As Short = 0
        Dim OpDef As String = ""
        Dim Trasp As Boolean = False
        Dim TipoSel As Short = 0
        Dim ResetSel As Boolean = False
        Dim Aspetta As Boolean = False
        Dim NumV As Integer = NumVC
        If cmd.EseguiComandoInviato(StriCmd, NuovoCmdP, Istruz, NuovoCmdS, OpDef, Trasp, TipoSel, ResetSel, Aspetta, NumV) Then
            ResettaComandi()
            VarCmdP = NuovoCmdP
            VarCmdS = NuovoCmdS
            VarCmdOpDef = OpDef
            CmdTrasp = Trasp
            TipoSelAttiva = TipoSel
            AspettaStringa = Aspetta
            NumVC = NumV
            LblIstruz.Text = Istruz
            If ResetSel Then
                ResetSelezione()
            ElseIf TipoSelAttiva > 0 AndAlso VarCmdS = 1 AndAlso SelezioneAttiva(TipoSelAttiva) Then
                'oggetti già selezionati: il comando lavora subito sulla selezione
                VarCmdS = 2
                CompletaComando(MsgLoader.GetMsg(601))
            End If
            RigaComando.Text = ""
            Return True
        End If

        'comandi senza stato in EseguiComandoInviato: il primo passo attende un punto o un nome, anche dopo un dialogo
        Select Case StriCmd
            Case MsgLoader.GetMsg(401), MsgLoader.GetMsg(491), MsgLoader.GetMsg(1084)
                ResettaComandi()
                VarCmdP = StriCmd
                VarCmdS = 1
                TipoSelAttiva = 0
                If StriCmd = MsgLoader.GetMsg(401) Then
                    'NomePuntoProposto parte da LocalVarString(0), che ogni punto rinominato aggiorna
                    LocalVarString(0) = ""
                    LblIstruz.Text = MsgLoader.GetMsg(1342)
                Else
                    LblIstruz.Text = MsgLoader.GetMsg(435)
                End If
                RigaComando.Text = ""
                Return True
            Case MsgLoader.GetMsg(30), MsgLoader.GetMsg(2364), MsgLoader.GetMsg(2368)
                'campitura: frm_campit dà il motivo (PubInteger(0)), la rotazione (PubInteger(1)), la scala o il
                'gradiente (PubPoint) e il contorno per punti (PubInteger(2) = 0) o da una polilinea (1)
                ResettaComandi()
                Annulla = False
                frm_campit.ShowDialog()
                If Annulla Then
                    Annulla = False
                Else
                    VarCmdS = 1
                    TipoSelAttiva = 0
                    If PubInteger(2) = 0 Then
                        VarCmdP = MsgLoader.GetMsg(2364)
                        LblIstruz.Text = MsgLoader.GetMsg(435)
                    Else
                        VarCmdP = MsgLoader.GetMsg(2368)
                        LblIstruz.Text = MsgLoader.GetMsg(1677)
                    End If
                End If
                RigaComando.Text = ""
                Return True
            Case MsgLoader.GetMsg(8)
                'inserisci blocco: il file del blocco va in LocalVarString(0), poi il punto di inserimento
                ResettaComandi()
                Using dlg As New OpenFileDialog
                    dlg.Filter = MsgLoader.GetMsg(593) & " (*." & var_globalGPS.fileExtens & ")|*." & var_globalGPS.fileExtens
                    If dlg.ShowDialog = DialogResult.OK Then
                        LocalVarString(0) = dlg.FileName
                        VarCmdP = StriCmd
                        VarCmdS = 1
                        TipoSelAttiva = 0
                        LblIstruz.Text = MsgLoader.GetMsg(1132)
                    End If
                End Using
                RigaComando.Text = ""
                Return True
            Case "contornonc", "contornorc", "contornovc", "contornont", "contornort", "contornovt", "contornonp", "contornorp", "contornovp",
                 "contornopart", "contornofabb", "contornocorte", "contornostrad", "contornoh2o", MsgLoader.GetMsg(2479), MsgLoader.GetMsg(2502)
                'contorni: il primo passo attende il nome; LocalVarInteger(0) è lo stile del tratto (1-9 da NC a VP,
                '10 vincolo, 11 esclusione) e LocalVarInteger(1) il tipo del contorno, come in frm_PropCont
                ResettaComandi()
                VarCmdP = StriCmd
                VarCmdS = 1
                TipoSelAttiva = 0
                AspettaStringa = True
                LocalVarInteger(0) = Array.IndexOf({"contornonc", "contornorc", "contornovc", "contornont", "contornort", "contornovt", "contornonp", "contornorp", "contornovp"}, StriCmd) + 1
                LocalVarInteger(1) = 1
                If StriCmd = MsgLoader.GetMsg(2479) Then
                    LocalVarInteger(0) = 10
                    LocalVarInteger(1) = 10
                ElseIf StriCmd = MsgLoader.GetMsg(2502) Then
                    LocalVarInteger(0) = 11
                    LocalVarInteger(1) = 11
                ElseIf LocalVarInteger(0) = 0 Then
                    'particella 2, fabbricato 3, area interna 4, strada 5, acqua 6: tratto nero continuo
                    LocalVarInteger(0) = 1
                    LocalVarInteger(1) = Array.IndexOf({"contornopart", "contornofabb", "contornocorte", "contornostrad", "contornoh2o"}, StriCmd) + 2
                End If
                LblIstruz.Text = MsgLoader.GetMsg(1949)
                RigaComando.Text = ""
                Return True
        End Select

        'non è un comando: opzione o input del comando in corso
        If VarCmdP <> "" Then
            InputComando(StriCmd)
            Return True
        End If
        MessageBox.Show(MsgLoader.GetMsg(1341), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        RigaComando.Text = ""
        Return False
    End Function

    'passa l'input al comando in corso; la parola di conferma del primo passo chiude la selezione, e
    'quella del secondo per estendi e copiaprop, che al primo scelgono il contorno o l'entità sorgente
    Private Sub InputComando(ByVal StriCmd As String)
        If VarCmdS = 2 AndAlso (VarCmdP = MsgLoader.GetMsg(1114) OrElse VarCmdP = MsgLoader.GetMsg(1120)) AndAlso VarCmdOpDef = MsgLoader.GetMsg(601) AndAlso StriCmd = VarCmdOpDef Then VarCmdS = 3
        If VarCmdS = 1 AndAlso VarCmdOpDef = MsgLoader.GetMsg(601) AndAlso StriCmd = VarCmdOpDef Then VarCmdS = 2
        CompletaComando(StriCmd)
        RigaComando.Text = ""
    End Sub

    '************************ Procedura COMANDO_TRASPARENTE **************************
    'Scopo: zoom, pan e variabili, eseguibili anche durante un altro comando.
    'Note: con Esegui = False dice soltanto se il testo è uno di questi comandi. Zoom finestra, zoom
    '      punto, pan e variabili memorizzano il comando in corso (IstruzMem, VarCmdPMem, ...) che
    '      ZoomFinestra, ZoomPuntoTopo, PanDinamico e InputVariabili ripristinano alla fine.
    Private Function ComandoTrasparente(ByVal StriCmd As String, ByVal Esegui As Boolean) As Boolean
        Dim Variabile As Boolean = False
        For Each id As Integer In VariabiliRigaComando
            If StriCmd = MsgLoader.GetMsg(id) Then Variabile = True
        Next

        Select Case StriCmd
            Case MsgLoader.GetMsg(1088), MsgLoader.GetMsg(1092), MsgLoader.GetMsg(1094)
                If Not Esegui Then Return True
                'zoom limiti, avanti e indietro: CompletaComando ricalcola i limiti della vista
                Dim VarCmdPPrec As String = VarCmdP
                VarCmdP = StriCmd
                CompletaComando(StriCmd)
                VarCmdP = VarCmdPPrec
                RigeneraGrafica(False)
            Case MsgLoader.GetMsg(1089), MsgLoader.GetMsg(1090), MsgLoader.GetMsg(1095)
                If Not Esegui Then Return True
                MemorizzaComandoInCorso()
                VarCmdP = StriCmd
                VarCmdS = 1
                VarCmdOpDef = ""
                If StriCmd = MsgLoader.GetMsg(1089) Then
                    LblIstruz.Text = MsgLoader.GetMsg(435)
                ElseIf StriCmd = MsgLoader.GetMsg(1090) Then
                    LblIstruz.Text = StriCmd & ":"
                Else
                    'il pan finisce con la parola di message 1380 (doppio clic o Invio)
                    VarCmdOpDef = MsgLoader.GetMsg(1380)
                    LblIstruz.Text = StriCmd & " {" & VarCmdOpDef & "}"
                End If
            Case Else
                If Not Variabile Then Return False
                If Not Esegui Then Return True
                MemorizzaComandoInCorso()
                VarCmdP = "var" & StriCmd
                VarCmdS = 1
                VarCmdOpDef = ""
                LblIstruz.Text = StriCmd & ":"
        End Select
        Return True
    End Function

    'memorizza il comando in corso, se non è già sospeso da un comando trasparente
    Private Sub MemorizzaComandoInCorso()
        If Not CmdTrasp Then
            If VarCmdP = "" Then
                IstruzMem = MsgLoader.GetMsg(124)
            Else
                IstruzMem = LblIstruz.Text
            End If
            VarCmdPMem = VarCmdP
            VarCmdSMem = VarCmdS
            VarCmdOpDefMem = VarCmdOpDef
        End If
        CmdTrasp = True
    End Sub

    '************************ Procedura COMANDO_IMMEDIATO **************************
    'Scopo: comandi che eseguono subito la loro procedura (lavoro, importazioni, esportazioni,
    '       impostazioni, libretti, ...); il comando in corso viene chiuso.
    'Valore di ritorno: False se il testo non è uno di questi comandi
    Private Function ComandoImmediato(ByVal StriCmd As String) As Boolean
        Select Case StriCmd
            Case MsgLoader.GetMsg(494), MsgLoader.GetMsg(493), MsgLoader.GetMsg(1079), MsgLoader.GetMsg(1999), MsgLoader.GetMsg(2000),
                 MsgLoader.GetMsg(4), MsgLoader.GetMsg(5), MsgLoader.GetMsg(9), MsgLoader.GetMsg(10), MsgLoader.GetMsg(14), MsgLoader.GetMsg(15),
                 MsgLoader.GetMsg(21), MsgLoader.GetMsg(22), MsgLoader.GetMsg(945), MsgLoader.GetMsg(1078), MsgLoader.GetMsg(1081),
                 MsgLoader.GetMsg(1082), MsgLoader.GetMsg(1083), MsgLoader.GetMsg(1086), MsgLoader.GetMsg(1087), MsgLoader.GetMsg(1091),
                 MsgLoader.GetMsg(1096), MsgLoader.GetMsg(1383), MsgLoader.GetMsg(1384), MsgLoader.GetMsg(1418), MsgLoader.GetMsg(1419),
                 MsgLoader.GetMsg(1998), MsgLoader.GetMsg(2001), MsgLoader.GetMsg(2002), MsgLoader.GetMsg(2004), MsgLoader.GetMsg(2005),
                 MsgLoader.GetMsg(2006), MsgLoader.GetMsg(2007), MsgLoader.GetMsg(2008), MsgLoader.GetMsg(2009), MsgLoader.GetMsg(2015),
                 MsgLoader.GetMsg(2016), MsgLoader.GetMsg(2024), MsgLoader.GetMsg(2025), MsgLoader.GetMsg(2026), MsgLoader.GetMsg(2028),
                 MsgLoader.GetMsg(2029), MsgLoader.GetMsg(2030), MsgLoader.GetMsg(2031), MsgLoader.GetMsg(2032), MsgLoader.GetMsg(2033),
                 MsgLoader.GetMsg(2034), MsgLoader.GetMsg(2035), MsgLoader.GetMsg(2036), MsgLoader.GetMsg(2498), MsgLoader.GetMsg(2499),
                 MsgLoader.GetMsg(2519), MsgLoader.GetMsg(2003), MsgLoader.GetMsg(1385), MsgLoader.GetMsg(2504), "rilgoogle", "rilbing",
                 "r1plus", "r2/r2splus", "r2lplus", "r2wfg", "r2wsc", "r2wam", "expr1plus", "expr2plus", "expr2lplus", "expr2plusraw",
                 "expr2plusrw5", "expr2wcsv", "expgsi8", "expgsi16", "gridigm", "PregeoExp", "pregeostart", "prgcontout", "archmisurate",
                 "archpunti", "empin", "gestlibp", "firmapdf", "sisterout"
                ResettaComandi()
            Case Else
                Return False
        End Select

        Select Case StriCmd
            '--------- lavoro
            Case MsgLoader.GetMsg(494) 'nuovo
                If Salvato OrElse MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No Then NuovoLavoro()
            Case MsgLoader.GetMsg(493) 'apri
                If Salvato OrElse MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No Then ApriLavoro()
            Case MsgLoader.GetMsg(1079) 'salva
                If FileThpAperto = "" Then
                    SalvaLavoroConNome()
                Else
                    SalvaLavoro(FileThpAperto, False)
                End If
            Case MsgLoader.GetMsg(1999) 'salva con nome
                SalvaLavoroConNome()
            Case MsgLoader.GetMsg(2000) 'salva una copia
                SalvaCopiaConNome()
            Case MsgLoader.GetMsg(1998) 'annulla
                AnnullaComando()
            Case MsgLoader.GetMsg(4) 'fine
                Me.Close()
            Case MsgLoader.GetMsg(5) 'informazioni su
                InformazioniSu()
            Case MsgLoader.GetMsg(14) 'impostazioni
                ImpostazioniGenerali()
            Case MsgLoader.GetMsg(15)
                AvviaGuida()
            Case MsgLoader.GetMsg(9) 'stampa
                frm_stampa.ShowDialog()
            Case MsgLoader.GetMsg(10)
                StiliQuotatura()
            Case MsgLoader.GetMsg(2008)
                StilidiStampa()
            Case MsgLoader.GetMsg(2005)
                EditaTipiLinea()
            Case MsgLoader.GetMsg(2006)
                EditaCampiture()
            Case MsgLoader.GetMsg(2007)
                EditaSimboli()
            '--------- viste e layer
            Case MsgLoader.GetMsg(1383), MsgLoader.GetMsg(1384), MsgLoader.GetMsg(1418), MsgLoader.GetMsg(1419)
                GestioneViste(StriCmd)
            Case MsgLoader.GetMsg(1091) 'finestra di zoom
                If FinestraZoom Then
                    frm_ZoomFin.Close()
                Else
                    frm_ZoomFin.Show(Me)
                End If
            Case MsgLoader.GetMsg(1096) 'gestione layer
                frm_layer.ShowDialog()
                PopolaListaLayer()
                RigeneraGrafica(False)
            Case MsgLoader.GetMsg(21)
                AttivaTuttiLayer()
            Case MsgLoader.GetMsg(22)
                SbloccaTuttiLayer()
            '--------- importazioni ed esportazioni
            Case MsgLoader.GetMsg(1086)
                ImportaDXF()
            Case MsgLoader.GetMsg(1087)
                frm_dxf.ShowDialog()
            Case MsgLoader.GetMsg(1083)
                ImportaFileASCII()
            Case MsgLoader.GetMsg(2001)
                EsportaBitMap()
            Case MsgLoader.GetMsg(2002)
                ImportaRasterGIS()
            Case MsgLoader.GetMsg(2004)
                ImportaCXF()
            Case MsgLoader.GetMsg(2003)
                ImportaFileShape()
            Case MsgLoader.GetMsg(1078)
                ImportaFileCubeA()
            Case MsgLoader.GetMsg(1081)
                ImportaFileRW5()
            Case MsgLoader.GetMsg(1082)
                ImportaFileGeogis()
            Case MsgLoader.GetMsg(2024)
                EsportaFileGPS("cubeaout")
            Case MsgLoader.GetMsg(2025)
                EsportaFileGPS("rw5out")
            Case MsgLoader.GetMsg(2026)
                EsportaFileGPS("geogisout")
            Case MsgLoader.GetMsg(2028)
                CreaKMLGoogle()
            Case MsgLoader.GetMsg(2029)
                CreaSHAPE()
            Case MsgLoader.GetMsg(2504) 'DTM da Google Earth
                Dim CalcoloDTM As New CalcDTM
                CalcoloDTM.DTMdaGoogle(IndexLibrettoAttivo)
                RigeneraGrafica(False)
            Case "rilgoogle"
                DisegnaRilievoSuMappa(1)
            Case "rilbing"
                DisegnaRilievoSuMappa(2)
            Case MsgLoader.GetMsg(2033)
                ImportaFileDat()
            Case MsgLoader.GetMsg(2034), MsgLoader.GetMsg(2035), "gridigm"
                CaricaUtilità(StriCmd)
            '--------- punti e libretti
            Case MsgLoader.GetMsg(2009)
                PerimetraPunti()
            Case MsgLoader.GetMsg(2499)
                TraslaPuntiTopo()
            Case MsgLoader.GetMsg(2015)
                CodiciPuntoGestione()
            Case MsgLoader.GetMsg(2016)
                ElaboraCodiciPunto()
            Case MsgLoader.GetMsg(2030)
                FormazioneLibrettoMisure("loadfieldbook")
            Case MsgLoader.GetMsg(2031)
                FormazioneLibrettoMisure("openfieldbook")
            Case MsgLoader.GetMsg(2498)
                FormazioneLibrettoMisure("newfieldbook")
            Case "r1plus", "r2/r2splus", "r2lplus", "r2wfg", "r2wsc", "r2wam"
                FormazioneLibrettoMisure(StriCmd)
            Case MsgLoader.GetMsg(2032)
                RicercaLibrettoMisure()
            Case "expr1plus", "expr2plus", "expr2lplus", "expr2plusraw", "expr2plusrw5", "expr2wcsv", "expgsi8", "expgsi16"
                EsportaCoordinateInLibretto(StriCmd)
            Case MsgLoader.GetMsg(2036)
                ControllaLibrettiPresenti()
            Case MsgLoader.GetMsg(2519)
                CercaPuntiGPSdaPostprocessare()
            Case "archpunti"
                ArchivioPunti()
            Case MsgLoader.GetMsg(1385) 'tabella punti, non modale: la sua chiusura la elimina
                Dim Tabella As New frm_tabCoord
                Tabella.Show(Me)
            '--------- pregeo
            Case MsgLoader.GetMsg(945)
                ImportaLavoroPregeo()
            Case "PregeoExp"
                EsportaFilePregeo()
            Case "pregeostart"
                AvviaPregeo()
            Case "prgcontout"
                GeneraContorniPregeo()
            Case "archmisurate"
                GestioneArchiviMisurate()
            Case "empin"
                ImportaEMP()
            Case "gestlibp"
                GestioneLibrettiPregeo()
            Case "firmapdf"
                FirmaDigitalePDF()
            Case "sisterout"
                ConnettiSister()
        End Select
        Return True
    End Function

End Class
