' Stand-in for the Windows Forms ribbon control library: the elements (tabs, panels, buttons, orb menu items) and their enums.
' Only the members that CubeOffice's files use; every change made at run time is passed up to the Ribbon, which shows it.
Imports System.ComponentModel

Namespace System.Windows.Forms

    ''' <summary>
    ''' This stub defines only Compact, Medium and Large, while the ribbon library's enum also has
    ''' further modes such as Overflow and DropDown.
    ''' </summary>
    Public Enum RibbonElementSizeMode
        Compact = 1
        Medium = 2
        Large = 3
    End Enum

    ''' <summary>
    ''' Only Left is defined in this stub, unlike the ribbon library, whose arrow directions also
    ''' include Up, Down and Right.
    ''' </summary>
    Public Enum RibbonArrowDirection
        Left
    End Enum

    Public Enum RibbonButtonStyle
        Normal
        DropDown
        SplitDropDown
    End Enum

    ''' <summary>
    ''' Only Office_2013 is defined in this stub, while the ribbon library also offers the Office
    ''' 2007 and Office 2010 orb styles.
    ''' </summary>
    Public Enum RibbonOrbStyle
        Office_2013
    End Enum

    ''' <summary>
    ''' Only Blue is defined in this stub; the ribbon library's theme enum has several more themes.
    ''' </summary>
    Public Enum RibbonTheme
        Blue
    End Enum

    Public Class RibbonElementPopupEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>Common part of every ribbon element: what it shows and to whom it reports a change.</summary>
    Public MustInherit Class RibbonItem
        Inherits Component

        Friend Genitore As Object
        Private _text As String = ""
        Private _visible As Boolean = True
        Private _enabled As Boolean = True
        Private _toolTip As String = ""
        Private _toolTipTitle As String = ""

        Public Property Tag As Object

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value : Notifica()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value : Notifica()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value : Notifica()
            End Set
        End Property

        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = value : Notifica()
            End Set
        End Property

        Public Property ToolTipTitle As String
            Get
                Return _toolTipTitle
            End Get
            Set(value As String)
                _toolTipTitle = value : Notifica()
            End Set
        End Property

        Friend ReadOnly Property TestoSuggerimento As String
            Get
                If String.IsNullOrEmpty(_toolTipTitle) Then Return _toolTip
                If String.IsNullOrEmpty(_toolTip) Then Return _toolTipTitle
                Return _toolTipTitle & vbCrLf & _toolTip
            End Get
        End Property

        Friend Sub Notifica()
            Ribbon.Segnala(Genitore)
        End Sub
    End Class

    ''' <summary>List of elements that tells its owner (an element or the Ribbon) when it changes.</summary>
    Public Class RibbonItemCollection(Of T As RibbonItem)
        Inherits ObjectModel.Collection(Of T)

        Private ReadOnly _proprietario As Object

        Friend Sub New(proprietario As Object)
            _proprietario = proprietario
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            item.Genitore = _proprietario
            Ribbon.Segnala(_proprietario)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item)
            item.Genitore = _proprietario
            Ribbon.Segnala(_proprietario)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Ribbon.Segnala(_proprietario)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Ribbon.Segnala(_proprietario)
        End Sub
    End Class

    Public Class RibbonTab
        Inherits RibbonItem

        Public ReadOnly Property Panels As New RibbonItemCollection(Of RibbonPanel)(Me)
        Public Property ToolTipImage As Image
    End Class

    Public Class RibbonPanel
        Inherits RibbonItem

        Public ReadOnly Property Items As New RibbonItemCollection(Of RibbonItem)(Me)
        Public Property ButtonMoreVisible As Boolean = True
        Public Property ButtonMoreEnabled As Boolean = True
    End Class

    Public Class RibbonSeparator
        Inherits RibbonItem
    End Class

    Public Class RibbonButton
        Inherits RibbonItem

        Public Event Click As EventHandler
        Public Event ToolTipPopUp(sender As Object, e As RibbonElementPopupEventArgs)

        Private _image As Image
        Private _smallImage As Image
        Private _style As RibbonButtonStyle
        Private _maxSizeMode As RibbonElementSizeMode = RibbonElementSizeMode.Large
        ''' <summary>The menu entry made last for this button, closed by CloseDropDown.</summary>
        Friend UltimaVoce As ToolStripDropDownItem

        Public ReadOnly Property DropDownItems As New RibbonItemCollection(Of RibbonItem)(Me)
        Public Property MinSizeMode As RibbonElementSizeMode
        Public Property DropDownArrowDirection As RibbonArrowDirection
        Public Property DrawIconsBar As Boolean = True
        Public Property AltKey As String

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value : Notifica()
            End Set
        End Property

        Public Property SmallImage As Image
            Get
                Return _smallImage
            End Get
            Set(value As Image)
                _smallImage = value : Notifica()
            End Set
        End Property

        Public Property Style As RibbonButtonStyle
            Get
                Return _style
            End Get
            Set(value As RibbonButtonStyle)
                _style = value : Notifica()
            End Set
        End Property

        Public Property MaxSizeMode As RibbonElementSizeMode
            Get
                Return _maxSizeMode
            End Get
            Set(value As RibbonElementSizeMode)
                _maxSizeMode = value : Notifica()
            End Set
        End Property

        Public Sub CloseDropDown()
            If UltimaVoce IsNot Nothing Then UltimaVoce.HideDropDown()
        End Sub

        Friend Sub EseguiClick()
            If Enabled Then RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Friend Sub EseguiToolTipPopUp()
            RaiseEvent ToolTipPopUp(Me, New RibbonElementPopupEventArgs())
        End Sub
    End Class

    Public Class RibbonOrbMenuItem
        Inherits RibbonButton
    End Class

    Public Class RibbonOrbOptionButton
        Inherits RibbonButton
    End Class

    ''' <summary>The orb's menu: MenuItems, then OptionItems, made into menu entries each time it opens.</summary>
    Public Class RibbonOrbDropDown
        Inherits ContextMenuStrip

        Public ReadOnly Property MenuItems As New RibbonItemCollection(Of RibbonItem)(Me)
        Public ReadOnly Property OptionItems As New RibbonItemCollection(Of RibbonItem)(Me)
        Public Property BorderRoundness As Integer

        Friend Sub Costruisci()
            Dim vecchie = Items.Cast(Of ToolStripItem)().ToList()
            Items.Clear()
            For Each v In vecchie
                v.Dispose()
            Next
            For Each it In MenuItems
                If it.Visible Then Items.Add(Ribbon.CreaVoceMenu(it))
            Next
            If OptionItems.Any(Function(o) o.Visible) Then Items.Add(New ToolStripSeparator())
            For Each it In OptionItems
                If it.Visible Then Items.Add(Ribbon.CreaVoceMenu(it))
            Next
        End Sub
    End Class

    ''' <summary>Buttons shown beside the orb.</summary>
    Public Class RibbonQuickAccessToolbar
        Friend Sub New(ribbon As Ribbon)
            Items = New RibbonItemCollection(Of RibbonItem)(ribbon)
        End Sub

        Public ReadOnly Property Items As RibbonItemCollection(Of RibbonItem)
    End Class

End Namespace
