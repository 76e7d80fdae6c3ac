Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.5.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "Funzionalitàà di salvataggio automatico My.Settings"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit = True Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.0001")>  _
        Public Property teta() As Double
            Get
                Return CType(Me("teta"),Double)
            End Get
            Set
                Me("teta") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.000")>  _
        Public Property dec_mis() As String
            Get
                Return CType(Me("dec_mis"),String)
            End Get
            Set
                Me("dec_mis") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.000")>  _
        Public Property dec_coord() As String
            Get
                Return CType(Me("dec_coord"),String)
            End Get
            Set
                Me("dec_coord") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.0000")>  _
        Public Property dec_ang() As String
            Get
                Return CType(Me("dec_ang"),String)
            End Get
            Set
                Me("dec_ang") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
        Public Property dim_sa() As Integer
            Get
                Return CType(Me("dim_sa"),Integer)
            End Get
            Set
                Me("dim_sa") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("14")>  _
        Public Property dimSimbSnap() As Integer
            Get
                Return CType(Me("dimSimbSnap"),Integer)
            End Get
            Set
                Me("dimSimbSnap") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("100")>  _
        Public Property FattZoom() As Integer
            Get
                Return CType(Me("FattZoom"),Integer)
            End Get
            Set
                Me("FattZoom") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Limiti3DCalc() As Boolean
            Get
                Return CType(Me("Limiti3DCalc"),Boolean)
            End Get
            Set
                Me("Limiti3DCalc") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("200")>  _
        Public Property NumUndo() As Short
            Get
                Return CType(Me("NumUndo"),Short)
            End Get
            Set
                Me("NumUndo") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.000000")>  _
        Public Property dec_scarti() As String
            Get
                Return CType(Me("dec_scarti"),String)
            End Get
            Set
                Me("dec_scarti") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property IntelliList() As Boolean
            Get
                Return CType(Me("IntelliList"),Boolean)
            End Get
            Set
                Me("IntelliList") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("150")>  _
        Public Property DimCursore() As Short
            Get
                Return CType(Me("DimCursore"),Short)
            End Get
            Set
                Me("DimCursore") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property InfoCursore() As Short
            Get
                Return CType(Me("InfoCursore"),Short)
            End Get
            Set
                Me("InfoCursore") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec1() As String
            Get
                Return CType(Me("LavRec1"),String)
            End Get
            Set
                Me("LavRec1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec2() As String
            Get
                Return CType(Me("LavRec2"),String)
            End Get
            Set
                Me("LavRec2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec3() As String
            Get
                Return CType(Me("LavRec3"),String)
            End Get
            Set
                Me("LavRec3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec4() As String
            Get
                Return CType(Me("LavRec4"),String)
            End Get
            Set
                Me("LavRec4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec5() As String
            Get
                Return CType(Me("LavRec5"),String)
            End Get
            Set
                Me("LavRec5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec6() As String
            Get
                Return CType(Me("LavRec6"),String)
            End Get
            Set
                Me("LavRec6") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec7() As String
            Get
                Return CType(Me("LavRec7"),String)
            End Get
            Set
                Me("LavRec7") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec8() As String
            Get
                Return CType(Me("LavRec8"),String)
            End Get
            Set
                Me("LavRec8") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec9() As String
            Get
                Return CType(Me("LavRec9"),String)
            End Get
            Set
                Me("LavRec9") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec10() As String
            Get
                Return CType(Me("LavRec10"),String)
            End Get
            Set
                Me("LavRec10") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.05")>  _
        Public Property TollAD_dist() As Single
            Get
                Return CType(Me("TollAD_dist"),Single)
            End Get
            Set
                Me("TollAD_dist") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.05")>  _
        Public Property TollAD_disl() As Single
            Get
                Return CType(Me("TollAD_disl"),Single)
            End Get
            Set
                Me("TollAD_disl") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.005")>  _
        Public Property MaxSqm() As Single
            Get
                Return CType(Me("MaxSqm"),Single)
            End Get
            Set
                Me("MaxSqm") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("c:\verto\grigliati")>  _
        Public Property DirGridVerto() As String
            Get
                Return CType(Me("DirGridVerto"),String)
            End Get
            Set
                Me("DirGridVerto") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CodificaAttiva() As Short
            Get
                Return CType(Me("CodificaAttiva"),Short)
            End Get
            Set
                Me("CodificaAttiva") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("NON REGISTRATA")>  _
        Public Property Ute() As String
            Get
                Return CType(Me("Ute"),String)
            End Get
            Set
                Me("Ute") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("123")>  _
        Public Property UteCode() As String
            Get
                Return CType(Me("UteCode"),String)
            End Get
            Set
                Me("UteCode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Programma non abilitato. Per abilitare il programma seguire le istruzioni fornite con"& _ 
            " la licenza.")>  _
        Public Property msgITA() As String
            Get
                Return CType(Me("msgITA"),String)
            End Get
            Set
                Me("msgITA") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec11() As String
            Get
                Return CType(Me("LavRec11"),String)
            End Get
            Set
                Me("LavRec11") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec12() As String
            Get
                Return CType(Me("LavRec12"),String)
            End Get
            Set
                Me("LavRec12") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec13() As String
            Get
                Return CType(Me("LavRec13"),String)
            End Get
            Set
                Me("LavRec13") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec14() As String
            Get
                Return CType(Me("LavRec14"),String)
            End Get
            Set
                Me("LavRec14") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[vuoto]")>  _
        Public Property LavRec15() As String
            Get
                Return CType(Me("LavRec15"),String)
            End Get
            Set
                Me("LavRec15") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("12, 12")>  _
        Public Property RitoPos() As Global.System.Drawing.Point
            Get
                Return CType(Me("RitoPos"),Global.System.Drawing.Point)
            End Get
            Set
                Me("RitoPos") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1200, 800")>  _
        Public Property RitoSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("RitoSize"),Global.System.Drawing.Size)
            End Get
            Set
                Me("RitoSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Normal")>  _
        Public Property RitoState() As Global.System.Windows.Forms.FormWindowState
            Get
                Return CType(Me("RitoState"),Global.System.Windows.Forms.FormWindowState)
            End Get
            Set
                Me("RitoState") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AggWebAuto() As Boolean
            Get
                Return CType(Me("AggWebAuto"),Boolean)
            End Get
            Set
                Me("AggWebAuto") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Codice PC copiato negli appunti. Comunicarlo all'assistenza assieme ai propri dati d"& _ 
            "i licenza per ottenere una chiave di abilitazione.")>  _
        Public Property MsgITA2() As String
            Get
                Return CType(Me("MsgITA2"),String)
            End Get
            Set
                Me("MsgITA2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("123")>  _
        Public Property UteCodeD() As String
            Get
                Return CType(Me("UteCodeD"),String)
            End Get
            Set
                Me("UteCodeD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("COM2")>  _
        Public Property NavGPS_porta() As String
            Get
                Return CType(Me("NavGPS_porta"),String)
            End Get
            Set
                Me("NavGPS_porta") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("9600")>  _
        Public Property NavGPS_baud() As String
            Get
                Return CType(Me("NavGPS_baud"),String)
            End Get
            Set
                Me("NavGPS_baud") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("8")>  _
        Public Property NavGPS_dati() As String
            Get
                Return CType(Me("NavGPS_dati"),String)
            End Get
            Set
                Me("NavGPS_dati") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property NavGPS_stop() As String
            Get
                Return CType(Me("NavGPS_stop"),String)
            End Get
            Set
                Me("NavGPS_stop") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("N")>  _
        Public Property NavGPS_par() As String
            Get
                Return CType(Me("NavGPS_par"),String)
            End Get
            Set
                Me("NavGPS_par") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property NavGPS_maxdop() As Single
            Get
                Return CType(Me("NavGPS_maxdop"),Single)
            End Get
            Set
                Me("NavGPS_maxdop") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("123")>  _
        Public Property UteCodeR() As String
            Get
                Return CType(Me("UteCodeR"),String)
            End Get
            Set
                Me("UteCodeR") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ZoomRasON() As Boolean
            Get
                Return CType(Me("ZoomRasON"),Boolean)
            End Get
            Set
                Me("ZoomRasON") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Arial")>  _
        Public Property PtoNomeFont() As String
            Get
                Return CType(Me("PtoNomeFont"),String)
            End Get
            Set
                Me("PtoNomeFont") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property PtoDimFont() As Single
            Get
                Return CType(Me("PtoDimFont"),Single)
            End Get
            Set
                Me("PtoDimFont") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-1")>  _
        Public Property PtoColorTxt() As Short
            Get
                Return CType(Me("PtoColorTxt"),Short)
            End Get
            Set
                Me("PtoColorTxt") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property PtoTipoSimb() As Short
            Get
                Return CType(Me("PtoTipoSimb"),Short)
            End Get
            Set
                Me("PtoTipoSimb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property PtoDimSimb() As Single
            Get
                Return CType(Me("PtoDimSimb"),Single)
            End Get
            Set
                Me("PtoDimSimb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property PtoColorSimb() As Short
            Get
                Return CType(Me("PtoColorSimb"),Short)
            End Get
            Set
                Me("PtoColorSimb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("[nome]")>  _
        Public Property PtoEtichetta() As String
            Get
                Return CType(Me("PtoEtichetta"),String)
            End Get
            Set
                Me("PtoEtichetta") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property PtoOffsetX() As Single
            Get
                Return CType(Me("PtoOffsetX"),Single)
            End Get
            Set
                Me("PtoOffsetX") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-1")>  _
        Public Property PtoOffsetY() As Single
            Get
                Return CType(Me("PtoOffsetY"),Single)
            End Get
            Set
                Me("PtoOffsetY") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property PtoRotazSimb() As Single
            Get
                Return CType(Me("PtoRotazSimb"),Single)
            End Get
            Set
                Me("PtoRotazSimb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Ras3D_ON() As Boolean
            Get
                Return CType(Me("Ras3D_ON"),Boolean)
            End Get
            Set
                Me("Ras3D_ON") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Generica")>  _
        Public Property ProfiloImg() As String
            Get
                Return CType(Me("ProfiloImg"),String)
            End Get
            Set
                Me("ProfiloImg") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property MinAutosave() As Short
            Get
                Return CType(Me("MinAutosave"),Short)
            End Get
            Set
                Me("MinAutosave") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("9.75")>  _
        Public Property DimFontTB() As Single
            Get
                Return CType(Me("DimFontTB"),Single)
            End Get
            Set
                Me("DimFontTB") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("9")>  _
        Public Property DimFontGrid() As Single
            Get
                Return CType(Me("DimFontGrid"),Single)
            End Get
            Set
                Me("DimFontGrid") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property TabletMode() As Boolean
            Get
                Return CType(Me("TabletMode"),Boolean)
            End Get
            Set
                Me("TabletMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.05")>  _
        Public Property PrecXY_GPS() As Single
            Get
                Return CType(Me("PrecXY_GPS"),Single)
            End Get
            Set
                Me("PrecXY_GPS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.05")>  _
        Public Property PrecZ_GPS() As Single
            Get
                Return CType(Me("PrecZ_GPS"),Single)
            End Get
            Set
                Me("PrecZ_GPS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("99")>  _
        Public Property LastPtoMis() As String
            Get
                Return CType(Me("LastPtoMis"),String)
            End Get
            Set
                Me("LastPtoMis") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("AUX")>  _
        Public Property LastPtoAux() As String
            Get
                Return CType(Me("LastPtoAux"),String)
            End Get
            Set
                Me("LastPtoAux") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AudioOn() As Boolean
            Get
                Return CType(Me("AudioOn"),Boolean)
            End Get
            Set
                Me("AudioOn") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property H_AntRic() As Single
            Get
                Return CType(Me("H_AntRic"),Single)
            End Get
            Set
                Me("H_AntRic") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1.4")>  _
        Public Property FD_IntGPS() As Single
            Get
                Return CType(Me("FD_IntGPS"),Single)
            End Get
            Set
                Me("FD_IntGPS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("punto")>  _
        Public Property LastDescriz() As String
            Get
                Return CType(Me("LastDescriz"),String)
            End Get
            Set
                Me("LastDescriz") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("NN")>  _
        Public Property LastCode() As String
            Get
                Return CType(Me("LastCode"),String)
            End Get
            Set
                Me("LastCode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property GPSContrPrec() As Boolean
            Get
                Return CType(Me("GPSContrPrec"),Boolean)
            End Get
            Set
                Me("GPSContrPrec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property GpsSecMis() As Short
            Get
                Return CType(Me("GpsSecMis"),Short)
            End Get
            Set
                Me("GpsSecMis") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.05")>  _
        Public Property GPS_PrecTraccV() As Single
            Get
                Return CType(Me("GPS_PrecTraccV"),Single)
            End Get
            Set
                Me("GPS_PrecTraccV") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.05")>  _
        Public Property GPS_PrecTraccH() As Single
            Get
                Return CType(Me("GPS_PrecTraccH"),Single)
            End Get
            Set
                Me("GPS_PrecTraccH") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property GPS_PicchLim() As Single
            Get
                Return CType(Me("GPS_PicchLim"),Single)
            End Get
            Set
                Me("GPS_PicchLim") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("123")>  _
        Public Property UteCodeC() As String
            Get
                Return CType(Me("UteCodeC"),String)
            End Get
            Set
                Me("UteCodeC") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1.5")>  _
        Public Property TPS_HStrum() As Single
            Get
                Return CType(Me("TPS_HStrum"),Single)
            End Get
            Set
                Me("TPS_HStrum") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1.5")>  _
        Public Property TPS_HPri() As Single
            Get
                Return CType(Me("TPS_HPri"),Single)
            End Get
            Set
                Me("TPS_HPri") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property TPS_Picch3D() As Boolean
            Get
                Return CType(Me("TPS_Picch3D"),Boolean)
            End Get
            Set
                Me("TPS_Picch3D") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property TPS_PIcchVocal() As Boolean
            Get
                Return CType(Me("TPS_PIcchVocal"),Boolean)
            End Get
            Set
                Me("TPS_PIcchVocal") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("123")>  _
        Public Property UteCodeS() As String
            Get
                Return CType(Me("UteCodeS"),String)
            End Get
            Set
                Me("UteCodeS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property RasterQuality() As Short
            Get
                Return CType(Me("RasterQuality"),Short)
            End Get
            Set
                Me("RasterQuality") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property GeorefFast() As Boolean
            Get
                Return CType(Me("GeorefFast"),Boolean)
            End Get
            Set
                Me("GeorefFast") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("123")>  _
        Public Property UteCodeM() As String
            Get
                Return CType(Me("UteCodeM"),String)
            End Get
            Set
                Me("UteCodeM") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property VerPers() As Short
            Get
                Return CType(Me("VerPers"),Short)
            End Get
            Set
                Me("VerPers") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property PrtType() As Short
            Get
                Return CType(Me("PrtType"),Short)
            End Get
            Set
                Me("PrtType") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("9")>  _
        Public Property AcadVer() As Short
            Get
                Return CType(Me("AcadVer"),Short)
            End Get
            Set
                Me("AcadVer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property LogoSplash() As Short
            Get
                Return CType(Me("LogoSplash"),Short)
            End Get
            Set
                Me("LogoSplash") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www1.agenziaentrate.gov.it/servizi/Monografie/risultato.php?")>  _
        Public Property StriPFWeb() As String
            Get
                Return CType(Me("StriPFWeb"),String)
            End Get
            Set
                Me("StriPFWeb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property FtAll() As Short
            Get
                Return CType(Me("FtAll"),Short)
            End Get
            Set
                Me("FtAll") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("123")>  _
        Public Property UteCodeP() As String
            Get
                Return CType(Me("UteCodeP"),String)
            End Get
            Set
                Me("UteCodeP") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property FtPassoX() As Single
            Get
                Return CType(Me("FtPassoX"),Single)
            End Get
            Set
                Me("FtPassoX") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("150")>  _
        Public Property RibbonHeight() As Short
            Get
                Return CType(Me("RibbonHeight"),Short)
            End Get
            Set
                Me("RibbonHeight") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ImpNew() As Boolean
            Get
                Return CType(Me("ImpNew"),Boolean)
            End Get
            Set
                Me("ImpNew") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://sister.agenziaentrate.gov.it/Main/index.jsp")>  _
        Public Property SisterWWW() As String
            Get
                Return CType(Me("SisterWWW"),String)
            End Get
            Set
                Me("SisterWWW") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.2")>  _
        Public Property PassoAngDXF() As Single
            Get
                Return CType(Me("PassoAngDXF"),Single)
            End Get
            Set
                Me("PassoAngDXF") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("NOME")>  _
        Public Property AttNome() As String
            Get
                Return CType(Me("AttNome"),String)
            End Get
            Set
                Me("AttNome") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DESCRIZIONE")>  _
        Public Property AttDescriz() As String
            Get
                Return CType(Me("AttDescriz"),String)
            End Get
            Set
                Me("AttDescriz") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("CODICE")>  _
        Public Property AttCode() As String
            Get
                Return CType(Me("AttCode"),String)
            End Get
            Set
                Me("AttCode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>  _
        Public Property VPanorLocation() As Global.System.Drawing.Point
            Get
                Return CType(Me("VPanorLocation"),Global.System.Drawing.Point)
            End Get
            Set
                Me("VPanorLocation") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("370, 240")>  _
        Public Property VPanorSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("VPanorSize"),Global.System.Drawing.Size)
            End Get
            Set
                Me("VPanorSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Language() As String
            Get
                Return CType(Me("Language"),String)
            End Get
            Set
                Me("Language") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.000")>  _
        Public Property dec_coordScreen() As String
            Get
                Return CType(Me("dec_coordScreen"),String)
            End Get
            Set
                Me("dec_coordScreen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.000")>  _
        Public Property dec_quota() As String
            Get
                Return CType(Me("dec_quota"),String)
            End Get
            Set
                Me("dec_quota") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.0000")>  _
        Public Property dec_quotaScreen() As String
            Get
                Return CType(Me("dec_quotaScreen"),String)
            End Get
            Set
                Me("dec_quotaScreen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.00000000")>  _
        Public Property dec_angSessag() As String
            Get
                Return CType(Me("dec_angSessag"),String)
            End Get
            Set
                Me("dec_angSessag") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CartellaLavoroAttuale() As String
            Get
                Return CType(Me("CartellaLavoroAttuale"),String)
            End Get
            Set
                Me("CartellaLavoroAttuale") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.00")>  _
        Public Property Dec_Sec() As String
            Get
                Return CType(Me("Dec_Sec"),String)
            End Get
            Set
                Me("Dec_Sec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Grads (g)")>  _
        Public Property RappresentazioneAngolare() As String
            Get
                Return CType(Me("RappresentazioneAngolare"),String)
            End Get
            Set
                Me("RappresentazioneAngolare") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("255")>  _
        Public Property SfondoGrafica() As Short
            Get
                Return CType(Me("SfondoGrafica"),Short)
            End Get
            Set
                Me("SfondoGrafica") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
        Public Property coloreGPS() As Short
            Get
                Return CType(Me("coloreGPS"),Short)
            End Get
            Set
                Me("coloreGPS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
        Public Property ColoreStazioneAvanti() As Short
            Get
                Return CType(Me("ColoreStazioneAvanti"),Short)
            End Get
            Set
                Me("ColoreStazioneAvanti") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
        Public Property ColorePuntoorientamento() As Short
            Get
                Return CType(Me("ColorePuntoorientamento"),Short)
            End Get
            Set
                Me("ColorePuntoorientamento") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property visualizzaCollegamentiGPS() As Boolean
            Get
                Return CType(Me("visualizzaCollegamentiGPS"),Boolean)
            End Get
            Set
                Me("visualizzaCollegamentiGPS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property visualizzaCollegamentiPolare() As Boolean
            Get
                Return CType(Me("visualizzaCollegamentiPolare"),Boolean)
            End Get
            Set
                Me("visualizzaCollegamentiPolare") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property StampaGPS() As Boolean
            Get
                Return CType(Me("StampaGPS"),Boolean)
            End Get
            Set
                Me("StampaGPS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property StampaPolare() As Boolean
            Get
                Return CType(Me("StampaPolare"),Boolean)
            End Get
            Set
                Me("StampaPolare") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.CubeOffice.My.MySettings
            Get
                Return Global.CubeOffice.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
