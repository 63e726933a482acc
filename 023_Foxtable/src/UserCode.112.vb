' Event handlers for several Foxtable forms. They validate or copy control values, build filter
' text, and reload or filter each form's grids, which are found by the form name plus a suffix
' such as "_Table1". Values pass between forms through `Vars` entries that are written before the
' next form is shown. Option Compare Text makes `=` and `>` string tests in this module ignore
' case.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode


    Public Sub AQ05m0eRTokV3xBj2(ByVal e As Foxtable.FormEventArgs)
        '需要首先打开市场安排总览窗口

        If Not Foxtable.Forms.Item("市场安排总览").opened Then
            MsgBox("需要首先打开市场安排总览窗口")
            Exit Sub
        End If

        With Tables.Item("市场安排总览_Table1")

            e.Form.Controls("省份").text = .Current("省份")
            e.Form.Controls("区域").text = .Current("区域")
            e.Form.Controls("经理").text = .Current("经理")

        End With

        '正式员工编号，不要前面是07，病将会计员工编号，明天就入职的员工编号加入
        '不是一行一行选的，合在一起选，方法是  in

        Tables.Item(e.Form.Name & "_Table1").DataTable.LoadFilter = _
            "雇佣状态 = '在职' and (职员身份 = '销售' or 员工编号 in ('03125','04940','05299','02639') ) And 员工编号 not In (Select 人员编号 from 管理模块_市场安排一览表 where 人员编号 is not null)"

        ' The filter keeps active staff who are sales or in the fixed ID list. The NOT IN subquery
        ' then drops anyone already listed in 管理模块_市场安排一览表, so people cannot be assigned twice.
        Tables.Item(e.Form.Name & "_Table1").DataTable.Load()

        Tables.Item(e.Form.Name & "_Table2").DataTable.LoadFilter = "状态 =16 Or 状态=17 Or 状态=18"
        Tables.Item(e.Form.Name & "_Table2").DataTable.Load()

        ' Current is non-null only when Table2 loaded at least one row, so Select(0) never runs on
        ' an empty grid.
        If Not Tables.Item(e.Form.Name & "_Table2").Current Is Nothing Then
            Tables.Item(e.Form.Name & "_Table2").Select(0)
        End If


    End Sub

    Public Sub AhZ700cbT3A4Praad(ByVal e As Foxtable.ControlEventArgs)
        ' 销售月度大目标 - 设置分数按钮 - 使用友


        Tables.Item("销售模块_管理计划").Current.Reject()
        ' Reject discards the unsaved edits to the current plan row before the form closes.
        e.Form.Close()

    End Sub

    Public Sub APUmt9436mK5e2MYK(ByVal e As Foxtable.ControlEventArgs)
        ' 天花板变动分数 - 金额 - 使用友


        Dim deposit As Decimal = e.Sender.value

        ' Zero and negative amounts pass. A positive value such as 50 sets e.Cancel and keeps the
        ' old value.
        If deposit > 0 Then

            MsgBox("该处押金不能为正值")
            e.Cancel = True
            Exit Sub
        End If


    End Sub

    Public Sub AcnoPo4MKQIDYfgVp(ByVal e As Foxtable.ControlEventArgs)
        '搜索员工信息 - TextBox1 - Change

        Dim searchName As String = e.Sender.text
        Dim sqlFilter As String
        For Each filterField In {"姓名", "工号", "部门", "归属部门名称"}
            ' Each field adds an OR clause with the search text's single quotes doubled. For the
            ' search "ab", the first pass gives " or 姓名 like '%ab%'".
            sqlFilter += $" or {filterField} like '%{searchName.Replace("'", "''")}%'"
        Next
        ' Trim removes the outer spaces, and Trim("o"c).Trim("r"c) strips the leading "or" so the
        ' first clause stands alone. The end of the string is "%'", so it is left untouched.
        sqlFilter = sqlFilter.Trim().Trim("o"c).Trim("r"c)
        Tables.Item(e.Form.Name & "_Table1").Filter = sqlFilter

    End Sub

    Public Sub AFIrMrHXcmKCVt40m(ByVal e As Foxtable.ControlEventArgs)
        '同步部门简称 - TextBox6 - Change

        e.Form.Controls("部门简称").value = e.Form.Controls("部门简称").text

    End Sub

    Public Sub AmHlsvUSrxWMfjC4Q(ByVal e As Foxtable.ControlEventArgs)
        '导入考试成绩 - 导入报销考试成绩 - 使用友

        Forms("代表管理_导入报销考试成绩").Show()

    End Sub

    Public Sub AuxBArQD2uHPAnhCY(ByVal e As Foxtable.TreeViewEventArgs)
        '设置下拉控件值 - TreeView1 - AfterSelect

        e.Form.DropDownBox.Value = CType(e.Node, CustomTreeNodeProperty).Name
        ' The selected node's Name becomes the dropdown value. Closing the dropdown immediately
        ' makes one click both pick and confirm.
        e.Form.DropDownBox.CloseDropdown()

    End Sub

    Public Sub Anavt55fktzZFSR0m(ByVal e As Foxtable.ControlEventArgs)
        '月度考勤表 - 使用友

        Forms("代表管理_销售月度考勤表").Show()

    End Sub

    Public Sub A2zvOOAcImXN1jO2c(ByVal e As Foxtable.ControlEventArgs)
        '设置取值 - 按钮10 - Click

        e.Sender.value = e.Sender.value.trim()

    End Sub

    ''' <summary>
    ''' The same text is escaped and matched against four columns joined by OR. For example, typing
    ''' a'b produces like '%a''b%' in every clause.
    ''' </summary>
    Public Sub AtKgb7oeYABCsyqOu(ByVal e As Foxtable.ControlEventArgs)
        'select地区 - TextBox1 - TextChanged

        Tables.Item(e.Form.Name & "_Table1").Filter = " 区域  Like '%" & Replace(e.Form.Controls("TextBox1").text & "", "'", "''") & "%'  or 城市  Like '%" & Replace(e.Form.Controls("TextBox1").text & "", "'", "''") & "%'  or 负责人姓名  Like '%" & Replace(e.Form.Controls("TextBox1").text & "", "'", "''") & "%'  or 代表姓名  Like '%" & Replace(e.Form.Controls("TextBox1").text & "", "'", "''") & "%'   "


    End Sub

    Public Sub Adk5R9kw57Lu2pvz9(ByVal e As Foxtable.ControlEventArgs)
        '已提交当前表 - GridPane2 - 使用友

        With Tables.Item(e.Form.Name & "_Table1")
            ' This only sets a filter on rows already loaded. Nothing is fetched again from the
            ' database.
            .filter = "status in ('提交','已初审') "
        End With


    End Sub

    Public Sub AjzwAy9K2L3xISPMr(ByVal e As Foxtable.FormEventArgs)
        '窗口加载 - 流程审核中心详细内容

        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

        '窗口传递参数数字 > 0

        If Vars.Var("窗口传递参数数字") > 0 Then

            ' Rows load only for a positive DLID passed through Vars. Otherwise the grid keeps
            ' whatever it already held.
            Tables.Item(e.Form.Name & "_Table1").DataTable.LoadFilter = "DispatchLists.DLID=" & Vars.Var("窗口传递参数数字")

            Tables.Item(e.Form.Name & "_Table1").DataTable.Load()

        End If

    End Sub

    Public Sub AoZqIDMRdM1Od5wHj(ByVal e As Foxtable.ControlEventArgs)
        'V 按钮214 - Click
        If Forms("V招聘模块_简历查看new").Controls("视频面试记录").text = "" Then
            MsgBox("请先填写面试记录")
        Else
            ' The clicked button's own Name is written as the status on the resume form. This
            ' happens only after the interview record there is non-empty.
            Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name
            e.Form.Close()
        End If
    End Sub

    Public Sub AdkKDXRCfdWrRR2UD(ByVal e As Foxtable.ControlEventArgs)
        '批量分隔联系电话 - 按钮24 - Click

        Dim t As Table = Tables.Item(e.Form.Name & "_Table1")
        Dim num As Integer = 0
        Forms.Item("进度条").Open()

        Dim pb As Foxtable.WinForm.ProgressBar = Forms.Item("进度条").Controls.Item("ProgressBar1")
        ' The bar's Maximum equals the row count, and each row adds 1. The bar is therefore full
        ' when the loop ends.
        pb.Maximum = t.Rows.Count
        pb.Minimum = 0
        pb.value = 0

        For Each r As Row In t.Rows

            ' Only the text before the first "@" is kept, so "abc@def" becomes "abc". Values with
            ' no "@" are left as they are. Each row is saved as soon as it changes.
            r.Item("联系电话") = r.Item("联系电话").[split]("@")(0)
            r.Save()

            pb.value = pb.value + 1

        Next
        Forms.Item("进度条").Close()

    End Sub

    Public Sub AjqrK08vYMvESDKIP(ByVal e As Foxtable.ControlEventArgs)
        '开发 - 按钮5 - Click

        Tables.Item(e.Form.Name & "_Table4").Current("开发状态") = "已开发"
        Tables.Item(e.Form.Name & "_Table4").Current.Save()

    End Sub

    Public Sub ATQZXeCDT9ZXhmPGZ(ByVal e As Foxtable.ControlEventArgs)
        ' 问题库 更改问题类型
        ' DataEvent

        With Tables.Item(e.Form.Name & "_table2")

            ' The sender stays editable only while table2 has no detail rows. Any rows lock it and
            ' show a tooltip for 2000 ms.
            If .Count = 0 Then
                e.Sender.ReadOnly = BooleanEnum.[False]
            Else
                e.Sender.ReadOnly = BooleanEnum.[True]
                e.Sender.ShowToolTip("存在清单明细,已锁定", 2000)
            End If
        End With
    End Sub

    Public Sub A1iIQlg1VGB6uEQhh(ByVal e As Foxtable.ControlEventArgs)
        '查询档案 - 按钮8 - Click

        Dim filter As String

        With e.Form.Controls("文件名称")

            ' Every non-empty control adds a LIKE clause, with quotes doubled and Nothing turned
            ' into text by `& ""`.
            If Not .Value Is Nothing Then
                filter = " 文件名称 like '%" & Replace(.Value & "", "'", "''") & "%'  "


            End If

        End With

        With e.Form.Controls("存放处")

            If Not .Value Is Nothing Then

                ' While filter is still Nothing, `filter > ""` is false, so no " And " is added
                ' before the first clause. Every later clause gets one.
                If filter > "" Then
                    filter = filter & " And "
                End If

                filter = filter & " 存放处 like '%" & Replace(.Value & "", "'", "''") & "%'"


            End If

        End With

        With e.Form.Controls("录入时间")

            If Not .Value Is Nothing Then

                If filter > "" Then
                    filter = filter & " And "
                End If

                filter = filter & " 录入时间 like '%" & Replace(.Value & "", "'", "''") & "%'"


            End If

        End With

        With e.Form.Controls("归档人")

            If Not .Value Is Nothing Then

                If filter > "" Then
                    filter = filter & " And "
                End If

                filter = filter & " 归档人 like '%" & Replace(.Value & "", "'", "''") & "%'"


            End If

        End With

        With e.Form.Controls("归档日期")

            If Not .Value Is Nothing Then

                If filter > "" Then
                    filter = filter & " And "
                End If

                filter = filter & " 归档日期 like '%" & Replace(.Value & "", "'", "''") & "%'"


            End If

        End With

        With e.Form.Controls("档案编号")

            If Not .Value Is Nothing Then

                If filter > "" Then
                    filter = filter & " And "
                End If

                filter = filter & " 档案编号 like '%" & Replace(.Value & "", "'", "''") & "%'"


            End If

        End With

        With e.Form.Controls("原件")

            If Not .Value Is Nothing Then

                If filter > "" Then
                    filter = filter & " And "
                End If

                filter = filter & " 原件 like '%" & Replace(.Value & "", "'", "''") & "%'"


            End If

        End With

        With e.Form.Controls("存储介质")

            If Not .Value Is Nothing Then

                If filter > "" Then
                    filter = filter & " And "
                End If

                filter = filter & " 存储介质 like '%" & Replace(.Value & "", "'", "''") & "%'"


            End If

        End With

        With e.Form.Controls("操作员")

            If Not .Value Is Nothing Then

                If filter > "" Then
                    filter = filter & " And "
                End If

                filter = filter & " 操作员 like '%" & Replace(.Value & "", "'", "''") & "%'"


            End If

        End With

        With e.Form.Controls("状态")

            If Not .Value Is Nothing Then

                If filter > "" Then
                    filter = filter & " And "
                End If

                filter = filter & " 状态 like '%" & Replace(.Value & "", "'", "''") & "%'"


            End If

        End With


        ' The combined conditions go to LoadFilter, so the archive rows are fetched again from the
        ' database, not just hidden.
        Tables.Item("行政模块_档案管理_table5").DataTable.LoadFilter = filter

        Tables.Item("行政模块_档案管理_table5").DataTable.Load()

    End Sub

    Public Sub Az9Vv3bVE3THNI3G3(ByVal e As Foxtable.ControlEventArgs)
        '默认 - 窗口加载
        e.Form.Controls("屏蔽离职销售员").checked = False
        '代表主表的数据重新加载
        Tables.Item(e.Form.Name & "_Table33").DataTable.LoadFilter = " 职员身份= '销售' and 雇佣状态='在职' "
        Tables.Item(e.Form.Name & "_Table33").DataTable.Load()
        ' The grid is reloaded with active sales staff, then RepeatFilter is applied on 员工姓名, then
        ' the rows are sorted by name in descending order.
        Tables.Item(e.Form.Name & "_Table33").RepeatFilter("员工姓名")
        Tables.Item(e.Form.Name & "_Table33").Sort = "员工姓名 desc"
        ' Table44 shows only rows with a null id until some other handler changes its filter.
        Tables.Item(e.Form.Name & "_Table44").Filter = "id is null"

    End Sub

    Public Sub A4X9hRVCDj4T7YekW(ByVal e As Foxtable.ControlEventArgs)
        '开仓过账结存 - 按钮97 - Click

        Forms("销售模块_从三级分销创建库存").Show()

    End Sub

    Public Sub AjhaqGa3yEP9e2BPP(ByVal e As Foxtable.ControlEventArgs)
        '节点排序 - 树右键 - 菜单项1 - ItemClick
        Dim tree As Foxtable.WinForm.TreeView = e.Form.Controls.Item("treeview1")

        If tree.SelectedNode Is Nothing Then
            MsgBox("请先选择要进行排序的节点")
            Exit Sub
        End If

        ' The node name and the calling form's name are stored in Vars before the sort form is
        ' shown, so that form can read them.
        Vars.Var("窗口传递参数文本") = CType(tree.SelectedNode, CustomTreeNodeProperty).Name
        Vars.Var("传递窗口名称") = e.Form.Name
        Forms("招聘模块_AI评估_问题管理_调整排序").show

    End Sub

    Public Sub ACVLiQzp7XmBAl7uB(ByVal e As Foxtable.ControlEventArgs)
        '市场 - 按钮10 - Click

        Vars.Var("窗口传递参数数字") = 1
        ' The value 1 is placed in Vars before the selection form is shown.
        Forms("销售模块_提成特殊计算规则配置_市场科室选择").show

    End Sub

    Public Sub AK01edrqGCi0roa4T(ByVal e As Foxtable.ControlEventArgs)
        '查询员工信息 - TextBox2 - Change

        Dim searchName As String = e.Sender.text
        Dim sqlFilter As String
        For Each filterField In {"员工编号", "员工姓名", "公司邮箱"}
            sqlFilter += $" or {filterField} like '%{searchName.Replace("'", "''")}%'"
        Next
        sqlFilter = sqlFilter.Trim().Trim("o"c).Trim("r"c)
        Tables.Item(e.Form.Name & "_Table1").Filter = sqlFilter

    End Sub

    Public Sub AmXwKcZG9H9Majncw(ByVal e As Foxtable.ControlEventArgs)
        '查询 - 按钮28 - DataEvent

        e.Form.Controls("button3").performClick

    End Sub

    Public Sub AiYOF7ar3p6F9WIF9(ByVal e As Foxtable.ControlEventArgs)
        ' 按钮 - Click
        Vars.Var("窗口传递参数文本") = e.Form.Name & "|device_id|" & e.Form.Controls("device_id").text
        ' The passed text joins the form name, the column and the value with "|". A form X and a
        ' device D1 give "X|device_id|D1".
        Functions.Execute("打开窗口通用方法", "生产_电力监控_报表_选择设备", 1)
    End Sub

    Public Sub A1KrmmAN1Rl1JwRtK(ByVal e As Foxtable.ControlEventArgs)
        ' 年中 - 按钮21
        ' Click

        Tables.Item(e.Form.Name & "_table1").DataTable.LoadFilter = " 状态 = '暂存' "
        Tables.Item(e.Form.Name & "_table1").DataTable.LoadOrder = " 工号 asc "
        Tables.Item(e.Form.Name & "_table1").DataTable.Load()
        ' The grid reloads only 暂存 rows, ordered by 工号 ascending, and the hint label is updated to
        ' match.
        e.Form.Controls("提示").text = "*当前检索列表为所有未提交人员"
    End Sub

End Module
