' Stand-in for the host program's form controls that 023 uses: the form designer is not here, so the host's
' part adds them by name (and their pages, rows and items); each keeps its state as the real control would.
' Tree views hold real nodes; tooltips, focus and the other display state are kept as state; charts are not
' drawn (they keep their series, and a chart image is a blank), and redraw is a flag.
Imports System.Drawing

Namespace Foxtable

    ''' <summary>A tree node's own properties; every node of a tree view is one.</summary>
    Public Class CustomTreeNodeProperty
        Public Property Name As String
        Public Property Text As String
    End Class

    Public Enum ChartTypeEnum
        Line
        Spline
        Pie
        Gantt
    End Enum

    Public Enum LabelCompassEnum
        Radial
    End Enum

    Public Enum CompassEnum
        South
    End Enum

    ''' <summary>Builds a chart for printing: its image is a blank of the print size (no renderer here).</summary>
    Public Class ChartBuilder
        Public Property VisualEffect As Boolean
        Public Property ChartType As ChartTypeEnum
        Public Property HeaderText As String
        Public Property HeaderFont As Font
        Public Property LegendVisible As Boolean
        Public Property LegendCompass As CompassEnum
        ''' <summary>The printed size in millimetres.</summary>
        Public Property PrintWidth As Integer
        Public Property PrintHeight As Integer
        Public ReadOnly Property SeriesList As New WinForm.ChartSeriesCollection

        Public ReadOnly Property Image As Image
            Get
                Return New Bitmap(Math.Max(1, CInt(PrintWidth * 96 / 25.4)), Math.Max(1, CInt(PrintHeight * 96 / 25.4)))
            End Get
        End Property
    End Class

End Namespace

Namespace Foxtable.WinForm

    Partial Public Class Control
        Public Property Font As Font
        Public Property BackColor As Color
        Public Property ContextStrip As Strip
        ''' <summary>The tooltip the control shows; Nothing when none.</summary>
        Public ReadOnly Property ToolTip As String
        ''' <summary>How many milliseconds the tooltip stays (0: until hidden).</summary>
        Public ReadOnly Property ToolTipDuration As Integer
        Private _base As System.Windows.Forms.Control

        ''' <summary>The Windows Forms control under this one, made when first asked for.</summary>
        Public ReadOnly Property BaseControl As System.Windows.Forms.Control
            Get
                If _base Is Nothing Then _base = CreateBaseControl()
                Return _base
            End Get
        End Property

        Protected Overridable Function CreateBaseControl() As System.Windows.Forms.Control
            Return New System.Windows.Forms.Control
        End Function

        ''' <summary>The entries of a list or drop-down: its Items, else those of its ComboList.</summary>
        Protected Function ChoicesOf(ByVal items As List(Of Object)) As List(Of Object)
            Return If(items.Count > 0, items, ComboList.Split("|"c).Cast(Of Object)().ToList())
        End Function

        Public Sub ShowToolTip(ByVal text As String, Optional ByVal duration As Integer = 0)
            _ToolTip = text
            _ToolTipDuration = duration
        End Sub

        Public Sub HideToolTip()
            _ToolTip = Nothing
        End Sub

        ''' <summary>Gives the control the focus: it becomes its form's active control.</summary>
        Public Sub [Select]()
            Form.ActiveControl = Me
        End Sub
    End Class

    Partial Public Class Button
        Public Property Image As Image
    End Class

    ''' <summary>A group box: the controls the designer put in it.</summary>
    Public Class GroupBox
        Inherits Control
        Public ReadOnly Property Children As New List(Of Control)
    End Class

    ''' <summary>A grid of the form: it shows the table named after the form and the control ("Form_Table1").</summary>
    Public Class TableControl
        Inherits Control

        Public ReadOnly Property Table As Table
            Get
                Return Tables(Form.Name & "_" & Name)
            End Get
        End Property
    End Class

    Public Class TreeView
        Inherits Control
        Public ReadOnly Property Nodes As TreeNodeCollection
        Private _selected As TreeNode
        ''' <summary>False between StopRedraw and ResumeRedraw.</summary>
        Public ReadOnly Property Redraw As Boolean = True
        ''' <summary>The node whose text the user is editing (BeginEdit).</summary>
        Public ReadOnly Property EditingNode As TreeNode

        Public Sub New()
            Nodes = New TreeNodeCollection(Me, Nothing)
        End Sub

        ''' <summary>The selected node; selecting another raises AfterSelect.</summary>
        Public Property SelectedNode As TreeNode
            Get
                Return _selected
            End Get
            Set(ByVal value As TreeNode)
                If value Is _selected Then Exit Property
                _selected = value
                Raise("AfterSelect", value)
            End Set
        End Property

        ''' <summary>Every node, each before its children.</summary>
        Public ReadOnly Property AllNodes As List(Of TreeNode)
            Get
                Return Nodes.SelectMany(Function(n) {n}.Concat(n.AllNodes)).ToList()
            End Get
        End Property

        Public Sub ExpandAll()
            For Each n As TreeNode In AllNodes
                n.Expand()
            Next
        End Sub

        Public Sub StopRedraw()
            _Redraw = False
        End Sub

        Public Sub ResumeRedraw()
            _Redraw = True
        End Sub

        Public Sub BeginEdit()
            _EditingNode = SelectedNode
        End Sub

        ''' <summary>Builds the tree from a table (or its name): one level a column of "col1|col2|...", a node a
        ''' distinct value under its parent (Name and Text the value, DataRow its first row); a null value ends the path.</summary>
        Public Sub BuildTree(ByVal table As Object, ByVal columns As String, Optional ByVal filter As String = "", Optional ByVal sort As String = "")
            Dim cols() As String = columns.Split("|"c)
            Build(If(TypeOf table Is String, DataTables(CStr(table)), CType(table, DataTable)), filter, sort, Function(r) cols.Select(Function(c) CStr(r(c) & "")).TakeWhile(Function(v) v > "").ToArray())
        End Sub

        ''' <summary>Builds the tree from a column of paths: a node a part of the path (Name and Text the part).</summary>
        Public Sub CreateTree(ByVal table As DataTable, ByVal pathCol As String, ByVal separator As String, Optional ByVal filter As String = "", Optional ByVal sort As String = "")
            Build(table, filter, sort, Function(r) PathOf(r, pathCol, separator))
        End Sub

        ''' <summary>Builds the tree from a column of paths; the row whose path ends at a node gives its Text
        ''' (textCol) and its DataRow.</summary>
        Public Sub GenerateTree(ByVal table As DataTable, ByVal pathCol As String, ByVal textCol As String, ByVal separator As String, Optional ByVal filter As String = "", Optional ByVal sort As String = "")
            Build(table, filter, sort, Function(r) PathOf(r, pathCol, separator))
            For Each r As System.Data.DataRow In table.BaseTable.Select(filter, sort)
                Dim path() As String = PathOf(r, pathCol, separator)
                If path.Length = 0 Then Continue For
                Dim node As TreeNode = Nodes.Find(path)
                node.Text = CStr(r(textCol) & "")
                node.DataRow = New DataRow(r)
            Next
        End Sub

        Private Shared Function PathOf(ByVal r As System.Data.DataRow, ByVal pathCol As String, ByVal separator As String) As String()
            Return CStr(r(pathCol) & "").Split({separator}, StringSplitOptions.RemoveEmptyEntries)
        End Function

        Private Sub Build(ByVal table As DataTable, ByVal filter As String, ByVal sort As String, ByVal pathOf As Func(Of System.Data.DataRow, String()))
            Nodes.Clear()
            _selected = Nothing
            For Each r As System.Data.DataRow In table.BaseTable.Select(filter, sort)
                Dim level As TreeNodeCollection = Nodes
                For Each part As String In pathOf(r)
                    Dim node As TreeNode = level.Find(Function(n) n.Name = part)
                    If node Is Nothing Then node = level.Add(part, part)
                    If node.DataRow Is Nothing Then node.DataRow = New DataRow(r)
                    level = node.Nodes
                Next
            Next
        End Sub
    End Class

    ''' <summary>The children of a tree view or of a node.</summary>
    Public Class TreeNodeCollection
        Inherits List(Of TreeNode)
        Private ReadOnly tree As TreeView
        Private ReadOnly parent As TreeNode

        Friend Sub New(ByVal tree As TreeView, ByVal parent As TreeNode)
            Me.tree = tree
            Me.parent = parent
        End Sub

        Public Overloads Function Add(ByVal name As String, Optional ByVal text As String = Nothing) As TreeNode
            Dim node As New TreeNode(tree, parent) With {.Name = name, .Text = If(text, name)}
            Add(node)
            Return node
        End Function

        ''' <summary>The node at the end of a path of names.</summary>
        Friend Overloads Function Find(ByVal path() As String) As TreeNode
            Dim node As TreeNode = Find(Function(n) n.Name = path(0))
            Return If(path.Length = 1 OrElse node Is Nothing, node, node.Nodes.Find(path.Skip(1).ToArray()))
        End Function
    End Class

    Public Class TreeNode
        Inherits CustomTreeNodeProperty
        Private ReadOnly tree As TreeView
        Public ReadOnly Property ParentNode As TreeNode
        Public ReadOnly Property Nodes As TreeNodeCollection
        Public Property DataRow As DataRow
        Public Property Checked As Boolean
        Public Property BackColor As Color
        Public Property IconFile As String
        Public ReadOnly Property Expanded As Boolean

        Friend Sub New(ByVal tree As TreeView, ByVal parent As TreeNode)
            Me.tree = tree
            ParentNode = parent
            Nodes = New TreeNodeCollection(tree, Me)
        End Sub

        Private ReadOnly Property Siblings As TreeNodeCollection
            Get
                Return If(ParentNode Is Nothing, tree.Nodes, ParentNode.Nodes)
            End Get
        End Property

        Public ReadOnly Property Level As Integer
            Get
                Return If(ParentNode Is Nothing, 0, ParentNode.Level + 1)
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return Siblings.IndexOf(Me)
            End Get
        End Property

        ''' <summary>The texts from the root to this node, joined by "\".</summary>
        Public ReadOnly Property FullPath As String
            Get
                Return If(ParentNode Is Nothing, Text, ParentNode.FullPath & "\" & Text)
            End Get
        End Property

        ''' <summary>The names from the root to this node, joined by "\".</summary>
        Public ReadOnly Property FullName As String
            Get
                Return If(ParentNode Is Nothing, Name, ParentNode.FullName & "\" & Name)
            End Get
        End Property

        ''' <summary>Every node under this one, each before its children.</summary>
        Public ReadOnly Property AllNodes As List(Of TreeNode)
            Get
                Return Nodes.SelectMany(Function(n) {n}.Concat(n.AllNodes)).ToList()
            End Get
        End Property

        Public Sub Expand()
            _Expanded = True
        End Sub

        ''' <summary>Expands the nodes above this one so that it shows.</summary>
        Public Sub EnsureVisible()
            If ParentNode Is Nothing Then Exit Sub
            ParentNode.Expand()
            ParentNode.EnsureVisible()
        End Sub

        Public Sub MoveUp()
            MoveTo(Index - 1)
        End Sub

        Public Sub MoveDown()
            MoveTo(Index + 1)
        End Sub

        Private Sub MoveTo(ByVal i As Integer)
            If i < 0 OrElse i >= Siblings.Count Then Exit Sub
            Dim list As TreeNodeCollection = Siblings
            list.Remove(Me)
            list.Insert(i, Me)
        End Sub

        ''' <summary>Makes the node the last child of the sibling above it.</summary>
        Public Sub MoveRight()
            If Index < 1 Then Exit Sub
            Dim above As TreeNode = Siblings(Index - 1)
            Siblings.Remove(Me)
            _ParentNode = above
            above.Nodes.Add(Me)
        End Sub
    End Class

    Public Class ProgressBar
        Inherits Control
        Public Property Minimum As Integer
        Public Property Maximum As Integer = 100
    End Class

    Public Class NumericComboBox
        Inherits Control

        Protected Overrides Function ValueOf(ByVal value As Object) As Object
            Return Read(value, Function(t) CDbl(t))
        End Function
    End Class

    Public Class WebBrowser
        Inherits Control
        Public Property Address As String
        Public Property OfficeToolBar As Boolean

        Protected Overrides Function CreateBaseControl() As System.Windows.Forms.Control
            Return New BrowserPage(Me)
        End Function
    End Class

    ''' <summary>A box whose drop-down is a form of the application (DropForm, set by the designer).</summary>
    Public Class DropDownBox
        Inherits Control
        Public Property DropForm As String
        Public ReadOnly Property DroppedDown As Boolean

        ''' <summary>Drops the form down: it shows, and its DropDownBox is this box.</summary>
        Public Sub OpenDropDown()
            _DroppedDown = True
            If DropForm > "" Then
                Forms(DropForm).DropDownBox = Me
                Forms(DropForm).Show()
            End If
        End Sub

        Public Sub CloseDropdown(Optional ByVal flag As Boolean = True)
            _DroppedDown = False
            If DropForm > "" Then Forms(DropForm).Close()
        End Sub
    End Class

    ''' <summary>A list of items (its Items, else its ComboList's entries); the selected one is SelectedIndex (-1 for none).</summary>
    Public Class ListBox
        Inherits Control
        Public ReadOnly Property Items As New List(Of Object)
        Public Property SelectedIndex As Integer = -1

        Public ReadOnly Property SelectedItem As Object
            Get
                Dim choices As List(Of Object) = ChoicesOf(Items)
                Return If(SelectedIndex >= 0 AndAlso SelectedIndex < choices.Count, choices(SelectedIndex), Nothing)
            End Get
        End Property

        Public ReadOnly Property SelectedValue As Object
            Get
                Return SelectedItem
            End Get
        End Property
    End Class

    ''' <summary>The selected choice is the one the value shows: among Items, else among the ComboList choices.</summary>
    Partial Public Class ComboBox
        ''' <summary>Whether the user may type a value that is not a choice.</summary>
        Public Property AllowEditValue As Boolean = True

        Private ReadOnly Property Choices As List(Of Object)
            Get
                Return ChoicesOf(Items)
            End Get
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return Choices.FindIndex(Function(c) CStr(c & "") = CStr(Value & ""))
            End Get
            Set(ByVal value As Integer)
                Me.Value = If(value >= 0, Choices(value), Nothing)
            End Set
        End Property

        Public ReadOnly Property SelectedItem As Object
            Get
                Dim i As Integer = SelectedIndex
                Return If(i >= 0, Choices(i), Nothing)
            End Get
        End Property

        Public ReadOnly Property SelectedValue As Object
            Get
                Return SelectedItem
            End Get
        End Property
    End Class

    Public Class ListView
        Inherits Control
        Public ReadOnly Property Rows As New NamedItems(Of ListViewRow)
        ''' <summary>The selected row (the host's part selects it as the user does).</summary>
        Public Property Current As ListViewRow

        ''' <summary>The user drops row oldIndex of a list view (this one or another) at newIndex (the end: -1) of this one: DropListViewRow's
        ''' handler may cancel it or leave out adding it here (e.Add) or deleting it there (e.Delete).</summary>
        Public Sub DropRow(ByVal source As ListView, ByVal oldIndex As Integer, Optional ByVal newIndex As Integer = -1)
            Dim e As DropListViewRowEventArgs = TryCast(Raise("DropListViewRow", source, oldIndex), DropListViewRowEventArgs)
            If e Is Nothing Then e = New DropListViewRowEventArgs(Me, source, oldIndex)
            If e.Cancel Then Exit Sub
            Dim row As ListViewRow = source.Rows(oldIndex)
            If e.Delete Then source.Rows.RemoveAt(oldIndex)
            If Not e.Add Then Exit Sub
            If Not e.Delete Then row = New ListViewRow With {.Name = row.Name, .Text = row.Text, .Tag = row.Tag}
            Rows.Insert(If(newIndex >= 0 AndAlso newIndex <= Rows.Count, newIndex, Rows.Count), row)
            row.Owner = Rows
        End Sub
    End Class

    ''' <summary>An item of a control kept by name: a list-view row, a strip item, a page or a link.</summary>
    Public Class NamedItem
        Public Property Name As String
        Public Property Text As String
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property Tag As Object
        Friend Property Owner As IList
    End Class

    Public Class NamedItems(Of T As {NamedItem, New})
        Inherits List(Of T)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As T
            Get
                Dim found As T = Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                If found Is Nothing Then Throw New ArgumentException("项目不存在: " & name)
                Return found
            End Get
        End Property

        Public Overloads Function Contains(ByVal name As String) As Boolean
            Return Exists(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Adds an item as the designer or the host's part does.</summary>
        Public Overloads Function Add(ByVal name As String, Optional ByVal text As String = Nothing) As T
            Dim x As New T With {.Name = name, .Text = If(text, name)}
            Add(x)
            Return x
        End Function

        Public Overloads Sub Add(ByVal item As T)
            item.Owner = Me
            MyBase.Add(item)
        End Sub
    End Class

    Public Class ListViewRow
        Inherits NamedItem

        Public ReadOnly Property Index As Integer
            Get
                Return Owner.IndexOf(Me)
            End Get
        End Property

        Public Sub Delete()
            Owner.Remove(Me)
        End Sub
    End Class

    Public Class CheckBox
        Inherits Control
    End Class

    Public Class DateTimePicker
        Inherits Control

        Protected Overrides Function ValueOf(ByVal value As Object) As Object
            Return Read(value, Function(t) CDate(t))
        End Function
    End Class

    Public Class CheckedComboBox
        Inherits Control

        ''' <summary>The ticked items' text, comma-separated ("A,C").</summary>
        Public Shadows Property Value As String
            Get
                Return CStr(MyBase.Value)
            End Get
            Set(ByVal value As String)
                MyBase.Value = value
            End Set
        End Property
    End Class

    ''' <summary>A chart on a form: it keeps its type, axes and series (it is not drawn here).</summary>
    Public Class Chart
        Inherits Control
        Public Property ChartType As ChartTypeEnum
        Public Property InVerted As Boolean
        Public ReadOnly Property AxisX As New ChartAxis
        Public ReadOnly Property AxisY As New ChartAxis
        Public ReadOnly Property SeriesList As New ChartSeriesCollection
    End Class

    Public Class ChartAxis
        Public Property AnnoWithLabels As Boolean
        Public Property GridMajorVisible As Boolean = True
        Public Property DateType As Boolean
        Public Property MinDate As Date
        Public Property MaxDate As Date
        Public Property AnnoFormatString As String
        ''' <summary>The labels shown at values of the axis.</summary>
        Public ReadOnly Property ValueLabels As New SortedDictionary(Of Double, String)

        Public Sub SetValueLabel(ByVal value As Double, ByVal text As String)
            ValueLabels(value) = text
        End Sub

        Public Sub ClearValueLabel()
            ValueLabels.Clear()
        End Sub
    End Class

    Public Class ChartSeriesCollection
        Inherits List(Of ChartSeries)

        Public Overloads Function Add() As ChartSeries
            Dim s As New ChartSeries
            Add(s)
            Return s
        End Function

        ''' <summary>A Gantt bar from one date to another: Y(0) and Y(1) hold the two dates.</summary>
        Public Function AddGanttSeries(ByVal text As String, ByVal start As Date, ByVal finish As Date) As ChartSeries
            Dim s As ChartSeries = Add()
            s.Text = text
            s.Length = 2
            s.Y(0) = start.ToOADate()
            s.Y(1) = finish.ToOADate()
            Return s
        End Function

        ''' <summary>A Gantt task of several bars: Y(2i) and Y(2i+1) hold the i-th bar's dates.</summary>
        Public Function AddGanttSeries(ByVal text As String, ByVal starts() As Date, ByVal finishes() As Date) As ChartSeries
            Dim s As ChartSeries = Add()
            s.Text = text
            s.Length = starts.Length * 2
            For i As Integer = 0 To starts.Length - 1
                s.Y(2 * i) = starts(i).ToOADate()
                s.Y(2 * i + 1) = finishes(i).ToOADate()
            Next
            Return s
        End Function

        ''' <summary>The date format of the Gantt chart's time labels.</summary>
        Public Property GanttLabels As String

        Public Sub AddGanttLabels(ByVal format As String)
            GanttLabels = format
        End Sub
    End Class

    ''' <summary>A series of points: Length sets how many, X(i) and Y(i) their values.</summary>
    Public Class ChartSeries
        Private xs(-1) As Double, ys(-1) As Double
        Public Property Text As String
        Public Property DataLabelText As String
        Public Property DataLabelCompass As LabelCompassEnum

        Public Property Length As Integer
            Get
                Return ys.Length
            End Get
            Set(ByVal value As Integer)
                ReDim Preserve xs(value - 1)
                ReDim Preserve ys(value - 1)
            End Set
        End Property

        Public Property X(ByVal i As Integer) As Double
            Get
                Return xs(i)
            End Get
            Set(ByVal value As Double)
                xs(i) = value
            End Set
        End Property

        Public Property Y(ByVal i As Integer) As Double
            Get
                Return ys(i)
            End Get
            Set(ByVal value As Double)
                ys(i) = value
            End Set
        End Property
    End Class

    ''' <summary>A page of a tab control; the page the host hands out is its docking-tab page (BaseControl).</summary>
    Public Class TabPage
        Inherits Control

        Protected Overrides Function CreateBaseControl() As System.Windows.Forms.Control
            Return New C1.Win.C1Command.C1DockingTabPage With {.Name = Name}
        End Function

        Public Overrides Property Text As String
            Get
                Return BaseControl.Text
            End Get
            Set(ByVal value As String)
                BaseControl.Text = value
            End Set
        End Property
    End Class

    Partial Public Class TabControl
        Public ReadOnly Property TabPages As New List(Of TabPage)

        ''' <summary>The selected page, as the docking-tab page the host shows.</summary>
        Public ReadOnly Property SelectedPage As System.Windows.Forms.TabPage
            Get
                Return If(SelectedIndex >= 0 AndAlso SelectedIndex < TabPages.Count, CType(TabPages(SelectedIndex).BaseControl, System.Windows.Forms.TabPage), Nothing)
            End Get
        End Property
    End Class

    Public Class NavBar
        Inherits Control
        Public ReadOnly Property NavPages As New NamedItems(Of NavPage)
        Public Property SelectedPage As NavPage
    End Class

    Public Class NavPage
        Inherits NamedItem
        Public Property ButtonText As String
    End Class

    Public Class TopicBar
        Inherits Control
        Public ReadOnly Property Pages As New NamedItems(Of TopicPage)
    End Class

    Public Class TopicPage
        Inherits NamedItem
        Public ReadOnly Property Links As New NamedItems(Of TopicLink)
    End Class

    Public Class TopicLink
        Inherits NamedItem
    End Class

    Public Class SplitContainer
        Inherits Control
        Public ReadOnly Property Panel1 As New SplitPanel
        Public ReadOnly Property Panel2 As New SplitPanel
    End Class

    Public Class SplitPanel
        Public Property Collapsed As Boolean
    End Class

    ''' <summary>A tool bar or menu of the form; its item events come with the item (StripItemEventArgs).</summary>
    Public Class Strip
        Inherits Control
        Public ReadOnly Property Items As New NamedItems(Of StripItem)
    End Class

    Public Class StripItem
        Inherits NamedItem
    End Class

End Namespace
