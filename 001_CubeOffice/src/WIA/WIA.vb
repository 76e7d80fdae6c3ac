Imports CubeOffice
Namespace Global.WIA

#Region "Comment Import ICommonDialog"

    'Marshal as an interface, clearing out the IDispatch pointer.
    'Not doing this results in memory leaks.
    <Global.System.Runtime.InteropServices.ComImport(), _
        Global.System.Runtime.InteropServices.Guid("B4760F13-D9F3-4DF8-94B5-D225F86EE9A1"), _
    Global.System.Runtime.InteropServices.TypeIdentifierAttribute()> _
    Public Interface ICommonDialog

        ''' <summary>
        ''' InternalCall with DispId 2 leaves the body to the runtime, which dispatches the call to
        ''' the COM object; since every argument is optional, a call with none passes
        ''' UnspecifiedDeviceType, UnspecifiedIntent, MaximizeQuality and UseCommonUI True.
        ''' </summary>
        <Global.System.Runtime.CompilerServices.MethodImplAttribute(Global.System.Runtime.CompilerServices.MethodImplOptions.InternalCall), _
    Global.System.Runtime.InteropServices.DispIdAttribute(2)> _
        Function ShowAcquireImage(<Global.System.Runtime.InteropServices.InAttribute()> Optional ByVal DeviceType As WiaDeviceType = WiaDeviceType.UnspecifiedDeviceType, _
                                <Global.System.Runtime.InteropServices.InAttribute()> Optional ByVal Intent As WiaImageIntent = WiaImageIntent.UnspecifiedIntent, _
                                <Global.System.Runtime.InteropServices.InAttribute()> Optional ByVal Bias As WiaImageBias = WiaImageBias.MaximizeQuality, _
                                <Global.System.Runtime.InteropServices.InAttribute(), Global.System.Runtime.InteropServices.MarshalAsAttribute(Global.System.Runtime.InteropServices.UnmanagedType.BStr)> Optional ByVal FormatID As String = "{00000000-0000-0000-0000-000000000000}", _
                                <Global.System.Runtime.InteropServices.InAttribute()> Optional ByVal AlwaysSelectDevice As Boolean = False, _
                                <Global.System.Runtime.InteropServices.InAttribute()> Optional ByVal UseCommonUI As Boolean = True, _
                                <Global.System.Runtime.InteropServices.InAttribute()> Optional ByVal CancelError As Boolean = False) As <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.Interface)> ImageFile

    End Interface

#End Region

    ''' <summary>
    ''' The Guid, plus the TypeIdentifier scope and name, tie this enum to the WIA type library
    ''' entry, so it is treated as the same type as WIA.WiaDeviceType elsewhere; its values must
    ''' match the library's.
    ''' </summary>
    <Global.System.Runtime.InteropServices.GuidAttribute("E1FCB780-C848-4076-9637-7609156F47A2"), _
    Global.System.Runtime.InteropServices.TypeIdentifierAttribute("94a0e92d-43c0-494e-ac29-fd45948a5221", "WIA.WiaDeviceType")> _
    Public Enum WiaDeviceType
        ''' <summary>
        ''' 0 is the default that ShowAcquireImage passes when no device type is given.
        ''' </summary>
        UnspecifiedDeviceType = 0
        ScannerDeviceType = 1
        CameraDeviceType = 2
        VideoDeviceType = 3
    End Enum

    ''' <summary>
    ''' Carries the same type-equivalence attributes as WiaDeviceType; only the numeric values cross
    ''' the COM boundary, so they cannot be renumbered.
    ''' </summary>
    <Global.System.Runtime.InteropServices.GuidAttribute("19E509B8-519E-48DE-90DC-D732144F7B9A"), _
    Global.System.Runtime.InteropServices.TypeIdentifierAttribute("94a0e92d-43c0-494e-ac29-fd45948a5221", "WIA.WiaImageBias")> _
    Public Enum WiaImageBias
        ''' <summary>
        ''' The two values sit in separate bits, 0x10000 and 0x20000, well above every intent value.
        ''' </summary>
        MinimizeSize = &H10000
        MaximizeQuality = &H20000
    End Enum

    ''' <summary>
    ''' Values 1, 2 and 4 each occupy their own bit, and 3 is skipped, unlike the consecutive device
    ''' types.
    ''' </summary>
    <Global.System.Runtime.InteropServices.GuidAttribute("6165F914-C665-442C-B90B-D73DE216BE77"), _
    Global.System.Runtime.InteropServices.TypeIdentifierAttribute("94a0e92d-43c0-494e-ac29-fd45948a5221", "WIA.WiaImageIntent")> _
    Public Enum WiaImageIntent
        ''' <summary>
        ''' The default intent that ShowAcquireImage passes.
        ''' </summary>
        UnspecifiedIntent = 0
        ColorIntent = 1
        GrayscaleIntent = 2
        TextIntent = 4
    End Enum

End Namespace
