' Stand-in for the host program's members that parts 011-040 call: grid layout (column widths,
' list mode, system styles, tooltips), checked rows, loading tables by name, filter and edit
' event args, and the check, radio and combo controls. The host itself is not here.
Namespace Foxtable

    Partial Public Class Host
        ''' <summary>Adds a grid over a table already there, as the designer binds a form's table to it.</summary>
        Public Shared Function AddTable(ByVal name As String, ByVal dataTable As DataTable, Optional ByVal part As String = Nothing) As Table
            Dim t As New Table(name, dataTable)
            Tables.Add(t)
            For Each f As WinForm.Form In Forms
                If name.StartsWith(f.Name & "_") Then t.Form = f
            Next
            If part IsNot Nothing Then t.Part = LoadPart(part)
            Return t
        End Function
    End Class

    Partial Public Module OO_00oOO
        ''' <summary>The shorthand for Vars(name): the same value under the same name.</summary>
        Public Property Var(ByVal name As String) As Object
            Get
                Return Vars(name)
            End Get
            Set(ByVal value As Object)
                Vars(name) = value
            End Set
        End Property
    End Module

    Partial Public Class DataTableCollection
        ''' <summary>Loads a table of the application's data source by its name, as the host opens a table not loaded yet.</summary>
        Public Sub Load(ByVal name As String)
            Dim dt As New DataTable(name, "", "Select * From [" & name & "]")
            Add(dt)
            dt.Load()
        End Sub
    End Class

    Partial Public Class DataTable
        Private ReadOnly _sysStyles As New StyleCollection

        ''' <summary>The grid's own styles (CurrentRow, ...), by name.</summary>
        Public ReadOnly Property SysStyles As StyleCollection
            Get
                Return _sysStyles
            End Get
        End Property
    End Class

    Partial Public Class DataColCollection
        ''' <summary>Adds a column of the given type to the loaded table (not to its data source).</summary>
        Public Sub Add(ByVal name As String, ByVal type As Type)
            owner.BaseTable.Columns.Add(name, type)
        End Sub
    End Class

    Partial Public Class Table
        ''' <summary>The columns the grid shows, in order, with their widths (SetColVisibleWidth).</summary>
        Public ReadOnly Property ColWidths As New Dictionary(Of String, Integer)
        Public Property ListMode As Boolean
        ''' <summary>The tooltip shown last: text and how many milliseconds it stays.</summary>
        Public Property ToolTip As KeyValuePair(Of String, Integer)

        ''' <summary>Shows just the columns named in "name|width|name|width...", in that order; a negative width hides one.</summary>
        Public Sub SetColVisibleWidth(ByVal list As String)
            Dim parts() As String = list.Split("|"c)
            ColWidths.Clear()
            For i As Integer = 0 To parts.Length - 2 Step 2
                If CInt(parts(i + 1)) >= 0 Then ColWidths(parts(i)) = CInt(parts(i + 1))
            Next
        End Sub

        ''' <summary>Selects a cell: its row becomes the current row.</summary>
        Public Sub [Select](ByVal row As Integer, ByVal col As Integer)
            Position = row
        End Sub

        Public Sub ShowToolTip(ByVal text As String, ByVal row As Row, ByVal col As Col, ByVal duration As Integer)
            ToolTip = New KeyValuePair(Of String, Integer)(text, duration)
        End Sub

        ''' <summary>Computes an aggregate over the rows the grid shows that the filter keeps.</summary>
        Public Function Compute(ByVal expression As String, Optional ByVal filter As String = "") As Object
            Dim shown As String = If(Me.Filter > "", "(" & Me.Filter & ")", "")
            If filter > "" Then shown &= If(shown > "", " And ", "") & "(" & filter & ")"
            Return DataTable.Compute(expression, shown)
        End Function
    End Class

    Partial Public Class Row
        Private Shared ReadOnly checks As New Runtime.CompilerServices.ConditionalWeakTable(Of System.Data.DataRow, Object)

        ''' <summary>Whether the row's check box in the grid is ticked.</summary>
        Public Property Checked As Boolean
            Get
                Dim v As Object = Nothing
                Return checks.TryGetValue(BaseRow, v)
            End Get
            Set(ByVal value As Boolean)
                checks.Remove(BaseRow)
                If value Then checks.Add(BaseRow, True)
            End Set
        End Property
    End Class

    Public Class Style
        Public Property BackColor As Drawing.Color
    End Class

    Public Class StyleCollection
        Private ReadOnly items As New Dictionary(Of String, Style)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal name As String) As Style
            Get
                If Not items.ContainsKey(name) Then items(name) = New Style
                Return items(name)
            End Get
        End Property
    End Class

    Public Class FilterEventArgs
        Inherits TableEventArgs

        Public Sub New(ByVal table As Table)
            MyBase.New(table)
        End Sub
    End Class

    Partial Public Class ValidateEditEventArgs
        ''' <summary>The text typed into the cell.</summary>
        Public ReadOnly Property Text As String
            Get
                Return CStr(NewValue & "")
            End Get
        End Property
    End Class

End Namespace

Namespace Foxtable.WinForm

    Partial Public Class Control
        Public Overridable Property Checked As Boolean
    End Class

    ''' <summary>Checking a radio button unchecks the other radio buttons of its form.</summary>
    Public Class RadioButton
        Inherits Control

        Public Overrides Property Checked As Boolean
            Get
                Return MyBase.Checked
            End Get
            Set(ByVal value As Boolean)
                MyBase.Checked = value
                If Not value Then Exit Property
                For Each c As RadioButton In Form.Controls.OfType(Of RadioButton)()
                    If c IsNot Me Then c.Checked = False
                Next
            End Set
        End Property
    End Class

    Partial Public Class ControlCollection
        Friend Function OfType(Of T)() As IEnumerable(Of T)
            Return items.OfType(Of T)()
        End Function
    End Class

    Public Class ComboBox
        Inherits Control
        Public ReadOnly Property Items As New List(Of Object)
    End Class

End Namespace
