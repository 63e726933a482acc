Option Compare Text
Imports System
Imports Foxtable
Imports Foxtable.Lib
Imports Foxtable.WinForm

Partial Public Module UserCode

    Public Sub AY3I1QFVrqtX8OHF9(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        Dim senderValue As String = e.Sender.Value
        Dim nowData As Integer = e.Form.Controls("beLock").Value

        Dim beSend As Integer = e.Form.Controls("beSend").Value

        ' A value of "1" locks every shipment field and hides 保存, so nothing can be changed or
        ' saved.
        If senderValue = "1" Then
            Dim editControls() As String = {"shipmentDate", "cSOCode", "customerName", "shipmentNo", "logistics", "trackingNo", "receiptInfo", "returnDate", "beReceipt", "receivingAddress", "consignee", "consigneePhone", "remark", "processNo", "totalWeight"}
            For Each cname As String In editControls
                e.Form.Controls(cname).Enabled = False
            Next
            e.Form.Controls("保存").Visible = False
        Else

            ' Only this subset is re-enabled. cSOCode, customerName, shipmentNo and processNo are
            ' never enabled here, so they keep whatever state they already had.
            Dim editControls() As String = {"shipmentDate", "logistics", "receiptInfo", "returnDate", "beReceipt", "receivingAddress", "consignee", "consigneePhone"}
            ' When beLock is 1, these fields stay in their current state even though editing is
            ' otherwise allowed.
            If nowData <> 1 Then
                For Each cname As String In editControls
                    e.Form.Controls(cname).Enabled = True
                Next
            End If
            ' Once beSend is 1, trackingNo stays locked.
            If beSend = 1 Then
                e.Form.Controls("trackingNo").Enabled = False
            Else
                e.Form.Controls("trackingNo").Enabled = True
            End If

            ' remark and totalWeight are always editable in this branch, whatever beLock and
            ' beSend hold.
            e.Form.Controls("remark").Enabled = True

            e.Form.Controls("totalWeight").Enabled = True

            e.Form.Controls("保存").Visible = True

        End If


    End Sub

    Public Sub AtCI1KB0ICEdAHcGs(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        Vars.Var("通用模块_传递窗口名称") = "商务模块_畅点领料_新增领料"
        ' The two pipe-separated lists each hold two entries in the same order. Keep them aligned
        ' when adding fields.
        Vars.Var("通用模块_传递数据来源字段") = "终端医院名称|省份"
        Vars.Var("通用模块_传递控件接收字段") = "客户名称|省份"
        ' All three variables are set before Open, so they are in place when the lookup form
        ' starts.
        Forms("商务模块_查找医院").Open()

    End Sub

    Public Sub AY5rUdxxJK4zewDdU(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        Tables(e.Form.Name & "_Table1").AddNew()
    End Sub

    Public Sub AL8D9fFFzJdibLub4(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        Forms("销售报表_区域小组完成率").Show()
    End Sub

    Public Sub Annjeb8ZO2nVITp1G(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        For Each r As Row In t.Rows

            r.Checked = False
        Next
    End Sub

    Public Sub AUwVWAuv5biCGvINR(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to
        Dim searchText As String = Replace(e.Form.Controls("a").text, "'", "''")
        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")
        ' Matches the text anywhere in either the staff number or the name.
        t.Filter = "员工编号 like '%" & searchText & "%' Or 员工姓名 Like '%" & searchText & "%'"
        ' Newest year and month come first, then staff number, then start date within each staff
        ' member.
        Tables(e.Form.Name & "_Table1").Sort = "归属年 desc,归属月 desc,员工编号 asc,开始日期 asc"


    End Sub

    Public Sub AaHGvWsB7UFdRv9v3(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to


    End Sub

    Public Sub Aypw2vVNivAZgxUeW(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        Forms("销售模块_畅皓_库存试算").Show()

    End Sub

    Public Sub A0XT3pbyEJt5NUGal(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        e.Form.Close()
    End Sub

    Public Sub AVJPUCWMqa5zDXyLA(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to
        Vars.Var("窗口传递参数文本") = e.Form.Name & "|thirdSalor"
        Forms("商务模块_流向管理新_新增返利_选择三级分销").Show()


    End Sub

    Public Sub AxjSednaP8JosmNcu(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to
        e.Form.Close()

    End Sub

    Public Sub Adnria5yBGD925V3D(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        Dim searchText As String = Replace(e.Form.Controls("a").text, "'", "''")
        Dim companyName As String = Replace(e.Form.Controls("companyName").text, "'", "''")

        Dim strFilter As String = ""
        Dim fields() As String = {"staffId", "email", "staffName", "departmentName", "paymentDepartment"}
        For Each field As String In fields
            strFilter &= " or " & field & " like '%" & searchText & "%'"
        Next
        ' The loop leaves a leading " or ". Trim() removes the outer spaces, then Trim("o"c) and
        ' Trim("r"c) strip that first "or". Example: " or staffId like '%x%' or email like '%x%'"
        ' becomes " staffId like '%x%' or email like '%x%'". The space after "or" stops the trim
        ' before the field name, and the string ends in a quote, so nothing is cut from the end.
        strFilter = strFilter.Trim().Trim("o"c).Trim("r"c)

        Dim fs As New List(Of String)
        ' Seeding with "1=1" means the joined filter is never empty, and every later condition can
        ' simply be joined with AND.
        fs.Add("1=1")

        ' Empty search text adds no text clause at all, so blank input does not restrict the rows.
        If searchText <> "" Then
            fs.Add("(" & strFilter & ")")
        End If

        ' A blank company or the "全部" choice adds no company condition.
        If companyName <> "" And companyName <> "全部" Then
            fs.Add("belongedCompany ='" & companyName & "'")
        End If

        Dim belongedCompanyType As String = Replace(e.Form.Controls("belongedCompanyType").text, "'", "''")
        If belongedCompanyType <> "" And belongedCompanyType <> "全部" Then
            fs.Add("belongedCompanyType ='" & belongedCompanyType & "'")
        End If
        Dim staffType As String = Replace(e.Form.Controls("staffType").text, "'", "''")
        If staffType <> "" And staffType <> "全部" Then
            fs.Add("staffType ='" & staffType & "'")
        End If
        Tables(e.Form.Name & "_Table1").Filter = String.Join(" AND ", fs.ToArray())


    End Sub

    Public Sub AboHc0Ig14zoWLrWJ(ByVal e As FormEventargs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        e.Form.Controls("id").value = Vars.Var("窗口传递参数数字")

        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")

    End Sub

    Public Sub A04SA8kCZ0P4BgQiU(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to
        Dim searchText As String = Replace(e.Sender.text, "'", "''")
        Dim strFilter As String = ""
        Dim fields() As String = {"员工姓名", "员工编号", "部门名称", "公司邮箱"}
        For Each field As String In fields
            strFilter &= " or " & field & " like '%" & searchText & "%'"
        Next
        ' Same "or" stripping as the staff search. With empty text every clause becomes like '%%',
        ' so every row with a non-null value in one of these fields stays visible.
        strFilter = strFilter.Trim().Trim("o"c).Trim("r"c)

        Tables(e.Form.Name & "_Table2").Filter = strFilter



    End Sub

    Public Sub AsoruzoGlLe8damll(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        Tables("个人模块_年终总结表填报_table1").Current("任务名称") = e.Form.Controls("TextBox1").value
        Tables("个人模块_年终总结表填报_table1").Current("年度工作总量") = e.Form.Controls("TextBox2").value
        Tables("个人模块_年终总结表填报_table1").Current("工作完成质量") = e.Form.Controls("TextBox3").value
        Tables("个人模块_年终总结表填报_table1").Save()

        e.Form.Close()
    End Sub

    Public Sub A89ZdDf3WLevWkLXY(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        Dim tv As Foxtable.WinForm.TreeView = e.Form.Controls("treeview1")
        ' Without a selected node there is nothing to edit, so the edit form is not opened.
        If tv.SelectedNode Is Nothing Then
            MsgBox("请先选择要编辑的节点")
            Return
        End If
        ' Both variables are set before Show, so the edit form can read them as it opens.
        Vars.Var("窗口传递参数文本") = "2"
        Vars.Var("传递窗口名称") = e.Form.Name
        Forms("固定资产管理_存放位置管理_编辑").Show()
    End Sub

    Public Sub A1N64eMJ5qyySy8S6(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        If e.Sender.Text <> "" Then
            Tables(e.Form.Name & "_Table1").Filter = "staffId like '%" & Replace(e.Sender.Text, "'", "''") & "%' or staffName like '%" & Replace(e.Sender.Text, "'", "''") & "%'"
        Else
            ' "1=1" matches every row, which clears the search.
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        End If
    End Sub

    Public Sub APAGNVLbPZjkLiNri(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        e.Form.Controls("市场负责员工编号").text = ""
        e.Form.Controls("市场负责员工").text = ""
    End Sub

    Public Sub AsJX4sDcdEpoGX0Sk(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        For Each r As Row In t.Rows

            r.Checked = False
        Next


    End Sub

    Public Sub AMI2qMsK1fHTzb0VS(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to
        Dim url As String = "https://erp.example/pc-pro/nologin/ShareFilePreview?id=711&shareToken=SHARE_TOKEN_PLACEHOLDER"
        Dim p As New Foxtable.Process
        p.File = url
        p.Start()
    End Sub

    Public Sub AVGYEbeM6MvKaKppD(ByVal e As FormEventargs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to
        Dim salaryMonth As Date = Functions.Execute("返回当前薪资年月")

        Dim aY As Int32 = salaryMonth.Year
        Dim aM As Int32 = salaryMonth.Month

        e.Form.Controls("y").value = aY
        e.Form.Controls("m").value = aM

        e.Form.Text = aY & "年" & aM & "月薪资"

        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        Functions.Execute("表头中文化函数", t.Name)

        ' Year and month are compared as text, and the month is not zero-padded. For March the
        ' filter reads belongedMonth = '3'.
        t.DataTable.LoadFilter = "a.beDel = 0 and a.belongedYear = '" & aY & "' and a.belongedMonth = '" & aM & "'"
        t.DataTable.Load()

        ' Clears any filter left over from earlier use, so every loaded row is shown.
        t.Filter = ""

        t.SetHeaderRowHeight(60)

        t.Sort = "staffId"

        ' Counts working days from the 1st to the last day of the month. DaysInMonth gives 28 or
        ' 29 for month 2.
        e.Form.Controls("应出勤天数").value = Functions.Execute("工作日天数计算", New Date(aY, aM, 1), New Date(aY, aM, Date.DaysInMonth(aY, aM)))
        ' This label reads back the value just stored, so it must run after the line above.
        e.Form.Controls("Label1").text = aY & "年" & aM & "月共" & e.Form.Controls("应出勤天数").value & "个工作日"

        ' The first two columns stay in view while scrolling horizontally.
        t.Cols.Frozen = 2

        ' Styles are registered by name on the DataTable so they can be referred to later. White
        ' on white makes text invisible.
        t.DataTable.AddUserStyle("新入职", Color.Lime, Color.Black)
        t.DataTable.AddUserStyle("离职", Color.Red, Color.Black)
        t.DataTable.AddUserStyle("离职结算", Color.Red, Color.Black)
        t.DataTable.AddUserStyle("入离职", Color.Red, Color.Black)
        t.DataTable.AddUserStyle("假期", Color.Orange, Color.Black)
        t.DataTable.AddUserStyle("产假", Color.Yellow, Color.Black)
        t.DataTable.AddUserStyle("暂缓", Color.Red, Color.Black)
        t.DataTable.AddUserStyle("不满勤", Color.Orange, Color.Black)
        t.DataTable.AddUserStyle("超勤", Color.Yellow, Color.Black)
        t.DataTable.AddUserStyle("可双击", Color.Orange, Color.Black)
        t.DataTable.AddUserStyle("已锁定", Color.Pink, Color.Black)
        t.DataTable.AddUserStyle("大于零", Color.Lime, Color.Black)
        t.DataTable.AddUserStyle("白色字体", Color.White, Color.White)
        t.DataTable.AddUserStyle("红色底", Color.Red, Color.Black)

        ' Every numeric column gets a total. The total row itself appears only once GrandTotal is
        ' set on the table below.
        For Each ccol As Col In t.Cols

            If ccol.IsNumeric Then
                ccol.GrandTotal = True
            End If
        Next

        t.GrandTotal = True

        ' These headers are highlighted to mark the columns entered by hand.
        Dim manualCols As String() = {"absentDeduction", "sickDaysPayment", "otherAdd", "allowance", "accumulateFund", "SS_total_person2", "personalTax", "remarks", "paymentAdjust", "otherAllowance", "otherDeduction"}
        For Each c As String In manualCols
            t.SetHeaderCellBackColor(c, System.Drawing.Color.Lime)
        Next

        t.AllowEdit = True
        ' bankName cannot be typed in; it is filled only through the drop-down form.
        t.Cols("bankName").AllowDirectType = False
        t.Cols("bankName").DropForm = "薪资模块_选择银行"

    End Sub

    Public Sub AUS2khVbyKM2h42dB(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        If e.Form.Controls("上年同期").value <> 0 Then
            ' Growth is (今年合计 − 上年同期) / 上年同期, for example (120 − 100) / 100 = 0.2. When 上年同期 is 0,
            ' the old value is left unchanged instead of dividing by zero.
            e.Form.Controls("汇总增长率").value = (e.Form.Controls("今年合计").value - e.Form.Controls("上年同期").value) / e.Form.Controls("上年同期").value
        End If

    End Sub

    Public Sub AZzNxFHeydn2NCtj3(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        e.Form.Close()

    End Sub

    Public Sub AI71D28vDbSmzGIrV(ByVal e As FormEventargs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        e.Form.Controls("刷新").PerformClick()

        Functions.Execute("表头中文化函数", e.Form.Name & "_Table1")

        Dim sql As String = "SELECT repairStatus,COUNT(id) as num FROM lyg_fa_cards_repair where repairStatus in ('待维修','取消维修','维修完成','维修中') GROUP BY repairStatus"
        Dim dt As Foxtable.DataTable = Functions.Execute("SQLExecuteReader", sql)
        For Each dr As Foxtable.DataRow In dt.DataRows

            ' A control must be named exactly after each status. A status with no rows returns no
            ' row, so its button keeps its previous text.
            e.Form.Controls(dr("repairStatus")).text = dr("repairStatus") & "(" & dr("num") & ")"
        Next

    End Sub

    Public Sub A0bzRYQuNtDLzhPOX(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to

        e.Form.Controls("筛选").PerformClick()
    End Sub

    Public Sub AEFYxf74MYHNflFKn(ByVal e As ControlEventArgs)
        'This procedure gets called with parameter e:
        'e.Sender: The object that triggers this event
        'e.Form: The form that the Sender belongs to
        Dim t As Foxtable.Table = Tables(e.Form.Name & "_Table1")

        ' Loads only rows with beDel = 0, replacing the rows loaded before.
        t.DataTable.LoadFilter = "beDel = 0"
        t.DataTable.Load()


    End Sub

End Module
