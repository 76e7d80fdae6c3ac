' Holds the class-level state of the ribbon form rito. It declares the ribbon buttons, panel,
' timer and label, which are wired with WithEvents. It also declares off-screen Bitmap and
' Graphics pairs for the plan, section and 3D drawings, mouse and command-prompt input state, 3D
' and section view extents, section and profile arrays, dimension style settings and survey
' selection indices. Two user32 functions are imported through Declare. No method is defined here,
' so every field is read and written only by methods elsewhere in rito.
Imports System.Math
Imports System.Drawing.Drawing2D

Imports System.Data.SqlTypes
Imports System.Data.OleDb
Imports System.Threading


Imports System.Runtime.InteropServices

Imports CubeDoc
Imports CubeDoc.Types
Imports CubeDoc.MathFunc
Imports CubeDoc.Geometry
Imports CubeDoc.Libretto
Imports CubeDoc.ProfiloTransSez
Imports CubeDoc.Procedures

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class rito

    Inherits System.Windows.Forms.RibbonForm

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach through Handles clauses, and assigning a new control
    ''' to one of these fields moves those handlers to the new instance automatically.
    ''' </summary>
    Friend WithEvents RibbonButtonCopiaGrigliatiIGM As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonFieldGenius As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSurvCE As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAntasMobile As System.Windows.Forms.RibbonButton
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can touch the controls
    ''' and buffers below without marshalling.
    ''' </summary>
    Friend WithEvents TimerFieldBooktoRelaborate As System.Windows.Forms.Timer
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents RibbonButtonEsportaFile As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonER1plus As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonER2Plus As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonER2LPlus As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonER2W As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonE_RAW As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonE_RW5 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEAntas As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEGSI As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEGSI16 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEGSI8 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtontaslapuntitopo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonrototrasla2d3d As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContAutomatico As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButton2 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButton3 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPostprocessing As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonPostprocessing As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSchemaLibretto As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonON As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonOFF As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonOpzioni As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSistemaRiferimento As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPredefinito As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSistemaLocale As System.Windows.Forms.RibbonButton

    ''' <summary>
    ''' The underscore field is Private, while NoRegenGr is Public and can be changed by any code
    ''' holding a reference to the form.
    ''' </summary>
    Private _NascondiFacce3D As Boolean
    Public NoRegenGr As Boolean

    ''' <summary>
    ''' As a Const, the value is inlined at each use and cannot change at run time.
    ''' </summary>
    Private Const VersioneFile As Short = 1003
    'Variabili per graphicBuffer 
    Private BufferBitmapPianta As Bitmap
    ''' <summary>
    ''' Keep each Bitmap with its Graphics. A Graphics made from a bitmap keeps drawing into that
    ''' same bitmap, so replacing the bitmap (for example at a new size) needs a new Graphics as
    ''' well, and the old one should be disposed.
    ''' </summary>
    Private BufferGraphicPianta As Graphics

    Private BufferBitmapSez As Bitmap
    Private BufferGraphicSez As Graphics

    Private BufferBitmap3D As Bitmap
    Private BufferGraphic3D As Graphics

    Private fCAD As ThpCAD
    '---------------------------------
    Private P1Click As co3d, P2Click As co3d, PZoom As co3d 'Punto attuale del mouse in coordinate Reali
    Private ScrClick As Point 'Punto attuale in coordinate schermo
    Friend VarCmdP As String 'Variabile Punto da comandi
    Friend VarCmdS As Short 'Variabile Distanza da comandi
    Friend VarCmdOpDef As String, VarCmdPMem As String, VarCmdSMem As Short 'Memorizza valore precedente
    Friend CmdTrasp As Boolean 'testo trasparente
    Private IstruzMem As String, VarCmdOpDefMem As String 'Memorizza risposta ad una domanda
    Private ShiftPress As Boolean, CtrlPress As Boolean
    Private AspettaStringa As Boolean
    ''' <summary>
    ''' Arrays declared without bounds stay Nothing until a ReDim, so any reader must size them
    ''' first or guard against Nothing.
    ''' </summary>
    Private VettCoord() As co3d
    Private VettPuntiCont() As String
    Private VettColTl() As Short
    Private NumVC As Integer
    Private NZTri As Short
    ''' <summary>
    ''' The three absolute and three relative coordinate arrays are separate, so keeping them at
    ''' matching lengths is up to the code that resizes them.
    ''' </summary>
    Private CoordAssX() As Double, CoordAssY() As Double, CoordAssZ() As Double
    Private CoordRelX() As Double, CoordRelY() As Double, CoordRelZ() As Double
    Private PesiPti() As Single
    Private SnapOggetto As Boolean
    Private TipoGrips As Short
    Private WZCenterX As Double, WZCenterY As Double 'Centro Zoom Windows
    Private MouseStop As Boolean
    ''' <summary>
    ''' Four bounds on one line; the min values are expected to sit below the matching max values
    ''' when the window is used.
    ''' </summary>
    Private minX_din As Double, minY_din As Double, maxX_din As Double, maxY_din As Double 'Coord.Prospettiche window 3D
    Private PanDin As Boolean
    Private FattZoom As Short
    Private MemIdSel As Integer
    Private MemIdSub_i As Integer
    Private Ortho As Boolean, RotazAssi As Double
    Private SpessoriVideo As Boolean
    Private DimCursore As Short
    Private IconaAssi As Boolean
    Private PassoPuntPolare As Single, PuntPolare As Boolean
    Private RasterBordo As Boolean
    Private ZoomRasON As Boolean
    Private Ras3D_ON As Boolean, RasQuality As Short
    Friend TriangleFill As Boolean
    Friend CurvePoli As Boolean
    Private ElemVista As Integer
    Private ModoQuota As Short
    Friend DimFontTB As Single
    Private SelFin As Boolean
    Private dim_sa As Short
    Private DimSimbOsnap As Single
    Private InfoCursore As Short
    Private ContIntelliList As Short
    ''' <summary>
    ''' Three unrelated settings of different types share this one declaration line.
    ''' </summary>
    Private ScalaPianta As Single, LayoutFin As Short, RidimFin As Boolean
    Private MinAutosave As Short
    '------------------------------------------------------------------------
    Private DistPtoVis As Double, AngVert As Short, AngOriz As Short
    Private AngVertMem As Short, AngOrizMem As Short
    ''' <summary>
    ''' Dim at class level declares a Private field, the same as the Private lines around it.
    ''' </summary>
    Dim OrigineVista3D As co3d, Orbita3D As Boolean
    Private MinX_V3D As Double, MinY_V3D As Double, MaxX_V3D As Double, MaxY_V3D As Double
    Private MinZ_V3D As Double, MaxZ_V3D As Double
    Dim FinY3D As Integer, FinX3D As Integer, MinX3D As Double
    Dim MinY3D As Double, MaxX3D As Double, MaxY3D As Double, FattScreen3D As Double
    Dim FinYSez As Integer, FinXSez As Integer, MinXSez As Double
    Dim MinYSez As Double, MaxXSez As Double, MaxYSez As Double, FattScreenSez As Double
    '------------------------------------------------------------------------
    Private idSezAttiva As Short
    ''' <summary>
    ''' Like the other unbounded arrays, the section and profile arrays are Nothing until ReDim.
    ''' Parallel arrays such as QtSez and NomiPSez need matching lengths if they are indexed
    ''' together.
    ''' </summary>
    Private DistProgSez() As Double
    Private OffSetAsseSez As Single, QtSez() As Single, NomiPSez() As String 'in progetto
    Private idxSezProf() As Integer, OffSetAsseSezProf() As Single
    Private ZLivellette() As Single, idxLivellette() As Integer
    Dim Elevazione As Double
    ''' <summary>
    ''' These ComboBox fields lack WithEvents, so their events cannot be caught with Handles clauses
    ''' and need AddHandler instead.
    ''' </summary>
    Dim ListLayer As ComboBox
    Dim ListColor As ComboBox, ListLine As ComboBox, ListSpess As ComboBox
    'Variabili di comodo 
    'Variabili Quote
    Private DMOffSet1 As Single, DMOffSet2 As Single, DMTipoSimb As Short
    Private DMPrec As Short, DMSopprimi As Short, DMFont As String
    Private DMSimb As Single, DMHText As Single, DMPrefix As String
    Private DMSuffix As String, DMPosQt As Short
    Private DMSimbQt As Single, DMTpSimbQt As Short
    'Variabile Filtro Ricerca Punti
    Private PtModoRil As Boolean
    Private PtDimEtic As Short
    Private idStazCeleSel As Short, idSelvabexSel As Short, idStazGpsSel As Short
    Private StazCeleClick As Short
    ''' <summary>
    ''' PerformTri is declared WithEvents, so ClassTri events can be handled with Handles
    ''' PerformTri.&lt;event&gt; while an instance is assigned.
    ''' </summary>
    Private WithEvents PerformTri As TriVinc.ClassTri
    Private fGPS_Ric As CalcGPS
    Private FixActual As Short
    Private PrecOK As Boolean
    ''' <summary>
    ''' Each declaration on this line gives its own type, so PosPrec is co2d while H_AntRic and
    ''' FD_IntGPS are Single.
    ''' </summary>
    Private PosPrec As co2d, H_AntRic As Single, FD_IntGPS As Single
    Private SecIstruz As Integer, NumIstruz As Short, PosRif As co2d, ModoRif As Short
    Private simb As DrawSimbManager 'simbologia


    '-------------------------------
    Public schemaLibrettoOn As Boolean
    ''' <summary>
    ''' Nothing until sized, like the other dynamic arrays.
    ''' </summary>
    Private ListaContorno() As Contour
    '---------------------FINE CONTORNO
    Public LineeLibretto() As LineeLib
    Public ContalineeLibretto As Integer
    Private AttivazioneForm As Boolean


    ''' <summary>
    ''' The Win32 SetForegroundWindow call returns nonzero when the window was brought to the
    ''' foreground and zero otherwise.
    ''' </summary>
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer

    ''' <summary>
    ''' The alias selects the ANSI FindWindowA export. It returns IntPtr.Zero when no top-level
    ''' window matches, and passing Nothing for either argument matches any class or any title.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, _
                ByVal lpWindowName As String) As IntPtr


End Class
