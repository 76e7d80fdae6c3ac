Namespace Global.AppVar

    ''' <summary>
    ''' Tipo (campo Tipo) delle entita' del disegno che regolarizza frm_RegCurve: la curva, con la
    ''' tensione in Vertex(0).x (Tipo 6, AppShared.TipoEntita.Spline).
    ''' </summary>
    Public Enum DisegnoTipo As Short
        POLILINEA3D = 6
    End Enum

End Namespace
