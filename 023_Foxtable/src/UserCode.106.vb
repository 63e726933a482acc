' Event handlers for Foxtable forms that fill combo lists, load form tables with filters built
' from controls or shared variables, show and hide tooltips, pass clicks on to other buttons, and
' build C1 print previews of the employee table. The handlers keep no state of their own. They
' share data through the Vars entries "窗口传递参数数字" and "窗口传递参数文本", which must be set before the
' form-load handlers read them, and through tables named by form name plus a suffix. Option
' Compare Text makes the string checks on status, drug type and job role case-insensitive.
Option Compare Text

Imports Foxtable
Imports C1.C1Preview

Partial Public Module UserCode

    Public Sub A5xDEK0LoVR8eFIhI(ByVal e As Foxtable.ControlEventArgs)
        ' The query runs through the user function "SQLExecuteReader". It keeps distinct
        ' specialists of sales staff whose MoneyBeClear is 0, or who have a special-resign record
        ' whose remarks are not '非销售'.
        Dim dt As Foxtable.DataTable = Functions.Execute("SQLExecuteReader",  "SELECT DISTINCT 办事处专员 FROM 基础档案_员工 WHERE 职员身份 = '销售' AND (MoneyBeClear = 0 OR EXISTS (SELECT staffId FROM lyg_hr_sales_special_resign WHERE staffId = 基础档案_员工.员工编号 AND remarks <> '非销售')) ") 
    
    
        ' GetComboListString joins the distinct values into the pipe-separated form that ComboList
        ' takes.
        e.Sender.ComboList = dt.GetComboListString("办事处专员") 
    
    
    End Sub




    Public Sub AWVOgWqV5PUh9Oa4M(ByVal e As Foxtable.ControlEventArgs) ' 事件处理程序
        ' Reject drops unsaved edits on the current menu row, so closing the form does not keep
        ' them.
        Tables("基础档案_全景菜单").Current.Reject()
         e.Form.Close()
    End Sub


    Public Sub AGjyHOxyi5t7lviNs(ByVal e As Foxtable.ControlEventArgs)
    
    
    
    End Sub


    Public Sub AsnhMsZZz6rj0JZqy(ByVal e As Foxtable.ControlEventArgs)
        Dim s2 As String
        ' The upper bound is the year two months ahead, so the next year shows up from November.
        ' For example, in November 2025 Now.AddMonths(2) is January 2026, and the years run 2018
        ' to 2026.
        For i as Integer = 2018 To Now.AddMonths(2).Year
            ' s2 starts as Nothing and is joined as empty, so the finished string begins with "|".
            s2 += "|" & i
        Next
        e.Sender.ComboList =  s2
    
    
    End Sub


    Public Sub AAkIlfb3MvFI1KEJN(ByVal e As Foxtable.ControlEventArgs)
        ' Runs the 归零 button's click logic instead of repeating it here.
        e.Form.Controls("归零").performClick()
    End Sub


    Public Sub AxzMqALPLEGsCnYdg(ByVal e As Foxtable.ControlEventArgs)
        ' The button caption is rebuilt from the y and m texts so it always names the month that
        ' will be imported.
        e.Form.Controls("button4").text = "导入" & e.Form.Controls("y").text & "年" & e.Form.Controls("m").text & "月的直供数据到流向中"
    End Sub


    Public Sub AAi31ldgTLmnEHpsI(ByVal e As FormEventArgs)
    

        ' The shared number picks the mode: 0 loads one employee's rows, 1 loads all undeleted
        ' rows with c1 and c2 shown, and 2 does the same with checkboxes and the quick-formula
        ' button. Any other number loads nothing.
        Select Case CInt(Vars("窗口传递参数数字"))
            Case 0
                Dim name As String =  Vars("窗口传递参数文本") 
                ' With no employee passed, the user is warned and the table is left unloaded.
                If name = "" then
                    MessageBox.Show("请先选择员工！")
                    Return
                End If 
                ' The passed text is inserted into the filter without quotes, next to the
                ' b.beDel=0 condition.
                Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "a.staffId=" & name & " and b.beDel=0"
                Tables(e.Form.Name & "_Table1").DataTable.Load()
            Case 1
                e.Form.Controls("c1").Visible = True
                e.Form.Controls("c2").Visible = True
                Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "b.beDel=0"
                Tables(e.Form.Name & "_Table1").DataTable.Load()
            Case 2
                e.Form.Controls("c1").Visible = False
                e.Form.Controls("c2").Visible = False
                e.Form.Controls("快速生成公式").Visible = True
                Tables(e.Form.Name & "_Table1").ShowCheckBox = True
                Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "b.beDel=0"
                Tables(e.Form.Name & "_Table1").DataTable.Load()
        End Select 
    
    
    End Sub


    Public Sub A7VGaJwoJEMupXzN1(ByVal e As Foxtable.ControlEventArgs)
        ' Year and month are read as integers from the 年 and 月 controls.
        Dim y1 As Integer = e.Form.Controls("年").value
        Dim m1 As Integer = e.Form.Controls("月").value
        ' For example, 2024 and 3 load in-service employees whose labour contract expires in March
        ' 2024, ordered by 员工编号.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " year(劳动合同到期日期)  = " & y1 & " and  month(劳动合同到期日期)  = " & m1 & " and 雇佣状态 = '在职' "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub


    Public Sub AZbhifgf401p19X3O(ByVal e As Foxtable.ControlEventArgs)
        ' This tooltip is shown here and removed by the HideToolTip handler that follows.
        e.Sender.ShowToolTip("此处填写本月计划新增数,单位个!")
    
    
    End Sub


    Public Sub A3CA4Ut2EmGHUCi4h(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    
    
    End Sub


    Public Sub AXKGSIgRCcvLMwEEu(ByVal e As Foxtable.ControlEventArgs)
        ' The remaining amount is computed only when this quarter's sales are non-zero; at zero
        ' the field keeps its old value. For example, 150 needed minus 90 sold leaves 60.
        If e.Form.Controls("今年当前季度销量").value <> 0 Then
            e.Form.Controls("季度增长30还需发货").value =e.Form.Controls("季度增长30需发货").value-e.Form.Controls("今年当前季度销量").value 
        End If 
    
    End Sub


    Public Sub AfC4dcFUzw1ul3Q1J(ByVal e As Foxtable.ControlEventArgs)
    
        ' The preview covers every row of 基础档案_员工, limited to six columns. Row 0 holds the
        ' captions and the data starts at row 1.
        Dim doc As PrintDoc = New PrintDoc()
        Dim rt As RenderTable = New RenderTable()


        ' 包含字段的表
        Dim dt As Table = Tables("基础档案_员工")
        ' 指定字段，以及顺序
        Dim cols As String() = New String() {"员工编号", "员工姓名", "部门代码", "性别", "雇佣状态", "人员类别"}


        ' 表格宽度
        rt.Width = "Auto"
        ' A table wider than the page is split across pages horizontally.
        rt.SplitHorzBehavior = SplitBehaviorEnum.SplitIfNeeded
        ' 设置字体
        rt.Style.Font = dt.Font
        ' 写入标题
        For i As Integer = 0 To cols.Length - 1
            rt.Cells(0, i).Text = cols(i)
            rt.Cells(0, i).Style.TextAlignHorz = AlignHorzEnum.Center
            ' 设置列宽
            rt.Cols(i).Width = dt.Cols(cols(i)).PrintWidth
            ' 设置数字、日期右对齐
            If dt.Cols(cols(i)).IsNumeric OrElse dt.Cols(cols(i)).IsDate Then
                rt.Cols(i).Style.TextAlignHorz = AlignHorzEnum.Right
            End If


            ' 循环读取数据
            For j As Integer = 0 To dt.Rows.Count - 1
                ' j + 1 skips the header row, so data row 0 lands in rendered row 1.
                rt.Cells(j + 1, i).Text = dt.Rows(j)(cols(i))
            Next
        Next


        rt.Style.GridLines.All = New LineDef(Color.Gray)
        rt.CellStyle.Spacing.All = 0.5
        rt.Rows(0).Style.TextAlignHorz = AlignHorzEnum.Center


        ' Marks the first row as a header group, so it repeats at the top of every printed page.
        rt.RowGroups(0, 1).Header = TableHeaderEnum.All


        doc.Body.children.Add(rt)


        ' 创建并显示打印预览
        doc.Preview()
    
    End Sub


    Public Sub A75i0v9Xd6L3ss3Qy(ByVal e As Foxtable.ControlEventArgs)
        ' Both the hospital and the department of the current market row must be filled before the
        ' patient form opens.
        if Tables("销售模块_工作台_我的市场").Current.Item("终端医院名称")="" or Tables("销售模块_工作台_我的市场").Current.Item("科室名称")="" then
            MessageBox.Show("添加患者档案必须先选择对应的科室!")
            return
        end if 
        Forms("销售模块_工作台_新增患者档案").Open()
       
    End Sub


    Public Sub A5iraO2QwH5bndHSs(ByVal e As Foxtable.ControlEventArgs)
    
        ' Builds the same six-column employee preview as the earlier print handler.
        Dim doc As PrintDoc = New PrintDoc()
        Dim rt As RenderTable = New RenderTable()


        ' 包含字段的表
        Dim dt As Table = Tables("基础档案_员工")
        ' 指定字段，以及顺序
        Dim cols As String() = New String() {"员工编号", "员工姓名", "部门代码", "性别", "雇佣状态", "人员类别"}


        ' 表格宽度
        rt.Width = "Auto"
        rt.SplitHorzBehavior = SplitBehaviorEnum.SplitIfNeeded
        ' 设置字体
        rt.Style.Font = dt.Font
        ' 写入标题
        For i As Integer = 0 To cols.Length - 1
            rt.Cells(0, i).Text = cols(i)
            rt.Cells(0, i).Style.TextAlignHorz = AlignHorzEnum.Center
            ' 设置列宽
            rt.Cols(i).Width = dt.Cols(cols(i)).PrintWidth
            ' 设置数字、日期右对齐
            If dt.Cols(cols(i)).IsNumeric OrElse dt.Cols(cols(i)).IsDate Then
                rt.Cols(i).Style.TextAlignHorz = AlignHorzEnum.Right
            End If


            ' 循环读取数据
            For j As Integer = 0 To dt.Rows.Count - 1
                rt.Cells(j + 1, i).Text = dt.Rows(j)(cols(i))
            Next
        Next


        rt.Style.GridLines.All = New LineDef(Color.Gray)
        rt.CellStyle.Spacing.All = 0.5
        rt.Rows(0).Style.TextAlignHorz = AlignHorzEnum.Center


        rt.RowGroups(0, 1).Header = TableHeaderEnum.All


        doc.Body.children.Add(rt)


        ' 创建并显示打印预览
        doc.Preview()
    
    End Sub


    Public Sub A8i1RT3OBPbARtnmt(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ShowToolTip("此处填写本月计划销量总金额,单位万!")
    
    
    End Sub


    Public Sub AYE4ZjPbUTpz60bdi(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    
    
    End Sub


    Public Sub AslBjGNAwbWE4X2gO(ByVal e As FormEventArgs)
        ' 窗口传递参数 年-医药类别
        Dim str As String = Vars("窗口传递参数文本")
        ' The shared text is expected as "year|drugType", for example "2024|畅迪". Taking index 1
        ' needs the separator to be present.
        e.Form.Controls("planYear").value = str.Split("|")(0)
        e.Form.Controls("drugType").value = str.Split("|")(1)
        Dim useYear As Integer = e.Form.Controls("planYear").value
        Dim strDrugType As String = e.Form.Controls("drugType").text
        Dim planSalesName As String
        If strDrugType = "畅迪" Then
            planSalesName = "销量计划数"
        ElseIf strDrugType = "畅皓" Then
            planSalesName = "销量计划数_畅皓"
        End If 
 
        Dim cols As String 
        ' The list holds name|width pairs. The loop adds sales1..sales12 and new1..new12, each at
        ' width 40.
        cols = "province|-1|city|-1|hospitalName|200|hospital_formerPlanSales|-1|hospital_formerActualSales|-1|officeName|-1|salesTotal|60|newTotal|60|"
        For i As Integer = 1 to 12 
            cols = cols & "sales" & i & "|40|" & "new" & i & "|40|"
        next 
        
        Dim planYear As String = useYear    ' 本年 
         
        Dim tb As Table = Tables(e.Form.Name & "_Table1")
        tb.SetColVisibleWidth(cols)

        For m As Integer = 1 To 12 
        

            
            tb.Cols("sales" & m).Caption = m & "月_销量"
            tb.Cols("new" & m).Caption = m & "月_新增"
        Next 
        tb.Cols("staffName").Caption = "员工姓名" 
        tb.Cols("province").Caption = "省" 
        tb.Cols("city").Caption = "市" 
        tb.Cols("hospitalName").Caption = "医院名称" 
        tb.Cols("officeName").Caption = "科室名称" 
        ' planYear is a string, and subtracting 1 converts it to a number. For example, 2024 gives
        ' "2023年计划销量(万元)".
        tb.Cols("hospital_formerPlanSales").Caption = (planYear-1)& "年计划销量(万元)" 
        tb.Cols("hospital_formerActualSales").Caption = (planYear-1)& "年预估销量(万元)" 
        tb.Cols("salesTotal").Caption = planYear & "年计划汇总_销量" 
        tb.Cols("newTotal").Caption = planYear & "年计划汇总_新增" 
        ' BuildHeader groups the captions at their underscores, so "1月_销量" and "1月_新增" sit under a
        ' shared "1月" header.
        tb.BuildHeader()
        ' Freezes the first three columns, province, city and hospitalName, while the monthly
        ' columns scroll.
        tb.Cols.Frozen = 3

        With Tables(e.Form.Name & "_Table1")

            .MergeMode = MergeModeEnum.Auto
            .MergeCols.Clear()
            .MergeCols.Add("province")
            .MergeCols.Add("city") 
            .MergeCols.Add("hospitalName")
            .MergeCols.Add("hospital_formerPlanSales")
            .MergeCols.Add("hospital_formerActualSales")
            ' MergeSort orders the rows so equal values sit next to each other and can merge.
            .MergeSort = "province,staffName,city,hospitalName"
            .AllowMerge = True
        End With
        ' Only rows with no staffId are loaded.
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "staffId is null"
        
        Tables(e.Form.Name & "_Table1").DataTable.Load()
    
    
    
    End Sub


    Public Sub A2RiefhbEFc7R8OGP(ByVal e As Foxtable.ControlEventArgs)
        ' Only a user for whom "是否固定资产保管人" returns true gets past this check; everyone else gets a
        ' message and nothing opens.
        If Functions.Execute("是否固定资产保管人") Then
          
        Else
             MsgBox("仅保管人有权限新增")
            Return
        End If
        Forms("固定资产管理_新增设备").Show()
    
    
    End Sub


    Public Sub AGyE5WSt0X5oibH47(ByVal e As Foxtable.ControlEventArgs)
        ' Passes the click on to the 协调专员保存并提交2 button.
        e.Form.Controls("协调专员保存并提交2").performClick()
    End Sub


    Public Sub ACSLbsGXby4F4bs5Y(ByVal e As Foxtable.ControlEventArgs)
        ' The guards stop on a missing row or a row already marked, so solveTime keeps its first
        ' value.
        If Tables(e.Form.Name & "_Table2").Current Is Nothing Then
            MsgBox("未选中行")
            Return
        End If 
        If Tables(e.Form.Name & "_Table2").Current.Item("status")="已处理" Then
            MsgBox("已经处理完毕了")
            Return
        end if 
        
        Tables(e.Form.Name & "_Table2").Current.Item("status")="已处理"
        Tables(e.Form.Name & "_Table2").Current.Item("solveTime")= Now
        ' The row is saved at once, so the new status reaches the database without a separate
        ' save.
        Tables(e.Form.Name & "_Table2").Current.Save
        MsgBox("已成功标记为已处理")
    
    End Sub


    Public Sub A7O0Hv9goUhIVlCl6(ByVal e As Foxtable.TreeViewEventArgs)
        '勾选顶级节点 子节点全部勾选
        Dim node = e.Node

        ' Every descendant takes the ticked node's checked state, and each descendant's parent
        ' is set to the same state.
        For Each item As WinForm.TreeNode In node.AllNodes
            item.Checked = node.Checked 
            item.ParentNode.Checked = node.Checked
        Next
    
    End Sub


    Public Sub AO7fRC5llJqLX937W(ByVal e As Foxtable.TreeViewEventArgs)
        Dim s As String

        ' The clicked node's check state is copied to all of its descendants before the names are
        ' collected.
        For Each item As WinForm.TreeNode In e.Node.AllNodes
            item.Checked = e.Node.Checked 
        Next 

        Dim tv As WinForm.TreeView =CType(e.Form.Controls("TreeView1"),WinForm.TreeView)

        ' Scans the whole tree, not just the clicked branch, so 权限 always lists every checked
        ' node.
        For Each item As WinForm.TreeNode In tv.AllNodes
            if item.Checked
                ' Each name is preceded by vbCrLf, so the text starts with a line break.
                s &= vbCrLf & item.Name
            end if 
    
        Next
        e.Form.Controls("权限").text = s

    
    End Sub


    Public Sub AQ957JVyQrr4j4nJ9(ByVal e As Foxtable.ControlEventArgs)
        With Tables(e.Form.Name & "_Table1")
            ' Loads every row that has an id, then shows the highest id first.
            .DataTable.LoadFilter = "id is not null"
            .DataTable.Load()
            .Sort  = "id desc"
        End With
    
    End Sub


    Public Sub A33d03Td2VUdSpLBA(ByVal e As Foxtable.ControlEventArgs)
        With Tables(e.Form.Name & "_Table1")
            ' Reloads with whatever LoadFilter the table already has.
            .DataTable.Load()
        End With
    End Sub


    Public Sub AZpQytqVfH2YGHgTj(ByVal e As FormEventArgs)
        ' On form load, this runs the 刷新数据 button's loading logic.
        e.Form.Controls("刷新数据").performClick()
    End Sub


    Public Sub Ac4ua3YxWBqvdNPSY(ByVal e As Foxtable.ControlEventArgs)
        ' A role that "简历库判断销售非销售" does not map to "销售" gets the sales-only message and stops
        ' here.
        If Functions.Execute("简历库判断销售非销售",  Tables("V招聘模块_招聘人才库").Current.Item("职位")) = "销售" then


            
        Else
            MsgBox("该状态仅支持销售")
            Return
        End If 
        ' Even for a sales role, the handler only reports that coordination alone may set this
        ' status, and it changes nothing.
        msgbox("不支持变更为【上岗考核中】,仅协调有该状态的修改权限")
        Return
    
    End Sub


End Module
