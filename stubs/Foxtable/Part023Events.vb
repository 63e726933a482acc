' Stand-in for the host program's event arguments that 023's form and control handlers take, built as the host builds
' them: raising a bound event hands the handler args of the type its parameter asks for.
Imports System.Reflection

Namespace Foxtable

    ''' <summary>How a form was closed: by the application's code (None) or by the user.</summary>
    Public Enum CloseMode
        None = 0
        User = 1
    End Enum

    ''' <summary>How a form shown as a dialog was closed: by its save or its cancel command.</summary>
    Public Enum DialogCloseMode
        None = 0
        Save = 2
        Cancel = 3
    End Enum

    Public Class FormEventArgs
        Public ReadOnly Property Form As WinForm.Form
        Public Property Cancel As Boolean
        ''' <summary>How the form is being closed: a CloseMode or DialogCloseMode value.</summary>
        Public ReadOnly Property CloseMode As Integer

        Public Sub New(ByVal form As WinForm.Form, Optional ByVal closeMode As Integer = 0)
            Me.Form = form
            Me.CloseMode = closeMode
        End Sub
    End Class

    Partial Public NotInheritable Class Host
        ''' <summary>Calls the handler bound to an event with args of the type its parameter asks for: the first
        ''' argument is the sender (or its form, for FormEventArgs), each next one the first datum of its type,
        ''' else its default. Returns the args, or Nothing when no handler is bound.</summary>
        Friend Shared Function RaiseBound(ByVal handlers As Dictionary(Of String, String), ByVal eventName As String, ByVal sender As Object, ByVal form As WinForm.Form, ByVal data() As Object) As Object
            Dim name As String = Nothing
            If Not handlers.TryGetValue(eventName, name) Then Return Nothing
            Dim m As MethodInfo = FindMethod(name)
            If m Is Nothing Then Throw New MissingMethodException("UserCode", name)
            Dim ctor As ConstructorInfo = m.GetParameters()(0).ParameterType.GetConstructors()(0)
            Dim unused As New List(Of Object)(data)
            Dim args As New List(Of Object)
            For Each p As ParameterInfo In ctor.GetParameters()
                If args.Count = 0 Then
                    args.Add(If(p.ParameterType.IsInstanceOfType(sender), sender, form))
                    Continue For
                End If
                Dim v As Object = unused.Find(Function(d) p.ParameterType.IsInstanceOfType(d))
                If v IsNot Nothing Then
                    unused.Remove(v)
                ElseIf p.HasDefaultValue Then
                    v = p.DefaultValue
                ElseIf p.ParameterType.IsValueType Then
                    v = Activator.CreateInstance(p.ParameterType)
                End If
                args.Add(v)
            Next
            Dim e As Object = ctor.Invoke(args.ToArray())
            Invoke(m, New Object() {e})
            Return e
        End Function
    End Class

    Public Class TreeViewEventArgs
        Inherits ControlEventArgs
        Public ReadOnly Property Node As WinForm.TreeNode

        Public Sub New(ByVal sender As WinForm.Control, ByVal node As WinForm.TreeNode)
            MyBase.New(sender)
            Me.Node = node
        End Sub
    End Class

    Public Class TreeNodeEditEventArgs
        Inherits TreeViewEventArgs

        Public Sub New(ByVal sender As WinForm.Control, ByVal node As WinForm.TreeNode)
            MyBase.New(sender, node)
        End Sub
    End Class

    Public Class ControlMouseEventArgs
        Inherits ControlEventArgs
        Public ReadOnly Property Button As MouseButtons
        Public ReadOnly Property X As Integer
        Public ReadOnly Property Y As Integer

        Public Sub New(ByVal sender As WinForm.Control, Optional ByVal button As MouseButtons = MouseButtons.Left, Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0)
            MyBase.New(sender)
            Me.Button = button
            Me.X = x
            Me.Y = y
        End Sub
    End Class

    Public Class ControlKeyEventArgs
        Inherits ControlEventArgs
        Public ReadOnly Property KeyCode As Keys

        Public Sub New(ByVal sender As WinForm.Control, ByVal keyCode As Keys)
            MyBase.New(sender)
            Me.KeyCode = keyCode
        End Sub
    End Class

    Public Class ControlKeyPressEventArgs
        Inherits ControlKeyEventArgs

        Public Sub New(ByVal sender As WinForm.Control, ByVal keyCode As Keys)
            MyBase.New(sender, keyCode)
        End Sub
    End Class

    Public Class StripItemEventArgs
        Inherits ControlEventArgs
        Public ReadOnly Property StripItem As WinForm.StripItem

        Public Sub New(ByVal sender As WinForm.Control, ByVal item As WinForm.StripItem)
            MyBase.New(sender)
            StripItem = item
        End Sub
    End Class

    Public Class TabPageChangingEventArgs
        Inherits ControlEventArgs
        Public ReadOnly Property NewIndex As Integer

        Public Sub New(ByVal sender As WinForm.Control, ByVal newIndex As Integer)
            MyBase.New(sender)
            Me.NewIndex = newIndex
        End Sub
    End Class

    Public Class DropListViewRowEventArgs
        Inherits ControlEventArgs
        ''' <summary>The list view the row was dragged from.</summary>
        Public ReadOnly Property Source As WinForm.ListView
        Public ReadOnly Property OldIndex As Integer
        Public Property Add As Boolean = True
        Public Property Delete As Boolean = True

        Public Sub New(ByVal sender As WinForm.Control, ByVal source As WinForm.ListView, ByVal oldIndex As Integer)
            MyBase.New(sender)
            Me.Source = source
            Me.OldIndex = oldIndex
        End Sub
    End Class

    Public Class TopicLinkEventArgs
        Inherits ControlEventArgs
        Public ReadOnly Property Page As WinForm.TopicPage
        Public ReadOnly Property Link As WinForm.TopicLink

        Public Sub New(ByVal sender As WinForm.Control, ByVal page As WinForm.TopicPage, ByVal link As WinForm.TopicLink)
            MyBase.New(sender)
            Me.Page = page
            Me.Link = link
        End Sub
    End Class

    Public Class ItemCheckEventArgs
        Inherits ControlEventArgs
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property Checked As Boolean

        Public Sub New(ByVal sender As WinForm.Control, ByVal index As Integer, ByVal checked As Boolean)
            MyBase.New(sender)
            Me.Index = index
            Me.Checked = checked
        End Sub
    End Class

End Namespace
