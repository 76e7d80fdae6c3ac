' Declares the designer-generated half of a Windows Forms print dialog: the references to its
' controls (printer and scale pickers, page-setup buttons, origin and min/max coordinate boxes, a
' styles grid, a list of saved sheets with an image list) and the state that describes what to
' print. The Dispose override releases the designer's component container before handing off to
' the base form. The private fields hold the print scale and the rectangle of coordinates to
' print, kept apart from the text boxes that display them.
Imports System.Drawing.Printing.PrintDocument
Imports System.Drawing.Printing.PrinterSettings
Imports System.Windows.Forms
Imports AppShared.TextFile
Imports System.Drawing.Text
Imports CaratteristichePuntiGPS


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_stampa
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the component container throws,
        ' so the form's own handle is still released.
        Try
            ' Components are disposed only on an explicit Dispose (disposing True), not from the
            ' finalizer path, where other managed objects may already be gone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents on every control lets event handlers elsewhere in the class attach with Handles
    ''' clauses; reassigning a field moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents ListPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents BtnPagina As System.Windows.Forms.Button
    Friend WithEvents PageSetupDialog As System.Windows.Forms.PageSetupDialog
    Friend WithEvents BtnSetupPrinter As System.Windows.Forms.Button
    Friend WithEvents LblPaperName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListScale As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LblPaperOrient As System.Windows.Forms.Label
    Friend WithEvents PicPagina As System.Windows.Forms.PictureBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_orY As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_orX As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btn_center As System.Windows.Forms.Button
    Friend WithEvents op_limiti As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents op_finestra As System.Windows.Forms.RadioButton
    Friend WithEvents btn_sel_area As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lbl_maxX As System.Windows.Forms.Label
    Friend WithEvents txt_maxY As System.Windows.Forms.TextBox
    Friend WithEvents txt_maxX As System.Windows.Forms.TextBox
    Friend WithEvents lbl_maxY As System.Windows.Forms.Label
    Friend WithEvents txt_minY As System.Windows.Forms.TextBox
    Friend WithEvents lbl_minx As System.Windows.Forms.Label
    Friend WithEvents txt_minX As System.Windows.Forms.TextBox
    Friend WithEvents op_stili As System.Windows.Forms.RadioButton
    Friend WithEvents op_layer As System.Windows.Forms.RadioButton
    Friend WithEvents GridStili As System.Windows.Forms.DataGridView
    Friend WithEvents btn_layer As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btn_save As System.Windows.Forms.Button
    Friend WithEvents btn_open As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ListTavole As System.Windows.Forms.ListView
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TxtNomeTav As System.Windows.Forms.TextBox
    Friend WithEvents BtnSalva As System.Windows.Forms.Button
    Friend WithEvents BtnCancTav As System.Windows.Forms.Button
    Friend WithEvents BtnLoadTavola As System.Windows.Forms.Button
    Friend WithEvents OpLimitFin As System.Windows.Forms.CheckBox

    'Stampante da utilizzare per la stampa
    ''' <summary>
    ''' Single, unlike the Double area coordinates, so scale values carry only about seven
    ''' significant digits.
    ''' </summary>
    Private ScalaStampa As Single 'scala di stampa della planimetria
    ''' <summary>
    ''' The four Double fields bound the rectangle to print, held as numbers separately from the
    ''' txt_minX/txt_maxX/txt_minY/txt_maxY boxes.
    ''' </summary>
    Private MaxX_St As Double 'coordinate della zona da stampare
    Private MinX_St As Double
    Private MaxY_St As Double
    Private MinY_St As Double
    Private FattUniMis As Single 'fatttore conversione U.mis.
    ''' <summary>
    ''' Multiplying hundredths of an inch, the unit System.Drawing.Printing uses for paper sizes and
    ''' margins, by 0.254 gives millimetres, e.g. 827 * 0.254 ≈ 210 mm.
    ''' </summary>
    Private Const inchTOmm As Single = 0.254
    ''' <summary>
    ''' This is the only Public field declared here, so code outside the form can read or set it
    ''' directly.
    ''' </summary>
    Public Elevazione As Single
End Class
