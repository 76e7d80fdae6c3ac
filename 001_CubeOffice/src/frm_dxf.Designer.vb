Partial Class frm_dxf
    Inherits System.Windows.Forms.Form

    Friend WithEvents Op2D As System.Windows.Forms.CheckBox
End Class
