' Event handlers for Foxtable forms. Many of them build filter or load-filter expressions from
' control text and apply them to the grid table named after the form plus "_Table1" or "_Table2".
' Others switch controls on or off, open forms, export a grid to Excel, or fill editors from the
' current row of another table. A form-load handler copies a shared variable into the "_Identify"
' control. A button handler later packs that value with its own name into another shared variable,
' then opens an add window and closes the form. Option Compare Text makes the string equality
' checks ignore case.
Option Compare Text
Imports Foxtable

Partial Module UserCode

    Private df As Date
    Private ds As Date
    Private m As Microsoft.VisualBasic.CompilerServices.StaticLocalInitFlag
    Private r As Microsoft.VisualBasic.CompilerServices.StaticLocalInitFlag
    Private y As Microsoft.VisualBasic.CompilerServices.StaticLocalInitFlag

    Public Sub AoXyMJ2KwmUpH1mfn(ByVal e As Foxtable.ControlEventArgs)

        Dim s As String = e.Sender.text
        Dim filter As String = ""
        Dim a() As String = {"firstSalor", "secondSalor", "thirdSalor"}
        For Each item As String In a
            ' Each column adds one " or col like '%text%'" clause, with single quotes in the text
            ' doubled so they stay inside the literal. For the text 李, the loop yields " or
            ' firstSalor like '%李%' or secondSalor like '%李%' or thirdSalor like '%李%'".
            filter &= " or " & item & " like '%" & s.Replace("'", "''") & "%'"
        Next
        ' Strips the surrounding spaces, then the leading "o" and "r" of the first " or ". The
        ' trailing "%'" stops either trim from touching the end. This only works while the first
        ' column name does not itself start with "o" or "r".
        filter = filter.Trim.Trim("o").Trim("r")
        ' The OR group is wrapped in parentheses so the beDel = 0 condition applies to every
        ' alternative, not just the last one.
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = "(" & filter & ") and beDel = 0"

    End Sub

    Public Sub AY67QILBNkiDsvFYx(ByVal e As Foxtable.ControlEventArgs)
        Dim x As String = "<Request service=""OrderSearchService"" lang=""zh-CN"">" & _
        "<Head>YOUR_CLIENT_CODE</Head>" & _
        "<Body><OrderSearch orderid=""QIAO-20171231001""/></Body>" & _
        "</Request>"
        MessageBox.Show(x)

        MessageBox.Show(MD5Encrypt("123456"))
        Dim passwordmd5 As String = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile("123456", "MD5")
        e.Form.Controls("textbox1").value = passwordmd5
    End Sub

    Public Sub ARJWondQTW3eoVNhQ(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("changeType").text = e.Sender.text
    End Sub

    Public Sub AbPe0hLoBWie8ADtz(ByVal e As Foxtable.ControlEventArgs)
        ' Resets the combo to "全部" so no leftover selection is applied to the freshly loaded rows.
        e.Form.Controls("ComboBox1").Value = "全部"
        Dim year, month, name As String
        year = e.Form.Controls("y").Value
        month = e.Form.Controls("m").Value
        name = e.Form.Controls("parm").Text
        ' Appending "" turns a missing value into an empty string before Replace. With year 2023
        ' and month 5, the filter matches belongedYear='2023' and belongedMonth='5', and drops
        ' rows where valid_consult and valid_df are both 0.
        Dim parm As String = "ds.beDel=0 and ds.belongedYear='" & (year & "").Replace("'", "''") & "' and ds.belongedMonth='" & (month & "").Replace("'", "''") & "' and not (ds.valid_consult = 0 and ds.valid_df = 0 )"
        If name <> "" Then
            parm &= " and doctorName like '%" & name.Replace("'", "''") & "%' "
        End If
        ' LoadFilter must be set before Load, because Load fetches only the rows matching it.
        ' Filter, used elsewhere, only hides rows already loaded.
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = parm
        '第二个问题：页面加载需要加载数据
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").DataTable.Load()
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Sort = "doctorId asc"
    End Sub

    Public Sub ArkgaKdHUOV6M9Mgt(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("维护费_领料统计").Show()
    End Sub

    Public Sub A2YVcDm92HpmHWx79(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.OO_00oOO.Forms("销售模块_历史报量邮件").Show()
    End Sub

    Public Sub AACyH4WZxXimU03mV(ByVal e As Foxtable.ControlEventArgs)
        ' Clears the four search inputs; no filter is reapplied here.
        e.Form.Controls("para").Value = ""
        e.Form.Controls("status").Value = ""
        e.Form.Controls("archiveName").Value = ""
        e.Form.Controls("company").Value = ""
    End Sub

    Public Sub AxsGTkopLaBnKVUFM(ByVal e As Foxtable.ControlEventArgs)      '简历来源选择“校园招聘时候，将校招方式打开”
        '思路选择“校园招聘”已有控件，选中“校园招聘”enabled = True
        If e.Form.Controls("简历来源").SelectedValue = "校园招聘" Or e.Form.Controls("简历来源").SelectedValue = "校招带回" Then
            e.Form.Controls("校招方式").enabled = True
        Else
            e.Form.Controls("校招方式").text = ""
            e.Form.Controls("校招方式").enabled = False
        End If
    End Sub

    Public Sub AevtBXfr5J3Q9dZKj(ByVal e As Foxtable.ControlEventArgs)
        '1.选择保存位置
        Dim SaveExcelFileDialog As New SaveFileDialog
        SaveExcelFileDialog.Filter = "Excel文件|*.xls"
        ' Cancelling the dialog returns before anything is exported or opened.
        If SaveExcelFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Return
        End If

        '2.设置保存Excel文件时可能会用到的标记，
        '以下代码指示在导出Excel中包含所有行号并保持单元格样式和合并情况。
        Dim Flags As SaveExcelFlags
        Flags = New SaveExcelFlags
        Flags.RowNumber = True
        Flags.CellStyle = True
        ' VisibleOnly limits the export to what the grid currently shows, so active filters or
        ' hidden columns carry into the file.
        Flags.VisibleOnly = True
        Flags.MergedRanges = True

        '3.调用表的SaveExcel方法导出时把Flags参数传入
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").SaveExcel(SaveExcelFileDialog.FileName, "销量计划数表头", Flags)

        '4.打开保存的Excel文件
        Dim p As New Foxtable.Process
        ' Starting a process on the saved file opens it with whatever program is associated with
        ' .xls.
        p.File = SaveExcelFileDialog.FileName
        p.Start()
    End Sub

    Public Sub AdOGWehbfCEdIvSqm(ByVal e As Foxtable.FormEventArgs)
        '赋窗口直接传递参数的值
        e.Form.Controls("_Identify").value = Foxtable.OO_00oOO.Vars.Var("窗口传递参数数字")
    End Sub

    Public Sub AHKeGQiQw38GBi99U(ByVal e As Foxtable.ControlEventArgs)
        '定义新增和修改返回值,供窗体控件保存时候判断并更新，数据表行控件时候判断并新增
        Dim Identify As Integer = e.Form.Controls("_Identify").value '新增和修改的唯一标识
        Dim ControlName As String = e.Sender.name
        ' Packs the value as "新增|<Identify>|<control name>", for example "新增|7|Button1". It is set
        ' before the add window opens and before this form closes.
        Foxtable.OO_00oOO.Vars.Var("窗口传递参数文本") = "新增" & "|" & Identify & "|" & ControlName
        Foxtable.OO_00oOO.Functions.Execute("打开窗口通用方法", "V招聘模块_薪资确认单_新增", 1)
        e.Form.Close()
    End Sub

    Public Sub AviYSUWjEL5Fy1w5i(ByVal e As Foxtable.FormEventArgs)
        ' Reads four fields from the current row of the year-end summary grid. A row must be
        ' selected, or Current is Nothing.
        e.Form.Controls("TextBox1").value = Foxtable.OO_00oOO.Tables("个人模块_年终总结表填报_table2").Current.Item("项目名称")
        e.Form.Controls("TextBox2").value = Foxtable.OO_00oOO.Tables("个人模块_年终总结表填报_table2").Current.Item("项目目标")
        e.Form.Controls("TextBox3").value = Foxtable.OO_00oOO.Tables("个人模块_年终总结表填报_table2").Current.Item("目标达成或进展情况")
        e.Form.Controls("TextBox4").value = Foxtable.OO_00oOO.Tables("个人模块_年终总结表填报_table2").Current.Item("角色内容及贡献")
    End Sub

    Public Sub Audsof7RdL9TD49Kl(ByVal e As Foxtable.ControlEventArgs)

        ' Same pattern as the salesperson search, but over four order columns and with no extra
        ' condition. After trimming, the filter starts with "postNum like". The "orderId" column
        ' is never first, so it is not eaten by the trims.
        Dim s As String = e.Sender.text
        Dim filter As String = ""
        Dim a() As String = {"postNum", "orderId", "yyNum", "goodsTitle"}
        For Each item As String In a
            filter &= " or " & item & " like '%" & s.Replace("'", "''") & "%'"
        Next
        filter = filter.Trim.Trim("o").Trim("r")
        Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Filter = filter

    End Sub

    Public Sub A27MGdLlrBqYD4ZdR(ByVal e As Foxtable.ControlEventArgs)
        Dim t As Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' Toggles the df column. The caption then names the action the next click will perform.
        If t.Cols("df").Visible Then
            t.Cols("df").Visible = False
            e.Sender.text = "显示df列"
        Else
            t.Cols("df").Visible = True
            e.Sender.text = "不显示df列"
        End If
    End Sub

    Public Sub AYMRkZWUJOAFEK2pi(ByVal e As Foxtable.ControlEventArgs)
        ' Moves the grid position to the row FindRow locates, whose hospital name contains the
        ' typed text.
        Foxtable.OO_00oOO.Tables("内勤模块_终端客户管理_table1").Position = Foxtable.OO_00oOO.Tables("内勤模块_终端客户管理_table1").FindRow("  终端医院名称 like '%" & (e.Form.Controls("TextBox1").text & "").Replace("'", "''") & "%' ")
        ' Paints the current-row style red so the found row stands out, and ListMode is switched
        ' on.
        Foxtable.OO_00oOO.Tables("内勤模块_终端客户管理_table1").DataTable.SysStyles("CurrentRow").BackColor = Color.Red
        Foxtable.OO_00oOO.Tables("内勤模块_终端客户管理_table1").ListMode = True
    End Sub

    Public Sub AzZO01WgJuJuEpgl0(ByVal e As Foxtable.ControlEventArgs)
        ' Only "初签" and "续签" change the state. Any other text leaves all four controls as they
        ' were.
        If e.Form.Controls("劳动合同签订类别").text = "初签" Then
            e.Form.Controls("合同到期日期").Enabled = False
            e.Form.Controls("合同期限").Enabled = False
            e.Form.Controls("试用到期日期").Enabled = True
            e.Form.Controls("试用期限").Enabled = True
        ElseIf e.Form.Controls("劳动合同签订类别").text = "续签" Then
            e.Form.Controls("试用到期日期").Enabled = False
            e.Form.Controls("试用期限").Enabled = False
            e.Form.Controls("合同到期日期").Enabled = True
            e.Form.Controls("合同期限").Enabled = True
        End If
    End Sub

    Public Sub AuA1KIfWSKmyYw929(ByVal e As Foxtable.ControlEventArgs)
        Dim groupName, rightName, roleKey As String
        ' Both a role in Table2 and a permission in Table1 must be selected before anything is
        ' changed.
        If Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").Current Is Nothing Then
            MessageBox.Show("尚未选中角色!")
        ElseIf Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Current Is Nothing Then
            MessageBox.Show("尚未选中权限!")
        Else
            groupName = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Current("分组")
            Dim moduleName As String = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Current("模块")
            Dim windowName As String = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Current("窗口")
            rightName = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1").Current("权限")
            ' If any of the four parts is empty, nothing is removed and no message is shown.
            If groupName <> "" And moduleName <> "" And windowName <> "" And rightName <> "" Then
                ' The key has the form 【分组_模块_窗口_权限】. Replace deletes every copy of it from the
                ' role's 权限集 string, and Save then writes the table.
                roleKey = "【" & groupName & "_" & moduleName & "_" & windowName & "_" & rightName & "】"
                Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").Current("权限集") = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").Current("权限集").replace(roleKey, "")
                Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table2").Save()
                MessageBox.Show("成功从该权限中移除该角色!")
            End If
        End If
    End Sub

    Public Sub A0pK00WWURA6YB3iw(ByVal e As Foxtable.ControlEventArgs)
        Dim yearValue As Integer = e.Form.Controls("y").value
        Dim monthValue As Integer = e.Form.Controls("m").value
        Dim t As Table = Foxtable.OO_00oOO.Tables(e.Form.Name & "_Table1")
        ' Year and month are converted to Integer, so no quotes are needed. For 2024 and 3, the
        ' filter is "year(sendDate) = 2024 And month(sendDate) = 3".
        t.DataTable.LoadFilter = "year(sendDate) = " & yearValue & " And month(sendDate) = " & monthValue
        t.DataTable.Load()
        t.Sort = "sendDate desc"
    End Sub

    Public Sub A3fKMcYCKPSNPtVtH(ByVal e As Foxtable.FormEventArgs)
        ' Builds a two-column scratch table and binds it as the grid's data source, so license
        ' rows can be edited without touching stored data.
        Dim dtb As New DataTableBuilder("temp_证照")
        dtb.AddDef("证照名称", GetType(String), 32)
        dtb.AddDef("有效期", GetType(Date))
        dtb.Build(False)
        Foxtable.OO_00oOO.Tables("商务模块_客户管理_编辑客户_Table1").DataSource = Foxtable.OO_00oOO.DataTables("temp_证照")
        Dim licenses As String
        Dim items() As String
        Dim i As Integer
        Dim parts() As String
        If Foxtable.OO_00oOO.Tables("商务模块_客户档案").Current("证照") <> "" Then
            licenses = Foxtable.OO_00oOO.Tables("商务模块_客户档案").Current("证照")
            ' The stored string is split on commas into entries, and each entry on "|" into name
            ' and expiry. Every entry must contain a "|", or parts(1) does not exist.
            items = licenses.Split(","c)
            For i = 0 To items.Length - 1
                parts = items(i).Split("|"c)
                Foxtable.OO_00oOO.Tables("商务模块_客户管理_编辑客户_Table1").AddNew()
                Foxtable.OO_00oOO.Tables("商务模块_客户管理_编辑客户_Table1").Current("证照名称") = parts(0)
                Foxtable.OO_00oOO.Tables("商务模块_客户管理_编辑客户_Table1").Current("有效期") = parts(1)
            Next
        End If
        e.Form.Controls("ListBox1").ComboList = Foxtable.OO_00oOO.Tables("商务模块_客户档案").Current("附件")
        ' With direct typing off, license names can only be picked from the category list built
        ' below.
        Foxtable.OO_00oOO.Tables("商务模块_客户管理_编辑客户_Table1").Cols("证照名称").AllowDirectType = False
        Foxtable.OO_00oOO.Tables("商务模块_客户管理_编辑客户_Table1").Cols("证照名称").ComboList = Foxtable.OO_00oOO.DataTables("商务模块_客户档案_证照分类").GetComboListString("证照分类", "", "")
    End Sub

    Public Sub AhHpaDwH5bS4zb2mX(ByVal e As Foxtable.ControlEventArgs)
        ' The combo list is whatever the named function returns when given 2024.
        e.Sender.ComboList = Foxtable.OO_00oOO.Functions.Execute("获取下拉有效年", 2024)
    End Sub

    Public Sub AttJDpTL9EWroMft8(ByVal e As Foxtable.TreeViewEventArgs)
        '获取目录树控件
        Dim tr As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
        Dim filter As String = ""
        ' Two special nodes pick rows by whether 部门代码 is empty or null. Any other node matches by
        ' prefix, so node "01" shows codes such as "01" and "0101".
        If tr.SelectedNode.Name = "未分配部门人员" Then
            filter = "部门代码 ='' or 部门代码 is null"
            Foxtable.OO_00oOO.Tables("基础档案_员工").Filter = filter
        ElseIf tr.SelectedNode.Name = "已分配部门人员" Then
            filter = "部门代码 <>'' and 部门代码 is not null"
            Foxtable.OO_00oOO.Tables("基础档案_员工").Filter = filter
        Else
            filter = "部门代码 like '" & e.Node.Name & "%'"

            Foxtable.OO_00oOO.Tables("基础档案_员工").Filter = filter
        End If

    End Sub

End Module
