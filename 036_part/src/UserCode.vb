Option Compare Text
Imports Foxtable, Foxtable.Commands
Imports Foxtable.WXPublic.ControlModel

Public Module UserCode

	Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        ' The detail form must already be open; otherwise an error shows and this form stays open.
        If Forms("证券模块_专利数据_详情").Opened Then
        Else
            MsgBox("系统错误")
            Exit Sub
        End If
        ' Hands the clicked row's id to the detail form before closing this one.
        Forms("证券模块_专利数据_详情").Controls("priorId").value = e.Row("id")
        e.Form.Close()
    End Sub

End Module
