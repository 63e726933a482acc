' Event handlers for Foxtable forms. Many of them act on a table whose name is the calling form's
' name plus a suffix such as _Table1, so they only work on forms whose tables follow that naming.
' Several handlers store values in OO_00oOO.Vars before they show another form, and those values
' must be set before the Show or Open call. The rest build Like filters from a search box, toggle
' buttons for edit mode, or run named functions through OO_00oOO.Functions.Execute, some of them
' only when ZMQX returns true. Option Compare Text makes the = and <> string comparisons in this
' file ignore case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    Sub ApVWQGxM093UzMNTn(ByVal e As Foxtable.ControlEventArgs)
        ' Edit mode turns on editing of the form's table and disables every data-changing button.
        ' 退出编辑模式 is left as the only enabled button, so it is the only way out of this state.
        OO_00oOO.Tables(e.Form.Name & "_Table1").AllowEdit = true
        e.Form.Controls("清除未归档数据").Enabled = false
        e.Form.Controls("导入数据").Enabled = false
        e.Form.Controls("导出数据").Enabled = false
        e.Form.Controls("归档").Enabled = false
        e.Form.Controls("撤销归档").Enabled = false
        e.Form.Controls("增加").Enabled = false
        e.Form.Controls("删除").Enabled = false
        e.Form.Controls("进入编辑模式").Enabled = false
        e.Form.Controls("退出编辑模式").Enabled = true
    End Sub

    Sub A6lduOJWNMY15wsvJ(ByVal e As Foxtable.ControlEventArgs)
        Dim tree As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        Dim node As Foxtable.WinForm.TreeNode = tree.SelectedNode
        If Not node Is nothing Then
            ' The node is moved first and button11 is clicked afterwards, so whatever button11
            ' does sees the new order.
            node.MoveUp
            e.Form.Controls("button11").performClick
        End If
        ' Focus goes back to the tree even when no node was selected.
        tree.Select
    End Sub

    Sub A4QfWDdg0SOMRGNGJ(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("销售模块_销售工作台_提交问题").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Sub AysaymrH2dNuNF8FU(ByVal e As Foxtable.ControlEventArgs)
        ' The region table is loaded only when it is not already in DataTables, so repeated
        ' changes do not reload it.
        If not OO_00oOO.DataTables.Contains("基础档案_行政区域") then OO_00oOO.DataTables.Load("基础档案_行政区域")'载入基础档案_行政区域
        ' City and District are cleared on every province change, so choices made under the
        ' previous province do not stay behind.
        e.Form.Controls("City").value = ""
        e.Form.Controls("District").value = ""

        Dim municipalities As String = "北京市天津市上海市重庆市"
        ' String.Contains returns True for an empty text, so District is also hidden when no
        ' province is chosen.
        If municipalities.Contains(e.Sender.text)
            ' Contains matches a substring of the joined names, so 上海市 gives True and District is
            ' hidden.
            e.Form.Controls("District").visible = false
        Else
            e.Form.Controls("District").visible = true
        End If
    End Sub

    Sub A4gLfnFCAxcHcm8Dk(ByVal e As Foxtable.ControlEventArgs)
        If not OO_00oOO.DataTables.Contains("基础档案_行政区域") then OO_00oOO.DataTables.Load("基础档案_行政区域")'载入基础档案_行政区域
        Dim province As String = CStr(e.form.controls("Province").Value) 
        ' The drop-down list is filled from the 省 column of the whole region table each time this
        ' runs.
        e.Sender.ComboList = OO_00oOO.DataTables("基础档案_行政区域").GetComboListString("省","","")  
    End Sub

    Sub ArsMrwm7uIop0oztd(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("设备管理_管理组管理_列表").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Sub Atrr76TDhEgvT1ce8(ByVal e As Foxtable.ControlEventArgs)
        Dim tbl As Foxtable.Table = OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' The Checked mark is cleared on every row of the form's _Table1.
        For Each r As Foxtable.Row In tbl.Rows
            r.Checked = false
        Next
    End Sub

    Sub AcZPtm0q3zohBs4k0(ByVal e As Foxtable.ControlEventArgs)
        OO_00oOO.Forms("工作汇报管理_周汇报_经理统计").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Sub AUjpj0sH0IYMyuVRG(ByVal e As Foxtable.ControlEventArgs)
        ' All five variables are read by the query form, so they are assigned before Show. The
        ' header string alternates a column name and a number, for example 员工编号 then 100.
        OO_00oOO.Vars.Var("通用模块_传递窗口名称") = e.Form.Name '获取窗口名称
        OO_00oOO.Vars.Var("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        OO_00oOO.Vars.Var("窗口传递人员字段") = "员工姓名,员工编号,公司邮箱,职员身份,省份,城市"
        OO_00oOO.Vars.Var("窗口传递人员字段表头") = "员工编号|100|员工姓名|100|职员身份|80|省份|100|城市|100"
        OO_00oOO.Vars.Var("通用模块_传递控件接收字段") = "XTstaffName|XTstaffId"
        OO_00oOO.Forms("通用模块_人员信息_查询_自定义").Show(Integer.MaxValue, Integer.MaxValue)
    End Sub

    Sub AiXeYH6FhUPg7SOjh(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.Select
    End Sub

    Sub AT0ceSwDwJM52lsLe(ByVal e As Foxtable.ControlEventArgs)
        Dim tbl As Foxtable.Table = OO_00oOO.Tables(e.Form.Name & "_Table1")
        For Each r As Foxtable.Row In tbl.Rows
            r.Checked = false
        Next
    End Sub

    Public Sub AnUyCOwdJtl9yM9et(ByVal e As Foxtable.TreeViewEventArgs)
        ' A node named 物料 is rejected. Any other node writes its name and tid into the box, for
        ' example a name A with tid 12 becomes A(12), and then the drop-down closes.
        If CType(e.Node,CustomTreeNodeProperty).name="物料" then
            MsgBox("请选择明细分类")
        Else
            e.Form.DropDownBox.Value = CType(e.Node ,CustomTreeNodeProperty).name & "("& e.Node.DataRow("tid") & ")"
            e.Form.DropDownBox.CloseDropdown()
        End If
    End Sub

    Sub AY6o14oexJd0tZbVB(ByVal e As Foxtable.ControlEventArgs)
        ' AndAlso stops an empty text from being compared with 0. Text "-50" is copied to 扣款,
        ' while "30" clears 扣款.
        If e.Form.Controls("合计").text <> "" AndAlso e.Form.Controls("合计").text<0 then
            e.Form.Controls("扣款").text=e.Form.Controls("合计").text
        Else
            e.Form.Controls("扣款").text=""
        End if
        ' The total is copied here whatever its sign.
        e.Form.Controls("一级营销中心审核").text=e.Form.Controls("合计").text
    End Sub

    Sub Ao0qAbUrzzDvj22fu(ByVal e As Foxtable.ControlEventArgs)
        Dim dataSourceName As String
        Dim sql As String
        Dim tree As Foxtable.WinForm.TreeView
        dataSourceName = e.Sender.text
        ' The data source must be connected before the select below runs against it.
        OO_00oOO.Functions.Execute("连接用友数据源全部",dataSourceName)

        ' dRank joins sNum1 to sNum5 with spaces, trims the end, and then turns the spaces into
        ' backslashes. For example, "01", "0102" and three nulls give "01 0102" and then
        ' "01\0102". iLevel > 0 leaves out rows at level 0 or below.
        sql = "select sName + '(' + sNum + ')' as dName, replace(rtrim( sNum1 + ' ' + isnull(sNum2,'')+ ' ' + isnull(sNum3,'')+ ' ' + isnull(sNum4,'')+ ' ' + isnull(sNum5,'')),' ','\')  as dRank from fa_Departments where iLevel > 0"


        Dim bmDt As Foxtable.DataTable = OO_00oOO.Functions.Execute("DataTableSQLSelect",dataSourceName,sql,false)

        tree = e.Form.Controls("TreeView1")
        ' Each dRank path is split on "\" to nest the nodes, and dName is shown as the node text.
        tree.GenerateTree(bmDt,"dRank" ,"dName" ,"\", "", "")
        tree.ExpandAll()

    End Sub

    Sub AVsU4Kr0pLTBowMjS(ByVal e As Foxtable.ControlEventArgs)
        ' The connection is opened before the window, and only when ZMQX returns true.
        If OO_00oOO.Functions.Execute("ZMQX","劳资_日常工作_薪资模块_薪资管理") Then
            OO_00oOO.Functions.Execute("连接精武门最高数据源")'薪资模块_工资条
            OO_00oOO.Functions.Execute("打开窗口通用方法","薪资模块_工资条",1)
        Else
            MsgBox("你没有权限") 
        End If
    End Sub

    Sub AfNY2LGzDvVprzDPB(ByVal e As Foxtable.ControlEventArgs)
        ' 查询记录 runs only for a non-empty value, and its result replaces the text of operateRecord.
        If e.Sender.Value <> "" Then
            e.Form.Controls("operateRecord").text = OO_00oOO.Functions.Execute("查询记录", e.Sender.Value)
        End If
    End Sub

    Sub AWr2xkMQL8zztXWCR(ByVal e As Foxtable.ControlEventArgs)

        If OO_00oOO.Functions.Execute("ZMQX","招聘_人才中心_简历库_录用通知模板编辑") Then
            ' The template name is set before Show so that the mail form can read it.
            OO_00oOO.Vars.Var("窗口传递参数文本") = "销售培训通知模板"
            OO_00oOO.Forms("通用邮件模板新").Show(Integer.MaxValue, Integer.MaxValue) 
        Else 
            System.Windows.Forms.MessageBox.Show("您没有权限") 
        End If
    End Sub

    Sub AMUb8RbKdhZ7JcanE(ByVal e As Foxtable.ControlEventArgs) '自定义过滤
        Dim KeyValue As String = e.Sender.text
        Dim filterStr As String
        Dim item As String
        Dim arr() As String = {"province", "city", "storageName"}
        For Each item In arr
            ' Single quotes are doubled so the keyword stays inside the literal. An empty keyword
            ' gives '%%'.
            filterStr &= " or " & item & " like '%" & Replace(KeyValue, "'", "''") & "%'"
        Next
        ' Trim removes the leading space, then the leading "o" and "r", so the text becomes "
        ' province like ...". The text always ends in a quote, so nothing is removed from the end.
        filterStr =  filterStr.Trim().Trim("o"c).Trim("r"c)
        OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = filterStr
    End Sub

    Sub Am8Lp7ISlm7PtmGa9(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("button2").PerformClick()
    End Sub

    Sub AhXrW3k9R0EQOmByb(ByVal e As Foxtable.ControlEventArgs) '自定义过滤
        Dim KeyValue As String = e.Sender.text
        Dim filterStr As String
        Dim item As String
        Dim arr() As String = {"realname", "province", "city", "hospital"}
        For Each item In arr
            filterStr &= " or " & item & " like '%" & Replace(KeyValue, "'", "''") & "%'"
        Next
        ' With realname first, "or realname" loses only the leading "o", then "r", and stops at
        ' the space, so realname stays whole.
        filterStr =  filterStr.Trim().Trim("o"c).Trim("r"c)
        OO_00oOO.Tables(e.Form.Name & "_Table3").Filter = filterStr
    End Sub

    Sub AjyKIBCvxDYFeOqpl(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub AqwVHijADiLp7wFGQ(ByVal e As Foxtable.FormEventArgs)
        Dim tbl As Foxtable.Table = OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' Only rows with 开始时间 later than midnight 14 days ago are loaded. The date is written into
        ' the filter as text.
        tbl.DataTable.LoadFilter = "开始时间 >  '" & Now.AddDays(-14).Date & "' "
        tbl.DataTable.Load(True, Nothing)
        ' The rows are sorted newest first after the load.
        tbl.Sort = "开始时间 desc"
 
        ' The date boxes show the same 14-day range that was loaded.
        e.Form.Controls("开始日期").value  = Now.AddDays(-14).Date
        e.Form.Controls("结束日期").value  = Now.Date
    End Sub

    Sub AZqI3Cq0YFozt8KCX(ByVal e As Foxtable.ControlEventArgs)
    ' The table must have a current row here, because _identify is read from it with no check.
    OO_00oOO.Vars.Var("劳资模块_人员合同_传递合同编号") = OO_00oOO.Tables("劳资模块_人员合同_合同管理_table1").Current("_identify")
    OO_00oOO.Forms("劳资模块_人员合同_编辑合同").Open(Integer.MaxValue,Integer.MaxValue)' '打开窗口
    end sub

    Sub AkywukTCivkq9HJx9(ByVal e As Foxtable.ControlEventArgs)
    System.Windows.Forms.MessageBox.Show("首次导入由管理员导入")
    end sub

    Sub AARgpGn51p2TtWNOV(ByVal e As Foxtable.ControlEventArgs)
    Dim keyword As String = Replace(CStr(e.Form.Controls("TextBox1").text), "'", "''")
    ' The same escaped keyword is matched against five columns, and any single match keeps the
    ' row.
    OO_00oOO.Tables("劳资模块_人员档案_员工管理_Table1").Filter=" 部门分组  Like '%" & keyword & "%'  or 部门名称  Like '%" & keyword & "%'  or  员工编号  Like '%" & keyword & "%'  or 员工姓名  Like '%" & keyword & "%'  or 公司邮箱  Like '%" & keyword & "%'    "        
    end sub

    Sub AfoaRySBhe1opXwCj(ByVal e As Foxtable.ControlEventArgs)
    ' Leading and trailing whitespace is removed from the sender's text.
    e.Sender.text=e.Sender.text.Trim()
    end sub

    Sub AU6BDQ9CJ3Ft1KqML(ByVal e As Foxtable.ControlEventArgs)
    ' This tooltip is removed again by the HideToolTip handler below.
    e.Sender.ShowToolTip("此处填写本月计划销量总金额,单位万!")
    end sub

    Sub ABPHYo1DCj6dF8m8Y(ByVal e As Foxtable.ControlEventArgs)
    e.Sender.HideToolTip()
    end sub

    Sub A8Yv6tsK6i1WWwoi2(ByVal e As Foxtable.ControlEventArgs)
    end sub

    Sub A2rgwIxvQXmKNdWl2(ByVal e As Foxtable.ControlEventArgs)
    ' The current row of _Table4 is saved right after 开发状态 is cleared, so the change is kept at
    ' once.
    OO_00oOO.Tables(e.Form.Name & "_Table4").Current("开发状态")=""
    OO_00oOO.Tables(e.Form.Name & "_Table4").Current.Save
    end sub

    Sub AhdvhN20QrVEvg2p0(ByVal e As Foxtable.ControlEventArgs)
    ' Status 16 adds a check on the 培训专员 right before the 营销中心管理 check that every row must pass.
    ' Failing either check exits before any control is enabled.
    If OO_00oOO.Tables("V招聘模块_招聘人才库").Current("状态")=16 then
        '状态等于16 只有培训专员可以修改
        if OO_00oOO.Functions.Execute("ZMQX","招聘_人才中心_简历库_培训专员") then
        else
            MsgBox("您没有权限,当前状态仅支持培训专员进行修改,请找人事主管开通权限")
            exit sub
        End if

    End If


    if OO_00oOO.Functions.Execute("ZMQX","招聘_人才中心_简历库_营销中心管理") then
    else
            MsgBox("您没有权限,请找人事主管开通该权限")
            exit sub
    End if

        dim controlArr()as string={"选择直接负责人","选择最高负责人","保存销售信息","安排省份","安排城市","txtH","txtK","button2","button12","button13","button05","button03","button04","teacherRemarks"}
        dim item as string
        for each item in controlArr
            ' Each name in the list must exist on the form.
            e.Form.Controls(item).enabled=true

        next
        ' The sender is disabled so it cannot be pressed again until something enables it.
        e.sender.enabled=false

    End Sub

End Module
