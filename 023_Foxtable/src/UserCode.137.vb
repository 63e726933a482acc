' Foxtable form event handlers. Each reads controls on the form passed in e, then loads, filters
' or sorts a table named after that form plus "_Table1", fills other controls, or sets Vars
' entries before opening another form that reads them. Handlers share state only through Vars and
' those per-form tables. Option Compare Text makes every string equality test here
' case-insensitive.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    '按职员身份和年度加载劳动合同人员
    Public Sub ALN7Al5TyTOrdxKAq(ByVal e As Foxtable.ControlEventArgs)
        Dim s As String = e.Form.Controls("窗口传递参数文本").text
        Dim Identify As String
        ' When s is "全部", Identify stays Nothing, so concatenation adds no identity condition. Any
        ' value other than the three listed appends the null test on a._Identify.
        If s = "销售" Then
            Identify = " and a.职员身份= '销售'"
        ElseIf s = "非销售" Then
            Identify = " and a.职员身份= '非销售'"
        ElseIf s = "全部" Then
        Else
            Identify = "and a._Identify Is null"
        End If
        Dim nd As String = e.Form.Controls("年度").text
        '-----------------------------------------------------------

        If nd = "" Then
            ' With no year selected nothing is loaded, so the table keeps whatever rows it already
            ' had.
            Exit Sub
        Else
            ' Single quotes in the year are doubled before quoting. The filter joins the year, the
            ' 劳动合同 category and the optional identity clause.
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "b.年度 = '" & Replace(nd, "'", "''") & "' and a.人员类别 = '劳动合同'" & Identify
            Tables(e.Form.Name & "_Table1").DataTable.Load(True)
            ' The sort is set after Load so it applies to the freshly loaded rows.
            Tables(e.Form.Name & "_Table1").Sort = "部门分组,部门名称,员工编号 asc"

        End If

        '-----------------------------------------------
    End Sub

    '[论坛入口]【主表】
    Public Sub ADJeuZ6gKV0t53BhQ(ByVal e As Foxtable.TreeNodeEditEventArgs)
        ' Pending UI messages are processed first, then button11's click handler is triggered from
        ' code.
        Application.DoEvents()
        e.Form.Controls("button11").performClick()
    End Sub

    '窗体初始值
    Public Sub AaOhPgoFROFtf7Q5w(ByVal e As Foxtable.ControlEventArgs)
        Dim personName As String = e.Form.Controls("personName").text
        ' A name longer than four characters clears checkBox1. A three-character name sets it.
        If personName.Length > 4 Then
            e.Form.Controls("checkBox1").checked = False
        Else
            e.Form.Controls("checkBox1").checked = True
        End If
    End Sub

    '窗体加载后 畅迪计算
    Public Sub A17l5nmiPQDWoiqbu(ByVal e As Foxtable.ControlEventArgs)
        ' Each unit of 畅迪1号 to 3号 adds 7 days, each of 4号 adds 14, and each of 5号 adds 21. For
        ' example, one 1号 plus one 4号 puts 预计用药时间 21 days after 日期.
        e.Form.Controls("预计用药时间").value = e.Form.Controls("日期").value.adddays(e.Form.Controls("畅迪1号").value * 7 + e.Form.Controls("畅迪2号").value * 7 + e.Form.Controls("畅迪3号").value * 7 + e.Form.Controls("畅迪4号").value * 14 + e.Form.Controls("畅迪5号").value * 21)
        e.Form.Controls("总数量").value = e.Form.Controls("畅迪1号").value + e.Form.Controls("畅迪2号").value + e.Form.Controls("畅迪3号").value + e.Form.Controls("畅迪4号").value + e.Form.Controls("畅迪5号").value
    End Sub

    '物料管理【信息录入窗体】【删除】
    '删除
    Public Sub AUVAlcPzM9UcbfsoJ(ByVal e As Foxtable.ControlEventArgs)
        Dim dt As Table = Tables("物料管理子表")
        ' Current is Nothing when no row is selected, so it is checked before DataRow is touched.
        If dt.Current Is Nothing Then
            MsgBox("请先选择要删除的数据")
        Else
            dt.Current.DataRow.Delete()
        End If

    End Sub

    '快递管理【打印面单】
    Public Sub AlCRnhvy3k8m4ASAb(ByVal e As Foxtable.ControlEventArgs)
        '按快递公司选择模板打印
        '申通系列（普通同城申通当日次日申通）
        If Tables("直销系统_快递管理").Current Is Nothing Then
            MsgBox("请先选择要打印的数据")
        ElseIf Tables("直销系统_快递管理").Current("快递公司") = "shentong" Then
            Forms("申通快递单").Open(2147483647, 2147483647)
            '顺丰系列（顺丰次日顺丰隔日顺丰次晨顺丰当日）
        ElseIf Tables("直销系统_快递管理").Current("快递公司") = "shunfeng" Then
            Forms("顺风快递单").Open(2147483647, 2147483647)
        Else
            MessageBox.Show("开发中,尚未支持该家快递单模板!")
        End If
    End Sub

    '公共
    '任命通知管理【信息录表】【收件人选择】
    Public Sub A6V1RJ88kkSSbI11j(ByVal e As Foxtable.ControlEventArgs)
        ' These Vars must be set before Show so the picker form can read them. Header text
        ' alternates a field name and its column width.
        Vars("窗口传递查询字段") = "员工编号,员工姓名"
        Vars("窗口传递显示字段表头") = "员工编号|100|员工姓名|100"
        Vars("窗口传递查询条件") = " 雇佣状态='在职' "
        Vars("通用模块_传递窗口名称") = e.Form.Name
        ' Source fields map by position to receiving controls: 员工编号 goes to 收件人工号 and 员工姓名 to
        ' 收件人姓名. Several picks are joined with ",".
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名"
        Vars("通用模块_传递控件接收字段") = "收件人工号|收件人姓名"
        Vars("通用模块_传递多选分割符") = ","
        Vars("窗口传递数据表名") = "基础档案_员工"


        Forms("实验记录本_通用_数据多选").Show(200, 200)
    End Sub

    '简历库【信息录入窗体】【引用简历库当前数据】
    Public Sub A3t9F8mOff87fvIAf(ByVal e As Foxtable.ControlEventArgs)
        Dim 操作类型 As String = e.Form.Controls("操作类型").text
        ' Clearing is allowed when the operation is 新增 or the status is 暂存. Any other combination
        ' shows the message.
        If 操作类型 = "新增" Or e.Form.Controls("status").text = "暂存" Then
            e.Form.Controls("belongedCompany").text = ""
        Else
            MsgBox("仅暂存状态支持调用简历库的当前数据")
        End If
    End Sub

    '社保生成
    '【社保明细单】-submit页面
    '窗体显示后 
    Public Sub AeCNYMWBiwXxDd9c7(ByVal e As Foxtable.ControlEventArgs)
        ' Entries alternate a column name and its width, and that pairing is the format
        ' SetColVisibleWidth receives.
        Dim ShowColumns As String = "员工编号|50|员工姓名|70|所属公司|80|工资部门|70|社保类型|70|社保_社保基数|60|养老金_单位|60|养老金_个人|60|失业金_单位|60|失业金_个人|60|医疗保险_单位|60|医疗保险_个人|60|生育保险_单位|60|工伤保险_单位|60|社保小计_单位|60|社保小计_个人|60|公积金类型|70|公积金_公积金基数|60|公积金_单位|60|公积金_个人|60|服务费|60|上月未扣社保|60|上月未扣公积金|60|上月未扣服务费|60|社保|60|公积金|60|当月服务费|60|下月扣回社保|60|下月扣回公积金|60|下月扣回服务费|60"
        Tables(e.Form.Name & "_Table1").SetColVisibleWidth(ShowColumns)
        Tables(e.Form.Name & "_Table1").Sort = "社保类型,所属公司"
    End Sub

    '合作单位
    Public Sub ArK6vcaZw8S9OzBuj(ByVal e As Foxtable.ControlEventArgs)

        ' Each listed control's readonly is set to BooleanEnum value 0, and then button4 and
        ' button5 are enabled.
        Dim Array() As String = {"供应商名称", "类别", "供应品类", "地址", "开户行", "账号", "备注", "状态"}
        For Each c As String In Array
            e.Form.Controls(c).readonly = CType(0, BooleanEnum)
        Next

        e.Form.Controls("button4").enabled = True
        e.Form.Controls("button5").enabled = True
    End Sub

    '公共【中层简历库】【权限控制】【格式刷】
    Public Sub AfMpgPYIgbjh6ayZw(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("TextBox1").text = ""
    End Sub

    '劳资【主表】【任命通知管理】
    Public Sub AGzuoqLBDI2pPl69L(ByVal e As Foxtable.ControlEventArgs)
        ' Set before Show so the opened form can read which module called it.
        Vars("窗口传递参数文本") = "劳资"
        Forms("劳资模块_人员档案_任命通知管理").Show(2147483647, 2147483647)

    End Sub

    '任免通知管理【呈报岗级/晋升通知】
    '接手前医院情况三栏推荐
    Public Sub AwrqSq2vVGGEf2H3q(ByVal e As Foxtable.ControlEventArgs)
        ' Segment 1 of the "|"-separated parameter picks the layout, so the text must have at
        ' least two segments.
        Dim 通用模块_传递参数 As String() = Vars("窗口传递参数文本").split("|")
        Dim n As Integer = 1
        Dim rowsCD3Num As List(Of Foxtable.DataRow)
        Dim rowsCD3Numlast As List(Of Foxtable.DataRow)
        Dim 员工编号 As String = e.Form.Controls("工号").Value
        Dim Filter As String = ""
        Dim sql As String = "select a.realYear,h.fullName,hd.officeName,Sum(a.moneyTotal) as moneyTotal,Sum(a.cd3Num) as cd3Num from dbo.ralrinor_sales_office a left join dbo.ralrinor_basic_office hd on hd.id = a.officeId left join dbo.ralrinor_basic_hospital h on h.id = hd.hospitalId where "
        ' DateNow is the first day of the current month, and inDate starts three months earlier.
        ' The loop therefore covers the three previous months, with n running from 1 to 3.
        Dim DateNow As Date = New Date(Date.Today.Year, Date.Today.Month, 1)
        Dim inDate As Date = DateNow.AddMonths(-3)
        Dim lastYear As Integer
        Dim lastMonth As Integer
        Dim dt As Foxtable.DataTable
        Dim areaNo As String = ""

        While inDate < DateNow
            areaNo = ""
            lastYear = inDate.Year
            lastMonth = inDate.Month
            ' Each pass queries that calendar month in both its own year and the year before. Only
            ' this employee's offices with the listed marketType and status are included, summed
            ' per hospital and office.
            Filter = "a.realYear in (" & lastYear & "," & (lastYear - 1) & ") and a.realMonth=" & lastMonth & " and hd.staffId='" & Replace(员工编号, "'", "''") & "' and hd.marketType in ('开发','促销') and a.status in ('提交','已复核') group by a.realYear,h.fullName,hd.officeName "
            dt = Functions.Execute("SQLExecuteReader", sql & Filter)
            If dt.DataRows.Count = 0 Then
                ' "/" marks a month with no rows, and it still gets the blank separator line added
                ' below.
                areaNo = "/"
            End If
            ' Rows are split by year so the current year's lines come first, then a blank line,
            ' then the prior year's.
            rowsCD3Num = dt.Select("realYear=" & lastYear)
            rowsCD3Numlast = dt.Select("realYear=" & (lastYear - 1))
            For Each r As Foxtable.DataRow In rowsCD3Num
                ' Each line reads year【hospital-office】：moneyTotal/cd3Num.
                areaNo += r("realYear") & "【" & r("fullName") & "-" & r("officeName") & "】：" & r("moneyTotal") & "/" & r("cd3Num") & vbCrLf
            Next
            If areaNo <> "" Then
                areaNo = areaNo & vbCrLf
            End If
            For Each r As Foxtable.DataRow In rowsCD3Numlast
                areaNo += r("realYear") & "【" & r("fullName") & "-" & r("officeName") & "】：" & r("moneyTotal") & "/" & r("cd3Num") & vbCrLf
            Next

            ' Modes 1 and 3 fill 销量数据1 to 3. Mode 2 shifts by one and fills 销量数据2 to 4.
            If 通用模块_传递参数(1) = 1 Or 通用模块_传递参数(1) = 3 Then
                e.Form.Controls("销量数据" & n).Text = areaNo
            ElseIf 通用模块_传递参数(1) = 2 Then
                e.Form.Controls("销量数据" & (n + 1)).Text = areaNo
            End If

            n += 1
            inDate = inDate.AddMonths(1)
        End While
        ' Only modes 1 and 3 report the month before 入职日期. A January hire date gives December of
        ' the previous year, because AddMonths(-1) handles the year change.
        If 通用模块_传递参数(1) = 1 Or 通用模块_传递参数(1) = 3 Then
            areaNo = ""
            Dim 入职日期 As Date = e.Form.Controls("入职日期").Value
            Filter = "a.realYear=" & 入职日期.AddMonths(-1).Year & " and a.realMonth=" & 入职日期.AddMonths(-1).Month & " and hd.staffId='" & Replace(员工编号, "'", "''") & "' and hd.marketType in ('开发','促销') and a.status in ('提交','已复核') group by a.realYear,h.fullName,hd.officeName "
            dt = Functions.Execute("SQLExecuteReader", sql & Filter)
            If dt.DataRows.Count = 0 Then
                areaNo = "/"
            End If
            For Each r As Foxtable.DataRow In dt.DataRows
                areaNo += 入职日期.AddMonths(-1).Year & "-" & 入职日期.AddMonths(-1).Month & "【" & r("fullName") & "-" & r("officeName") & "】：" & r("moneyTotal") & "/" & r("cd3Num") & vbCrLf
            Next
            e.Form.Controls("接手前医院情况").Text = areaNo

        End If
    End Sub

    '【机再登记表】窗体显示后
    Public Sub AwWWCOs6GDohacVFL(ByVal e As Foxtable.ControlEventArgs)
        ' The search text is matched as a substring against 省区, 地区 or 负责内勤, with single quotes
        ' doubled.
        Tables(e.Form.Name & "_Table1").Filter = "  省区  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'  or  地区  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%' or  负责内勤  Like '%" & Replace(e.Form.Controls("查询").text, "'", "''") & "%'    "
    End Sub

End Module
