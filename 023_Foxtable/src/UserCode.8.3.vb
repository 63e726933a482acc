' Rebuilds the form's Table1 as a tree of per-belongedYear subtotals, summing salesMoney and the
' usable, actual and surplus columns.
Imports Foxtable
Imports Foxtable.Drawing
Imports System.Web
Imports Newtonsoft.Json
Partial Public Module UserCode

    Public Sub ATCcdGizF1pqU4fdq(ByVal e As Foxtable.ControlEventArgs) '按架构分组

        Dim table As Table = Tables(e.Form.Name & "_Table1")
        '清除原来已有的分组
        table.SubtotalGroups.Clear()
        '数据置于小计行下面
        table.GroupAboveData = True
        '树型展开
        table.TreeVisible = True
        '跨越祖节点
        table.SpillNode = True
        ' Caption {0} is replaced by each belongedYear value; old groups are cleared first so
        ' repeated clicks do not stack groups.
        Dim gPer As New SubtotalGroup()
        gPer.Aggregate = AggregateEnum.Sum
        gPer.GroupOn = "belongedYear"
        gPer.TotalOn = "salesMoney,usable,actual_sc,actual_kh,actual_tf,actual_ll,actual_fz,surplus"
        gPer.Caption = "{0} 小计"
        table.SubtotalGroups.Add(gPer)
        table.Subtotal()

    End Sub

End Module
