' Declares a Windows Forms window as a designer-generated partial class whose controls are held in
' Friend WithEvents fields, so code in the same assembly can reach them and attach handlers
' through Handles clauses. The constructor runs InitializeComponent before anything else touches
' the controls, since reference fields start as Nothing. Dispose frees the components container
' first and then always passes control to the base Form. Five private numeric fields carry values
' for the form instance.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_prop
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents makes each control a property whose setter unhooks Handles-bound handlers from
    ''' the old instance and hooks them to the new one, so reassigning a control keeps its handlers
    ''' attached.
    ''' </summary>
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_sel As System.Windows.Forms.Button
    Friend WithEvents lbl_info As System.Windows.Forms.Label
    Friend WithEvents PanProp As System.Windows.Forms.Panel
    Friend WithEvents lbl_coordinate As System.Windows.Forms.Label
    Friend WithEvents list_pos_txt As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_pos_txt_qt As System.Windows.Forms.Label
    Friend WithEvents txt_rotaz_qt As System.Windows.Forms.TextBox
    Friend WithEvents lbl_rotaz_qt As System.Windows.Forms.Label
    Friend WithEvents lbl_off1 As System.Windows.Forms.Label
    Friend WithEvents lbl_h_testo_qt As System.Windows.Forms.Label
    Friend WithEvents DataGridCoord As System.Windows.Forms.DataGridView
    Friend WithEvents txt_suffisso_qt As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_prefisso_qt As System.Windows.Forms.TextBox
    Friend WithEvents lbl_layer As System.Windows.Forms.Label
    Friend WithEvents lbl_suffisso_qt As System.Windows.Forms.Label
    Friend WithEvents btn_sel_layer As System.Windows.Forms.Button
    Friend WithEvents lbl_prefisso_qt As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_decimali_qt As System.Windows.Forms.Label
    Friend WithEvents lbl_colore As System.Windows.Forms.Label
    Friend WithEvents txt_decimali_qt As System.Windows.Forms.TextBox
    Friend WithEvents btn_sel_colore As System.Windows.Forms.Button
    Friend WithEvents txt_dim_testo_qt As System.Windows.Forms.TextBox
    Friend WithEvents lbl_tl_title As System.Windows.Forms.Label
    Friend WithEvents txt_off2 As System.Windows.Forms.TextBox
    Friend WithEvents ListLinee As System.Windows.Forms.ComboBox
    Friend WithEvents txt_off1 As System.Windows.Forms.TextBox
    Friend WithEvents lbl_spess_title As System.Windows.Forms.Label
    Friend WithEvents lbl_off2 As System.Windows.Forms.Label
    Friend WithEvents list_spess As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_flag As System.Windows.Forms.Label
    Friend WithEvents list_flag As System.Windows.Forms.ComboBox
    Friend WithEvents txt_dim_font As System.Windows.Forms.TextBox
    Friend WithEvents lbl_scala_campit As System.Windows.Forms.Label
    Friend WithEvents lbl_dim_font As System.Windows.Forms.Label
    Friend WithEvents txt_scala_campit As System.Windows.Forms.TextBox
    Friend WithEvents btn_sel_font As System.Windows.Forms.Button
    Friend WithEvents lbl_trasp_campit As System.Windows.Forms.Label
    Friend WithEvents lbl_font As System.Windows.Forms.Label
    Friend WithEvents list_trasp As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_tit_font As System.Windows.Forms.Label
    Friend WithEvents lbl_sfum_grad As System.Windows.Forms.Label
    Friend WithEvents txt_testo As System.Windows.Forms.TextBox
    Friend WithEvents lbl_colore_grad As System.Windows.Forms.Label
    Friend WithEvents lbl_testo As System.Windows.Forms.Label
    Friend WithEvents btn_sel_colore_grad As System.Windows.Forms.Button
    Friend WithEvents PanelCont As System.Windows.Forms.Panel

    ''' <summary>
    ''' Short limits the value to -32768 through 32767, so any value assigned here from a wider type
    ''' must fit that range or the conversion throws an OverflowException.
    ''' </summary>
    Private Layer As Short

    ''' <summary>
    ''' Integer, unlike the Short fields around it, covers the full 32-bit signed range.
    ''' </summary>
    Private Colore As Integer
    Private TipoLin As Short
    Private Spessore As Short
    Private Flag As Short

    ''' <summary>
    ''' InitializeComponent must come first so the control fields exist before any other code in the
    ''' constructor uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees the base Form releases its own resources even when disposing the
        ' container throws.
        Try
            ' When disposing is False the call comes from the finalizer, where other managed
            ' objects must not be touched, and components stays Nothing when no component was
            ' added to it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing disposing on lets the base class choose between full cleanup and
            ' finalizer-only cleanup the same way.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
