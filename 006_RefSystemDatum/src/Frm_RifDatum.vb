''' <summary>
''' Declares the class; this body adds no members.
''' </summary>
Public Class Frm_RifDatum

End Class
