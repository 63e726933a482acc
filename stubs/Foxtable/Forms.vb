' Stand-in for the host program's forms: the form designer is not here, so the host's part adds
' each form and its controls by name and binds a control's event to a handler name.
Namespace Foxtable

    Public Class FormCollection
        Implements IEnumerable(Of WinForm.Form)
        Private ReadOnly items As New List(Of WinForm.Form)

        Default Public ReadOnly Property Item(ByVal name As String) As WinForm.Form
            Get
                Dim f As WinForm.Form = items.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                If f Is Nothing Then Throw New ArgumentException("窗口不存在: " & name)
                Return f
            End Get
        End Property

        ''' <summary>Adds a form as the designer defines it (the host's part).</summary>
        Public Function Add(ByVal name As String, Optional ByVal text As String = Nothing) As WinForm.Form
            Dim f As New WinForm.Form(name) With {.Text = If(text, name)}
            items.Add(f)
            Return f
        End Function

        Friend Sub Clear()
            items.Clear()
            opened.Clear()
        End Sub

        Friend ReadOnly opened As New List(Of WinForm.Form)

        ''' <summary>The page in front: the open form opened last.</summary>
        Public ReadOnly Property ActiveForm As WinForm.Form
            Get
                Return opened.LastOrDefault()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of WinForm.Form) Implements IEnumerable(Of WinForm.Form).GetEnumerator
            Return items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

End Namespace

Namespace Foxtable.WinForm

    Public Class Form
        Public ReadOnly Property Name As String
        Public Property Text As String
        Public ReadOnly Property Opened As Boolean
        Public ReadOnly Property Controls As New ControlCollection(Me)

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        ''' <summary>Opens the form as a modal window; the position arguments are the host's.</summary>
        Public Sub Open(Optional ByVal left As Integer = 0, Optional ByVal top As Integer = 0)
            Show(left, top)
        End Sub

        Public Sub Show(Optional ByVal left As Integer = 0, Optional ByVal top As Integer = 0)
            _Opened = True
            Forms.opened.Remove(Me)
            Forms.opened.Add(Me)
        End Sub

        Public Sub Close()
            _Opened = False
            Forms.opened.Remove(Me)
        End Sub
    End Class

    Public Class ControlCollection
        Private ReadOnly owner As Form
        Private ReadOnly items As New List(Of Control)

        Friend Sub New(ByVal owner As Form)
            Me.owner = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As Control
            Get
                Dim c As Control = items.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                If c Is Nothing Then Throw New ArgumentException("控件不存在: " & name)
                Return c
            End Get
        End Property

        ''' <summary>Adds a control as the designer defines it (the host's part).</summary>
        Public Function Add(Of T As {Control, New})(ByVal name As String) As T
            Dim c As New T With {.Name = name, .Form = owner}
            items.Add(c)
            Return c
        End Function
    End Class

    Public Class Control
        Public Property Name As String
        Public Property Form As Form
        Public Property Text As String = ""
        Public Property Value As Object
        Private ReadOnly handlers As New Dictionary(Of String, String)

        ''' <summary>Binds one of the control's events to a handler name of the application (the designer's work).</summary>
        Public Sub Bind(ByVal eventName As String, ByVal handler As String)
            handlers(eventName) = handler
        End Sub

        Public Sub PerformClick()
            Raise("Click")
        End Sub

        Protected Sub Raise(ByVal eventName As String)
            Dim handler As String = Nothing
            If handlers.TryGetValue(eventName, handler) Then Host.Invoke(Host.FindMethod(handler), New Object() {New ControlEventArgs(Me)})
        End Sub
    End Class

    Public Class TextBox
        Inherits Control
    End Class

    Public Class Button
        Inherits Control
    End Class

End Namespace

Namespace Foxtable

    Public Class ControlEventArgs
        Public ReadOnly Property Sender As WinForm.Control

        Public Sub New(ByVal sender As WinForm.Control)
            Me.Sender = sender
        End Sub

        Public ReadOnly Property Form As WinForm.Form
            Get
                Return Sender.Form
            End Get
        End Property
    End Class

End Namespace
