' Plain stand-in for the host program's ribbon, quick-access toolbar, context menus and status bar:
' the ribbon's designer and look are not here, so the host's part adds tabs, groups and items by name
' and type, binds an item's event to a handler name, and clicks or opens it as the user would.
Namespace Foxtable

    Public Enum SystemEventTypeEnum
        RibbonControlChanged
    End Enum

    Partial Public Module OO_00oOO
        ''' <summary>The table in front (the host's part sets it as the user switches tables).</summary>
        Public Property CurrentTable As Table
        Public Property MainTable As Table
        Public RibbonTabs As New RibbonMenu.ItemCollection(Of RibbonMenu.Tab)
        Public QAT As New RibbonMenu.Bar(Of RibbonMenu.Item)
        Public ApplicationMenu As New RibbonMenu.ApplicationMenu
        Public ContextMenus As New RibbonMenu.Bar(Of RibbonMenu.ContextMenu)

        ''' <summary>Raises a system event of the host for a table; the stand-in keeps that it was raised.</summary>
        Public Sub RaiseSystemEvent(ByVal table As Table, ByVal type As SystemEventTypeEnum)
            Host.Keep("RaiseSystemEvent", If(table Is Nothing, "Nothing", table.Name), type)
        End Sub
    End Module

    ''' <summary>The screen the host runs on: the real one, unless the host's part states another.</summary>
    Public NotInheritable Class SysInfo
        Private Shared _width As Integer = Screen.PrimaryScreen.WorkingArea.Width
        Private Shared _dpi As Integer = ScreenDpi()

        Private Shared Function ScreenDpi() As Integer
            Using g As Drawing.Graphics = Drawing.Graphics.FromHwnd(IntPtr.Zero)
                Return CInt(g.DpiX)
            End Using
        End Function

        Public Shared Property WorkingAreaWidth As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property

        Public Shared Property ScreenDpiX As Integer
            Get
                Return _dpi
            End Get
            Set(ByVal value As Integer)
                _dpi = value
            End Set
        End Property
    End Class

    Partial Public NotInheritable Class Host
        ''' <summary>The host's own work that the plain stand-ins do not rebuild, as "Command(arguments)", in order.</summary>
        Public Shared ReadOnly Ran As New List(Of String)

        Friend Shared Sub Keep(ByVal command As String, ByVal ParamArray args() As Object)
            Ran.Add(command & "(" & String.Join(", ", args) & ")")
        End Sub
    End Class

    Public Class RibbonButtonEventArgs
    End Class

    Public Class RibbonCheckBoxEventArgs
    End Class

    Public Class RibbonGroupEventArgs
    End Class

    Public Class ContextCommandEventArgs
    End Class

    Public Class RibbonToggleButtonEventArgs
        Public ReadOnly Property ToggleButton As RibbonMenu.ToggleButton

        Public Sub New(ByVal item As RibbonMenu.ToggleButton)
            ToggleButton = item
        End Sub
    End Class

    Public Class RibbonSplitButtonEventArgs
        Public ReadOnly Property SplitButton As RibbonMenu.SplitButton

        Public Sub New(ByVal item As RibbonMenu.SplitButton)
            SplitButton = item
        End Sub
    End Class

    Public Class RibbonMenuButtonEventArgs
        Public ReadOnly Property MenuButton As RibbonMenu.MenuButton

        Public Sub New(ByVal item As RibbonMenu.MenuButton)
            MenuButton = item
        End Sub
    End Class

    Public Class ContextMenuEventArgs
        Public ReadOnly Property ContextMenu As RibbonMenu.ContextMenu

        Public Sub New(ByVal item As RibbonMenu.ContextMenu)
            ContextMenu = item
        End Sub
    End Class

    Public Class ContextCommandMenuEventArgs
        Public ReadOnly Property CommandMenu As RibbonMenu.ContextCommandMenu

        Public Sub New(ByVal item As RibbonMenu.ContextCommandMenu)
            CommandMenu = item
        End Sub
    End Class

End Namespace

