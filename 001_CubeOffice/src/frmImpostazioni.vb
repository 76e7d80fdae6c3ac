' Designer-generated half of a settings form that declares its controls: combo boxes offering
' choices such as font sizes, decimal counts, versions and an angle representation, text boxes for
' credentials and other text, one check box and one button. Each control is Friend WithEvents, so
' other code in the assembly can read it, and handlers with Handles clauses can attach to its
' events.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmImpostazioni
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means a handler's Handles clause is re-bound whenever the field is reassigned.
    ''' </summary>
    Friend WithEvents DimFontGrid As System.Windows.Forms.ComboBox
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents DimFontTB As System.Windows.Forms.ComboBox
    Friend WithEvents OpTablet As System.Windows.Forms.CheckBox
    Friend WithEvents DimFontModoRil As System.Windows.Forms.ComboBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents ListVerPregeo As System.Windows.Forms.ComboBox
    Friend WithEvents ListQualRaster As System.Windows.Forms.ComboBox
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents TxtPwdSister As System.Windows.Forms.TextBox
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents TxtUserSister As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Its Click event can be handled by any method declaring Handles BtnSelFirma.Click.
    ''' </summary>
    Friend WithEvents BtnSelFirma As System.Windows.Forms.Button
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents TxtFirma As System.Windows.Forms.TextBox
    Friend WithEvents ListVerAutoCAD As System.Windows.Forms.ComboBox
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents listDecAngSessag As System.Windows.Forms.ComboBox
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents ListDecQuotaScreen As System.Windows.Forms.ComboBox
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents ListDecQuota As System.Windows.Forms.ComboBox
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents ListDecCoordScreen As System.Windows.Forms.ComboBox
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents ListRappresentazioneAngolare As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Dim at class level makes this Private to the form, and as a Short it holds 0 until assigned.
    ''' </summary>
    Dim TecSel As Short
End Class
