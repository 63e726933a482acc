' Stand-in for the host program's members that parts 041-070 call: grid styles, list mode, tooltips,
' row sizing and merging, checked rows, tables loaded on demand, control states.
Imports System.Drawing

Namespace Foxtable

    Partial Public Class DataTableCollection
        ''' <summary>Opens a table of the application's data source that is not loaded yet.</summary>
        Public Sub Load(ByVal name As String)
            Host.AddTable(name, "", "Select * From [" & name & "]").DataTable.Load()
        End Sub
    End Class

    Partial Public Class DataTable
        Public ReadOnly Property SysStyles As New SysStyleCollection
    End Class

    ''' <summary>The look of a part of the grid (the current row ...).</summary>
    Partial Public Class Style
        Public Property BackColor As Color
    End Class

    Public Class SysStyleCollection
        Private ReadOnly items As New Dictionary(Of String, Style)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal name As String) As Style
            Get
                If Not items.ContainsKey(name) Then items(name) = New Style
                Return items(name)
            End Get
        End Property
    End Class

    Public Enum MergeModeEnum
        [None]
        Cols
        All
        Always
        Auto
        Compact
        CrossTable
        Free
        MergeRow
        Overlap
        Table
        Columns = Cols
        MergeByCols = Cols
        MergeCol = Cols
        MergeOnCols = Cols
        Normal = [None]
        byColumn = Cols
    End Enum

    Partial Public Class Table
        Public Property MergeMode As MergeModeEnum
        Public ReadOnly Property MergeCols As New List(Of String)
        Public Property MergeSort As String = ""
        Public Property AllowMerge As Boolean
        ''' <summary>The tooltip the grid shows; Nothing when none.</summary>
        Public ReadOnly Property ToolTip As String
        ''' <summary>How many milliseconds the tooltip stays.</summary>
        Public ReadOnly Property ToolTipDuration As Integer
        ''' <summary>The row-sizing commands the grid ran (it is not drawn here).</summary>
        Public ReadOnly Property Layout As New List(Of String)

        Public Sub ShowToolTip(ByVal text As String, ByVal row As Row, ByVal col As Col, ByVal duration As Integer)
            _ToolTip = text
            _ToolTipDuration = duration
        End Sub

        Public Sub HideToolTip()
            _ToolTip = Nothing
        End Sub

        Public Sub AutoSizeRows(Optional ByVal mode As Integer = 0)
            Layout.Add("AutoSizeRows(" & mode & ")")
        End Sub

        Public Sub AutoSizeRow(ByVal index As Integer)
            Layout.Add("AutoSizeRow(" & index & ")")
        End Sub

        ''' <summary>The user ticks or clears a row's check box; the host then raises AfterCheckRow.</summary>
        Public Sub CheckRow(ByVal index As Integer, ByVal checked As Boolean)
            Rows(index).Checked = checked
            Host.Raise(Me, "AfterCheckRow", New RowColEventArgs(Me, index, DataTable.BaseTable.Columns(0).ColumnName))
        End Sub

        Public Function GetCheckedRows() As List(Of Row)
            Return Rows.Where(Function(r) r.Checked).ToList()
        End Function
    End Class

    Partial Public Class Row
        ''' <summary>The row's index in the grid that shows its table.</summary>
        Public ReadOnly Property Index As Integer
            Get
                For Each t As Table In Tables
                    If t.DataTable.BaseTable Is BaseRow.Table Then Return t.FindRow(Me)
                Next
                Return -1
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
        ''' <summary>The text of the value being entered.</summary>
        Public ReadOnly Property Text As String
            Get
                Return CStr(NewValue & "")
            End Get
        End Property
    End Class

End Namespace

Namespace Foxtable.WinForm

    Partial Public Class Control
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        ''' <summary>The choices of a drop-down, "|"-separated.</summary>
        Public Property ComboList As String = ""
    End Class

End Namespace
