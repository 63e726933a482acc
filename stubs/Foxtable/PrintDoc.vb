' Stand-in for the host program's print document: its body holds the C1.C1Preview objects the code
' adds (stubs/C1/C1Preview.vb); the renderer and the printer are not here, so Preview and Print
' only record that they ran on the document.
Imports C1.C1Preview

Namespace Foxtable

    Public Class PrintDoc
        ''' <summary>Each preview or print that ran: "Preview" or "Print" and the document.</summary>
        Public Shared ReadOnly Property Output As New List(Of KeyValuePair(Of String, PrintDoc))

        Public ReadOnly Property Body As New RenderArea
        ''' <summary>What every page shows at its top.</summary>
        Public Property PageHeader As RenderObject
        Public ReadOnly Property PageSetting As New PageSettings
        Public ReadOnly Property DataSchema As New DataBinding.DataSchema

        Public Sub Preview()
            Output.Add(New KeyValuePair(Of String, PrintDoc)("Preview", Me))
        End Sub

        Public Sub Print()
            Output.Add(New KeyValuePair(Of String, PrintDoc)("Print", Me))
        End Sub
    End Class

    ''' <summary>The page: paper size and margins (millimetres).</summary>
    Public Class PageSettings
        Public Property PaperKind As System.Drawing.Printing.PaperKind = System.Drawing.Printing.PaperKind.A4
        Public Property TopMargin As Double = 20
        Public Property BottomMargin As Double = 20
        Public Property LeftMargin As Double = 20
        Public Property RightMargin As Double = 20
    End Class

End Namespace
