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
        Private ReadOnly handlers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        ''' <summary>Binds one of the form's events (AfterLoad, Opened, BeforeClose, AfterClose, TimerTick ...) to a handler name of the application.</summary>
        Public Sub Bind(ByVal eventName As String, ByVal handler As String)
            handlers(eventName) = handler
        End Sub

        ''' <summary>Raises one of the form's events; data are the values it carries (a close mode ...).
        ''' Returns the args the handler got, or Nothing when no handler is bound.</summary>
        Public Function Raise(ByVal eventName As String, ByVal ParamArray data() As Object) As Object
            Return Host.RaiseBound(handlers, eventName, Me, Me, data)
        End Function

        ''' <summary>Opens the form as a modal window; the position arguments are the host's.</summary>
        Public Sub Open(Optional ByVal left As Integer = 0, Optional ByVal top As Integer = 0)
            Show(left, top)
        End Sub

        ''' <summary>Shows the form; showing a closed form raises AfterLoad, then Opened.</summary>
        Public Sub Show(Optional ByVal left As Integer = 0, Optional ByVal top As Integer = 0)
            Dim wasOpen As Boolean = _Opened
            _Opened = True
            Forms.opened.Remove(Me)
            Forms.opened.Add(Me)
            If wasOpen Then Exit Sub
            Raise("AfterLoad")
            Raise("Opened")
        End Sub

        ''' <summary>Closes the form: BeforeClose may keep it open (e.Cancel), then AfterClose. The code closes
        ''' it with CloseMode.None; the host's part passes how the user closed it.</summary>
        Public Sub Close(Optional ByVal mode As Integer = CloseMode.None)
            If Not _Opened Then Exit Sub
            Dim e As Object = Raise("BeforeClose", mode)
            If e IsNot Nothing AndAlso CBool(e.Cancel) Then Exit Sub
            _Opened = False
            Forms.opened.Remove(Me)
            Raise("AfterClose", mode)
        End Sub
    End Class

    Public Class ControlCollection
        Implements IEnumerable(Of Control)
        Private ReadOnly owner As Form
        Private ReadOnly items As New List(Of Control)

        Friend Sub New(ByVal owner As Form)
            Me.owner = owner
        End Sub

        ''' <summary>The control of that name: the code reaches each control type's own members through it.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Dim c As Control = items.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                If c Is Nothing Then Throw New ArgumentException("控件不存在: " & name)
                Return c
            End Get
        End Property

        Public Function Contains(ByVal name As String) As Boolean
            Return items.Exists(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Adds a control as the designer defines it (the host's part).</summary>
        Public Function Add(Of T As {Control, New})(ByVal name As String) As T
            Dim c As New T With {.Name = name, .Form = owner}
            items.Add(c)
            Return c
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Control) Implements IEnumerable(Of Control).GetEnumerator
            Return items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public Class Control
        Public Property Name As String
        Public Property Form As Form
        Private _value As Object

        ''' <summary>What the control shows: its Value as text. Setting it sets the Value that the text reads as.</summary>
        Public Overridable Property Text As String
            Get
                Return CStr(_value & "")
            End Get
            Set(ByVal value As String)
                Me.Value = value
            End Set
        End Property

        ''' <summary>The control's value, one with its Text: each kind of control keeps it as it reads it (ValueOf).</summary>
        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = ValueOf(value)
            End Set
        End Property

        ''' <summary>A value as the control keeps it.</summary>
        Protected Overridable Function ValueOf(ByVal value As Object) As Object
            Return value
        End Function

        ''' <summary>A value as a text or combo box keeps it: as its text (no value and an empty text are none).</summary>
        Protected Shared Function TextOf(ByVal value As Object) As String
            Return If(value Is Nothing OrElse IsDBNull(value) OrElse CStr(value) = "", Nothing, CStr(value))
        End Function

        ''' <summary>A value as a date or number box keeps it: a text read through convert; an empty text is no value.</summary>
        Protected Shared Function Read(ByVal value As Object, ByVal convert As Func(Of String, Object)) As Object
            Return If(TextOf(value) = "", Nothing, If(TypeOf value Is String, convert(CStr(value)), value))
        End Function

        Private ReadOnly handlers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Binds one of the control's events to a handler name of the application (the designer's work).</summary>
        Public Sub Bind(ByVal eventName As String, ByVal handler As String)
            handlers(eventName) = handler
        End Sub

        ''' <summary>Clicks the control; the flag a call may pass changes nothing here.</summary>
        Public Sub PerformClick(Optional ByVal flag As Boolean = False)
            Raise("Click")
        End Sub

        ''' <summary>Raises one of the control's events; data are the values it carries (a node, a key, an index ...).
        ''' Returns the args the handler got, or Nothing when no handler is bound.</summary>
        Public Function Raise(ByVal eventName As String, ByVal ParamArray data() As Object) As Object
            Return Host.RaiseBound(handlers, eventName, Me, Form, data)
        End Function
    End Class

    ''' <summary>A text box holds text, whatever it is given.</summary>
    Public Class TextBox
        Inherits Control

        Protected Overrides Function CreateBaseControl() As System.Windows.Forms.Control
            Return New System.Windows.Forms.TextBox
        End Function

        Protected Overrides Function ValueOf(ByVal value As Object) As Object
            Return TextOf(value)
        End Function
    End Class

    Public Class Button
        Inherits Control
    End Class

End Namespace

Namespace Foxtable

    ''' <summary>The args of a control's event; Sender is the control (the form for a form's event).</summary>
    Public Class ControlEventArgs
        Public ReadOnly Property Sender As Object
        Public ReadOnly Property Form As WinForm.Form
        Public Property Cancel As Boolean

        Public Sub New(ByVal sender As Object)
            Me.Sender = sender
            Form = If(TypeOf sender Is WinForm.Form, CType(sender, WinForm.Form), CType(sender, WinForm.Control).Form)
        End Sub
    End Class

End Namespace
