' Stand-in for the host program's members that the jobs of 023's files in shared/jobs/f023_q03 call and the
' other host files lack.
Namespace Foxtable

    Partial Public Class DataTable
        ''' <summary>Adds count new rows to the table's data and returns the last one.</summary>
        Public Function AddNew(ByVal count As Integer) As DataRow
            Dim r As DataRow = Nothing
            For i As Integer = 1 To count
                r = AddNew()
            Next
            Return r
        End Function
    End Class

End Namespace

Namespace Foxtable.WinForm

    ''' <summary>The window under a WebBrowser. There is no browser engine here: it is a plain stand-in of the loaded
    ''' page, the HTML editor, whose one frame has a body that keeps the HTML the code sets and reads.</summary>
    Public Class BrowserWindow
        Inherits System.Windows.Forms.Control
        Public ReadOnly Property Document As New BrowserDocument

        Public Sub New()
            Document.Window.Frames.Add(New BrowserDocument().Window)
        End Sub
    End Class

    Public Class BrowserDocument
        Public ReadOnly Property Body As New BrowserElement
        Public ReadOnly Property Window As BrowserFrame

        Public Sub New()
            Window = New BrowserFrame(Me)
        End Sub
    End Class

    Public Class BrowserFrame
        Public ReadOnly Property Document As BrowserDocument
        Public ReadOnly Property Frames As New List(Of BrowserFrame)

        Friend Sub New(ByVal document As BrowserDocument)
            Me.Document = document
        End Sub
    End Class

    Public Class BrowserElement
        Public Property InnerHtml As String = ""
    End Class

End Namespace
