' Replacement of the ComponentOne print-document members the parts call (ComponentOne is not served):
' a document model that holds render tables, cells, spans, styles and texts as the code sets them.
' Rendering them is the host's PrintDoc (stubs/Foxtable/PrintDoc.vb).
Imports System.Globalization

Namespace C1.C1Preview

    Public Enum AlignHorzEnum
        Left
        Center
        Right
    End Enum

    Public Enum AlignVertEnum
        Center
    End Enum

    ''' <summary>A line (border or grid line) with the default look.</summary>
    Public Class LineDef
    End Class

    ''' <summary>A length: a number in the document's unit, or a word such as "Auto".</summary>
    Public Class Unit
        Private ReadOnly text As String

        Private Sub New(ByVal text As String)
            Me.text = text
        End Sub

        Public Shared Widening Operator CType(ByVal value As Double) As Unit
            Return New Unit(value.ToString(CultureInfo.InvariantCulture))
        End Operator

        Public Shared Widening Operator CType(ByVal value As String) As Unit
            Return New Unit(value)
        End Operator

        Public Overrides Function ToString() As String
            Return text
        End Function
    End Class

    ''' <summary>The four sides of a box (borders, grid lines, padding, spacing); All sets each of them.</summary>
    Public Class Sides(Of T)
        Public Property Left As T
        Public Property Top As T
        Public Property Right As T
        Public Property Bottom As T

        Public WriteOnly Property All As T
            Set(ByVal value As T)
                Left = value
                Top = value
                Right = value
                Bottom = value
            End Set
        End Property
    End Class

    ''' <summary>The style an object, row, column or cell has of its own; an alignment not set is Nothing.</summary>
    Public Class Style
        Public Property Font As System.Drawing.Font
        Public Property TextAlignHorz As AlignHorzEnum?
        Public Property TextAlignVert As AlignVertEnum?
        Public ReadOnly Property Borders As New Sides(Of LineDef)
        Public ReadOnly Property GridLines As New Sides(Of LineDef)
        Public ReadOnly Property Padding As New Sides(Of Unit)
        Public ReadOnly Property Spacing As New Sides(Of Unit)
    End Class

    Public Class RenderObject
        Public ReadOnly Property Style As New Style
        Public Property Width As Unit
    End Class

    Public Class RenderText
        Inherits RenderObject
        Public Property Text As String = ""
    End Class

    Public Class RenderArea
        Inherits RenderObject
        Public ReadOnly Property Children As New List(Of RenderObject)
    End Class

    Public Class TableRow
        Public Property Height As Unit
        Public ReadOnly Property Style As New Style
    End Class

    Public Class TableCol
        Public Property Width As Unit
        Public ReadOnly Property Style As New Style
    End Class

    Public Class TableCell
        Public Property Text As String = ""
        Public Property SpanRows As Integer = 1
        Public Property SpanCols As Integer = 1
        Public ReadOnly Property Style As New Style
        Public ReadOnly Property Area As New RenderArea
    End Class

    ''' <summary>A table's rows or columns: Count may be set, and an item past it makes the table grow.</summary>
    Public Class TableVectors(Of T As New)
        Private ReadOnly items As New Dictionary(Of Integer, T)
        Public Property Count As Integer

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                If index >= Count Then Count = index + 1
                If Not items.ContainsKey(index) Then items(index) = New T
                Return items(index)
            End Get
        End Property
    End Class

    Public Class TableCells
        Private ReadOnly owner As RenderTable
        Private ReadOnly items As New Dictionary(Of Tuple(Of Integer, Integer), TableCell)

        Friend Sub New(ByVal owner As RenderTable)
            Me.owner = owner
        End Sub

        ''' <summary>The cell at a row and a column; one past the table's size makes the table grow.</summary>
        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As TableCell
            Get
                If row >= owner.Rows.Count Then owner.Rows.Count = row + 1
                If col >= owner.Cols.Count Then owner.Cols.Count = col + 1
                Dim key As Tuple(Of Integer, Integer) = Tuple.Create(row, col)
                If Not items.ContainsKey(key) Then items(key) = New TableCell
                Return items(key)
            End Get
        End Property
    End Class

    Public Class RenderTable
        Inherits RenderObject
        Public ReadOnly Property Rows As New TableVectors(Of TableRow)
        Public ReadOnly Property Cols As New TableVectors(Of TableCol)
        Public ReadOnly Property Cells As TableCells

        Public Sub New()
            Cells = New TableCells(Me)
        End Sub
    End Class

End Namespace
