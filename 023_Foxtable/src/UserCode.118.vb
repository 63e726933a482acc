' Event handlers for the controls and forms of several windows, each receiving the event's form
' and sender and acting through the shared table, form, variable and function collections. Most
' handlers find their grid by joining the form name to a table suffix, so they work in any window
' built with that naming. Some pass values between windows through shared variables set before a
' form opens, and the employee-number variable set in the email handler is the one the load
' handler near the end reads back. Filtering handlers build a load condition, reload the data
' table and then sort it.
Option Compare Text

Partial Public Module UserCode

    Public Sub AHJDC8iD97d3zxBih(ByVal e As Foxtable.ControlEventArgs) '事件间隔7号到5号预计用药时间 Control_Changed


        ' Each count is turned into days at 7 days per unit for the first three items, 14 for the
        ' fourth and 21 for the fifth. For example, one unit of 畅迪1号 and two of 畅迪4号 give 7 + 28 =
        ' 35 days after 日期.
        e.Form.Controls("预计用药时间").value = e.Form.Controls("日期").value.adddays((e.Form.Controls("畅迪1号").value * 7) + (e.Form.Controls("畅迪2号").value * 7) + (e.Form.Controls("畅迪3号").value * 7) + (e.Form.Controls("畅迪4号").value * 14) + (e.Form.Controls("畅迪5号").value * 21))

        e.Form.Controls("总数量").value = e.Form.Controls("畅迪1号").value + e.Form.Controls("畅迪2号").value + e.Form.Controls("畅迪3号").value + e.Form.Controls("畅迪4号").value + e.Form.Controls("畅迪5号").value


    End Sub

    Public Sub AwexhvEPm2HX6ni7z(ByVal e As Foxtable.ControlEventArgs)
        Dim table As Foxtable.Table = FoxTable.OO_00oOO.Tables(e.form.Name + "_Table1")


        If table.current Is Nothing Then
            MsgBox("请选中要删除的列")
            Return
        End If
        ' The last row cannot move down, so the handler stops here before trying to move it.
        If table.current.index = table.Rows.Count - 1 Then
            MsgBox("当前行已经是最底层了")
            Return
        End If

        Dim lockNum As Integer = e.form.controls("lockNum").value
        ' Rows whose index is below the lockNum value are treated as locked and cannot be moved.
        ' With lockNum 3, rows 0 to 2 stay where they are.
        If table.current.Index < lockNum Then
            MsgBox("当前列已锁定,无法下移", MsgBoxStyle.OkOnly)
            Return
        End If
        With table
            ' The current row is moved to the position one below where it is now.
            .Current.Move(.Position + 1)
        End With

    End Sub
    Public Sub AO8GgD25gYMFOjPpk(ByVal e As Foxtable.ControlEventArgs) '跳转_薪资模块_薪资管理 Button_ButtonClick
        ' The form opens only when this function returns True for the given key. Otherwise the
        ' user gets a message instead.
        If FoxTable.Oo_00oOO.Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
            FoxTable.Oo_00oOO.Forms("薪资模块_工资项目管理").Show(Int32.MaxValue, Int32.MaxValue)
        Else
            MsgBox("你没有权限")
        End If

    End Sub

    Public Sub AJTedpFQLzBExpXqx(ByVal e As Foxtable.ControlEventArgs)
        ' This clicks the 筛选 button from code, so its own handler runs the filter again.
        e.Form.Controls("筛选").PerformClick()
    End Sub

    Public Sub ATzi8lvbmI4mNRSZN(ByVal e As Foxtable.ControlEventArgs) '信息导入按钮 ButtonClick
        ' The import form reads this shared variable to know which table to fill, so it must be
        ' set before the form opens.
        FoxTable.OO_00oOO.Vars.Var("通用模块_数据导入_表名") = "商务模块_商业流向数据_临时表"
        FoxTable.OO_00oOO.Forms("通用模块_数据导入").Open(Int32.MaxValue, Int32.MaxValue)

        e.Form.Controls(e.Sender.name).image = FoxTable.OO_00oOO.GetImage("select.png")
    End Sub

    Public Sub AWy3cn85Oc46AVQud(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Foxtable.DataTable = Foxtable.OO_00oOO.Tables(e.Form.Name & "_table4").DataTable
        ' LoadPage is zero-based, so page 0 is the first page, and the label then shows 1 out of
        ' TotalPages.
        dt.LoadPage = 0
        dt.Load()
        e.Form.Controls("Label1").Text = 1 & "/" & dt.TotalPages
        dt = Nothing
    End Sub

    Public Sub AQZYzFhTNNQee1xKu(ByVal e As Foxtable.ControlEventArgs) '筛选 Click
        If e.Form.Controls("orderCreateDateStart").value Is Nothing Then
            MsgBox("订单创建日期不能为空")
            Exit Sub
        End If
        Dim table As Foxtable.Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1")

        ' The rowView column is added to the data table only when it is missing. This keeps
        ' repeated filtering from adding it twice.
        If table.Cols.Contains("rowView") Then
        Else
            table.DataTable.DataCols.Add("rowView", GetType(Integer))

        End If

        Dim sqlList As New List(Of String)
        ' These three conditions are always present, so the filter is never empty even when every
        ' date box is blank.
        sqlList.Add("g.id Is not null")
        sqlList.Add("od.beDel = 0")
        sqlList.Add("o.beDel = 0")
        Dim name() As String = New String() {"orderCreateDateStart", "orderCreateDateEnd", "orderPayDateStart", "orderPayDateEnd"}
        Dim colName() As String = New String() {"o.orderCreateTime > ", "o.orderCreateTime < ", "o.orderPayTime >", "o.orderPayTime < "}

        ' The name and colName arrays are matched by index, and a blank date box adds no
        ' condition. An upper bound (a condition containing "<") is moved one day later, so rows
        ' created on the end date itself are still included.
        For i = 0 To name.Length - 1
            If e.Form.Controls(name(i)).value Is Nothing Then Continue For
            If colName(i).Contains("<") Then
                sqlList.Add(colName(i) & "'" & e.Form.Controls(name(i)).value.adddays(1) & "'")
            Else
                sqlList.Add(colName(i) & "'" & e.Form.Controls(name(i)).value & "'")
            End If
        Next
        Dim status As String = e.Form.Controls("status").text
        ' An empty status or 全部 adds no status condition. 非关闭 leaves out closed trades, and any
        ' other value must match exactly, with single quotes doubled.
        If status = "" Or status = "全部" Then

        ElseIf status = "非关闭" Then
            sqlList.Add("o.status <> '交易关闭'")
        Else
            sqlList.Add("o.status = '" & status.Replace("'", "''") & "'")
        End If

        ' Conditions are joined with " and ". With only a start date and status 全部, the filter is
        ' the three fixed conditions plus the create-time lower bound.
        table.DataTable.LoadFilter = Join(sqlList.ToArray, " and ")
        table.DataTable.Load()
        table.Sort = "createTime desc,orderPayTime desc,orderId asc,beFree asc"

    End Sub


    Public Sub AGLEGFZpoWaNbiAFk(ByVal e As Foxtable.ControlEventArgs) '打开业务_绩效_调整_更多 Button_ButtonClick
        FoxTable.OO_00oOO.Functions.Execute("打开窗口通用方法", "系统_账号密码管理_审计日志", 1)
    End Sub
    Public Sub AjAiL448iJcmeKiVa(ByVal e As Foxtable.ControlEventArgs)



        Foxtable.OO_00oOO.Tables("行政模块_档案管理_Table6").AddNew()
        ' AddNew makes the new row current, so these assignments fill the new 借出 record. After
        ' that, the selected item in Table5 is marked as lent out before the registration form
        ' opens.
        Foxtable.OO_00oOO.Tables("行政模块_档案管理_Table6").Current("操作方式") = "借出"
        Foxtable.OO_00oOO.Tables("行政模块_档案管理_Table6").Current("状态") = "未结"
        Foxtable.OO_00oOO.Tables("行政模块_档案管理_Table5").Current("状态") = "借出"
        Foxtable.OO_00oOO.Forms("行政模块_档案管理_操作登记").Open(Int32.MaxValue, Int32.MaxValue)

    End Sub
    Public Sub AcjWSjnYE1QbNTU8n(ByVal e As Foxtable.ControlEventArgs) 'ToEmail_ButtonClick

        If Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table2").Current Is Nothing Then
            MsgBox("未选中行")
            Exit Sub
        End If
        If Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table2").Current("公司邮箱") = "" Then
            MsgBox("公司邮箱为空格,请先开通邮箱")
            Exit Sub
        End If
        ' The employee number is passed through this shared variable, which the load handler near
        ' the end copies into its 员工编号 box.
        FoxTable.OO_00oOO.Vars.Var("窗口传递参数文本") = FoxTable.OO_00oOO.Tables(e.Form.Name & "_" & "Table2").Current("员工编号")

        Foxtable.OO_00oOO.Forms("系统_发送入职通知云信").Show(Int32.MaxValue, Int32.MaxValue)
    End Sub
    Public Sub AVCKrjDoLjUVzPJXS(ByVal e As Foxtable.ControlEventArgs) '跳转通用模块_组织架构_选择 Button_ButtonClick
        ' The selection form reads these three variables: the window that receives the choice, the
        ' field the value comes from, and the control field that takes it.
        FoxTable.OO_00oOO.Vars.Var("通用模块_传递窗口名称") = "代表管理_考勤通报管理"
        FoxTable.OO_00oOO.Vars.Var("通用模块_传递数据来源字段") = "部门代码"
        FoxTable.OO_00oOO.Vars.Var("通用模块_传递控件接收字段") = "所属部门代码"
        Foxtable.OO_00oOO.Forms("通用模块_组织架构_选择").Open(Int32.MaxValue, Int32.MaxValue)

    End Sub
    Public Sub A9XTsXu7IuyfkgOQK(ByVal e As Foxtable.ControlEventArgs) ' 未关联库存点的三级分销 Button_ButtonClick
        ' When this function returns True, the click is ignored and the form does not open.
        If FoxTable.OO_00oOO.Functions.Execute("ZM禁止连击") Then Exit Sub
        Foxtable.OO_00oOO.Forms("销售模块_畅皓_查看未关联库存点的三级分销").Show(Int32.MaxValue, Int32.MaxValue)


    End Sub
    Public Sub ANAn9Ejrvk0lLSJ84(ByVal e As Foxtable.ControlEventArgs) '关闭 Button_ButtonClick
        e.Form.Close()

    End Sub

    Public Sub ANyySTosKxAORky7R(ByVal e As Foxtable.ControlEventArgs) '动态添加年份 Load
        Dim currentYear As Integer = Now.Year
        Dim YearRng As String = ""
        For i = Now.Year To 2023 Step -1
            ' The loop runs from the current year down to the fixed lower year. Each year is
            ' written with a "|" before it, so the newest year comes first in the combo list.
            YearRng = YearRng & "|" & i
        Next
        e.Sender.ComboList = YearRng
    End Sub


    Public Sub AeiCUIkS8VVqstqcZ(ByVal e As Foxtable.ControlEventArgs)
    End Sub

    Public Sub A0pz61yrKpuKH5TRK(ByVal e As Foxtable.ControlMouseEventArgs) '禁止复制粘贴 MouseDown
        ' An empty context menu replaces the default one, and turning shortcuts off blocks copy
        ' and paste from the keyboard as well.
        e.Sender.Basecontrol.ContextMenu = New ContextMenu
        e.Sender.BaseControl.ShortcutsEnabled = False

    End Sub
    Public Sub AXFbdCtaLPZPw0fRf(ByVal e As Foxtable.ControlEventArgs) '看板筛选直属未完成

        ' The handler acts only when the value is 1. Setting it back to 0 can fire the change
        ' event again, but the value is then no longer 1, so the reload does not repeat.
        If e.Sender.value = 1 Then
            Dim tb As Foxtable.Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1")
            tb.DataTable.LoadFilter = "1=1"
            tb.DataTable.Load()
            e.Sender.value = 0
            tb.Sort = "createTime desc"
        End If
    End Sub
    Public Sub AnzZCTUhLAIA9Adsw(ByVal e As Foxtable.ControlEventArgs) ' 筛选 Click
        Dim location As String = e.Form.Controls("location").Value
        If location = "" Then '为空时会发生一些不可预料的后果
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").DataTable.LoadFilter = "beDel=0"
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").DataTable.Load
        Else
            ' The location text is matched anywhere in the field. Single quotes are doubled so
            ' they stay part of the LIKE pattern.
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").DataTable.LoadFilter = "beDel=0 and location like '%" & location.Replace("'", "''") & "%'"
            Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").DataTable.Load
        End If

    End Sub
    Public Sub AxqjmXMpnwaJFhwNN(ByVal e As Foxtable.ControlEventArgs) 'nextItem 下一个 Button_ButtonClick
        Static lastClick As DateTime
        ' lastClick is Static, so it keeps its value between calls. It is updated even when a
        ' click is ignored, which means clicks less than 500 ms apart keep being dropped.
        Dim TimeSpa = DateTime.Now - lastClick
        lastClick = DateTime.Now
        If TimeSpa.TotalMilliseconds < 500 Then Exit Sub

        Dim sourceWindow As String = e.Form.Controls("sourceWindow").text
        Dim sourceTable As String = e.Form.Controls("sourceTable").text
        If FoxTable.OO_00oOO.Forms(sourceWindow).Opened = False Then MsgBox("源窗口已关闭,当前窗口失效,请关闭") : Exit Sub

        Dim table As Foxtable.Table = FoxTable.OO_00oOO.Tables(sourceTable)
        If table.Current.Index = table.Rows.Count - 1 Then
            MsgBox("已经是最后一个了")
            Exit Sub
        End If
        ' Moving the source table's position selects the next row. Its staffId is then copied
        ' over, and button1 is clicked to load that employee.
        table.Position += 1
        e.Form.Controls("staffId").text = table.Current("staffId")
        e.Form.Controls("button1").performClick()

    End Sub
    Public Sub Ac0A8rCjrXiwKGmQB(ByVal e As Foxtable.ControlEventArgs) '重置筛选 Click
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").Filter = ""

    End Sub
    Public Sub A2wX6yhFfL9e3Jsyg(ByVal e As Foxtable.ControlEventArgs) '单页类触发

        Foxtable.OO_00oOO.Tables("销售模块_学术资料_Table1").DataTable.LoadFilter = "分类 ='单页类'"
        Foxtable.OO_00oOO.Tables("销售模块_学术资料_Table1").DataTable.Load()
        Foxtable.OO_00oOO.Tables("销售模块_学术资料_Table1").Sort = "主题"


    End Sub
    Public Sub AR0bH7AGnO0KdGRX0(ByVal e As Foxtable.FormEventArgs) '载入窗口有参数时 Load
        e.Form.Controls("员工编号").text = FoxTable.OO_00oOO.Vars.Var("窗口传递参数文本")
    End Sub
    Public Sub AZGqPpPUsBcgBncO0(ByVal e As Foxtable.ControlEventArgs) '新增科室会议 Button_ButtonClick
        Foxtable.OO_00oOO.Forms("市场推广会议模块_新增科室会议").Show(Int32.MaxValue, Int32.MaxValue)

    End Sub
    Public Sub AgnN6PfvuxyNZf6BZ(ByVal e As Foxtable.ControlEventArgs)

        Dim sd As New SaveFileDialog


        sd.Filter = "Excel文件|*.xls"

        Dim stt As New Foxtable.SaveExcelFlags
        ' The export includes row numbers and cell styles, and only visible rows and columns are
        ' written.
        stt.RowNumber = True
        stt.CellStyle = True
        stt.VisibleOnly = True
        If sd.ShowDialog() = DialogResult.OK Then

            Foxtable.OO_00oOO.Tables(e.Form.Name & "_" & "Table1").SaveExcel(sd.FileName, "Sheet1", stt)
            ' After saving, the file is started as a process so it opens in the program the system
            ' uses for it.
            Dim p As New Foxtable.Process
            p.File = sd.FileName
            p.Start()
        End If

    End Sub
    Public Sub AevNbmOPJ7DXH1kAg(ByVal e As Foxtable.ControlEventArgs) '申请修改 Button_ButtonClick
        Dim ctrls() As String = {"毕业日期", "个人邮箱", "个人电话", "户籍住址", "户口性质", "家庭住址", "紧急联系人称谓", "紧急联系人地址", "紧急联系人电话", "紧急联系人姓名", "所学专业", "通讯地址", "性别", "学历", "学位", "学校", "员工姓名", "证件号码", "证件类别", "证件期限截止时间", "政治面貌", "民族", "婚姻状况"}
        ' Every personal-info control in the list is made editable. Then the edit button is turned
        ' off while the save buttons are turned on.
        For Each ctrl As String In ctrls
            e.Form.Controls(ctrl).enabled = True
        Next
        e.Form.Controls("按钮保存").enabled = True
        e.Form.Controls("Button3").enabled = True
        e.Form.Controls("按钮编辑").enabled = False
        e.Form.Controls("Button2").enabled = True
    End Sub

    Public Sub AnNocaKYCxg2kh0lH(ByVal e As Foxtable.ControlEventArgs) '增加一类 Button_ButtonClick

        Foxtable.OO_00oOO.Forms("行政模块_档案管理_增加一类").Open(Int32.MaxValue, Int32.MaxValue)

    End Sub

    Public Sub AVaEbd6sX2etBZTdD(ByVal e As Foxtable.ControlEventArgs) '删除当前行 ButtonClick
        Dim table As Foxtable.Table = e.Form.Controls("Table1").Table
        Dim fileName As String = e.Form.Controls("TextBox1").value
        Dim category As String = e.Form.Controls("ComboBox1").value
        ' A row is deleted only when both the file name and the category have values. Otherwise
        ' nothing happens.
        If fileName = "" OrElse category = "" Then Return
        If table.Current IsNot Nothing Then table.Current.Delete

    End Sub
    Public Sub AZs6oOpbRuVqCP2Uo(ByVal e As Foxtable.ControlEventArgs)
        ' This shows the format hint, and the handler below hides it again.
        e.Sender.ShowToolTip("例:XX银行XX省XX市分行XX支行")
    End Sub
    Public Sub AXYG9c4eFMBj00yyJ(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.hideToolTip()
    End Sub


End Module
