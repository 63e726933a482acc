' Stand-in for the host program's form members that 023 calls: the window under the form, its printed page,
' its timer (kept as state: the host's part raises TimerTick), its strips and its drop-down box.
Namespace Foxtable.WinForm

    Partial Public Class Form
        Public Property TimerEnabled As Boolean
        ''' <summary>Milliseconds between two TimerTick events.</summary>
        Public Property TimerInterval As Integer = 1000
        Public Property Visible As Boolean = True
        ''' <summary>The size and margins, in millimetres, of the page that GernatePrintDoc prints.</summary>
        Public ReadOnly Property Page As New FormPage
        ''' <summary>The box this form drops down from, while it is a drop-down form.</summary>
        Public Property DropDownBox As DropDownBox
        ''' <summary>The control that has the focus.</summary>
        Public Property ActiveControl As Control
        Private _baseForm As System.Windows.Forms.Form

        ''' <summary>The Windows Forms window under the form, made when first asked for.</summary>
        Public ReadOnly Property BaseForm As System.Windows.Forms.Form
            Get
                If _baseForm Is Nothing Then _baseForm = New System.Windows.Forms.Form With {.Text = Text}
                Return _baseForm
            End Get
        End Property

        Public Function ExistControl(ByVal name As String) As Boolean
            Return Controls.Contains(name)
        End Function

        ''' <summary>A tool bar or menu of the form, by name.</summary>
        Public ReadOnly Property Strips(ByVal name As String) As Strip
            Get
                Return CType(Controls(name), Strip)
            End Get
        End Property

        ''' <summary>A print document of the form's page; the page is not rendered here, so the stand-in keeps
        ''' that it was generated and its size.</summary>
        Public Function GernatePrintDoc() As PrintDoc
            Host.Keep("GernatePrintDoc", Name, Page.Width, Page.Height)
            Return New PrintDoc
        End Function
    End Class

    Public Class FormPage
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property LeftMargin As Integer
        Public Property RightMargin As Integer
        Public Property TopMargin As Integer
        Public Property BottomMargin As Integer
    End Class

End Namespace
