' Stand-in for the host program's print document: its body holds the C1.C1Preview objects the code
' adds (stubs/C1/C1Preview.vb); the renderer and the printer are not here, so Preview and Print
' only record that they ran on the document.
Imports C1.C1Preview

Namespace Foxtable

    Public Class PrintDoc
        ''' <summary>Each preview or print that ran: "Preview" or "Print" and the document.</summary>
        Public Shared ReadOnly Property Output As New List(Of KeyValuePair(Of String, PrintDoc))

        Public ReadOnly Property Body As New RenderArea

        Public Sub Preview()
            Output.Add(New KeyValuePair(Of String, PrintDoc)("Preview", Me))
        End Sub

        Public Sub Print()
            Output.Add(New KeyValuePair(Of String, PrintDoc)("Print", Me))
        End Sub
    End Class

End Namespace
