' Replacement of the ComponentOne docking-tab members the parts call (ComponentOne is not served).
Namespace C1.Win.C1Command

    Public Class C1DockingTabPage
        Inherits System.Windows.Forms.TabPage
    End Class

    Public Class TabPageCancelEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Public ReadOnly Property TabPage As C1DockingTabPage

        Public Sub New(ByVal page As C1DockingTabPage)
            TabPage = page
        End Sub
    End Class

End Namespace