Namespace Foxtable.RibbonMenu

    ''' <summary>A ribbon, toolbar or menu item. Click raises its "Click" handler, Open (a menu's drop-down)
    ''' its "Open" handler, with the event args of the item's kind.</summary>
    Public Class Item
        Public Property Name As String
        Public Property Text As String = ""
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property Delimiter As Boolean
        Public Property ArrowVisible As Boolean
        Public Property AutoHideText As Boolean
        Private ReadOnly handlers As New Dictionary(Of String, String)

        ''' <summary>Binds one of the item's events to a handler name of the application (the designer's work).</summary>
        Public Sub Bind(ByVal eventName As String, ByVal handler As String)
            handlers(eventName) = handler
        End Sub

        Protected Overridable Function Args() As Object
            Return Nothing
        End Function

        Public Overridable Sub PerformClick()
            Raise("Click")
        End Sub

        ''' <summary>Drops a menu down (or a context menu opens), as the user does.</summary>
        Public Sub Open()
            Raise("Open")
        End Sub

        Protected Sub Raise(ByVal eventName As String)
            Dim handler As String = Nothing
            If handlers.TryGetValue(eventName, handler) Then Host.Invoke(Host.FindMethod(handler), New Object() {Args()})
        End Sub
    End Class

    Public Class ItemCollection(Of T As Item)
        Private ReadOnly items As New List(Of T)

        Default Public ReadOnly Property Item(ByVal name As String) As T
            Get
                Dim i As T = items.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                If i Is Nothing Then Throw New ArgumentException("菜单项不存在: " & name)
                Return i
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        ''' <summary>Adds an item as the designer defines it (the host's part).</summary>
        Public Function Add(Of U As {T, New})(ByVal name As String) As U
            Dim i As New U With {.Name = name}
            items.Add(i)
            Return i
        End Function

        ''' <summary>Adds an existing item here too (it stays in its other menus).</summary>
        Public Sub Add(ByVal item As T, Optional ByVal delimiter As Boolean = False)
            items.Add(item)
        End Sub
    End Class

    ''' <summary>An item that holds items: a group, a menu.</summary>
    Public Class Container
        Inherits Item
        Public ReadOnly Property Items As New ItemCollection(Of Item)

        Default Public ReadOnly Property Child(ByVal name As String) As Item
            Get
                Return Items(name)
            End Get
        End Property
    End Class

    Public Class Tab
        Inherits Item
        Public ReadOnly Property Groups As New ItemCollection(Of Group)

        Default Public ReadOnly Property Child(ByVal name As String) As Group
            Get
                Return Groups(name)
            End Get
        End Property
    End Class

    ''' <summary>A ribbon group; its dialog launcher raises "Click".</summary>
    Public Class Group
        Inherits Container

        Protected Overrides Function Args() As Object
            Return New RibbonGroupEventArgs
        End Function
    End Class

    Public Class Bar(Of T As Item)
        Public ReadOnly Property Items As New ItemCollection(Of T)
    End Class

    Public Class ApplicationMenu
        Public ReadOnly Property LeftItems As New ItemCollection(Of Item)
    End Class

    Public Class Button
        Inherits Item

        Protected Overrides Function Args() As Object
            Return New RibbonButtonEventArgs
        End Function
    End Class

    Public Class ToggleButton
        Inherits Item
        Public Property Pressed As Boolean

        Public Overrides Sub PerformClick()
            Pressed = Not Pressed
            MyBase.PerformClick()
        End Sub

        Protected Overrides Function Args() As Object
            Return New RibbonToggleButtonEventArgs(Me)
        End Function
    End Class

    Public Class CheckBox
        Inherits Item
        Public Property Checked As Boolean

        Public Overrides Sub PerformClick()
            Checked = Not Checked
            MyBase.PerformClick()
        End Sub

        Protected Overrides Function Args() As Object
            Return New RibbonCheckBoxEventArgs
        End Function
    End Class

    Public Class Separator
        Inherits Item
    End Class

    Public Class MenuButton
        Inherits Container

        Protected Overrides Function Args() As Object
            Return New RibbonMenuButtonEventArgs(Me)
        End Function
    End Class

    Public Class SplitButton
        Inherits Container

        Protected Overrides Function Args() As Object
            Return New RibbonSplitButtonEventArgs(Me)
        End Function
    End Class

    Public Class ContextMenu
        Inherits Container

        Protected Overrides Function Args() As Object
            Return New ContextMenuEventArgs(Me)
        End Function
    End Class

    Public Class ContextCommand
        Inherits Item

        Protected Overrides Function Args() As Object
            Return New ContextCommandEventArgs
        End Function
    End Class

    Public Class ContextCommandMenu
        Inherits Container

        Protected Overrides Function Args() As Object
            Return New ContextCommandMenuEventArgs(Me)
        End Function
    End Class

    ''' <summary>The host's status bar.</summary>
    Public NotInheritable Class StatusBar
        Public Shared Property Message3 As String = ""
    End Class

End Namespace
