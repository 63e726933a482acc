' Fills an open form from the current row of the G销售协调_W费用管理_Table1 table, then loads the form's
' own table restricted to that row's 编号. Each value is copied into the form control whose name
' matches its source column. The form's own table is found by appending "_Table1" to the form
' name. The final filter reads the 编号 control, so the copy must finish before the load.
Option Compare Text
Imports System.Data.OleDb
Imports Foxtable
Imports Microsoft.VisualBasic
Partial Public Module UserCode


    ''' <summary>
    ''' Handles a form event. Each control name must equal a column name in the source table, so
    ''' adding a field needs both a control and a column of that name.
    ''' </summary>
    Public Sub Aata2GrPgHAaTVJNF(ByVal e As Foxtable.FormEventArgs)


        ' Every assignment fetches Current again instead of caching the row, so all values come
        ' from one row only while the current position stays put during this sequence.
        e.Form.Controls("员工编号").text = Tables("G销售协调_W费用管理_Table1").Current("代表工号")
        e.Form.Controls("员工姓名").text = Tables("G销售协调_W费用管理_Table1").Current("代表姓名")
        e.Form.Controls("是否签订租车协议").text = Tables("G销售协调_W费用管理_Table1").Current("是否签订租车协议")
        e.Form.Controls("内勤特殊费用说明").text = Tables("G销售协调_W费用管理_Table1").Current("内勤特殊费用说明")
        e.Form.Controls("上级编号").text = Tables("G销售协调_W费用管理_Table1").Current("负责人工号")
        e.Form.Controls("上级姓名").text = Tables("G销售协调_W费用管理_Table1").Current("负责人姓名")
        e.Form.Controls("入职日期").text = Tables("G销售协调_W费用管理_Table1").Current("入职日期")
        e.Form.Controls("劳动合同类型").text = Tables("G销售协调_W费用管理_Table1").Current("劳动合同类型")
        e.Form.Controls("雇佣状态").text = Tables("G销售协调_W费用管理_Table1").Current("雇佣状态")
        e.Form.Controls("人员类别").text = Tables("G销售协调_W费用管理_Table1").Current("人员类别")
        e.Form.Controls("是否加入黑名单").text = Tables("G销售协调_W费用管理_Table1").Current("是否加入黑名单")
        e.Form.Controls("报销卡号").text = Tables("G销售协调_W费用管理_Table1").Current("报销卡号")
        e.Form.Controls("区域").text = Tables("G销售协调_W费用管理_Table1").Current("区域")
        e.Form.Controls("城市").text = Tables("G销售协调_W费用管理_Table1").Current("城市")
        ' The filter below reads this control rather than the source row, so this assignment has
        ' to happen before the filter is built.
        e.Form.Controls("编号").text = Tables("G销售协调_W费用管理_Table1").Current("编号")
        e.Form.Controls("实际报销年份").text = Tables("G销售协调_W费用管理_Table1").Current("实际报销年份")
        e.Form.Controls("实际报销月份").text = Tables("G销售协调_W费用管理_Table1").Current("实际报销月份")
        e.Form.Controls("当月上班天数").text = Tables("G销售协调_W费用管理_Table1").Current("当月上班天数")
        e.Form.Controls("当月工作日天数").text = Tables("G销售协调_W费用管理_Table1").Current("当月工作日天数")
        e.Form.Controls("维护费_市场维护费").text = Tables("G销售协调_W费用管理_Table1").Current("维护费_市场维护费")
        e.Form.Controls("办事处名称").text = Tables("G销售协调_W费用管理_Table1").Current("办事处名称")
        e.Form.Controls("维护费_办事处房租").text = Tables("G销售协调_W费用管理_Table1").Current("维护费_办事处房租")
        e.Form.Controls("维护费_办事处押金").text = Tables("G销售协调_W费用管理_Table1").Current("维护费_办事处押金")
        e.Form.Controls("维护费_办事处其他费用").text = Tables("G销售协调_W费用管理_Table1").Current("维护费_办事处其他费用")
        e.Form.Controls("培训费用").text = Tables("G销售协调_W费用管理_Table1").Current("培训费用")
        e.Form.Controls("差旅费").text = Tables("G销售协调_W费用管理_Table1").Current("差旅费")
        e.Form.Controls("市内交通").text = Tables("G销售协调_W费用管理_Table1").Current("市内交通")
        e.Form.Controls("电话费").text = Tables("G销售协调_W费用管理_Table1").Current("电话费")
        e.Form.Controls("市内交通标准").text = Tables("G销售协调_W费用管理_Table1").Current("市内交通标准")
        e.Form.Controls("电话费标准").text = Tables("G销售协调_W费用管理_Table1").Current("电话费标准")
        e.Form.Controls("餐费补助").text = Tables("G销售协调_W费用管理_Table1").Current("餐费补助")
        e.Form.Controls("非凭卡消费金额").text = Tables("G销售协调_W费用管理_Table1").Current("非凭卡消费金额")
        ' Values are assigned to Text as they come from the row, so numeric and date columns are
        ' shown in whatever text form they convert to.
        e.Form.Controls("百分比").text = Tables("G销售协调_W费用管理_Table1").Current("百分比")
        e.Form.Controls("其他").text = Tables("G销售协调_W费用管理_Table1").Current("其他")
        e.Form.Controls("合计").text = Tables("G销售协调_W费用管理_Table1").Current("合计")
        e.Form.Controls("上月扣款").text = Tables("G销售协调_W费用管理_Table1").Current("上月扣款")
        e.Form.Controls("原报销金额").text = Tables("G销售协调_W费用管理_Table1").Current("原报销金额")
        e.Form.Controls("原始凭据张数").text = Tables("G销售协调_W费用管理_Table1").Current("原始凭据张数")
        e.Form.Controls("销售协调专员备注").text = Tables("G销售协调_W费用管理_Table1").Current("销售协调专员备注")
        e.Form.Controls("XX费").text = Tables("G销售协调_W费用管理_Table1").Current("XX费")
        e.Form.Controls("XX客户").text = Tables("G销售协调_W费用管理_Table1").Current("XX客户")
        e.Form.Controls("XX日期").text = Tables("G销售协调_W费用管理_Table1").Current("XX日期")
        e.Form.Controls("一级营销中心审核金额").text = Tables("G销售协调_W费用管理_Table1").Current("一级营销中心审核金额")
        e.Form.Controls("营销中心备注").text = Tables("G销售协调_W费用管理_Table1").Current("营销中心备注")
        e.Form.Controls("审核专员备注").text = Tables("G销售协调_W费用管理_Table1").Current("审核专员备注")
        e.Form.Controls("财务专员扣款").text = Tables("G销售协调_W费用管理_Table1").Current("财务专员扣款")
        e.Form.Controls("二级财务专员审核金额").text = Tables("G销售协调_W费用管理_Table1").Current("二级财务专员审核金额")
        e.Form.Controls("财务专员备注").text = Tables("G销售协调_W费用管理_Table1").Current("财务专员备注")
        e.Form.Controls("财务主管扣款").text = Tables("G销售协调_W费用管理_Table1").Current("财务主管扣款")
        e.Form.Controls("三级财务主管审核金额").text = Tables("G销售协调_W费用管理_Table1").Current("三级财务主管审核金额")
        e.Form.Controls("财务主管备注").text = Tables("G销售协调_W费用管理_Table1").Current("财务主管备注")
        ' This is the last copy, so every control is filled before the form's table is reloaded.
        e.Form.Controls("出纳实际支付金额").text = Tables("G销售协调_W费用管理_Table1").Current("出纳实际支付金额")

        ' The filter embeds the 編号 text inside a quoted literal. Single quotes are doubled so the
        ' literal stays closed, for example O'Neil becomes 编号 ='O''Neil'. The target table name
        ' comes from the form, so a form named X filters X_Table1.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " 编号 ='" & Replace(CStr(e.Form.Controls("编号").text), "'", "''") & "'"
        ' Loading after LoadFilter is set means the table fetches only rows whose 编号 equals the
        ' copied value, replacing whatever it held before.
        Tables(e.Form.Name & "_Table1").DataTable.Load()

    End Sub
End Module
