Option Strict Off
Option Explicit On
Imports System.Math
Public Module VarGlobal
#Region "Struct"
    ''' <summary>
    ''' Holds one station and its points. The point data are parallel arrays where index i in every
    ''' array is the same point.
    ''' </summary>
    Public Structure PuntoLib_L
        '+++STAZIONI+++
        Public NomeStazione As String 'nome della stazione
        Public HsStazione As Double 'altezza delprismanella stazione
        Public InfoStazione As String 'info della stazione
        Public CodiceStazione As String 'codice della stazione
        Public TipoStazione As Short 'tipo della stazione: 0=da inserire coordinate,1=default con coordinate,2=errore su lettura gps
        Public CoordinateStazione As co3d 'coordinate della stazione ECEF o coordinate della stazione rispetto alla stazione precedente se il libretto è di tipo Z
        Public GeograficheStazione As co3g
        Public AttivoStazione As Short
        'micro per simboli
        Public LayerStazione As Short        'layer
        Public ColoreSimbStazione As Short   'colore simboli
        Public ColoreTxtStazione As Short    'colore testiFonte
        Public DimSimbStazione As Single     'dimensione      scala
        Public RotSimbStazione As Single     'rotazione       angolo
        Public HFontStazione As Single       'altezza del font
        Public NomeFontStazione As String    'nome del font
        Public OffsetStazione As co2d           'offset per FontCAD o incolonnamento punti
        Public SimboloStazione As Short          'numero simbolo in Symbol.dat
        '+++PUNTI+++
        Public NomePunto() As String
        Public HpPunto() As Double 'altezza del prisma nei vari punti
        Public InfoPunto() As String
        Public CodicePunto() As String
        Public LOdiritta() As Double
        Public LOrovescia() As Double
        Public LOmedia() As Double
        Public LOcorretta() As Double
        Public LOcalcolo() As Double
        Public LVdiritta() As Double
        Public LVrovescia() As Double
        Public LVmedia() As Double
        Public LVcorretta() As Double
        Public LVcalcolo() As Double
        Public DTdiritta() As Double
        Public DTrovescia() As Double
        Public DTmedia() As Double
        Public DTcorretta() As Double
        Public DTcalcolo() As Double
        Public DTorizzontale() As Double
        Public Dislivello() As Double
        Public Temperatura() As Single
        Public Pressione() As Single
        Public ECCtrasversale() As Single
        Public ECCorizzontale() As Single
        Public CostantePrisma() As Single
        Public TipoPunto() As Short
        Public CoordinatePunto() As co3d
        Public GeografichePunto() As co3g
        Public SchedaPunto() As Short
        Public PhotoPunto() As Short
        Public StratoPunto() As Short 'fotografia
        Public AttivoPunto() As Short
        'micro per simboli
        Public LayerPunto() As Short        'layer
        Public ColoreSimbPunto() As Short   'colore simboli
        Public ColoreTxtPunto() As Short    'colore testiFonte
        Public DimSimbPunto() As Single     'dimensione      scala
        Public RotSimbPunto() As Single     'rotazione       angolo
        Public HFontPunto() As Single       'altezza del font
        Public NomeFontPunto() As String    'nome del font
        Public OffsetPunto() As co2d           'offset per FontCAD
        Public SimboloPunto() As Short          'numero simbolo in Symbol.dat
        Public TempoMisura() As String
    End Structure
