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

    Public Enum ImageAlignHorzEnum
        Center
    End Enum

    ''' <summary>Which pages repeat a row group: All, every page.</summary>
    Public Enum TableHeaderEnum
        All = 3
    End Enum

    Public Enum SplitBehaviorEnum
        Always
        SplitIfNeeded
    End Enum

    Public Enum BreakEnum
        Page
    End Enum

    ''' <summary>A line (border or grid line): its width (points) and colour; without them, the default look.</summary>
    Public Class LineDef
        Public ReadOnly Property Width As Double = 1
        Public ReadOnly Property Color As System.Drawing.Color = System.Drawing.Color.Black

        Public Sub New()
        End Sub

        Public Sub New(ByVal color As System.Drawing.Color)
            Me.Color = color
        End Sub

        Public Sub New(ByVal width As Double, ByVal color As System.Drawing.Color)
            Me.Width = width
            Me.Color = color
        End Sub
    End Class

    Public Class ImageAlign
        Public Property AlignHorz As ImageAlignHorzEnum?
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
        Private Shared ReadOnly DefaultFont As New System.Drawing.Font("Arial", 10)
        Public Property Font As System.Drawing.Font = DefaultFont
        Public Property BackColor As System.Drawing.Color = System.Drawing.Color.Empty
        Public ReadOnly Property ImageAlign As New ImageAlign

        ''' <summary>The font's size in points: setting it keeps the font's family and style.</summary>
        Public Property FontSize As Single
            Get
                Return Font.SizeInPoints
            End Get
            Set(ByVal value As Single)
                Font = New System.Drawing.Font(Font.FontFamily, value, Font.Style)
            End Set
        End Property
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
        Public Property Height As Unit
        ''' <summary>A page break after the object, or Nothing.</summary>
        Public Property BreakAfter As BreakEnum?
    End Class

    Public Class RenderImage
        Inherits RenderObject
        Public Property Image As System.Drawing.Image
    End Class

    ''' <summary>A paragraph: texts that follow one another (Content.AddText).</summary>
    Public Class RenderParagraph
        Inherits RenderObject
        Public ReadOnly Property Content As New ParagraphContent

        Public Class ParagraphContent
            Inherits List(Of String)

            Public Sub AddText(ByVal text As String)
                Add(text)
            End Sub
        End Class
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
        ''' <summary>An object the cell shows in place of its text.</summary>
        Public Property RenderObject As RenderObject
    End Class

    ''' <summary>Rows of a table taken as one: a header repeated on pages, a style, and rows bound to data.</summary>
    Public Class TableVectorGroup
        Public Property Header As TableHeaderEnum?
        Public ReadOnly Property Style As New Style
        Public ReadOnly Property DataBinding As New DataBinding.DataBindingDef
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
        Private ReadOnly groups As New Dictionary(Of Tuple(Of Integer, Integer), TableVectorGroup)
        Public ReadOnly Property Rows As New TableVectors(Of TableRow)
        Public ReadOnly Property Cols As New TableVectors(Of TableCol)
        Public ReadOnly Property Cells As TableCells
        ''' <summary>The style every cell of the table starts from.</summary>
        Public ReadOnly Property CellStyle As New Style
        ''' <summary>How the table splits across pages when it is too wide; Nothing: as the renderer likes.</summary>
        Public Property SplitHorzBehavior As SplitBehaviorEnum?

        ''' <summary>The group of count rows from a row on: the same rows give the same group.</summary>
        Public ReadOnly Property RowGroups(ByVal first As Integer, ByVal count As Integer) As TableVectorGroup
            Get
                Dim key As Tuple(Of Integer, Integer) = Tuple.Create(first, count)
                If Not groups.ContainsKey(key) Then groups(key) = New TableVectorGroup
                Return groups(key)
            End Get
        End Property

        Public Sub New()
            Cells = New TableCells(Me)
        End Sub
    End Class

End Namespace

Namespace C1.C1Preview.DataBinding

    Public Enum RunningEnum
        None
        Group
    End Enum

    Public Enum AggregateFuncEnum
        Sum
    End Enum

    ''' <summary>Where a group of rows takes its data from (a table's rows), and the expressions it groups them by.</summary>
    Public Class DataBindingDef
        Public Property DataSource As Object
        Public ReadOnly Property Grouping As New GroupingDef
    End Class

    Public Class GroupingDef
        Public ReadOnly Property Expressions As New List(Of String)
    End Class

    ''' <summary>A named total over bound rows: the function of an expression, per group or over all.</summary>
    Public Class Aggregate
        Public ReadOnly Property Name As String
        Public ReadOnly Property Expression As String
        Public ReadOnly Property DataBinding As DataBindingDef
        Public ReadOnly Property Running As RunningEnum
        Public ReadOnly Property Func As AggregateFuncEnum

        Public Sub New(ByVal name As String, ByVal expression As String, ByVal dataBinding As DataBindingDef, ByVal running As RunningEnum, ByVal func As AggregateFuncEnum)
            Me.Name = name
            Me.Expression = expression
            Me.DataBinding = dataBinding
            Me.Running = running
            Me.Func = func
        End Sub
    End Class

    ''' <summary>A document's data: its aggregates.</summary>
    Public Class DataSchema
        Public ReadOnly Property Aggregates As New List(Of Aggregate)
    End Class

End Namespace
