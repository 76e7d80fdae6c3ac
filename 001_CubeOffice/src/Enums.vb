''' <summary>
''' Tipi delle entità grafiche (Disegno.Tipo) come li nomina la vista panoramica 3D. I valori
''' sono i codici di CubeDoc.Types.EntityTypeEnum: ARC è il cerchio pieno (3, raggio in
''' Vertex(2).x), ELLIPSE l'arco (4), CIRCLE il segmento a due vertici (11), HATCH la quotatura a
''' tre segmenti (12), ELEVATION la quotatura altimetrica (14). ATTRIB e BUILDING non hanno
''' codice nel disegno e non disegnano nulla.
''' </summary>
Public Enum Tipo_entita As Short
    LINE = 1
    ARC = 3
    ELLIPSE = 4
    POINTE = 5
    SPLINE = 6
    POLYLINE = 7
    TEXTURE = 8
    FACE3D = 9
    TEXT = 10
    CIRCLE = 11
    HATCH = 12
    WIPEOUT = 13
    ELEVATION = 14
    POLYLINE3D = 15
    ATTRIB = 16
    BUILDING = 17
End Enum

''' <summary>
''' Tipi delle entità grafiche (Disegno.Tipo) nel ridisegno della vista 3D, con i codici di
''' CubeDoc.Types.EntityTypeEnum. POLILINEA è la campitura (7), RETTANGOLO la faccia 3D (9),
''' SPEZZATA la quotatura a tre segmenti (12), QUOTA la quotatura altimetrica (14).
''' </summary>
Public Enum TipoElemento As Short
    LINEA = 1
    CIRCONFERENZA = 3
    ARCO = 4
    PUNTO = 5
    TRIANGLE = 6
    POLILINEA = 7
    PLINEA = 8
    RETTANGOLO = 9
    LINEA_INFINITA = 11
    SPEZZATA = 12
    COTA_ANGOLARE = 13
    QUOTA = 14
    ELLISSE = 15
End Enum

''' <summary>
''' Tipi delle entità grafiche (Disegno.Tipo) nella dinamica di rotazione in pianta, con i codici
''' di CubeDoc.Types.EntityTypeEnum: puntoInserimento è il cerchio (3), hatch la campitura (7),
''' rettangolo la faccia 3D (9), quotatura2 la quotatura lineare (12), FreccGrafica la quotatura
''' altimetrica (14), quotatura il profilo (15).
''' </summary>
Public Enum TipoGraf As Short
    Linea = 1
    puntoInserimento = 3
    arco = 4
    punto = 5
    spline = 6
    hatch = 7
    MultiLinea = 8
    rettangolo = 9
    testo = 10
    riferimento = 11
    quotatura2 = 12
    vettoreImporta = 13
    FreccGrafica = 14
    quotatura = 15
End Enum

''' <summary>
''' Tipi delle entità di disegno che si creano con AddNewEntityOfType.
''' </summary>
Public Enum TipoEntCAD As Short
    Linea = 1
    Punto = 5
End Enum

''' <summary>
''' Tipi delle entità lette dal DXF (memDXF.tipo): sono gli stati che dxf.vb assegna al nome
''' dell'entità (POLYLINE 3, TEXT 4, MTEXT 12, POINT 13); 0 è l'entità scartata.
''' </summary>
Public Enum TipoEntDwg As Short
    ed_Niente = 0
    ed_Poly = 3
    ed_TextDx = 4
    ed_MText = 12
    ed_Point = 13
End Enum

''' <summary>
''' Testi per il rettangolo d'ingombro: testo semplice (10) e quotatura con testo (12).
''' </summary>
Public Enum EnTE As Short
    EnTeT = 10
    EnStT = 12
End Enum

''' <summary>
''' Codici dei record di undo (primo Int16 di thundo1.tmp) letti da undo.vb: 31 è la modifica
''' della geometria dei punti (undo_modificaPuntoTopo), 50 l'inserimento di punti topografici
''' con il solo conteggio iniziale (undo_PuntoTopo).
''' </summary>
Public Enum TipoOggUndoRedoAutoCad As Short
    AggregaPuntiGPS = 31
    AggregaAggMisureTopo = 50
End Enum

''' <summary>
''' Tipo di punto GPS (gpsPointType): 0 punto misurato, 1 punto per intersezione da due punti
''' ausiliari (dati nella stringa gpsMat).
''' </summary>
Public Enum TipoMisura As Short
    PUNTO_GPS = 0
    PUNTO_DBASE_GPS = 1
End Enum

''' <summary>
''' TipoLin delle campiture (tipo 7) che riempiono il contorno invece di tratteggiarlo:
''' 0 pieno, -1 sfumatura radiale, -2 sfumatura lineare.
''' </summary>
Public Enum TipiLinee As Short
    NonDefinito = 0
    Impianto = -1
    Regione = -2
End Enum

''' <summary>
''' Simbolo di termine della quotatura altimetrica (DMTpSimbQt, opzioni di frm_StileQt): il
''' documento nuovo parte dalla freccia semplice.
''' </summary>
Public Enum MarkerType As Short
    DocumentQuota = 1
End Enum

''' <summary>
''' Modo di apertura dell'editor (ThEditor.ShowEditor.VisualizzaEditor): 2 per un report
''' scritto nella cartella temporanea.
''' </summary>
Public Enum EditorStartMode As Short
    Modeless = 2
End Enum

''' <summary>
''' Tipo di file aperto dall'editor di testo (ShowEditor.VisualizzaEditor): 1 testo semplice.
''' </summary>
Public Enum TipoEditor As Short
    Txt = 1
End Enum

''' <summary>
''' Indici della tabella colori per lo stato del layer nella tabella layer.
''' </summary>
Public Enum ThematicColors As Short
    ColRichiestoEdit = 3
    Non_utilizzato = 8
End Enum

''' <summary>
''' Parametri della vista 3D.
''' </summary>
Public NotInheritable Class Cam
    ''' <summary>
    ''' Distanza massima del punto di vista (cursore della prospettiva in fondo corsa): la vista
    ''' di un lavoro nuovo parte senza effetto prospettico.
    ''' </summary>
    Public Const MaxDist As Double = 90000000
End Class
