' Part of the host stand-in: the browser under the host's WebBrowser control that 023's forms use. The
' browser itself is a plain stand-in, it fetches and draws nothing: it holds the rich-text editor page the forms
' load, whose one frame, there once an address is set, keeps the body HTML the code writes and reads.
Namespace Foxtable.WinForm

    Public Class BrowserPage
        Inherits System.Windows.Forms.Control
        Private ReadOnly owner As WebBrowser
        Private ReadOnly page As New BrowserWindow
        Private ReadOnly editor As New BrowserWindow

        Friend Sub New(ByVal owner As WebBrowser)
            Me.owner = owner
        End Sub

        ''' <summary>The loaded page: its window's frames hold the editor frame while an address is set.</summary>
        Public ReadOnly Property Document As BrowserDocument
            Get
                page.Frames.Clear()
                If owner.Address > "" Then page.Frames.Add(editor)
                Return page.Document
            End Get
        End Property
    End Class

    Public Class BrowserWindow
        Public ReadOnly Property Frames As New List(Of BrowserWindow)
        Public ReadOnly Property Document As BrowserDocument

        Public Sub New()
            Document = New BrowserDocument(Me)
        End Sub
    End Class

    Public Class BrowserDocument
        Public ReadOnly Property Window As BrowserWindow
        Public ReadOnly Property Body As New BrowserElement

        Friend Sub New(ByVal window As BrowserWindow)
            Me.Window = window
        End Sub
    End Class

    Public Class BrowserElement
        Public Property InnerHtml As String = ""
    End Class

End Namespace
