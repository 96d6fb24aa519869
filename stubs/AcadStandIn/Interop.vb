' Stand-in for the CAD host (not the real host): Autodesk.AutoCAD.Interop and .Interop.Common.
' The automation objects for menus and toolbars, kept in memory: one menu group "ACAD" with its
' popup menus and toolbars. Zooming is a no-op.

Namespace Autodesk.AutoCAD.Interop.Common

    Public Enum AcToolbarDockStatus
        acToolbarDockTop = 0
        acToolbarDockBottom = 1
        acToolbarDockLeft = 2
        acToolbarDockRight = 3
        acToolbarFloating = 4
    End Enum

    Public Enum AcZoomScaleType
        acZoomScaledAbsolute = 0
        acZoomScaledRelative = 1
        acZoomScaledRelativePSpace = 2
    End Enum

End Namespace

Namespace Autodesk.AutoCAD.Interop

    ''' <summary>
    ''' A list of named automation objects: Count, Item by number or by name (without case;
    ''' Nothing for an unknown name, a number out of range throws), and enumeration.
    ''' </summary>
    Public MustInherit Class AcadCollection(Of T As Class)
        Implements IEnumerable

        Protected ReadOnly m_list As New List(Of T)

        Protected MustOverride Function ItemName(ByVal x As T) As String

        Public ReadOnly Property Count() As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Public Function Item(ByVal index As Object) As T
            If TypeOf index Is String Then
                Return m_list.Find(Function(x) String.Equals(ItemName(x), CStr(index), StringComparison.OrdinalIgnoreCase))
            End If
            Dim i As Integer = CInt(index)
            If i < 0 OrElse i >= m_list.Count Then Throw New ArgumentException("index out of range: " & i)
            Return m_list(i)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

    Friend Module InteropHelpers

        ''' <summary>Insert position for an Object index: clamped to 0..count; a missing index appends.</summary>
        Friend Function InsertPos(ByVal index As Object, ByVal count As Integer) As Integer
            If index Is Nothing OrElse TypeOf index Is Reflection.Missing Then Return count
            Return Math.Max(0, Math.Min(count, CInt(index)))
        End Function
    End Module

    ''' <summary>The automation application: MenuGroups, and zooms that do nothing.</summary>
    Public Class AcadApplication
        Private ReadOnly m_groups As New AcadMenuGroups()

        Friend Sub New()
        End Sub

        Public ReadOnly Property MenuGroups() As AcadMenuGroups
            Get
                Return m_groups
            End Get
        End Property

        ''' <summary>No-op (no screen).</summary>
        Public Sub ZoomExtents()
        End Sub

        ''' <summary>No-op (no screen).</summary>
        Public Sub ZoomScaled(ByVal scale As Double, ByVal scaleType As Common.AcZoomScaleType)
        End Sub
    End Class

    ''' <summary>The loaded menu groups: one named "ACAD". Item(name) is Nothing for an unknown name.</summary>
    Public Class AcadMenuGroups
        Inherits AcadCollection(Of AcadMenuGroup)

        Friend Sub New()
            m_list.Add(New AcadMenuGroup("ACAD"))
        End Sub

        Protected Overrides Function ItemName(ByVal x As AcadMenuGroup) As String
            Return x.Name
        End Function
    End Class

    Public Class AcadMenuGroup
        Private ReadOnly m_name As String
        Private ReadOnly m_menus As New AcadPopupMenus()
        Private ReadOnly m_toolbars As New AcadToolbars()

        Friend Sub New(ByVal name As String)
            m_name = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property

        Public ReadOnly Property Menus() As AcadPopupMenus
            Get
                Return m_menus
            End Get
        End Property

        Public ReadOnly Property Toolbars() As AcadToolbars
            Get
                Return m_toolbars
            End Get
        End Property
    End Class

    ''' <summary>Popup menus of a group. Add always makes a new menu.</summary>
    Public Class AcadPopupMenus
        Inherits AcadCollection(Of AcadPopupMenu)

        Friend Sub New()
        End Sub

        Public Function Add(ByVal menuName As String) As AcadPopupMenu
            Dim m As New AcadPopupMenu(menuName)
            m_list.Add(m)
            Return m
        End Function

        Protected Overrides Function ItemName(ByVal x As AcadPopupMenu) As String
            Return x.Name
        End Function
    End Class

    ''' <summary>A popup menu: its items, and whether (and where) it is on the menu bar.</summary>
    Public Class AcadPopupMenu
        Inherits AcadCollection(Of AcadPopupMenuItem)

        Private ReadOnly m_name As String
        Private m_onMenuBar As Boolean

        Friend Sub New(ByVal name As String)
            m_name = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property

        Protected Overrides Function ItemName(ByVal x As AcadPopupMenuItem) As String
            Return x.Label
        End Function

        ''' <summary>Inserts an item at index (clamped, so Count + 1 appends).</summary>
        Public Function AddMenuItem(ByVal index As Object, ByVal label As String, ByVal macro As String) As AcadPopupMenuItem
            Dim it As New AcadPopupMenuItem(label, macro)
            m_list.Insert(InsertPos(index, m_list.Count), it)
            Return it
        End Function

        ''' <summary>Puts the menu on the menu bar at index (the stand-in records it).</summary>
        Public Sub InsertInMenuBar(ByVal index As Object)
            m_onMenuBar = True
        End Sub

        ''' <summary>True after InsertInMenuBar.</summary>
        Public ReadOnly Property OnMenuBar() As Boolean
            Get
                Return m_onMenuBar
            End Get
        End Property

    End Class

    Public Class AcadPopupMenuItem
        Private m_label As String
        Private m_macro As String
        Private m_help As String = ""

        Friend Sub New(ByVal label As String, ByVal macro As String)
            m_label = label
            m_macro = macro
        End Sub

        Public Property Label() As String
            Get
                Return m_label
            End Get
            Set(ByVal value As String)
                m_label = value
            End Set
        End Property

        Public Property Macro() As String
            Get
                Return m_macro
            End Get
            Set(ByVal value As String)
                m_macro = value
            End Set
        End Property

        Public Property HelpString() As String
            Get
                Return m_help
            End Get
            Set(ByVal value As String)
                m_help = value
            End Set
        End Property
    End Class

    ''' <summary>Toolbars of a group. Add returns the existing toolbar of that name, if any.</summary>
    Public Class AcadToolbars
        Inherits AcadCollection(Of AcadToolbar)

        Friend Sub New()
        End Sub

        Public Function Add(ByVal toolbarName As String) As AcadToolbar
            Dim existing As AcadToolbar = Item(toolbarName)
            If existing IsNot Nothing Then Return existing
            Dim t As New AcadToolbar(toolbarName)
            m_list.Add(t)
            Return t
        End Function

        Protected Overrides Function ItemName(ByVal x As AcadToolbar) As String
            Return x.Name
        End Function
    End Class

    ''' <summary>
    ''' A toolbar. New toolbars float at (0,0) with one row and are visible. Size: buttons are 24
    ''' pixels with an 8-pixel frame, e.g. 2 buttons floating in 1 row give 56 × 32; docked left or
    ''' right the buttons stack vertically; a hidden toolbar reports 0 × 0.
    ''' </summary>
    Public Class AcadToolbar
        Inherits AcadCollection(Of AcadToolbarItem)

        Private Const ButtonSize As Integer = 24
        Private Const Frame As Integer = 8

        Private ReadOnly m_name As String
        Private m_left As Integer
        Private m_top As Integer
        Private m_visible As Boolean = True
        Private m_dock As Common.AcToolbarDockStatus = Common.AcToolbarDockStatus.acToolbarFloating
        Private m_rows As Integer = 1

        Friend Sub New(ByVal name As String)
            m_name = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property

        Protected Overrides Function ItemName(ByVal x As AcadToolbarItem) As String
            Return x.Name
        End Function

        ''' <summary>Inserts a button at index (clamped); flyoutButton is accepted and not used.</summary>
        Public Function AddToolbarButton(ByVal index As Object, ByVal name As String, ByVal helpString As String,
                                         ByVal macro As String, ByVal flyoutButton As Object) As AcadToolbarItem
            Dim it As New AcadToolbarItem(name, helpString, macro)
            m_list.Insert(InsertPos(index, m_list.Count), it)
            Return it
        End Function

        Public Property left() As Integer
            Get
                Return m_left
            End Get
            Set(ByVal value As Integer)
                m_left = value
            End Set
        End Property

        Public Property top() As Integer
            Get
                Return m_top
            End Get
            Set(ByVal value As Integer)
                m_top = value
            End Set
        End Property

        Public ReadOnly Property Width() As Integer
            Get
                If Not m_visible Then Return 0
                Dim n As Integer = Math.Max(1, m_list.Count)
                Select Case m_dock
                    Case Common.AcToolbarDockStatus.acToolbarDockLeft, Common.AcToolbarDockStatus.acToolbarDockRight
                        Return ButtonSize + Frame
                    Case Common.AcToolbarDockStatus.acToolbarFloating
                        Dim cols As Integer = CInt(Math.Ceiling(n / CDbl(Math.Max(1, m_rows))))
                        Return cols * ButtonSize + Frame
                    Case Else
                        Return n * ButtonSize + Frame
                End Select
            End Get
        End Property

        Public ReadOnly Property Height() As Integer
            Get
                If Not m_visible Then Return 0
                Dim n As Integer = Math.Max(1, m_list.Count)
                Select Case m_dock
                    Case Common.AcToolbarDockStatus.acToolbarDockLeft, Common.AcToolbarDockStatus.acToolbarDockRight
                        Return n * ButtonSize + Frame
                    Case Common.AcToolbarDockStatus.acToolbarFloating
                        Return Math.Min(n, Math.Max(1, m_rows)) * ButtonSize + Frame
                    Case Else
                        Return ButtonSize + Frame
                End Select
            End Get
        End Property

        Public Property Visible() As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                m_visible = value
            End Set
        End Property

        Public ReadOnly Property DockStatus() As Common.AcToolbarDockStatus
            Get
                Return m_dock
            End Get
        End Property

        Public ReadOnly Property FloatingRows() As Integer
            Get
                Return m_rows
            End Get
        End Property

        ''' <summary>Floats the toolbar at (left, top) with numberFloatRows rows (at least 1).</summary>
        Public Sub Float(ByVal top As Integer, ByVal left As Integer, ByVal numberFloatRows As Integer)
            m_dock = Common.AcToolbarDockStatus.acToolbarFloating
            m_top = top
            m_left = left
            m_rows = Math.Max(1, numberFloatRows)
        End Sub

        ''' <summary>Docks the toolbar on a side (acToolbarFloating just marks it floating).</summary>
        Public Sub Dock(ByVal side As Common.AcToolbarDockStatus)
            m_dock = side
        End Sub
    End Class

    ''' <summary>A toolbar button: name (tooltip), help string, macro and its two bitmaps.</summary>
    Public Class AcadToolbarItem
        Private m_name As String
        Private m_help As String
        Private m_macro As String
        Private m_small As String = ""
        Private m_large As String = ""

        Friend Sub New(ByVal name As String, ByVal help As String, ByVal macro As String)
            m_name = name
            m_help = help
            m_macro = macro
        End Sub

        Public Property Name() As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        Public Property HelpString() As String
            Get
                Return m_help
            End Get
            Set(ByVal value As String)
                m_help = value
            End Set
        End Property

        Public Property Macro() As String
            Get
                Return m_macro
            End Get
            Set(ByVal value As String)
                m_macro = value
            End Set
        End Property

        ''' <summary>Records the small and large bitmap file names.</summary>
        Public Sub SetBitmaps(ByVal smallIconName As String, ByVal largeIconName As String)
            m_small = smallIconName
            m_large = largeIconName
        End Sub

        ''' <summary>Stand-in getter: the small bitmap given to SetBitmaps.</summary>
        Public ReadOnly Property SmallIconName() As String
            Get
                Return m_small
            End Get
        End Property

        ''' <summary>Stand-in getter: the large bitmap given to SetBitmaps.</summary>
        Public ReadOnly Property LargeIconName() As String
            Get
                Return m_large
            End Get
        End Property
    End Class

End Namespace
