' Replacement of the ComponentOne docking-tab and navigation-bar members the parts call (ComponentOne is not served).
Namespace C1.Win.C1Command

    Public Class C1DockingTabPage
        Inherits System.Windows.Forms.TabPage
    End Class

    ''' <summary>The navigation bar (a panel of pages); AllowCollapse lets the user fold it.</summary>
    Public Class C1NavBar
        Inherits System.Windows.Forms.Panel
        Public Property AllowCollapse As Boolean
    End Class

    Public Class TabPageCancelEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Public ReadOnly Property TabPage As C1DockingTabPage

        Public Sub New(ByVal page As C1DockingTabPage)
            TabPage = page
        End Sub
    End Class

End Namespace
