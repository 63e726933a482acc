' Event handlers for Foxtable forms: they load filtered rows into a form's grids, export grids to
' Excel, copy values between controls, and open shared lookup forms. Most handlers find their grid
' by adding a suffix such as "_Table1" to the form's name, so they only work on forms whose tables
' follow that naming. The lookup handlers write their parameters into Vars and then open the
' lookup form, so the Vars must be set before Open or Show is called. Option Compare Text makes
' string comparisons here, such as the "是" test, ignore case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    Public Sub AxSxe2BvPdLYEndJU(ByVal e As Foxtable.ControlEventArgs)
        '常用代码示例：
        Vars("窗口传递人员字段") = "员工姓名,员工编号,部门分组"
        ' Column headers as name|width pairs, e.g. 员工姓名 shown 100 wide.
        Vars("窗口传递人员字段表头") = "员工姓名|100|员工编号|80|部门分组|100"
        Vars("窗口传递人员字段条件") = "moneyBeClear = 0 and 职员身份 = '非销售'"
        Vars("通用模块_传递窗口名称") = e.Form.Name
        ' The source field and the receiving control are passed as separate Vars, so the lookup
        ' can write the chosen 员工编号 into staffId.
        Vars("通用模块_传递数据来源字段") = "员工编号"
        Vars("通用模块_传递控件接收字段") = "staffId"
        Forms("通用模块_人员信息_全自定义查询").Show()
    End Sub

    Public Sub ABjfa3on4Wml4kMh0(ByVal e As Foxtable.ControlEventArgs)
        ' The main-record number is cleared before the form closes, so a caller reading it
        ' afterwards gets an empty string.
        Vars("通用模块_传递主数据编号") = ""
        e.Form.Close()
    End Sub

    Public Sub ACvd7GwxdSk0q09pP(ByVal e As Foxtable.FormEventArgs)

        Dim t As Table = Tables(e.Form.Name & "_Table1")
        ' The headers are localized before the refresh click, so the loaded rows appear under the
        ' translated headers.
        Functions.Execute("表头中文化函数", t.Name)
        e.Form.Controls("刷新").PerformClick

    End Sub

    Public Sub AzHpjDkOiL1x8E1vo(ByVal e As Foxtable.ControlEventArgs)
        '常用代码示例：
        e.Form.Close()
    End Sub

    Public Sub AkbSLGhrdjEhkzeFU(ByVal e As Foxtable.ControlEventArgs)
        '常用代码示例：
        e.Form.Close()
    End Sub

    Public Sub AxUjyUNS8VVXsw2yc(ByVal e As Foxtable.ControlEventArgs)
        '常用代码示例：
        Dim filter As String = " 终端医院名称 ='" & Replace(Tables("销售模块_客户信息_Table3").Current("终端医院名称") & "", "'", "''") & "' and 科室名称 ='" & Replace(Tables("销售模块_客户信息_Table3").Current("科室名称") & "", "'", "''") & "'  "
        DataTables("销售模块_客户信息_编辑客户_Table1").LoadFilter = filter
        DataTables("销售模块_客户信息_编辑客户_Table1").Load()
    End Sub

    Public Sub A6TfWf6cX6hkfOpsK(ByVal e As Foxtable.ControlEventArgs)
        Dim myFileDialog As New System.Windows.Forms.SaveFileDialog()
        myFileDialog.Filter = "Excel文件|*.xls"
        If myFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim f As New Foxtable.SaveExcelFlags
            ' Row numbers and cell styles are exported, and because of VisibleOnly, only the
            ' visible rows.
            f.RowNumber = True
            f.CellStyle = True
            f.VisibleOnly = True
            Tables(e.Form.Name & "_Table2").SaveExcel(myFileDialog.FileName, "Sheet1", f)
            ' Opens the saved file once the export has finished.
            Dim p As New Foxtable.Process()
            p.File = myFileDialog.FileName
            p.Start()
        End If
    End Sub

    Public Sub AEg9jVU3CuedKnzhQ(ByVal e As Foxtable.ControlEventArgs)
        '常用代码示例：
        Vars("通用模块_传递窗口名称") = "商务模块_畅迪领料_编辑领料"
        ' The source and receiving lists are parallel pipe lists of equal length, e.g. 员工姓名 lines
        ' up with 收货人.
        Vars("通用模块_传递数据来源字段") = "员工姓名|公司电话|通讯地址"
        Vars("通用模块_传递控件接收字段") = "收货人|收货人电话|收货地址"
        Forms("商务模块_收货人查询").Open()
    End Sub

    Public Sub A4Tu1MYDyxJBebdLO(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.ShowToolTip("此处填写本月计划新增数,单位个!")
    End Sub

    Public Sub Ao8anJbWQAy0VZgqU(ByVal e As Foxtable.ControlEventArgs)
        e.Sender.HideToolTip()
    End Sub

    Public Sub AjknuYQ0bNSCrrv2p(ByVal e As Foxtable.ControlEventArgs)
        '常用代码示例：
        Dim year As Integer = e.Form.Controls("年").value
        Dim month As Integer = e.Form.Controls("月").value
        ' The year and month are cast to Integer first, so month 5 produces "month(离职日期) = 5" with
        ' no quotes.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " year(离职日期)  = " & year & " and  month(离职日期)  = " & month & "  "
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
        Tables(e.Form.Name & "_table1").DataTable.Load()
    End Sub

    Public Sub AOOzdxOqR5cEp9xsF(ByVal e As Foxtable.ControlEventArgs)
        '常用代码示例：
        e.Form.Controls("button9").PerformClick
    End Sub

    Public Sub An9DqWvl8cJFruUQi(ByVal e As Foxtable.ControlEventArgs)
        '常用代码示例：
        If e.Sender.value <> Nothing Then
            e.Form.Controls("belongedYear").Value = e.Sender.value.year
            e.Form.Controls("belongedMonth").Value = e.Sender.value.month
        End If

    End Sub

    Public Sub AXxkRxqTS8pwIMR4h(ByVal e As Foxtable.ControlEventArgs)

        ' The default "1=0" loads no rows when neither role check passes. If both pass, the first
        ' branch wins and restricts the load to 非销售 staff.
        Dim Filter As String = "1=0"
        If ZMQX("劳资_日常工作_考勤管理_考勤专员") Then Filter = "staffType = '非销售'" _
          Else If ZMQX("劳资_日常工作_考勤管理_劳资主管") Then Filter = "1=1"
        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = Filter
        Tables(e.Form.Name & "_Table1").DataTable.Load()
        Tables(e.Form.Name & "_Table1").Sort = "开始日期 desc,员工编号"
        Dim year As Integer = Now.Year
        ' With direct typing disabled, the column accepts only the combo entries: the current year
        ' and the year before, built as "year|year-1".
        Tables(e.Form.Name & "_Table1").Cols("年假统计年").AllowDirectType = False
        Tables(e.Form.Name & "_Table1").Cols("年假统计年").ComboList = year & "|" & year - 1
    End Sub

    Public Sub AsorI2GVOyhJ95IQI(ByVal e As Foxtable.ControlEventArgs)
        '常用代码示例：
        Dim itemId As String
        Dim t As Table = Tables(e.Form.Name & "_Table1")
        itemId = e.Form.Controls("device_id").text
        ' Quotes are doubled so the typed id stays inside its literal.
        t.DataTable.LoadFilter = "device_id ='" & Replace(itemId, "'", "''") & "'"
        t.DataTable.Load()
    End Sub

    Public Sub AhwXvrzT9GbAHmsom(ByVal e As Foxtable.ControlEventArgs)
        ' Filter only narrows the rows already loaded in memory, unlike LoadFilter, which reloads
        ' from the source.
        Tables("劳资人事_市场分配_Table1").Filter = " 终端医院名称 like '%" & Replace(e.Sender.text & "", "'", "''") & "%' "
    End Sub

    Public Sub Aiu0c9adTZwc8Zihj(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("工号").text = ""
        e.Form.Controls("区域").text = ""
        e.Form.Controls("姓名").text = ""

    End Sub

    Public Sub ASGe4yiDBxcWmovQh(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("获取终端销售价格").PerformClick
    End Sub

    Public Sub ADl2EogGX8e5X8LB6(ByVal e As Foxtable.ControlEventArgs)
        If e.Form.Controls("原市场是否交接").text = "是" AndAlso e.Form.Controls("调岗类型").text = "省内调整" Then

            e.Form.Controls("现省份").value = e.Form.Controls("原省份").value

        End If

    End Sub

    Public Sub AYpUatBEFksVFgHus(ByVal e As Foxtable.ControlEventArgs)
        '常用代码示例：
        Vars("通用模块_传递窗口名称") = "内勤模块_手机及卡号管理_新增卡号"
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名|部门分组"
        Vars("通用模块_传递控件接收字段") = "工号|使用者|省份"
        Forms("通用模块_人员信息_查询").Open()
    End Sub

    Public Sub AqyG04tVyq9htHJoz(ByVal e As Foxtable.ControlEventArgs)
        If Tables("内勤模块_进出存管理_Table1").Current() IsNot Nothing Then
            MessageBox.Show("您已选择医院:" & Tables("内勤模块_进出存管理_Table1").Current.Item("终端医院名称"))
        Else
            MessageBox.Show("您当前没有选择任何一家医院!无法进行下一步操作")
        End If

    End Sub

    Public Sub A087OgSKrM0OV5zN8(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    Public Sub ACr5SEEmVFxAIcjIR(ByVal e As Foxtable.ControlEventArgs)
        '常用代码示例：
        Dim keystring As String = Replace(e.Sender.text & "", "'", "''")
        ' The same escaped keyword is matched as a substring against five columns joined by or.
        Tables(e.Form.Name & "_table2").Filter = "  province  like '%" & keystring & "%'  or city  like '%" & keystring & "%' or fullname  like '%" & keystring & "%' or alias like '%" & keystring & "%'or shortname like '%" & keystring & "%'"
    End Sub

    Public Sub AJRG15nECnjUH90Ma(ByVal e As Foxtable.ControlEventArgs)
        For Each r As Row In Tables(e.Form.Name & "_Table1").Rows
            Dim hiredate As Date = r.Item("createDate")
            ' Only the month is compared, so a row created in the current month of any year gets
            ' checked.
            If hiredate.Month = Now.Month Then
                r.Checked = True
            End If

        Next
    End Sub

    Public Sub ApRWdzR5wqpxpD2Ko(ByVal e As Foxtable.ControlEventArgs)
        '常用代码示例：
        Forms("MK902_员工档案").Open()
        Forms("MK902_员工档案").Show()
    End Sub

    Public Sub AWCH8pje9mHSTCUtU(ByVal e As Foxtable.ControlEventArgs)
        ' The guard avoids dividing by zero. For example, 合计 120 against 去年销量 100 gives
        ' (120-100)/100 = 0.2.
        If e.Form.Controls("去年销量").value <> 0 Then
            e.Form.Controls("增长率").value = (e.Form.Controls("合计").value - e.Form.Controls("去年销量").value) / e.Form.Controls("去年销量").value
        End If
    End Sub

    Public Sub AbcNWy3vqRCTyHRdp(ByVal e As Foxtable.ControlEventArgs)
        Dim myFileDialog As New System.Windows.Forms.SaveFileDialog()
        myFileDialog.Filter = "Excel文件|*.xls"
        If myFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim f As New Foxtable.SaveExcelFlags
            f.RowNumber = True
            f.CellStyle = True
            f.VisibleOnly = True
            Tables(e.Form.Name & "_Table1").SaveExcel(myFileDialog.FileName, "Sheet1", f)
            Dim p As New Foxtable.Process()
            p.File = myFileDialog.FileName
            p.Start()
        End If
    End Sub

    Public Sub AopP1iAadDRjn99c7(ByVal e As Foxtable.ControlEventArgs)
        ' The text must contain at least one "|". Its second segment is the table name, e.g.
        ' "x|销售表" yields 销售表.
        Dim tableName As String = e.Form.Controls("窗口传递参数").text.split("|")(1)
        Tables(tableName).SetColVisibleWidth(e.Form.Controls("显示列名").text)
        e.Form.Close()
    End Sub

End Module
