' Stand-in for the host program's event arguments that 023's form and control handlers take, built as the host builds them.
Namespace Foxtable

    Public Class FormEventArgs
        Public ReadOnly Property Form As WinForm.Form
        Public Property Cancel As Boolean

        Public Sub New(ByVal form As WinForm.Form)
            Me.Form = form
        End Sub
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
        Public Property Cancel As Boolean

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
        Public Property Cancel As Boolean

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
        Public Property Cancel As Boolean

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
        Public Property Add As Boolean
        Public Property Delete As Boolean
        Public Property Cancel As Boolean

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
