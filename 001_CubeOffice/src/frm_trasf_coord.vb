' Windows Forms dialog holding the controls and point arrays for a coordinate transformation. It
' keeps paired absolute and relative 3D point arrays alongside weight, flag and name arrays, plus
' one result array per option. The constructor builds the controls before anything else uses them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_trasf_coord
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' A disposing value of False means finalization, so the managed components container
            ' is left alone; components stays Nothing when the designer created no container
            ' components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base form is released even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OpResiduiAff As System.Windows.Forms.CheckBox
    Friend WithEvents TxtFattResBar As System.Windows.Forms.TextBox
    Friend WithEvents OpResiduiBar As System.Windows.Forms.CheckBox
    Friend WithEvents OpPoli4G As System.Windows.Forms.RadioButton
    Friend WithEvents LblInfo As System.Windows.Forms.Label
    Friend WithEvents OpPoli5G As System.Windows.Forms.RadioButton
    Friend WithEvents BtnInterrompi As System.Windows.Forms.Button

    'Strutture dati principali per memorizzare i punti di controllo da utilizzare nella trasformazione di coordinate

    Private CoordAss(), CoordRel() As CubeDoc.Types.co3d
    Private PesiCoord() As Single
    Private PtiCeck() As Boolean
    Private NomiPti() As String
    ''' <summary>
    ''' VB bounds are inclusive, so this holds 17 flags, indices 0 to 16.
    ''' </summary>
    Private Risolta(16) As Boolean
    Private TrasfSalvata As Boolean

    Private vtna() As Double
    Private vtnbar() As Double
    Private vtnpol2g() As Double
    Private vtnpol3g() As Double
    Private vtnpol4g() As Double
    Private vtnpol5g() As Double

    Private Interrompi As Boolean

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent so that every control already exists when it is called.
        ApplicaMessaggi()
    End Sub
End Class
