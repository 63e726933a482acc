' Replacement of the ComponentOne docking tab (the host's main-window tab bar) members the application calls.
Namespace C1.Win.C1Command

    Public Class C1DockingTab
        Inherits System.Windows.Forms.TabControl
        Public Property CanCloseTabs As Boolean = True
        Public Event TabPageClosing As EventHandler(Of TabPageCancelEventArgs)

        Public Shadows ReadOnly Property SelectedTab As C1DockingTabPage
            Get
                Return CType(MyBase.SelectedTab, C1DockingTabPage)
            End Get
        End Property

        ''' <summary>Closes a page as its close button does: TabPageClosing may cancel it.</summary>
        Public Sub CloseTab(ByVal page As C1DockingTabPage)
            Dim e As New TabPageCancelEventArgs(page)
            RaiseEvent TabPageClosing(Me, e)
            If Not e.Cancel Then TabPages.Remove(page)
        End Sub
    End Class

    Partial Public Class C1DockingTabPage
        ''' <summary>The page's tab rectangle on the tab bar.</summary>
        Public ReadOnly Property TabBounds As Drawing.Rectangle
            Get
                Dim bar = CType(Parent, System.Windows.Forms.TabControl)
                Return bar.GetTabRect(bar.TabPages.IndexOf(Me))
            End Get
        End Property
    End Class

End Namespace
