' Moves the selected TreeView1 node up one place and then clicks button11; focus returns to the
' tree even when nothing is selected.
Imports Foxtable

Partial Public Module UserCode
    'arg.Form 为事件所在的窗体
    'arg.Sender 为触发事件的对象,如某行事件中代表所在的行
    Public Sub AAB88P5xhj7LS2pfs(ByVal e As Foxtable.ControlEventArgs)
        Dim TV1 As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        Dim node As Foxtable.WinForm.TreeNode = TV1.SelectedNode
        If node IsNot Nothing Then
            node.MoveUp()
            e.Form.Controls("button11").performClick
        End If
        TV1.Select()
    End Sub


End Module
