' Stand-in for the host program's form controls that 023 uses: the form designer is not here, so the host's
' part adds them by name; each keeps its state as the real control would.
Namespace Foxtable.WinForm

    Public Class TreeView
        Inherits Control
    End Class

    Public Class TreeNode
    End Class

    Public Class ProgressBar
        Inherits Control
    End Class

    Public Class NumericComboBox
        Inherits Control
    End Class

    Public Class WebBrowser
        Inherits Control
    End Class

    Public Class DropDownBox
        Inherits Control
    End Class

    Public Class ListBox
        Inherits Control
    End Class

    Public Class ListView
        Inherits Control
    End Class

    Public Class ListViewRow
    End Class

    Public Class CheckBox
        Inherits Control
    End Class

    Public Class DateTimePicker
        Inherits Control
    End Class

    Public Class CheckedComboBox
        Inherits Control
    End Class

    Public Class Chart
        Inherits Control
    End Class

    Public Class ChartSeries
    End Class

    Public Class TabPage
        Inherits Control
    End Class

    Public Class NavBar
        Inherits Control
    End Class

    Public Class TopicPage
    End Class

    Public Class TopicLink
    End Class

    Public Class SplitContainer
        Inherits Control
    End Class

    Public Class StripItem
    End Class

End Namespace