#End Region
#Region "Try"

    ''' <summary>
    ''' Splits StriTot on cr into the shared StrEstr and returns the number of parts. An empty
    ''' string gives one empty part. The split runs outside the Try, so a Nothing input throws to
    ''' the caller. More parts than a Short can count returns 0.
    ''' </summary>
    Public Function estrai(ByVal cr As String, ByVal StriTot As String) As Short
        Dim aCr() As String = {cr}
        StrEstr = StriTot.Split(aCr, StringSplitOptions.None)
        Try
            estrai = Convert.ToInt16(StrEstr.GetUpperBound(0)) + 1
        Catch ex As Exception
            estrai = 0
        End Try
    End Function
    Public Sub ConverteInSessagesimale(ByVal Angolo As Double, ByVal Dec As String, ByRef s As String)
        Dim Angolo1 As Double
        Dim d, p As Double
        Dim sg As Short
        ' Grads convert to degrees by 90/100. For example, 123.4567 grads is 111.11103°, which
        ' splits into 111°, 6' and 39.708".
        Angolo1 = Angolo * 90 / 100 'converte in gradi sessadecimali
        ' Int rounds toward negative infinity, and Option Strict Off lets the result go into a
        ' Short. Angles up to 400 grads (360°) fit.
        sg = Int(Angolo1)
        d = Int((Angolo1 - sg) * 60)
        p = ((Angolo1 - sg) * 60 - d) * 60
        ' Seconds go through MyOutFormat, so they always print with a dot decimal.
        s = sg.ToString & "°" & d.ToString & "'" & MyOutFormat(p, Dec) & """"
    End Sub
    Public Sub ConverteInSessagesimale(ByVal Angolo As Double, ByVal Dec As String, ByRef sg As String, ByRef sp As String, ByRef ss As String)
        Dim Angolo1 As Double
        Dim d, p As Double
        Dim sgrs As Short
        Angolo1 = Angolo * 90 / 100 'converte in gradi sessadecimali
        sgrs = Int(Angolo1)
        d = Int((Angolo1 - sgrs) * 60)
        p = ((Angolo1 - sgrs) * 60 - d) * 60
        sg = sgrs.ToString
        sp = d.ToString
        ss = MyOutFormat(p, Dec)
    End Sub
    Public Sub ConverteInCentesimale(ByVal S As String, ByRef Angolo As Double)
        'STRINGA IN INPUT COSì: "G° P' S''"
        'LE PARTI POSSONO NON ESSERE IMPOSTATE
        Try
            Dim Tot As Short
            Dim Gradi, Primi, Secondi As Double
            S = Replace(S, "°", " ")
            S = Replace(S, "'", " ")
            S = Replace(S, ChrW(24), " ")
            Do While S.Contains("  ")
                S = S.Replace("  ", " ")
            Loop
            S = S.Trim
            Tot = estrai(" ", S)
            Gradi = 0
            Primi = 0
            Secondi = 0
            If Tot >= 1 Then
                ' Val yields 0 for an empty or non-numeric part, so a missing piece counts as zero
                ' rather than raising.
                Gradi = Val(StrEstr(0).Trim)
                If Tot >= 2 Then
                    Primi = Val(StrEstr(1).Trim)
                End If
                If Tot >= 3 Then
                    ' Val reads only a dot as decimal separator, so a comma in the seconds is
                    ' turned into one first.
                    Secondi = Val(StrEstr(2).Trim.Replace(",", "."))
                End If
            End If
            ' Degrees convert to grads by 100/90. For example, 45°30'00" gives 50.5556 grads.
            Angolo = (Gradi + (Primi + Secondi / 60) / 60) * 100 / 90
            ' The result is wrapped into the 0–400 range. For example, -10 becomes 390 and 450
            ' becomes 50.
            If Angolo < 0 Then
                Angolo = 400 - Abs(Angolo) Mod 400
            ElseIf Angolo >= 400 Then
                Angolo = Angolo Mod 400
            End If
        Catch
            ' Any failure in parsing gives an angle of 0 instead of raising to the caller.
            Angolo = 0
        End Try
    End Sub
    ''' <summary>
    ''' Overwritten by every call to estrai, so callers must read it before the next split.
    ''' </summary>
    Public StrEstr() As String 'Vettore contenente le stringhe costituenti la riga estratta
    ''' <summary>
    ''' Conta is 1-based. With memoIncre, FieldBook is resized to exactly Conta entries, keeping
    ''' earlier ones or dropping any beyond. Without it, the slot must already exist.
    ''' </summary>
    Public Sub SetMemoStazione(ByVal memoIncre As Boolean, ByVal Conta As Integer, ByVal NomeStazione As String, ByVal HStazione As Double, _
                               ByVal InfoStazione As String, ByVal CodiceStazione As String, ByVal TipoStazione As Short, _
                               ByVal Est As Double, ByVal Nord As Double, ByVal Quota As Double, _
                               ByVal Latitudine As Double, ByVal Longitudine As Double, ByVal Altitudine As Double, _
                               ByVal AttivoStazione As Short, ByVal ex As Double, ByVal ey As Double, ByVal ez As Double)
        If memoIncre Then
            ReDim Preserve FieldBook(Conta - 1)
        End If
        FieldBook(Conta - 1).NomeStazione = NomeStazione
        FieldBook(Conta - 1).HsStazione = HStazione
        FieldBook(Conta - 1).InfoStazione = InfoStazione
        FieldBook(Conta - 1).CodiceStazione = CodiceStazione
        FieldBook(Conta - 1).TipoStazione = TipoStazione
        FieldBook(Conta - 1).CoordinateStazione.x = Est
        FieldBook(Conta - 1).CoordinateStazione.y = Nord
        FieldBook(Conta - 1).CoordinateStazione.z = Quota
        FieldBook(Conta - 1).GeograficheStazione.Lat = Latitudine
        FieldBook(Conta - 1).GeograficheStazione.Lon = Longitudine
        FieldBook(Conta - 1).GeograficheStazione.Alt = Altitudine
        FieldBook(Conta - 1).AttivoStazione = AttivoStazione
        'micro per simboli
        FieldBook(Conta - 1).LayerStazione = LayerStazione
        FieldBook(Conta - 1).ColoreSimbStazione = ColoreSimbStazioene
        FieldBook(Conta - 1).ColoreTxtStazione = ColoreTxtStazione
        FieldBook(Conta - 1).DimSimbStazione = DimSimboliTopo
        FieldBook(Conta - 1).RotSimbStazione = RotSimbStazione
        FieldBook(Conta - 1).HFontStazione = DimTestiFonte
        FieldBook(Conta - 1).NomeFontStazione = NomeFontStazione
        FieldBook(Conta - 1).OffsetStazione.x = offDxs
        FieldBook(Conta - 1).OffsetStazione.y = offDys
        FieldBook(Conta - 1).SimboloStazione = SimboloStazione
    End Sub
    ''' <summary>
    ''' Reads back station Conta (1-based) into the ByRef arguments, field by field as
    ''' SetMemoStazione stores them.
    ''' </summary>
    Public Sub LeggeStazione(ByVal Conta As Integer, ByRef NomeStazione As String, ByRef HStazione As Double, _
                             ByRef InfoStazione As String, ByRef CodiceStazione As String, ByRef TipoStazione As Short, _
                             ByRef Est As Double, ByRef Nord As Double, ByRef Quota As Double, _
                             ByRef Latitudine As Double, ByRef Longitudine As Double, ByRef Altitudine As Double, _
                             ByRef AttivoStazione As Short, ByRef Layer As Short, ByRef ColoreSimStazioene As Short, _
                             ByRef ColoreTxtStazione As Short, ByRef DimSimbStazione As Single, ByRef RotSimbStazione As Single, _
                             ByRef HFontStazione As Single, ByRef NomeFontStazione As String, _
                             ByRef offDx As Single, ByRef offDy As Single, ByRef SimboloStazione As Short, _
                             ByRef ex As Double, ByRef ey As Double, ByRef ez As Double)
        NomeStazione = FieldBook(Conta - 1).NomeStazione
        HStazione = FieldBook(Conta - 1).HsStazione
        InfoStazione = FieldBook(Conta - 1).InfoStazione
        CodiceStazione = FieldBook(Conta - 1).CodiceStazione
        TipoStazione = FieldBook(Conta - 1).TipoStazione
        Est = FieldBook(Conta - 1).CoordinateStazione.x
        Nord = FieldBook(Conta - 1).CoordinateStazione.y
        Quota = FieldBook(Conta - 1).CoordinateStazione.z
        Latitudine = FieldBook(Conta - 1).GeograficheStazione.Lat
        Longitudine = FieldBook(Conta - 1).GeograficheStazione.Lon
        Altitudine = FieldBook(Conta - 1).GeograficheStazione.Alt
        AttivoStazione = FieldBook(Conta - 1).AttivoStazione
        'micro per simboli
        Layer = FieldBook(Conta - 1).LayerStazione
        ColoreSimStazioene = FieldBook(Conta - 1).ColoreSimbStazione
        ColoreTxtStazione = FieldBook(Conta - 1).ColoreTxtStazione
        DimSimbStazione = FieldBook(Conta - 1).DimSimbStazione
        RotSimbStazione = FieldBook(Conta - 1).RotSimbStazione
        HFontStazione = FieldBook(Conta - 1).HFontStazione
        NomeFontStazione = FieldBook(Conta - 1).NomeFontStazione
        offDx = FieldBook(Conta - 1).OffsetStazione.x
        offDy = FieldBook(Conta - 1).OffsetStazione.y
        SimboloStazione = FieldBook(Conta - 1).SimboloStazione
    End Sub
    ''' <summary>
    ''' Stores point Conta (1-based) of station Contas, field by field as SetMemoStazione does for
    ''' the station. With memoIncre the per-point arrays of the station are first set to Conta
    ''' entries; without it the slot must already exist. The symbol fields come from the globals.
    ''' </summary>
    Public Sub SetMemoPunto(ByVal memoIncre As Boolean, ByVal Contas As Integer, ByVal Conta As Integer, ByVal NomePunto As String, ByVal HpPunto As Double, _
                            ByVal InfoPunto As String, ByVal CodicePunto As String, _
                            ByVal LOdiritta As Double, ByVal LOrovescia As Double, ByVal LOmedia As Double, ByVal LOcorretta As Double, ByVal LOcalcolo As Double, _
                            ByVal LVdiritta As Double, ByVal LVrovescia As Double, ByVal LVmedia As Double, ByVal LVcorretta As Double, ByVal LVcalcolo As Double, _
                            ByVal DTdiritta As Double, ByVal DTrovescia As Double, ByVal DTmedia As Double, ByVal DTcorretta As Double, ByVal DTcalcolo As Double, _
                            ByVal DTorizzontale As Double, ByVal Dislivello As Double, ByVal Temperatura As Single, ByVal Pressione As Single, _
                            ByVal ECCtrasversale As Single, ByVal ECCorizzontale As Single, ByVal CostantePrisma As Single, ByVal TipoPunto As Short, _
                            ByVal Est As Double, ByVal Nord As Double, ByVal Quota As Double, _
                            ByVal Latitudine As Double, ByVal Longitudine As Double, ByVal Altitudine As Double, _
                            ByVal SchedaPunto As Short, ByVal PhotoPunto As Short, ByVal StratoPunto As Short, ByVal AttivoPunto As Short, _
                            ByVal TempoMisura As String, ByVal ex As Double, ByVal ey As Double, ByVal ez As Double)
        If memoIncre Then
            Ridimensiona(Contas, Conta)
        End If
        FieldBook(Contas - 1).NomePunto(Conta - 1) = NomePunto
        FieldBook(Contas - 1).HpPunto(Conta - 1) = HpPunto
        FieldBook(Contas - 1).InfoPunto(Conta - 1) = InfoPunto
        FieldBook(Contas - 1).CodicePunto(Conta - 1) = CodicePunto
        FieldBook(Contas - 1).LOdiritta(Conta - 1) = LOdiritta
        FieldBook(Contas - 1).LOrovescia(Conta - 1) = LOrovescia
        FieldBook(Contas - 1).LOmedia(Conta - 1) = LOmedia
        FieldBook(Contas - 1).LOcorretta(Conta - 1) = LOcorretta
        FieldBook(Contas - 1).LOcalcolo(Conta - 1) = LOcalcolo
        FieldBook(Contas - 1).LVdiritta(Conta - 1) = LVdiritta
        FieldBook(Contas - 1).LVrovescia(Conta - 1) = LVrovescia
        FieldBook(Contas - 1).LVmedia(Conta - 1) = LVmedia
        FieldBook(Contas - 1).LVcorretta(Conta - 1) = LVcorretta
        FieldBook(Contas - 1).LVcalcolo(Conta - 1) = LVcalcolo
        FieldBook(Contas - 1).DTdiritta(Conta - 1) = DTdiritta
        FieldBook(Contas - 1).DTrovescia(Conta - 1) = DTrovescia
        FieldBook(Contas - 1).DTmedia(Conta - 1) = DTmedia
        FieldBook(Contas - 1).DTcorretta(Conta - 1) = DTcorretta
        FieldBook(Contas - 1).DTcalcolo(Conta - 1) = DTcalcolo
        FieldBook(Contas - 1).DTorizzontale(Conta - 1) = DTorizzontale
        FieldBook(Contas - 1).Dislivello(Conta - 1) = Dislivello
        FieldBook(Contas - 1).Temperatura(Conta - 1) = Temperatura
        FieldBook(Contas - 1).Pressione(Conta - 1) = Pressione
        FieldBook(Contas - 1).ECCtrasversale(Conta - 1) = ECCtrasversale
        FieldBook(Contas - 1).ECCorizzontale(Conta - 1) = ECCorizzontale
        FieldBook(Contas - 1).CostantePrisma(Conta - 1) = CostantePrisma
        FieldBook(Contas - 1).TipoPunto(Conta - 1) = TipoPunto
        FieldBook(Contas - 1).CoordinatePunto(Conta - 1).x = Est
        FieldBook(Contas - 1).CoordinatePunto(Conta - 1).y = Nord
        FieldBook(Contas - 1).CoordinatePunto(Conta - 1).z = Quota
        FieldBook(Contas - 1).GeografichePunto(Conta - 1).Lat = Latitudine
        FieldBook(Contas - 1).GeografichePunto(Conta - 1).Lon = Longitudine
        FieldBook(Contas - 1).GeografichePunto(Conta - 1).Alt = Altitudine
        FieldBook(Contas - 1).SchedaPunto(Conta - 1) = SchedaPunto
        FieldBook(Contas - 1).PhotoPunto(Conta - 1) = PhotoPunto
        FieldBook(Contas - 1).StratoPunto(Conta - 1) = StratoPunto
        FieldBook(Contas - 1).AttivoPunto(Conta - 1) = AttivoPunto
        FieldBook(Contas - 1).TempoMisura(Conta - 1) = TempoMisura
        'micro per simboli
        FieldBook(Contas - 1).LayerPunto(Conta - 1) = LayerPunto
        FieldBook(Contas - 1).ColoreSimbPunto(Conta - 1) = ColoreSimbPunto
        FieldBook(Contas - 1).ColoreTxtPunto(Conta - 1) = ColoreTxtPunto
        FieldBook(Contas - 1).DimSimbPunto(Conta - 1) = DimSimboliTopo
        FieldBook(Contas - 1).RotSimbPunto(Conta - 1) = RotSimbPunto
        FieldBook(Contas - 1).HFontPunto(Conta - 1) = DimTestiFonte
        FieldBook(Contas - 1).NomeFontPunto(Conta - 1) = NomeFontPunto
        FieldBook(Contas - 1).OffsetPunto(Conta - 1).x = offDxp
        FieldBook(Contas - 1).OffsetPunto(Conta - 1).y = offDyp
        FieldBook(Contas - 1).SimboloPunto(Conta - 1) = SimboloPunto
    End Sub
    ''' <summary>
    ''' Fills station Conta (1-based) from a saved station record, reading c from index o on in the
    ''' order that MemorizzaLibretto and ScriveUndo write the fields. Numbers are written with a dot,
    ''' which is what Val reads.
    ''' </summary>
    Public Sub ImpostaStazioneDaCampi(ByVal Conta As Integer, ByVal c() As String, ByVal o As Integer)
        FieldBook(Conta - 1).NomeStazione = c(o)
        FieldBook(Conta - 1).HsStazione = Val(c(o + 1))
        FieldBook(Conta - 1).InfoStazione = c(o + 2)
        FieldBook(Conta - 1).CodiceStazione = c(o + 3)
        FieldBook(Conta - 1).TipoStazione = Val(c(o + 4))
        FieldBook(Conta - 1).CoordinateStazione.x = Val(c(o + 5))
        FieldBook(Conta - 1).CoordinateStazione.y = Val(c(o + 6))
        FieldBook(Conta - 1).CoordinateStazione.z = Val(c(o + 7))
        FieldBook(Conta - 1).GeograficheStazione.Lat = Val(c(o + 8))
        FieldBook(Conta - 1).GeograficheStazione.Lon = Val(c(o + 9))
        FieldBook(Conta - 1).GeograficheStazione.Alt = Val(c(o + 10))
        FieldBook(Conta - 1).AttivoStazione = Val(c(o + 11))
        'micro per simboli
        FieldBook(Conta - 1).LayerStazione = Val(c(o + 12))
        FieldBook(Conta - 1).ColoreSimbStazione = Val(c(o + 13))
        FieldBook(Conta - 1).ColoreTxtStazione = Val(c(o + 14))
        FieldBook(Conta - 1).DimSimbStazione = Val(c(o + 15))
        FieldBook(Conta - 1).RotSimbStazione = Val(c(o + 16))
        FieldBook(Conta - 1).HFontStazione = Val(c(o + 17))
        FieldBook(Conta - 1).NomeFontStazione = c(o + 18)
        FieldBook(Conta - 1).OffsetStazione.x = Val(c(o + 19))
        FieldBook(Conta - 1).OffsetStazione.y = Val(c(o + 20))
        FieldBook(Conta - 1).SimboloStazione = Val(c(o + 21))
    End Sub
    ''' <summary>
    ''' Fills point Conta of station Contas (both 1-based) from a saved point record, c read from
    ''' index o on. The slot must already exist (Ridimensiona).
    ''' </summary>
    Public Sub ImpostaPuntoDaCampi(ByVal Contas As Integer, ByVal Conta As Integer, ByVal c() As String, ByVal o As Integer)
        SetMemoPunto(False, Contas, Conta, c(o), Val(c(o + 1)), c(o + 2), c(o + 3), _
                     Val(c(o + 4)), Val(c(o + 5)), Val(c(o + 6)), Val(c(o + 7)), Val(c(o + 8)), _
                     Val(c(o + 9)), Val(c(o + 10)), Val(c(o + 11)), Val(c(o + 12)), Val(c(o + 13)), _
                     Val(c(o + 14)), Val(c(o + 15)), Val(c(o + 16)), Val(c(o + 17)), Val(c(o + 18)), _
                     Val(c(o + 19)), Val(c(o + 20)), Val(c(o + 21)), Val(c(o + 22)), _
                     Val(c(o + 23)), Val(c(o + 24)), Val(c(o + 25)), Val(c(o + 26)), _
                     Val(c(o + 27)), Val(c(o + 28)), Val(c(o + 29)), Val(c(o + 30)), Val(c(o + 31)), Val(c(o + 32)), _
                     Val(c(o + 33)), Val(c(o + 34)), Val(c(o + 35)), Val(c(o + 36)), c(o + 47), 0, 0, 0)
        'micro per simboli: quelli memorizzati, non quelli correnti
        FieldBook(Contas - 1).LayerPunto(Conta - 1) = Val(c(o + 37))
        FieldBook(Contas - 1).ColoreSimbPunto(Conta - 1) = Val(c(o + 38))
        FieldBook(Contas - 1).ColoreTxtPunto(Conta - 1) = Val(c(o + 39))
        FieldBook(Contas - 1).DimSimbPunto(Conta - 1) = Val(c(o + 40))
        FieldBook(Contas - 1).RotSimbPunto(Conta - 1) = Val(c(o + 41))
        FieldBook(Contas - 1).HFontPunto(Conta - 1) = Val(c(o + 42))
        FieldBook(Contas - 1).NomeFontPunto(Conta - 1) = c(o + 43)
        FieldBook(Contas - 1).OffsetPunto(Conta - 1).x = Val(c(o + 44))
        FieldBook(Contas - 1).OffsetPunto(Conta - 1).y = Val(c(o + 45))
        FieldBook(Contas - 1).SimboloPunto(Conta - 1) = Val(c(o + 46))
    End Sub
    ''' <summary>
    ''' Puts the points of station Contas (1-based) in a new order: new position k takes the point
    ''' that was at 0-based position Ordine(k), so the arrays end with Ordine.Length entries. Every
    ''' per-point array of PuntoLib_L is moved, so no field can be left out.
    ''' </summary>
    Public Sub RiordinaPunti(ByVal Contas As Integer, ByVal Ordine() As Integer)
        ' A ValueType variable keeps one boxed copy, so SetValue changes the copy written back below.
        Dim Stazione As ValueType = FieldBook(Contas - 1)
        For Each Campo As Reflection.FieldInfo In GetType(PuntoLib_L).GetFields()
            Dim Vecchio As Array = TryCast(Campo.GetValue(Stazione), Array)
            If Vecchio Is Nothing Then Continue For
            Dim Nuovo As Array = Array.CreateInstance(Vecchio.GetType.GetElementType, Ordine.Length)
            For k As Integer = 0 To Ordine.Length - 1
                Nuovo.SetValue(Vecchio.GetValue(Ordine(k)), k)
            Next
            Campo.SetValue(Stazione, Nuovo)
        Next
        FieldBook(Contas - 1) = CType(Stazione, PuntoLib_L)
    End Sub
    ''' <summary>
    ''' Reads back an undo snapshot written by ScriveUndo (of the book form or of the calculations
    ''' form): operation, message, EsistonoMedie, header, then the stations, each followed by its
    ''' point count and points. FieldBook is replaced. Returns False when the file is missing.
    ''' </summary>
    Public Function LeggeFileUndo(ByVal NomeFile As String, ByRef Operazione As String, ByRef Messaggio As String, _
                                  ByRef Medie As Boolean, ByRef Intestazione As String) As Boolean
        If Not IO.File.Exists(NomeFile) Then Return False
        Using Lettore As New IO.StreamReader(NomeFile, System.Text.Encoding.Default)
            Operazione = Lettore.ReadLine
            Messaggio = Lettore.ReadLine
            Medie = (String.Compare(Lettore.ReadLine, "True", True) = 0)
            Intestazione = Lettore.ReadLine
            Dim NumStaz As Integer = CInt(Val(Lettore.ReadLine))
            ReDim FieldBook(NumStaz - 1)
            ' A snapshot cut short ends the reading.
            For i As Integer = 1 To NumStaz
                Dim Riga As String = Lettore.ReadLine
                If Riga Is Nothing Then Exit For
                estrai(Chr(1), Riga)
                ImpostaStazioneDaCampi(i, StrEstr, 0)
                Dim NumPunt As Integer = CInt(Val(Lettore.ReadLine))
                Ridimensiona(i, NumPunt)
                For ii As Integer = 1 To NumPunt
                    Riga = Lettore.ReadLine
                    If Riga Is Nothing Then Exit For
                    estrai(Chr(1), Riga)
                    ImpostaPuntoDaCampi(i, ii, StrEstr, 0)
                Next
            Next
        End Using
        Return True
    End Function
    ''' <summary>
    ''' Every per-point array of station contas is set to exactly conta entries, with existing
    ''' values kept. All arrays must stay the same length, since one index addresses the same point
    ''' in each. A field added to PuntoLib_L must be added here, in SlittaUno and in SlittaMenoUno.
    ''' </summary>
    Public Sub Ridimensiona(ByVal contas As Integer, ByVal conta As Integer)
        ReDim Preserve FieldBook(contas - 1).NomePunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).HpPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).InfoPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).CodicePunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).LOdiritta(conta - 1)
        ReDim Preserve FieldBook(contas - 1).LOrovescia(conta - 1)
        ReDim Preserve FieldBook(contas - 1).LOmedia(conta - 1)
        ReDim Preserve FieldBook(contas - 1).LOcorretta(conta - 1)
        ReDim Preserve FieldBook(contas - 1).LOcalcolo(conta - 1)
        ReDim Preserve FieldBook(contas - 1).LVdiritta(conta - 1)
        ReDim Preserve FieldBook(contas - 1).LVrovescia(conta - 1)
        ReDim Preserve FieldBook(contas - 1).LVmedia(conta - 1)
        ReDim Preserve FieldBook(contas - 1).LVcorretta(conta - 1)
        ReDim Preserve FieldBook(contas - 1).LVcalcolo(conta - 1)
        ReDim Preserve FieldBook(contas - 1).DTdiritta(conta - 1)
        ReDim Preserve FieldBook(contas - 1).DTrovescia(conta - 1)
        ReDim Preserve FieldBook(contas - 1).DTmedia(conta - 1)
        ReDim Preserve FieldBook(contas - 1).DTcorretta(conta - 1)
        ReDim Preserve FieldBook(contas - 1).DTcalcolo(conta - 1)
        ReDim Preserve FieldBook(contas - 1).DTorizzontale(conta - 1)
        ReDim Preserve FieldBook(contas - 1).Dislivello(conta - 1)
        ReDim Preserve FieldBook(contas - 1).Temperatura(conta - 1)
        ReDim Preserve FieldBook(contas - 1).Pressione(conta - 1)
        ReDim Preserve FieldBook(contas - 1).ECCtrasversale(conta - 1)
        ReDim Preserve FieldBook(contas - 1).ECCorizzontale(conta - 1)
        ReDim Preserve FieldBook(contas - 1).CostantePrisma(conta - 1)
        ReDim Preserve FieldBook(contas - 1).TipoPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).CoordinatePunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).GeografichePunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).SchedaPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).PhotoPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).StratoPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).AttivoPunto(conta - 1)
        'micro per simboli
        ReDim Preserve FieldBook(contas - 1).LayerPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).ColoreSimbPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).ColoreTxtPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).DimSimbPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).RotSimbPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).HFontPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).NomeFontPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).OffsetPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).SimboloPunto(conta - 1)
        ReDim Preserve FieldBook(contas - 1).TempoMisura(conta - 1)
    End Sub
    ''' <summary>
    ''' Copies point conta-1 into slot conta (1-based), so conta must be at least 2. To open a gap,
    ''' grow the arrays first and call with decreasing conta. Going upward would copy one record all
    ''' along.
    ''' </summary>
    Public Sub SlittaUno(ByVal Contas As Integer, ByVal conta As Integer)
        FieldBook(Contas - 1).NomePunto(conta - 1) = FieldBook(Contas - 1).NomePunto(conta - 2)
        FieldBook(Contas - 1).HpPunto(conta - 1) = FieldBook(Contas - 1).HpPunto(conta - 2)
        FieldBook(Contas - 1).InfoPunto(conta - 1) = FieldBook(Contas - 1).InfoPunto(conta - 2)
        FieldBook(Contas - 1).CodicePunto(conta - 1) = FieldBook(Contas - 1).CodicePunto(conta - 2)
        FieldBook(Contas - 1).LOdiritta(conta - 1) = FieldBook(Contas - 1).LOdiritta(conta - 2)
        FieldBook(Contas - 1).LOrovescia(conta - 1) = FieldBook(Contas - 1).LOrovescia(conta - 2)
        FieldBook(Contas - 1).LOmedia(conta - 1) = FieldBook(Contas - 1).LOmedia(conta - 2)
        FieldBook(Contas - 1).LOcorretta(conta - 1) = FieldBook(Contas - 1).LOcorretta(conta - 2)
        FieldBook(Contas - 1).LOcalcolo(conta - 1) = FieldBook(Contas - 1).LOcalcolo(conta - 2)
        FieldBook(Contas - 1).LVdiritta(conta - 1) = FieldBook(Contas - 1).LVdiritta(conta - 2)
        FieldBook(Contas - 1).LVrovescia(conta - 1) = FieldBook(Contas - 1).LVrovescia(conta - 2)
        FieldBook(Contas - 1).LVmedia(conta - 1) = FieldBook(Contas - 1).LVmedia(conta - 2)
        FieldBook(Contas - 1).LVcorretta(conta - 1) = FieldBook(Contas - 1).LVcorretta(conta - 2)
        FieldBook(Contas - 1).LVcalcolo(conta - 1) = FieldBook(Contas - 1).LVcalcolo(conta - 2)
        FieldBook(Contas - 1).DTdiritta(conta - 1) = FieldBook(Contas - 1).DTdiritta(conta - 2)
        FieldBook(Contas - 1).DTrovescia(conta - 1) = FieldBook(Contas - 1).DTrovescia(conta - 2)
        FieldBook(Contas - 1).DTmedia(conta - 1) = FieldBook(Contas - 1).DTmedia(conta - 2)
        FieldBook(Contas - 1).DTcorretta(conta - 1) = FieldBook(Contas - 1).DTcorretta(conta - 2)
        FieldBook(Contas - 1).DTcalcolo(conta - 1) = FieldBook(Contas - 1).DTcalcolo(conta - 2)
        FieldBook(Contas - 1).DTorizzontale(conta - 1) = FieldBook(Contas - 1).DTorizzontale(conta - 2)
        FieldBook(Contas - 1).Dislivello(conta - 1) = FieldBook(Contas - 1).Dislivello(conta - 2)
        FieldBook(Contas - 1).Temperatura(conta - 1) = FieldBook(Contas - 1).Temperatura(conta - 2)
        FieldBook(Contas - 1).Pressione(conta - 1) = FieldBook(Contas - 1).Pressione(conta - 2)
        FieldBook(Contas - 1).ECCtrasversale(conta - 1) = FieldBook(Contas - 1).ECCtrasversale(conta - 2)
        FieldBook(Contas - 1).ECCorizzontale(conta - 1) = FieldBook(Contas - 1).ECCorizzontale(conta - 2)
        FieldBook(Contas - 1).CostantePrisma(conta - 1) = FieldBook(Contas - 1).CostantePrisma(conta - 2)
        FieldBook(Contas - 1).TipoPunto(conta - 1) = FieldBook(Contas - 1).TipoPunto(conta - 2)
        FieldBook(Contas - 1).CoordinatePunto(conta - 1).x = FieldBook(Contas - 1).CoordinatePunto(conta - 2).x
        FieldBook(Contas - 1).CoordinatePunto(conta - 1).y = FieldBook(Contas - 1).CoordinatePunto(conta - 2).y
        FieldBook(Contas - 1).CoordinatePunto(conta - 1).z = FieldBook(Contas - 1).CoordinatePunto(conta - 2).z
        FieldBook(Contas - 1).GeografichePunto(conta - 1).Lat = FieldBook(Contas - 1).GeografichePunto(conta - 2).Lat
        FieldBook(Contas - 1).GeografichePunto(conta - 1).Lon = FieldBook(Contas - 1).GeografichePunto(conta - 2).Lon
        FieldBook(Contas - 1).GeografichePunto(conta - 1).Alt = FieldBook(Contas - 1).GeografichePunto(conta - 2).Alt
        FieldBook(Contas - 1).SchedaPunto(conta - 1) = FieldBook(Contas - 1).SchedaPunto(conta - 2)
        FieldBook(Contas - 1).PhotoPunto(conta - 1) = FieldBook(Contas - 1).PhotoPunto(conta - 2)
        FieldBook(Contas - 1).StratoPunto(conta - 1) = FieldBook(Contas - 1).StratoPunto(conta - 2)
        FieldBook(Contas - 1).AttivoPunto(conta - 1) = FieldBook(Contas - 1).AttivoPunto(conta - 2)
        'micro per simboli
        FieldBook(Contas - 1).LayerPunto(conta - 1) = FieldBook(Contas - 1).LayerPunto(conta - 2)
        FieldBook(Contas - 1).ColoreSimbPunto(conta - 1) = FieldBook(Contas - 1).ColoreSimbPunto(conta - 2)
        FieldBook(Contas - 1).ColoreTxtPunto(conta - 1) = FieldBook(Contas - 1).ColoreTxtPunto(conta - 2)
        FieldBook(Contas - 1).DimSimbPunto(conta - 1) = FieldBook(Contas - 1).DimSimbPunto(conta - 2)
        FieldBook(Contas - 1).RotSimbPunto(conta - 1) = FieldBook(Contas - 1).RotSimbPunto(conta - 2)
        FieldBook(Contas - 1).HFontPunto(conta - 1) = FieldBook(Contas - 1).HFontPunto(conta - 2)
        FieldBook(Contas - 1).NomeFontPunto(conta - 1) = FieldBook(Contas - 1).NomeFontPunto(conta - 2)
        FieldBook(Contas - 1).SimboloPunto(conta - 1) = FieldBook(Contas - 1).SimboloPunto(conta - 2)
        FieldBook(Contas - 1).OffsetPunto(conta - 1).x = FieldBook(Contas - 1).OffsetPunto(conta - 2).x
        FieldBook(Contas - 1).OffsetPunto(conta - 1).y = FieldBook(Contas - 1).OffsetPunto(conta - 2).y
        FieldBook(Contas - 1).TempoMisura(conta - 1) = FieldBook(Contas - 1).TempoMisura(conta - 2)
    End Sub
    ''' <summary>
    ''' Copies point conta+1 into slot conta (1-based), so conta must be below the array length. To
    ''' close a gap, call with increasing conta and then shrink with Ridimensiona.
    ''' </summary>
    Public Sub SlittaMenoUno(ByVal Contas As Integer, ByVal conta As Integer)
        FieldBook(Contas - 1).NomePunto(conta - 1) = FieldBook(Contas - 1).NomePunto(conta)
        FieldBook(Contas - 1).HpPunto(conta - 1) = FieldBook(Contas - 1).HpPunto(conta)
        FieldBook(Contas - 1).InfoPunto(conta - 1) = FieldBook(Contas - 1).InfoPunto(conta)
        FieldBook(Contas - 1).CodicePunto(conta - 1) = FieldBook(Contas - 1).CodicePunto(conta)
        FieldBook(Contas - 1).LOdiritta(conta - 1) = FieldBook(Contas - 1).LOdiritta(conta)
        FieldBook(Contas - 1).LOrovescia(conta - 1) = FieldBook(Contas - 1).LOrovescia(conta)
        FieldBook(Contas - 1).LOmedia(conta - 1) = FieldBook(Contas - 1).LOmedia(conta)
        FieldBook(Contas - 1).LOcorretta(conta - 1) = FieldBook(Contas - 1).LOcorretta(conta)
        FieldBook(Contas - 1).LOcalcolo(conta - 1) = FieldBook(Contas - 1).LOcalcolo(conta)
        FieldBook(Contas - 1).LVdiritta(conta - 1) = FieldBook(Contas - 1).LVdiritta(conta)
        FieldBook(Contas - 1).LVrovescia(conta - 1) = FieldBook(Contas - 1).LVrovescia(conta)
        FieldBook(Contas - 1).LVmedia(conta - 1) = FieldBook(Contas - 1).LVmedia(conta)
        FieldBook(Contas - 1).LVcorretta(conta - 1) = FieldBook(Contas - 1).LVcorretta(conta)
        FieldBook(Contas - 1).LVcalcolo(conta - 1) = FieldBook(Contas - 1).LVcalcolo(conta)
        FieldBook(Contas - 1).DTdiritta(conta - 1) = FieldBook(Contas - 1).DTdiritta(conta)
        FieldBook(Contas - 1).DTrovescia(conta - 1) = FieldBook(Contas - 1).DTrovescia(conta)
        FieldBook(Contas - 1).DTmedia(conta - 1) = FieldBook(Contas - 1).DTmedia(conta)
        FieldBook(Contas - 1).DTcorretta(conta - 1) = FieldBook(Contas - 1).DTcorretta(conta)
        FieldBook(Contas - 1).DTcalcolo(conta - 1) = FieldBook(Contas - 1).DTcalcolo(conta)
        FieldBook(Contas - 1).DTorizzontale(conta - 1) = FieldBook(Contas - 1).DTorizzontale(conta)
        FieldBook(Contas - 1).Dislivello(conta - 1) = FieldBook(Contas - 1).Dislivello(conta)
        FieldBook(Contas - 1).Temperatura(conta - 1) = FieldBook(Contas - 1).Temperatura(conta)
        FieldBook(Contas - 1).Pressione(conta - 1) = FieldBook(Contas - 1).Pressione(conta)
        FieldBook(Contas - 1).ECCtrasversale(conta - 1) = FieldBook(Contas - 1).ECCtrasversale(conta)
        FieldBook(Contas - 1).ECCorizzontale(conta - 1) = FieldBook(Contas - 1).ECCorizzontale(conta)
        FieldBook(Contas - 1).CostantePrisma(conta - 1) = FieldBook(Contas - 1).CostantePrisma(conta)
        FieldBook(Contas - 1).TipoPunto(conta - 1) = FieldBook(Contas - 1).TipoPunto(conta)
        FieldBook(Contas - 1).CoordinatePunto(conta - 1).x = FieldBook(Contas - 1).CoordinatePunto(conta).x
        FieldBook(Contas - 1).CoordinatePunto(conta - 1).y = FieldBook(Contas - 1).CoordinatePunto(conta).y
        FieldBook(Contas - 1).CoordinatePunto(conta - 1).z = FieldBook(Contas - 1).CoordinatePunto(conta).z
        FieldBook(Contas - 1).GeografichePunto(conta - 1).Lat = FieldBook(Contas - 1).GeografichePunto(conta).Lat
        FieldBook(Contas - 1).GeografichePunto(conta - 1).Lon = FieldBook(Contas - 1).GeografichePunto(conta).Lon
        FieldBook(Contas - 1).GeografichePunto(conta - 1).Alt = FieldBook(Contas - 1).GeografichePunto(conta).Alt
        FieldBook(Contas - 1).SchedaPunto(conta - 1) = FieldBook(Contas - 1).SchedaPunto(conta)
        FieldBook(Contas - 1).PhotoPunto(conta - 1) = FieldBook(Contas - 1).PhotoPunto(conta)
        FieldBook(Contas - 1).StratoPunto(conta - 1) = FieldBook(Contas - 1).StratoPunto(conta)
        FieldBook(Contas - 1).AttivoPunto(conta - 1) = FieldBook(Contas - 1).AttivoPunto(conta)
        'micro per simboli
        FieldBook(Contas - 1).LayerPunto(conta - 1) = FieldBook(Contas - 1).LayerPunto(conta)
        FieldBook(Contas - 1).ColoreSimbPunto(conta - 1) = FieldBook(Contas - 1).ColoreSimbPunto(conta)
        FieldBook(Contas - 1).ColoreTxtPunto(conta - 1) = FieldBook(Contas - 1).ColoreTxtPunto(conta)
        FieldBook(Contas - 1).DimSimbPunto(conta - 1) = FieldBook(Contas - 1).DimSimbPunto(conta)
        FieldBook(Contas - 1).RotSimbPunto(conta - 1) = FieldBook(Contas - 1).RotSimbPunto(conta)
        FieldBook(Contas - 1).HFontPunto(conta - 1) = FieldBook(Contas - 1).HFontPunto(conta)
        FieldBook(Contas - 1).NomeFontPunto(conta - 1) = FieldBook(Contas - 1).NomeFontPunto(conta)
        FieldBook(Contas - 1).SimboloPunto(conta - 1) = FieldBook(Contas - 1).SimboloPunto(conta)
        FieldBook(Contas - 1).OffsetPunto(conta - 1).x = FieldBook(Contas - 1).OffsetPunto(conta).x
        FieldBook(Contas - 1).OffsetPunto(conta - 1).y = FieldBook(Contas - 1).OffsetPunto(conta).y
        FieldBook(Contas - 1).TempoMisura(conta - 1) = FieldBook(Contas - 1).TempoMisura(conta)
    End Sub
    Public Sub CalcolaDistanzaOrizzontale _
        (ByVal DTCalcolo As Double, ByVal LVCalcolo As Double, ByVal HStazione As Double, _
         ByVal HPrisma As Double, ByVal QuotaS As Double, ByRef QuotaP As Double, _
         ByRef Distanza As Double, ByRef Dislivello As Double)
        'INPUT: lavora con i dati corretti perciò utilizzare ***Risultanti.
        'Se in uscita Dt=-9999999 allora riporre DO,Dh,H=-9999999
        'Se in uscita Dh=-9999999 allora riporre QuotaP=-9999999
        'Se Lv=-1 allora in uscita deve assumere il valore 0 come il Dh.
        'viceversa se Lv=-9999999 allora in uscita deve assumere il valore -9999999.
        Dim VLv As Double
        If TipoLibretto = 3 Then
            ' A value of -1 means no vertical reading. The early exit also leaves QuotaP untouched
            ' and skips the instrument and prism heights.
            If LVCalcolo = -1 Then
                Distanza = 0
                Dislivello = 0
                Exit Sub
            End If
            If DTCalcolo = 0 Then
                Distanza = 0
                Dislivello = 0
                Exit Sub
            End If
            VLv = LVCalcolo
            ' Any value of -1 or below gives zero distance. ValoreDaScartare gives the marker as
            ' height difference and elevation, any other such value a zero height difference.
            If VLv > -1 Then
                ' The distance is taken as slope and the reading as a zenith angle in grads. With
                ' DT = 100 and LV = 90, Distanza is 98.769 and Dislivello is 15.643. LV = 100
                ' gives a flat 100 with no height difference.
                Distanza = DTCalcolo * Sin(VLv * Math.PI / 200) 'Distanza  orizzontale
                Dislivello = DTCalcolo * Cos(VLv * Math.PI / 200) 'Dislivello
            ElseIf VLv = ValoreDaScartare Then
                Distanza = 0
                Dislivello = ValoreDaScartare
                QuotaP = ValoreDaScartare
            Else
                Distanza = 0
                Dislivello = 0
            End If
        End If
        ' Type 2 books hold a horizontal distance already, and LV carries the height difference
        ' itself, not an angle.
        If TipoLibretto = 2 Then
            Distanza = DTCalcolo
            If LVCalcolo = ValoreDaScartare Then
                Dislivello = ValoreDaScartare
            Else
                Dislivello = LVCalcolo
            End If
        End If
        ' Type 1 books have only a distance. LVCalcolo is ByVal, so setting it here has no effect
        ' on the caller.
        If TipoLibretto = 1 Then
            Distanza = DTCalcolo
            Dislivello = ValoreDaScartare
            LVCalcolo = ValoreDaScartare
        End If
        Dim Aux As Double
        If DistanzaSferica Or DislivelloSferico Then
            Dim A, B As Double
            ' A is the distance from the Earth's centre to the target level seen from the station.
            ' B adds the horizontal distance as a right-angle leg, so B minus the radius is the
            ' target's height.
            A = RaggioSferaLocale + QuotaS + HStazione + Dislivello
            B = Math.Sqrt(A * A + Distanza * Distanza)
            QuotaP = If(Dislivello = ValoreDaScartare, ValoreDaScartare, B - RaggioSferaLocale - HPrisma)
            ' Aux is the central angle in radians between station and target. It is set only
            ' inside this block, and it is read only when DistanzaSferica is true, which always
            ' enters this block.
            Aux = Atan(Distanza / (RaggioSferaLocale + QuotaS + HStazione))
            QuotaP = If(Dislivello = ValoreDaScartare, ValoreDaScartare, B - RaggioSferaLocale - HPrisma)
        End If
        If DislivelloSferico And Not Dislivello = ValoreDaScartare Then Dislivello = QuotaP - QuotaS
        If DistanzaSferica And Not Distanza = ValoreDaScartare Then
            'distanza sferica = true
            If DistanzaLivelloMare Then
                Distanza = RaggioSferaLocale * Aux
            Else
                Distanza = (RaggioSferaLocale + QuotaMediaLavoro) * Aux
            End If
        End If
        ' The flat case adds instrument height and subtracts prism height. For example, 15.643 +
        ' 1.5 - 1.8 gives 15.343. It is skipped when any term is the sentinel, so a sentinel never
        ' turns into a plausible number.
        If Not DislivelloSferico And
           Not Dislivello = ValoreDaScartare And
           Not HStazione = ValoreDaScartare And
           Not HPrisma = ValoreDaScartare Then
            Dislivello = Dislivello + HStazione - (HPrisma)
            QuotaP = QuotaS + Dislivello
        End If
    End Sub
    ''' <summary>
    ''' Applies all corrections to the measures
    ''' </summary>
    ''' <param name="LetturaOMedia">Media of direct and reverse readings</param>
    ''' <param name="LetturaVMedia">Media of direct and reverse V/HV/P readings</param>
    Public Sub CorreggeTutteMisure(ByVal EccTrasversale As Double, ByVal EccOrizzontale As Double, _
                               ByVal Temperatura As Double, ByVal Pressione As Double, _
                               ByVal HStazione As Double, ByVal HPrisma As Double, _
                               ByVal QuotaStazione As Double, ByRef Quota As Double, _
                               ByVal LetturaOMedia As Double, _
                               ByRef LoCorretta As Double, ByRef LoCalcolo As Double, _
                               ByVal LetturaVMedia As Double, _
                               ByRef LvCorretta As Double, ByRef LvCalcolo As Double, _
                               ByVal DistanzaMedia As Double, _
                               ByRef DtCorretta As Double, ByRef DtCalcolo As Double, _
                               ByRef DtOrizzontale As Double, ByRef Dislivello As Double,
                               ByVal CostantePrisma As Single)

        ' Order matters. Each step writes DtCorretta and DtCalcolo, and CalcolaDistanzaOrizzontale
        ' must run last because it reads the final DtCalcolo and LvCalcolo.
        CorreggeEccentricitàAngoloDistanza _
            (EccTrasversale, EccOrizzontale, DistanzaMedia, DtCorretta, _
             DtCalcolo, LetturaOMedia, LoCorretta, LoCalcolo)
        'Correzione e rifrazione zenitale
        CorrezioneZenitaleRifrazione(LvCorretta, LvCalcolo, LetturaVMedia, DistanzaMedia)
        'Correzione delle distanze: CostantePrisma, Temperatura, Pressione: a priori
        CorreggeDistanzaCPTempPress(Temperatura, Pressione, DtCorretta, DtCorretta, DtCalcolo,
                                    CostantePrisma)
        CalcolaDistanzaOrizzontale(DtCalcolo, LvCalcolo, HStazione, HPrisma, QuotaStazione, Quota,
                                   DtOrizzontale, Dislivello)
    End Sub
    Public Sub CorrezioneZenitaleRifrazione(ByRef LvCorretta As Double, ByRef LvCalcolo As Double,
                                            ByVal Lvmedia As Double, ByVal Dtmedia As Double)
        '-Correzione zenitale
        '+++++++
        'PUNTO DI AGGANCIO ANGOLARE:Verifica della correzione per la rifrazione atmosferica
        'L'esperienza ha dimostrato che il valore di 0.13 assunto da Hopfield per il coefficiente StimaCoefficenteRifrazione, è un valore medio
        'adatto a tutte le latitudini; altri autori consigliano un diverso valore medio con la latitudine.
        'In considerazione del fatto che la traiettoria di propagazione di un segnale elettromagnetico in
        'prossimità della superficie terrestre, rispetto alla tangente nel punto iniziale, visto dal punto di
        'ricezione, appare curva con concavità rivolta verso lo zenith ed ipotizzando che detta curvatura
        'assuma una forma parabolica, il raggio e lo schiacciamento, nel punto siano quelli della terra in
        'prossimità della latitudine del punto, si dimostra, [Hofmann-Wellenhof e Lichtenegger 1997], [G.
        'Vermeer 1994] e [Barsotti, Cefalo, Chersich 1990], che l’angolo di rifrazione, positivo, è proporzionale alla differenza di pressione nel punto di stazione e quello di ricezione.
        'Ne consegue che se gli angoli zenitali sono prossimi ai 100 G. la correzione accentua l’angolo
        'centrale del poligonale per cui, salvo diversa indicazione, è omessa dalle riletture dopo il
        'compensazione e per tale motivo la correzione viene indicata negativa, correzione da aggiungere.
        If TipoLibretto = 3 And
           ConsideraRifrazione And
           Dtmedia > 0 And
           Lvmedia > -1 Then
            ' The refraction term is k*D/(2R) in radians, converted to grads. With k = 0.13, D =
            ' 1000 m and R = 6,371,000 m this is about 1.02e-5 rad, or 0.00065 grads, added to the
            ' zenith reading.
            LvCorretta = Lvmedia + RifrazioneAtmosferica * Dtmedia / (2 * RaggioSferaLocale) *
                         200 / Math.PI 'convertita in centesimale
        Else
            LvCorretta = Lvmedia
        End If
        LvCalcolo = LvCorretta
    End Sub
    Public Sub CorreggeEccentricitàAngoloDistanza(ByVal EccTrasversale As Double, ByVal EccOrizzontale As Double, ByVal DtMedia As Double, _
                             ByRef DtCorretta As Double, ByRef DTCalcolo As Double, ByVal LoMedia As Double, ByRef LoCorretta As Double, ByRef LoCalcolo As Double)
        DtCorretta = DtMedia + EccOrizzontale
        DTCalcolo = DtCorretta
        ' A reading of -1 or below marks a missing direction. LoCorretta and LoCalcolo are then
        ' left as the caller passed them.
        If LoMedia > -1 Then
            LoCorretta = LoMedia
            If Not DTCalcolo = 0 Then 'Correzione per eccentricità
                ' The eccentricity shifts the direction by atan(e/D), converted to grads. With e =
                ' 0.05 m and D = 100 m this adds about 0.0318 grads. A zero distance skips the
                ' step, because Atan of e/0 would jump the angle by 100 grads.
                LoCorretta = LoCorretta + Atan(EccTrasversale / DTCalcolo) * 200 / Math.PI
                If LoCorretta < 0 Then
                    LoCorretta = LoCorretta + 400
                ElseIf LoCorretta > 400 Then
                    LoCorretta = LoCorretta - 400
                End If
            End If
            LoCalcolo = LoCorretta
        End If
    End Sub
    Public Sub CorreggeDistanzaCPTempPress(ByVal Temperatura As Double, ByVal Pressione As Double, ByVal Dtmedia As Double, _
                              ByRef DtCorretta As Double, ByRef DtCalcolo As Double, CostantePrisma As Single)
        'la dtcalcolo è quella che verrà utilizzata in tutti i calcoli ma anche visualizzata.
        'la no corretta è mantenuta per implementazione futura.
        DtCorretta = Dtmedia + CostantePrisma
        'Correzione sulla Temperatura
        If Not (Temperatura = 20 And Pressione = 760) AndAlso ConsideraTempPress Then
            'standad   temperatura =20           pressione =760
            Dim Pr, Tot, Tempe As Double
            Dim NewDistanzaTP As Double
            Tempe = Temperatura
            Pr = Pressione
            'reporting actual temperature in celsius gradients.
            Select Case UnitàTemperatura
                ' Only mode 1 is treated as Fahrenheit, for example 68 °F becomes 20 °C. Every
                ' other value is taken as Celsius.
                Case 1 : Tempe = (Tempe - 32) / 1.8 'mode °F
            End Select
            ' The part per million (ppm) factor is 275 - 106*P/(273+T). At 20 °C and 760 this
            ' comes to 275 - 274.95, about 0.05 ppm, which is why that pair is skipped. At 30 °C
            ' and 700 it is about 30.1 ppm, so 1000 m becomes 1000.030 m. Pressione must arrive in
            ' the unit that gives 760 as standard, because UnitàPressione is not applied here.
            Tot = 275 - 106 * Pr / (273 + Tempe) ' 275 - 106*Pr/(273+Tp) for EDM Leica 280 - 95.3*Pr/(273+Tp) for EDM Wild 276.5-103.6*Pr/(273+Tp) for EDM Zeiss
            NewDistanzaTP = Tot / 1000000
            ' A zero distance stays zero instead of being scaled.
            If DtCorretta <> 0 Then DtCorretta = DtCorretta * (1 + NewDistanzaTP)
        End If
        DtCalcolo = DtCorretta
    End Sub
    Public Sub CalcolaSferaLocale()
        'Dati di input: Flat e AsseMaggiore
        'DATI DI OUTPUT: RaggioSferale
        Dim Schiacciamento, FlatEccentri, QuadratoSinLat As Double
        Dim LatitudinePari As Double
        ' A zero Flat is read as a sphere, and the radius is AsseMaggiore unchanged.
        ' RaggioSferaLocale starts at 0, so this must run before any correction that divides by
        ' it.
        If (Not Flat = 0.0#) Then
            'se Flat è al terzo decimale abbiamo un'eccentricità certamente sopportabile
            'se Flat è al quarto decimale abbiamo un errore massimo al raggio di +/ 7 metri.

            Schiacciamento = 1.0 / Flat
            FlatEccentri = Schiacciamento * (2 - Schiacciamento)
            LatitudinePari = LatitudineApprossimata * Math.PI / 180
            QuadratoSinLat = Math.Sin(LatitudinePari) * Math.Sin(LatitudinePari)
            ' Flat holds the inverse flattening, so Schiacciamento is f = 1/Flat and FlatEccentri
            ' is e² = f(2-f). With the defaults of 297 and 45°, e² is about 0.0067227 and the
            ' factor under the root gives about 0.99662 times AsseMaggiore.
            RaggioSferaLocale = AsseMaggiore * Math.Sqrt(1 - FlatEccentri / (1 - FlatEccentri * QuadratoSinLat))
        Else
            RaggioSferaLocale = AsseMaggiore
        End If
    End Sub
    ''' <summary>
    ''' Formats with the given pattern and then forces commas to dots. The result is padded on the
    ''' right to Campo characters but never cut. A Campo of 0 means no padding.
    ''' </summary>
    Public Function MyOutFormat(ByVal MyValue As Object, ByVal MyDecimal As String, Optional ByVal Campo As Integer = 0) As String
        Dim A As String
        A = Format(MyValue, MyDecimal).Replace(",", ".")
        If Not Campo = 0 AndAlso A.Length < Campo Then
            A = A & Space(Campo - A.Length)
        End If
        Return A
    End Function
    ''' <summary>
    ''' Splits a name into leading non-digits, the first run of digits, and everything after it. For
    ''' example, "PT12A3" gives "PT", 12 and "A3".
    ''' </summary>
    Public Sub AnalisiNome(ByVal Nome As String, ByRef ParteSinistra As String, ByRef ParteDestra As String, ByRef ParteNumerica As Long)
        ' Questa routine analizza una stringa (nome) costituita da tre parti:
        ' una parte sinistra  ( replicata nel risultato ) 
        ' una parte numerica (viene trasformata e riportata in risultato)
        ' una parte destra (replicata nel risultato )
        ' il NOME DEVE essere costituto dalle tre parti.
        ' il risultato dovrà essere punto+progressivo+CRLF che possono avere
        ' dimensioni variabili con l'ordine: sinistra numerica destra
        ' In tal modo dopo l'ordinamento rappresentano i punti in sequenza
        ' crescente.
        ' Tuttavia i punti con nome (un solo nome senza numeri) non vengono 
        ' trattati e se ne inserisce una copia per parte presente 
        ' nel file delle stazioni.
        ' La routine funziona solo se ci sono dei numeri nel codice punto, 
        ' sia sinistra che a destra della parte numerica, eventualmente
        ' lasciando tali vettori stringa vuoti.
        ' i vettori di uscita sono due e sono: ParteSinistra e ParteDestra.
        Dim car As Byte
        Dim CharSearch As String
        Dim ch As String = ""
        Dim Ok As Boolean = False
        ' An empty Nome leaves every output as it came in.
        If Not Nome = "" Then
            ParteDestra = "" : ParteSinistra = ""
            For X As Integer = 1 To Len(Nome)
                CharSearch = Mid(Nome, X, 1)
                car = Asc(CharSearch)
                ' Only ASCII 0–9 count as digits. A name with no digits puts all of it in
                ' ParteSinistra, and ParteNumerica becomes 0.
                If car < 48 Or car > 57 Then
                    If Ok Then
                        ParteDestra = Mid(Nome, X)
                        Exit For
                    Else
                        ParteSinistra = ParteSinistra & CharSearch
                    End If
                Else
                    Ok = True : ch = ch & CharSearch
                End If
            Next X
            Try
                ' A digit run too large for Long overflows on assignment, and the Catch sets 0.
                ParteNumerica = Val(ch)
            Catch ex As Exception
                ParteNumerica = 0
            End Try
        End If
    End Sub

#End Region
#Region "Vars"
    Public RappresentazioneAngolare As String
    ''' <summary>
    ''' The values 1, 2 and 3 select the book type read by CalcolaDistanzaOrizzontale and
    ''' CorrezioneZenitaleRifrazione.
    ''' </summary>
    Public TipoLibretto As Short
    Public SistemaDiRiferimento As Short
    Public DistanzaSferica As Boolean
    Public DislivelloSferico As Boolean
    Public RaggioSferaLocale As Double
    Public DistanzaLivelloMare As Boolean
    Public NomeEllissoide As String
    Public NumeroSimboloNoto As Short
    Public NumeroSimboloStaz As Short
    Public NumeroSimboloDet As Short
    Public Dec_LO As String
    Public Dec_LV As String
    Public Dec_DT As String
    Public Dec_HP As String
    Public Dec_ECC As String
    Public Dec_TP As String
    Public Dec_Sec As String
    Public Dec_Coord As String
    Public Dec_Quota As String
    Public NomeFonteTXT As String
    Public DimSimboliTopo As Single
    Public DimTestiFonte As Single
    Public NumeroLayerPuntiNoti As String
    Public NumeroLayerPuntiStazione As String
    Public NumeroLayerPuntiDet As String
    Public colorePuntiNoti As Short
    Public colorePuntiStazione As Short
    Public colorePuntiDet As Short
    Public coloreTestiFonte As Short
    Public offDxp As Single
    Public offDyp As Single
    Public offDxs As Single
    Public offDys As Single
    'micro per simboli della stazione
    Public LayerStazione As Short
    Public ColoreSimbStazioene As Short
    Public ColoreTxtStazione As Short
    Public DimSimbStazione As Single
    Public RotSimbStazione As Single
    Public HFontStazione As Single
    Public NomeFontStazione As String
    Public SimboloStazione As Short
    'micro per simboli dei punti
    Public LayerPunto As Short
    Public ColoreSimbPunto As Short
    Public ColoreTxtPunto As Short
    Public DimSimbPunto As Single
    Public RotSimbPunto As Single
    Public HFontPunto As Short
    Public NomeFontPunto As String
    Public SimboloPunto As Short
    Public LayerNoto As Short
    Public UnitàPressione As Short
    Public UnitàTemperatura As Short
    Public InfoRipetitiva As String
    ''' <summary>
    ''' Index is station number minus one. Every routine here takes that 1-based number.
    ''' </summary>
    Public FieldBook() As PuntoLib_L
    '+++NEW VAR FOR SETTING AUTOMATIC CALCULATION OR NOT OF P/T CORRECTION namely by the motherline 
    Public ConsideraTempPress As Boolean = True
    ''' <summary>
    ''' With this off, zenith readings pass through uncorrected.
    ''' </summary>
    Public ConsideraRifrazione As Boolean = True
#End Region
#Region "Allg"
    'tolleranze
    '##########
    Public TolleranzaLO As Double = 0.01 'in gradi sessadecimale
    Public TolleranzaLV As Double = 0.01 'in gradi sessadecimale
    Public TolleranzaDT As Double = 0.01 'in metri
    Public TolleranzaEN As Double = 0.01 'in metri
    Public TolleranzaQt As Double = 0.01 'in metri
    '  rifrazione atmosferica 
    Public RifrazioneAtmosferica As Double = 0.13  'Rifrazione atmosferica seconda del modello di Hopfield
    'Variabili Locali
    '+++++++++++++++++++++
    Public LatitudineApprossimata As Double = 45 'Latitudine approssimata, indispensabile per la rifrazione in zenitale
    Public QuotaMediaLavoro As Double = 100 'quota sul livello medio mare del luogo dove si opera; è utilizzata in caso di presenza di strumenti per osservare la distanza
    ''' <summary>
    ''' Inverse flattening, so 297 means f = 1/297.
    ''' </summary>
    Public Flat As Double = 297  'Valore dello schiacciamento dell'Ellissoide globale in grano decimale
    Public AsseMaggiore As Double = 6378388.0 'Valore del semiAsseMaggiore dell'Ellissoide globale
    Public boxPoint As New ArrayList
    ''' <summary>
    ''' Marker for a missing value. CalcolaDistanzaOrizzontale checks it to avoid mixing it into
    ''' results.
    ''' </summary>
    Public ValoreDaScartare As Double = -9999999
    Public coloreErrori As Color = Color.FromArgb(255, 248, 165, 165)
#End Region
    Public MustInherit Class structVariabiliSchemaLibrettoAbstract
        Public visualizzaCollegamentiGPS As Boolean
        Public visualizzaCollegamentiPolare As Boolean
        Public ColoreGPS As Short
        Public Colorestazioneavanti As Short
        Public Colorepuntoorientamento As Short
        Public StampaGPS As Boolean
        Public StampaPolare As Boolean
        Public MustOverride Sub storeInSettings()
        Public MustOverride Sub LoadFromSettings()

    End Class
End Module
