' Stand-in for the host program's members that parts 011-040 call: grid layout (column widths,
' list mode, system styles, tooltips), checked rows, loading tables by name, filter and edit
' event args, and the check, radio and combo controls. The host itself is not here.
Namespace Foxtable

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

    Partial Public Class DataColCollection
        ''' <summary>Adds a column of the given type to the loaded table (not to its data source).</summary>
        Public Sub Add(ByVal name As String, ByVal type As Type)
            owner.BaseTable.Columns.Add(name, type)
        End Sub
    End Class

    Partial Public Class Table
        ''' <summary>The columns the grid shows, in order, with their widths (SetColVisibleWidth).</summary>
        Public ReadOnly Property ColWidths As New Dictionary(Of String, Integer)

        ''' <summary>Shows just the columns named in "name|width|name|width...", in that order, and hides the others;
        ''' a width of -1 is the column's default width.</summary>
        Public Sub SetColVisibleWidth(ByVal list As String)
            Dim parts() As String = list.Split("|"c)
            ColWidths.Clear()
            For i As Integer = 0 To parts.Length - 2 Step 2
                ColWidths(parts(i)) = CInt(parts(i + 1))
            Next
            For Each c As Col In Cols
                c.Visible = ColWidths.ContainsKey(c.Name)
            Next
        End Sub

        ''' <summary>Selects a cell: its row becomes the current row.</summary>
        Public Sub [Select](ByVal row As Integer, ByVal col As Integer)
            Position = row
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

End Namespace

Namespace Foxtable.WinForm

    Partial Public Class Control
        Public Overridable Property Checked As Boolean
    End Class

    ''' <summary>Checking a radio button unchecks the other radio buttons of its container: the group box that holds
    ''' it (GroupBox.Children), else the form.</summary>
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
                    If c IsNot Me AndAlso c.Container Is Container Then c.Checked = False
                Next
            End Set
        End Property

        Private ReadOnly Property Container As GroupBox
            Get
                Return Form.Controls.OfType(Of GroupBox)().FirstOrDefault(Function(g) g.Children.Contains(Me))
            End Get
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

        Protected Overrides Function ValueOf(ByVal value As Object) As Object
            Return TextOf(value)
        End Function
    End Class

End Namespace
