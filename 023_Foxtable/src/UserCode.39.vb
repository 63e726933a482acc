' Event handlers for Foxtable forms. They total expense inputs, open links and files, load or
' filter the tables named after each form, import Excel sheets into a table, and validate entries
' before clicking other buttons. Several handlers write into Vars.Var and then open another form,
' and that form's handlers read the same keys. This is how forms pass parameters to each other, so
' the variable must be set before the form opens. Option Compare Text makes string comparisons
' with = and Select Case ignore case, and this includes the control-name match below.
Option Compare Text
Imports Foxtable
Imports System.Data.OleDb
Imports System.Web
Partial Public Module UserCode

    ''' <summary>
    ''' Recomputes the reimbursement total whenever one of the listed inputs changes, then copies
    ''' that total into all four approval amounts as their default.
    ''' </summary>
    Sub Az9nhoFcu8vJ3Sxmj(ByVal e As Foxtable.ControlEventArgs)
        '定义名称
        Dim CKinput1 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("差旅费")
        Dim CKinput2 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("上月扣款")
        Dim CKinput3 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("电话费")
        Dim CKinput4 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("培训费用")
        Dim CKinput5 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("市内交通")
        Dim CKinput6 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("其他")
        Dim CKinput11 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("维护费_办事处房租")
        Dim CKinput12 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("维护费_办事处押金")
        Dim CKinput13 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("维护费_市场维护费")
        Dim CKinput7 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("一级营销中心审核金额")
        Dim CKinput8 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("二级财务专员审核金额")
        Dim CKinput9 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("三级财务主管审核金额")
        Dim CKinput10 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("出纳实际支付金额")

        Dim CKinput14 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("非凭卡消费金额")
        Dim CKinput15 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("餐费补助")
        Dim CKDDC As Foxtable.WinForm.NumericComboBox = e.Form.Controls("市内交通标准")
        Dim CKDHF As Foxtable.WinForm.NumericComboBox = e.Form.Controls("电话费标准")
        Dim CK总合计 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("合计")
        Dim CK百分比 As Foxtable.WinForm.NumericComboBox = e.Form.Controls("百分比")
        ' Only the listed control names trigger the work, so editing an approval amount does not
        ' overwrite the others.
        Select Case e.Sender.Name
            Case "差旅费", "上月扣款", "电话费", "培训费用", "市内交通", "其他", "维护费_办事处房租", "维护费_办事处押金", "维护费_市场维护费", "非凭卡消费金额", "餐费补助"
                ' Val turns a blank box into 0, so empty fields add nothing. For example, 差旅费 100
                ' and 电话费 50 with the rest blank give "150.00". 非凭卡消费金额 is not part of the sum,
                ' but changing it still reruns the percentage below.
                CK总合计.Value = Format(Val(CKinput1.Text) + Val(CKinput2.Text) + Val(CKinput3.Text) + Val(CKinput4.Text) + Val(CKinput5.Text) + Val(CKinput6.Text) + Val(CKinput11.Text) + Val(CKinput12.Text) + Val(CKinput13.Text) + Val(CKinput15.Text), "0.00")
                CKinput7.Value = CK总合计.Value '让一级财务审核金额默认为合计数
                CKinput8.Value = CK总合计.Value '让二级财务审核金额默认为合计数
                CKinput9.Value = CK总合计.Value '让三级财务审核金额默认为合计数
                CKinput10.Value = CK总合计.Value '让出纳实际支付金额默认为合计数
                ' This is a plain ratio, not multiplied by 100. Example: 50 / 200 gives "0.25".
                ' A zero or blank 市场维护费 gives 0 instead of a ratio.
                If Val(CKinput13.Text) <> 0 Then
                    CK百分比.Value = Format(Val(CKinput14.Text) / Val(CKinput13.Text), "0.00")
                Else
                    CK百分比.Value = 0
                End If
        End Select
    End Sub

    Sub A1Lvj3gONHlmzNjFC(ByVal e As Foxtable.ControlEventArgs)
        Dim link As String = e.Form.Controls("accountLink").text.trim
        If link = "" Then
            MsgBox("当前链接为空")
            Exit Sub
        Else
            If link.Contains("http") Then
            Else
                MsgBox("请先在链接头部添加http://或者https://")
                Exit Sub
            End If
        End If

        '对象程序类实例化
        Dim objProcess As New Foxtable.Process
        '设置程序名
        objProcess.File = link
        ' Hands the link to the operating system, which opens it with the default handler, usually
        ' the browser.
        objProcess.Start()
    End Sub

    Sub A5mGj8l4VlvZhUVGp(ByVal e As Foxtable.ControlEventArgs)
        ' The date must be present and not later than today before any query runs.
        If e.Form.Controls("选择日期").value Is Nothing Then
            MsgBox("请选择日期")
            Exit Sub
        End If
        If e.Form.Controls("选择日期").value > DateTime.Now.Date Then
            MsgBox("日期错误")
            Exit Sub
        End If
        ' The target table is found by convention as the form name plus "_Table2".
        Dim objTable As Table = Tables(e.Form.Name & "_Table2")
        Dim current As DateTime
        current = e.Form.Controls("选择日期").value
        ' Loads one calendar day. createTime must be strictly after the chosen midnight and
        ' strictly before the next midnight, and the query also limits status, sType and the 职员身份
        ' of the joined table.
        objTable.DataTable.LoadFilter = "a.createTime > '" & current & "' and a.createTime < '" & current.AddDays(1) & "' And a.status <> 1 And a.sType = 'signin' and b.职员身份 = '销售' "
        objTable.DataTable.Load
    End Sub

    Sub ARAUn2YhflN1jizuU(ByVal e As Foxtable.TabPageChangingEventArgs)
        ' Index 7 is the eighth tab page. Records are fetched only when switching to it with a
        ' non-zero resourceId, so new unsaved entries skip the query.
        If e.NewIndex = 7 And e.Form.Controls("resourceId").Value <> 0 Then
            e.Form.Controls("操作记录").text = Functions.Execute("查询记录", e.Form.Controls("resourceId").Value)
        End If
    End Sub

    Sub AI8iGBj9GYQfbtKp9(ByVal e As Foxtable.ControlEventArgs)
        Forms("内勤模块_办事处管理_新增办事处").Open()
    End Sub

    Sub AR4FmY0ecyhL6D0tY(ByVal e As Foxtable.ControlEventArgs)
        ' The text is a run of column-name and width pairs separated by "|". It is applied in one
        ' call to the form's Table1.
        Dim objText As String = "员工编号|50|员工姓名|70|职员身份|40|状态|50|发放情况|40|基本工资|40|计薪天数|40|缺勤应扣|60|病假天数|40|病假工资|40|考勤罚扣|40|工资调整|40|平时加班小时|40|周末加班小时|40|国定加班小时|40|加班工资|60|计件工资|40|考核工资|60|奖金|40|其他|40|补贴|40|工资总额|40|社保|60|公积金|60|其他扣款|40|个调税|40|其他代扣|40|其他补贴|40|实发工资|40|发放银行|100|银行卡号|100|邮箱|120|SJ|70|工资部门|70|项目|70|合同类型|60|职务|60|社保类型|70|公积金类型|70|入职日期|70|所属公司|80|开始日期|-1|结束日期|-1"
        Tables(e.Form.Name & "_Table1").SetColVisibleWidth(objText)
    End Sub

    Sub AygpJH8Ge4pdJBG6c(ByVal e As Foxtable.ControlEventArgs)
        Functions.Execute("打开窗口通用方法", "考评管理_劳资查看考评数据", 1)
    End Sub

    Sub AAJXAaDoPGfJikKYo(ByVal e As Foxtable.ControlEventArgs)
        ' Packs the calling form's name and two field names into one pipe-separated text for the
        ' selection form shown next.
        Vars.Var("窗口传递参数文本") = e.Form.Name & "|firstSalor|cCusCode"
        Forms("商务模块_流向管理新_新增返利_选择一级分销").Show()
    End Sub

    Sub ABleM079jh4XHM3B4(ByVal e As Foxtable.FormEventArgs)
        ' This form reads the current row of the 固定资产管理 grid, so it closes itself when that form
        ' is not open.
        If Not Forms("固定资产管理").Opened Then
            MsgBox("参数错误")
            e.Form.Close()
            Exit Sub
        End If

        Dim objTable As Table = Tables("固定资产管理_Table1")
        Dim objRow As Row = objTable.Current

        e.Form.Text = objRow("sAssetName") & "位置详情变更"

        ' Both the old-site and new-site boxes start from the current value, so the old value
        ' stays on display while the new one is edited.
        e.Form.Controls("sSiteOld").text = objRow("sSite")
        e.Form.Controls("sSite").text = objRow("sSite")

    End Sub

    Sub AL4weLyXlm0w0YKP7(ByVal e As Foxtable.ControlEventArgs)
        ' These three variables must be set before the query form opens. The two pipe lists pair
        ' up by position: 员工编号 goes to 经理工号 and 员工姓名 goes to 经理姓名.
        Vars.Var("通用模块_传递窗口名称") = "管理模块_全国市场人员管理_变更部门"
        Vars.Var("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars.Var("通用模块_传递控件接收字段") = "经理工号|经理姓名"
        Forms("通用模块_人员信息_查询").Open()
    End Sub

    Sub AKzlDm7oCNlsOt3DN(ByVal e As Foxtable.ControlEventArgs)
        Vars.Var("窗口传递参数文本") = e.Form.Controls("cCusCode").text
        ' The number 1 travels with the customer code. The handler that fills sId from 窗口传递参数数字
        ' reads this kind of value on load.
        Vars.Var("窗口传递参数数字") = 1
        Forms("商务模块_流向管理新_设置预警").Show()
    End Sub

    Sub AQEyLlL89oOKyTzdQ(ByVal e As Foxtable.ControlEventArgs)
        Dim obj数据源表 As Foxtable.DataTable = DataTables("流向管理非医院终端导入内部表")
        obj数据源表.DeleteFor("  ")
        ' Reloads the import table before new files are merged into it.
        obj数据源表.Load()
        Dim infilepath, filetype As String
        Dim objopendlg As New OpenFileDialog
        objopendlg.Filter = "Excel文件|*.xls|Excel2007|*.XLSX"
        objopendlg.Multiselect = True
        If objopendlg.ShowDialog = DialogResult.OK Then
            ' Each selected file has its Sheet1 merged into the same table, so several files add
            ' up in one import.
            For Each infilepath In objopendlg.FileNames
                Dim obj套楼精度调整 As New Merger
                obj套楼精度调整.SourcePath = infilepath
                ' The check ignores case, so a file ending in ".XLSX" is read with the
                ' "Excel2007" format.
                If infilepath.ToLower().Contains(".xlsx") Then
                    obj套楼精度调整.Format = "Excel2007"
                Else
                    obj套楼精度调整.Format = "Excel" '文本格式类型

                End If

                'obj套楼精度调整.SourceDataTableName支持加载Excel类型的数据源，注意如果Excel一列数据混有多种数据，请把数据类型修改为文本
                obj套楼精度调整.SourceTableName = "Sheet1$"
                obj套楼精度调整.DataTableName = "流向管理非医院终端导入内部表"
                obj套楼精度调整.Merge()
            Next
        End If
        ' The save runs after the dialog whether or not files were chosen.
        obj数据源表.Save()
    End Sub

    Sub ANVE3YxUebgV40Kxz(ByVal e As Foxtable.ControlEventArgs)
        Dim objTable As Table = Tables(e.Form.Name & "_Table1")
        Dim device_id As String = e.Form.Controls("device_id").text

        ' Doubling single quotes keeps a device_id that contains an apostrophe from breaking the
        ' filter string.
        objTable.DataTable.LoadFilter = "device_id ='" & Replace(device_id, "'", "''") & "'"
        objTable.DataTable.Load
    End Sub

    Sub A8WHgnWoXochY6dTQ(ByVal e As Foxtable.FormEventArgs)
        ' The table is loaded only once and reused by later openings of the form.
        If Not DataTables.Contains("内部表_内勤计算_一级流向") Then
            DataTables.Load("内部表_内勤计算_一级流向")
        End If
        e.Form.BaseForm.WindowState = FormWindowState.Maximized
        e.Form.BaseForm.ShowInTaskbar = True
    End Sub

    Sub A7P9zXGVTh2y5LXe7(ByVal e As Foxtable.ControlEventArgs)
        ' Exits the program only when the update call reports success.
        Dim b As Boolean = Syscmd.Project.Update
        If b Then
            Syscmd.Project.Exit()
        End If
    End Sub

    Sub AB36mojTPAHCn9Q7B(ByVal e As Foxtable.FormEventArgs)
        ' Drops imported rows that have no 姓名, whether it is blank or null.
        DataTables("V招聘模块_校招导入内部表").DeleteFor("  姓名='' or 姓名 is null ")
    End Sub

    Sub AWx91iJ9UhELrFzby(ByVal e As Foxtable.ControlEventArgs)  'CheckListBox全选
        Dim objUser As Foxtable.WinForm.CheckedListBox = e.Form.Controls("CheckedListBox1")
        For i As Integer = 0 To objUser.Items.Count - 1
            objUser.SetItemChecked(i, True)
        Next
    End Sub

    Sub AljR6MjcqGsXEyRSN(ByVal e As Foxtable.ControlEventArgs)
        Tables(e.Form.Name & "_table1").Save()
    End Sub

    Sub AdIbuPUljW5RanmXd(ByVal e As Foxtable.ControlEventArgs)
        ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
        e.Sender.value = CInt(e.Sender.Value)
    End Sub

    Sub AgezxHv5ZssDBouNk(ByVal e As Foxtable.ControlEventArgs)
        Dim objValue As Double = e.Sender.value
        ' Values from 0 through 20 pass. Per the message, 8 means 80% in steps of 10%.
        If objValue < 0 Or objValue > 20 Then
            MsgBox("汇合度应当在0~20之间(注,汇合度8表示 80%,精度为10%)")
            e.Cancel = True
        Else
            ' The save button is clicked only after the value passes the range check; an
            ' out-of-range value cancels the edit instead.
            e.Form.Controls("保存").performClick()
        End If

    End Sub

    Sub AXIqFqMb8p26lD5ej(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("归零").performClick()
    End Sub

    Sub ASZFQrEBZHgAOrJst(ByVal e As Foxtable.ControlEventArgs)
        ' Clears the district so it cannot stay paired with a different city.
        e.Form.Controls("District").value = ""

    End Sub

    Sub AXCEXm8a8iS8x2kG2(ByVal e As Foxtable.ControlEventArgs)
        If Not DataTables.Contains("基础档案_行政区域") Then DataTables.Load("基础档案_行政区域")

        Dim sProvince As String = e.Form.Controls("Province").Value

        ' The city list is built only from rows whose 省 matches the selected province, and the
        ' region table is loaded on first use.
        e.Sender.ComboList = DataTables("基础档案_行政区域").GetComboListString("市", "省 = '" & sProvince & "'")
    End Sub


    Sub AQ6tMURIo6AqYAC3y(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("刷新").performClick()
    End Sub

    Sub ARt47GVdsGgAvNYth(ByVal e As Foxtable.FormEventArgs)
        ' Takes the number that the opening handler stored in 窗口传递参数数字.
        e.Form.Controls("sId").value = Vars.Var("窗口传递参数数字")

    End Sub

    Sub AMSQMpyceHJc1ykew(ByVal e As Foxtable.ControlEventArgs)
        ' Replaces whatever was loaded before with only the rows whose 状态 is '正常'.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 状态  = '正常' "
        Tables(e.Form.Name & "_table1").DataTable.Load
    End Sub

    Sub AAejoZJqK4IVxDRmk(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("TextBox1").text = "" Then
            Tables(e.Form.Name & "_Table33").Filter = "  "
        Else
            ' The keyword is escaped for LIKE before it is placed in the patterns. A row matches
            ' when any of the eight columns contains it.
            Dim kw As String = EscapeLikeFilterText(e.Form.Controls("TextBox1").text)
            Tables(e.Form.Name & "_Table33").Filter = "  通讯电话  like '%" & kw & "%' or  公司电话  like '%" & kw & "%' or  城市  like '%" & kw & "%' or 省份  like '%" & kw & "%' or  员工编号  like '%" & kw & "%' or 员工姓名  like '%" & kw & "%' or 公司邮箱 like '%" & kw & "%'  or 协调人员 like '%" & kw & "%'   "
        End If

    End Sub

    Sub AXxO7Zom4UFFxlnjb(ByVal e As Foxtable.FormEventArgs)
        Dim lastWeekYear As Integer
        Dim lastWeekMonth As Integer
        ' Year and month are taken from the date seven days ago. In the first week of a month the
        ' label therefore shows the previous month, and early in January it shows the previous
        ' year.
        lastWeekYear = (DateAndTime.Now.AddDays(-7)).Year()
        lastWeekMonth = (DateAndTime.Now.AddDays(-7)).Month()
        e.Form.Controls("Button6").text = "生成/查看" & lastWeekYear & "年" & lastWeekMonth & "月非销员工考勤表"
    End Sub

    Sub AuHECxViFbjUSUL6r(ByVal e As Foxtable.ControlEventArgs)
        Dim oFile As New SaveFileDialog    '代表正在使用文件对话框，必需声明才可以使用
        oFile.Filter = "Excel文件|*.xlsx"    '赋值这个属性可清晰辨认文件类型

        If oFile.ShowDialog = DialogResult.OK Then    '选中文件后
            ' Copies the bundled template to the chosen path, overwriting any existing file there,
            ' and then opens the copy.
            FileSys.CopyFile(ProjectPath & "Attachments\非医院终端导入模板.xlsx", oFile.FileName, True)
            '对象程序类实例化
            Dim objProcess As Foxtable.Process
            objProcess = New Foxtable.Process
            objProcess.File = oFile.FileName      '设置程序名
            objProcess.Start()
        End If
    End Sub

    Sub AAD6kZrAlzbTttG3T(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    Sub AqvwUSQHjZV5XKao4(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Sub AD6odHdjn0l52zSjb(ByVal e As Foxtable.ControlEventArgs)
        ' Shows only departed employees whose moneyBeClear flag is 1.
        Tables(e.Form.Name & "_Table1").Filter = "moneyBeClear = 1 and 雇佣状态 = '离职'"

    End Sub
End Module
