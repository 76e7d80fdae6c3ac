Namespace Global.CubeAutocad.DXF.Utility

    ''' <summary>
    ''' Finestra grafica attiva (var_global.ThpFinCAD): 1 la pianta.
    ''' </summary>
    Public Enum eCadType As Short
        SuPianta = 1
    End Enum

End Namespace
