' Stand-in for the host program's event arguments, built as the host builds them.
Namespace Foxtable

    Public Class TableEventArgs
        Public ReadOnly Property Table As Table
        Public Property Cancel As Boolean

        Public Sub New(ByVal table As Table)
            Me.Table = table
        End Sub

        Public ReadOnly Property Form As WinForm.Form
            Get
                Return Table.Form
            End Get
        End Property
    End Class

    Public Class RowColEventArgs
        Inherits TableEventArgs
        Public ReadOnly Property Row As Row
        Public ReadOnly Property Col As Col

        ''' <summary>The event on the cell at a row of the grid's view and a column.</summary>
        Public Sub New(ByVal table As Table, ByVal rowIndex As Integer, ByVal colName As String)
            MyBase.New(table)
            Row = table.Rows(rowIndex)
            Col = table.Cols(colName)
        End Sub
    End Class

    Public Class DrawCellEventArgs
        Inherits RowColEventArgs
        ''' <summary>The name of the user style the cell is drawn with; Nothing for the default.</summary>
        Public Property Style As String
        Public Property Text As String
        Public Property Graphics As Drawing.Graphics
        Public Property X As Integer
        Public Property Y As Integer
        Public Property Width As Integer
        Public Property Height As Integer

        Public Sub New(ByVal table As Table, ByVal rowIndex As Integer, ByVal colName As String)
            MyBase.New(table, rowIndex, colName)
            Text = CStr(Row(colName) & "")
        End Sub
    End Class

    Public Class BeforeShowContextMenuEventArgs
        Inherits TableEventArgs

        Public Sub New(ByVal table As Table)
            MyBase.New(table)
        End Sub
    End Class

    Public Class ValidateEditEventArgs
        Inherits RowColEventArgs
        Public Property NewValue As Object

        Public Sub New(ByVal table As Table, ByVal rowIndex As Integer, ByVal colName As String, ByVal newValue As Object)
            MyBase.New(table, rowIndex, colName)
            Me.NewValue = newValue
        End Sub
    End Class

    Public Class LoadEventArgs
        Public ReadOnly Property DataTable As DataTable

        Public Sub New(ByVal dataTable As DataTable)
            Me.DataTable = dataTable
        End Sub

        Public ReadOnly Property Form As WinForm.Form
            Get
                Return Tables(DataTable.Name).Form
            End Get
        End Property
    End Class

    Public Class DataRowEventArgs
        Inherits LoadEventArgs
        Public ReadOnly Property DataRow As DataRow

        Public Sub New(ByVal dataTable As DataTable, ByVal row As DataRow)
            MyBase.New(dataTable)
            DataRow = row
        End Sub
    End Class

End Namespace
