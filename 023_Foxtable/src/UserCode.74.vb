' Event handlers for Foxtable forms and controls: each Sub takes the event arguments of the form
' or control that raised it, then reads or writes that form's controls and tables. Tables are
' mostly found by the form name plus "_Table1" or "_Table2". Data passes between windows through
' the shared Vars collection and through other forms opened by name. Several handlers pass work on
' by calling PerformClick on another button or by running named Functions. Search handlers build
' Filter expressions from typed text, doubling single quotes so the text stays inside the quoted
' like patterns. Option Compare Text makes string comparisons here, such as text = "新增", ignore
' case.
Option Compare Text

Imports Foxtable
Imports Foxtable.Entity
Imports System.Drawing.Printing
Imports Foxtable.Web
Imports Foxtable.Web.Entity

Partial Public Module UserCode

    ''' <summary>
    ''' Fills a form from the current row of 基础工具快递管理_Table1, and splits a long receiving address
    ''' over two labels.
    ''' </summary>
    Sub AxflyevpQ8sgsqqUP(ByVal e As FormEventArgs)

        'Label11
        e.Form.Controls("Label11").text = ""
        'Label02 
        e.Form.Controls("Label02").text = ""
        ' Both address labels are cleared first, so a short address leaves Label02 empty rather
        ' than showing the previous row's second half.
        Dim address As String = Tables("基础工具快递管理_Table1").Current("收件地址")
        ' An address of 25 characters puts characters 0 to 19 into Label11 and the remaining 5
        ' into Label02. An address of exactly 20 stays whole in Label11.
        If address.Length > 20 Then
            'Label11
            e.Form.Controls("Label11").text = address.substring(0, 20)
            'Label02 
            e.Form.Controls("Label02").text = address.substring(20, address.Length - 20)
        Else
            'Label11
            e.Form.Controls("Label11").text = address
        End If

        '寄件人
        e.Form.Controls("寄件人").text = Tables("基础工具快递管理_Table1").Current("寄件人")
        ' The same sender value is written to two controls.
        e.Form.Controls("寄件人1").text = Tables("基础工具快递管理_Table1").Current("寄件人")
        '寄件单位
        e.Form.Controls("寄件单位").text = Tables("基础工具快递管理_Table1").Current("寄件单位")
        '寄件地址
        e.Form.Controls("寄件地址").text = Tables("基础工具快递管理_Table1").Current("寄件地址")
        '寄件人联系电话
        e.Form.Controls("寄件人联系电话").text = Tables("基础工具快递管理_Table1").Current("寄件人联系电话")
        '收件人
        e.Form.Controls("收件人").text = Tables("基础工具快递管理_Table1").Current("收件人")
        '收件单位
        e.Form.Controls("收件单位").text = Tables("基础工具快递管理_Table1").Current("收件单位")
        '收件人联系电话
        e.Form.Controls("收件人联系电话").text = Tables("基础工具快递管理_Table1").Current("收件人联系电话")
    End Sub

    Sub A8r8AwoJYm2QRqq8x(ByVal e As FormEventArgs)
        ' The value is either "新增" for adding a record or a "|"-separated string whose second part
        ' is the record id. For example, "编辑|15" puts "15" into the id control.
        Dim text As String = Vars("窗口传递参数文本")
        If text = "新增" Then
            '操作
            e.Form.Controls("操作").text = "新增"
            'status
            e.Form.Controls("status").text = "新增"
            '暂存
            e.Form.Controls("暂存").enabled = True
            '提交
            e.Form.Controls("提交").enabled = True
            '退回
            e.Form.Controls("退回").enabled = False
        Else
            '操作
            e.Form.Controls("操作").text = "编辑"
            'id
            e.Form.Controls("id").text = text.Split("|")(1)
            ' In edit mode the 暂存, 提交 and 退回 buttons keep their designer state; only button1 is
            ' disabled.
            e.Form.Controls("button1").enabled = False
        End If

    End Sub

    Sub AMCMbQQr3vwXzPZDB(ByVal e As FormEventArgs)
        'id
        e.Form.Controls("id").value = Vars("窗口传递参数数字")
    End Sub

    Sub AKzycBYh2SqmSFLT4(ByVal e As ControlEventArgs)

    End Sub

    ''' <summary>
    ''' Cleans the patent number column of every row in the form's table. Each pass replaces each
    ''' pair of spaces with one, so a run of four spaces becomes two, not one. Trim then removes the
    ''' outer spaces.
    ''' </summary>
    Sub AIhBDVDn4GFXnkC3v(ByVal e As ControlEventArgs)
        For Each r As Row In Tables(e.Form.Name & "_Table1")

            r("专利号授权公告号与授权公告日") = r("专利号授权公告号与授权公告日").replace("  ", " ")
            r("专利号授权公告号与授权公告日") = r("专利号授权公告号与授权公告日").trim
        Next

    End Sub

    Sub AWA3QcECS3iJUtr0n(ByVal e As ControlEventArgs)
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' The filter refers to aliases a and b, so it depends on the table's load query joining
        ' two sources under those names.
        t.DataTable.LoadFilter = "a.id is not null and a.cInvNum > 0  and b.beDel = 0 "
        t.DataTable.Load()
        ' The reload comes first so that whatever button6 does works on the new rows. The sort is
        ' applied last so it covers them as well.
        e.Form.Controls("button6").performClick
        t.Sort = "cInvName,cInvStd"
    End Sub


    Sub AlmgNR0YBZhcpvJjS(ByVal e As ControlEventArgs)
        '文件类型
        e.Form.Controls("文件类型").text = "专利证书"
        ' Setting 文件类型 before the click means button6 runs with 专利证书 already selected.
        Dim btn As WinForm.Button = e.Form.Controls("button6")
        btn.PerformClick()
    End Sub

    Sub ALBeLHe6X1apP1KSy(ByVal e As FormEventArgs)
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = " _Identify is not null "
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        ' Adds a named style with red and black colours and then makes it bold. The style is only
        ' defined here, not applied to any row.
        DataTables(e.Form.Name & "_Table1").AddUserStyle("当前行", Color.Red, Color.Black)
        DataTables(e.Form.Name & "_Table1").Styles("当前行").FontBold = True
    End Sub


    Sub AxtjoQQdKtc1KPU2S(ByVal e As ControlEventArgs)
        e.Form.Controls("ComboBox5").text = ""
        e.Form.Controls("ComboBox6").text = ""
    End Sub

    Sub AvI3S13LwcFRBlF40(ByVal e As ControlEventArgs)
        Functions.Execute("计算yyw订单df值")
        e.Form.Controls("button4").performClick
    End Sub

    Sub AcytaOogIfcgN7dUB(ByVal e As ControlEventArgs)
        e.Sender.ShowToolTip("例:XX银行XX省XX市分行XX支行")
    End Sub

    Sub AwsSz0kx6V7EspBzh(ByVal e As ControlEventArgs)
        e.Sender.hideToolTip()
    End Sub

    Sub AHUyLeUYTPJc9Ga9t(ByVal e As ControlEventArgs)
        '模糊查询
        Dim sql As String
        Dim itemName As String
        Dim itemValue As String
        ' Collects every column name of the form's table so that the typed text is matched against
        ' all columns.
        Dim arrColname(Tables(e.Form.Name & "_Table1").cols.Count - 1) As String
        For k As Integer = 0 To Tables(e.Form.Name & "_Table1").cols.Count - 1
            arrColname(k) = Tables(e.Form.Name & "_Table1").cols(k).name
        Next
        itemValue = Replace(e.Sender.text, "'", "''")
        For Each itemName In arrColname
            sql = sql & " or " & itemName & " like '%" & itemValue & "%'"
        Next
        ' The loop puts " or " before every term, including the first. For columns a and b with
        ' text x, the string " or a like '%x%' or b like '%x%'" is trimmed to "or ...". Trim("o")
        ' and then Trim("r") remove the leading "or", giving " a like '%x%' or b like '%x%'".
        sql = sql.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = sql
    End Sub

    Sub AB4pZLlWPREwBCRUu(ByVal e As ControlEventArgs)
        If e.Sender.Text <> "" Then
            Dim text As String = Replace(e.Sender.Text, "'", "''")
            Tables(e.Form.Name & "_Table1").Filter = "staffName like '%" & text & "%' or createStaffName like '%" & text & "%' or status like '%" & text & "%'"
        Else
            ' An empty search box does not show every row; it falls back to rows where beDel is 0.
            Tables(e.Form.Name & "_Table1").Filter = "beDel=0 "
        End If

    End Sub

    Sub A7UGwffbfMoX6mieW(ByVal e As ControlEventArgs)
        MsgBox("功能关闭")
    End Sub

    Sub ACuwpzqQpIOYOBLnF(ByVal e As FormEventArgs)

    End Sub

    Sub AFbeuhTQovO4vuXvd(ByVal e As ControlEventArgs)
        Dim findCondition As String = e.Form.Controls("para").Text
        If findCondition = "" Then
            ' 1=1 is true for every row, so an empty condition shows the whole table.
            Tables(e.Form.Name & "_Table1").Filter = "1=1"
        Else
            findCondition = findCondition.Replace("'", "''")
            Tables(e.Form.Name & "_Table1").Filter = "supplyName like '%" & findCondition & "%' or staffId like '%" & findCondition & "%' or staffName like '%" & findCondition & "%' or processNo like '%" & findCondition & "%' or recipientName  like '%" & findCondition & "%'"
        End If

    End Sub

    Sub AV3YcI4FqfC8g77pq(ByVal e As ControlEventArgs)
        ' Removes every 省 and 市 anywhere in the text, not only at the end. For example, "广东省广州市"
        ' becomes "广东广州".
        e.Sender.text = e.Sender.text.trim.replace("省", "").Replace("市", "")
    End Sub

    Sub AYg1i5Dy58cFcX1kA(ByVal e As ControlEventArgs)
        '模糊查询
        Dim sql As String
        Dim itemName As String
        Dim itemValue As String
        itemValue = Replace(e.Sender.text, "'", "''")
        ' Same " or " prefix and trimming scheme as the all-column search above, but limited to
        ' three fixed columns.
        For Each itemName In {"province", "meetingType", "meetingName"}
            sql = sql & " or " & itemName & " like '%" & itemValue & "%'"
        Next
        sql = sql.Trim.Trim("o").Trim("r")
        Tables(e.Form.Name & "_Table1").Filter = sql
    End Sub

    Sub ARsv8VNaGLB7i7XRV(ByVal e As ControlEventArgs)
        e.Sender.ComboList = Functions.Execute("获取下拉有效年", 2024)
    End Sub

    Sub AtbT9OUx6rBZ30goV(ByVal e As FormEventArgs)
        Tables(e.Form.Name & "_Table1").Sort = "province,city,fullname"
    End Sub

    Sub A2eBFT5Qlwvub4ML4(ByVal e As ControlEventArgs)

        ' The three Vars are set before the lookup form opens. The source and target field lists
        ' are "|"-separated in matching order: 员工姓名 with 经理姓名 and 员工编号 with 经理工号.
        Vars("通用模块_传递窗口名称") = "内勤模块_销售通讯录管理_编辑通讯录"
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        Vars("通用模块_传递控件接收字段") = "经理姓名|经理工号"
        Forms("通用模块_人员信息_查询").Open
    End Sub

    Sub AB0kTsT22zo1ITnT3(ByVal e As ControlEventArgs)
        ' The empty Then branch means processing goes on only when the permission function returns
        ' True; otherwise the user is told and the Sub exits.
        If Functions.Execute("ZMQX", "劳资_日常工作_薪资模块_薪资管理") Then
        Else
            MsgBox("没有权限")
            Exit Sub
        End If

        Dim t As Date = Functions.Execute("返回当前薪资年月")
        ' The social insurance data is generated for the year and month taken from the current
        ' salary period date.
        Functions.Execute("生成社保数据", t.Year, t.Month)
    End Sub

    Sub AtnqIkj0e5jLWBKoD(ByVal e As FormEventArgs)
        Tables(e.Form.Name & "_Table1").Sort = "更新日期 desc"
    End Sub

    Sub ARIVad5Bj0NQPHgtT(ByVal e As ControlEventArgs)
        Dim year As String = e.Form.Controls("y").text
        Dim month As String = e.Form.Controls("m").text

        With Tables(e.Form.Name & "_Table2").PrintInfo
            ' The title is built from the y and m controls as typed, and the subtitle from the
            ' current row of Table1, not Table2.
            .Title = year & "年" & month & "月考勤表"
            .SubTitle = "考勤主管:" & Tables(e.Form.Name & "_Table1").Current("员工姓名")
            .LandScape = True
            .PaperKind = PaperKind.A4
            .FitIntoPage = True
        End With

        Tables(e.Form.Name & "_Table2").Print(True)
    End Sub

    Sub APzbkfvEDmlz8m6Y4(ByVal e As ControlEventArgs)
        MsgBox("提示:只能选择一个文件,多个文件请先压缩成包")
        Dim ofd As New OpenFileDialog
        Dim result As DialogResult = ofd.ShowDialog()
        If result = DialogResult.OK Then
            Dim file As New FileInfo(ofd.FileName)
            ' 1024 * 1024 * 50 is 52,428,800 bytes. A larger file is refused and the path control
            ' keeps its old value.
            If file.Length > 1024 * 1024 * 50 Then      '限制文件大小为50MB
                MsgBox("无法选择大于50MB的文件作为附件")
                Exit Sub
            End If
            e.Form.Controls("附件路径").text = ofd.FileName
        End If
    End Sub

    Sub AXAlbgn92LbwheVPv(ByVal e As ControlEventArgs)
        ' Static keeps the last click time between calls. It starts at Date's minimum value, so
        ' the first click always counts as a single click.
        Static dj As Date

        Dim diffValue As TimeSpan = DateTime.Now - dj           '计算时间间隔
        dj = DateTime.Now
        ' Two clicks less than 1000 ms apart count as a double click, which does nothing. Only a
        ' slower click shows the material archive form.
        If diffValue.TotalMilliseconds < 1000 Then
            '双击
        Else
            '单击
            Forms("仓库管理_物料档案").Show()
        End If
    End Sub

    Sub AbWbm3rVVjueXuAKS(ByVal e As ControlEventArgs)
        Tables(e.Form.Name & "_Table1").SetSubtotalMode(True)
    End Sub

    Sub AKzTiAC4fXyuxA7pY(ByVal e As ControlEventArgs)
        ' The clicked control's name is written to 状态 on the résumé form before this form closes.
        Forms("V招聘模块_简历查看new").Controls("状态").value = e.Sender.name

        e.Form.Close
    End Sub

    Sub ASP5KLXppwNPw4cRT(ByVal e As ControlEventArgs)
        ' Filters the requisition table on applicant name by the text in TextBox1. Quotes are
        ' doubled, and empty text matches every row.
        Tables("个人模块_用人申请_table1").Filter = "  申请人  Like '%" & Replace(e.Form.Controls("TextBox1").text, "'", "''") & "%'   "
    End Sub

    Sub AZjst5g04wUeZUurX(ByVal e As ControlEventArgs)
        Forms("基础工具快递选择收件人").Open
    End Sub

    Sub AT7TJBcuzDz8MpYUO(ByVal e As ControlEventArgs)
        Forms("销售模块_提成特殊计算规则配置").Show
    End Sub
End Module
