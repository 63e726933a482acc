' Event handlers for several Foxtable forms. Most handlers reach their grid by joining the form's
' own name with "_Table1" or "_table2", so each form must hold tables named that way. Load
' handlers copy fields from the current row of another form's table, or set a load filter,
' captions and number formats before loading. Click and menu handlers then filter, delete, insert
' or export rows. Option Compare Text makes the string comparisons here, including Select Case on
' menu item names, ignore case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' Reads seven fields straight from Current of 管理模块_全国市场人员管理_Table1, so that table needs a
    ''' current row when this form opens.
    ''' </summary>
    Public Sub 全国市场工作台_AfterLoad(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("员工编号").text = Tables("管理模块_全国市场人员管理_Table1").Current("员工编号")
        e.Form.Controls("部门代码").text = Tables("管理模块_全国市场人员管理_Table1").Current("部门代码")
        e.Form.Controls("员工姓名").text = Tables("管理模块_全国市场人员管理_Table1").Current("员工姓名")
        e.Form.Controls("上级姓名").text = Tables("管理模块_全国市场人员管理_Table1").Current("上级姓名")
        e.Form.Controls("上级编号").text = Tables("管理模块_全国市场人员管理_Table1").Current("上级编号")
        e.Form.Controls("经理姓名").text = Tables("管理模块_全国市场人员管理_Table1").Current("经理姓名")
        e.Form.Controls("经理工号").text = Tables("管理模块_全国市场人员管理_Table1").Current("经理工号")
    End Sub


    Public Sub 全国市场工作台_ComboBox1_SelectedIndexChanged(ByVal e As Foxtable.ControlEventArgs)
    Dim strValue As String = e.Sender.text
    ' Doubling single quotes keeps an apostrophe inside the quoted literal: typing O'Neil yields
    ' like '%O''Neil%'. The filter keeps rows where either column contains the text.
    strValue = strValue.Replace("'", "''")
    Foxtable.Tables(e.Form.Name & "_Table1").Filter = "操作内容 like '%" & strValue & "%' or 操作员姓名 like '%" & strValue & "%'"
    End Sub


    Public Sub 全国市场工作台_TreeView1_NodeClick(ByVal e As Foxtable.TreeViewEventArgs)
        ' The clicked node's text is matched as a substring of 架构, with quotes doubled as in the
        ' ComboBox handler.
        Tables(e.Form.Name & "_Table1").Filter = " 架构 like '%" & e.Node.Text.Replace("'", "''") & "%' "
    End Sub

    Public Sub 全国市场工作台_Button12_Click(ByVal e As Foxtable.ControlEventArgs)
        ' With no selected row there is nothing to delete, so only a message is shown.
        If Tables(e.Form.Name & "_table2").Current IS nothing then
        MessageBox.Show("没有可供删除的数据行!")
        else
        Tables(e.Form.Name & "_table2").Current.Delete
        ' Save right after Delete writes the removal to the data source at once rather than
        ' leaving it pending.
        Tables(e.Form.Name & "_table2").Save
        end if
    End Sub

    Public Sub 全国市场工作台_Button6_Click(ByVal e As Foxtable.ControlEventArgs)
        MessageBox.Show(Tables(e.Form.Name & "_table2").Current("授权")) '排查授权是否有值复选框
    End Sub

    Public Sub 全国市场工作台_Button7_Click(ByVal e As Foxtable.ControlEventArgs)
        Dim dtTable = Tables(e.Form.Name & "_Table1")
        ' Sets Checked on each row of the form's Table1.
        For Each objRow As Row In dtTable.Rows
objRow.Checked = True
Next
        
    End Sub

Public Sub 全国市场工作台_Button37_Click(ByVal e As Foxtable.ControlEventArgs)
    Dim btn As WinForm.Control = CType(e.Sender, WinForm.Control)
    If TypeOf btn Is WinForm.Button Then
        ' Static keeps the last click time between calls. On the first click it holds Date's
        ' default, so the gap is large and the handler runs on.
        Static dTime1 As Date
        Dim ts As TimeSpan = DateTime.Now - dTime1
        dTime1 = DateTime.Now
        ' The stored time is refreshed on every click, so clicks less than 1000 ms apart keep
        ' leaving through Exit Sub.
        If ts.TotalMilliseconds < 1000 Then
        Exit Sub
        End If
   End If
End Sub


    Public Sub 市场销售_AfterLoad(ByVal e As Foxtable.FormEventArgs)
        Functions.Execute("连接用友数据库") '采购到货绑定查询入库数量
       
        ''--------------------采购到货单明细-----------
        Dim table1 As Table = Tables(e.Form.Name & "_Table1")

        Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "id is not null "
        Dim intMonth,intYear as integer
        intMonth = Now().Month
        intYear =Now().Year
' Only rows whose ddate falls in the current month and year load: in month 3 the filter reads
' month(ddate) =3 and year(ddate) = followed by the current year.
Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "id is not null and month(ddate) =" & intMonth & " and year(ddate) = " & intYear
        Tables(e.Form.Name & "_Table1").DataTable.Load


        Tables(e.Form.Name & "_Table1").Sort = "ddate desc"


        ' The two arrays pair by index, column name with caption. They must keep the same length
        ' and order, or captions land on the wrong columns or the loop runs past the shorter
        ' array.
        Dim structname As String() = {"ddate", "cbustype", "cinvcode", "cinvname", "cinvstd", "cinvm_unit", "drequirdate", "darrivedate", "fquantity", "funitprice", "ireceivedqty", "fmoney", "ipertaxrate", "cmaker", "ccloser", "cVerifier", "ccode"}
        Dim structname1 As String() = {"日期", "业务类型", "存货编码", "存货名称", "规格型号", "主计量", "需求日期", "建议订货日期", "数量", "本币单价", "累计订货数量", "本币价税合计", "税率", "制单人", "关闭人", "审核人", "单据号"}

        Dim i As Integer = 0
        For i = 0 To structname.Length - 1
            table1.Cols(structname(i)).Caption = structname1(i)
        Next

        ' "0.00" shows two decimals; the tax rate uses "0" for a whole number. BuildHeader follows
        ' so the header shows the new captions.
        table1.DataTable.DataCols("funitprice").SetFormat("0.00")
        table1.DataTable.DataCols("fmoney").SetFormat("0.00")
        table1.DataTable.DataCols("ipertaxrate").SetFormat("0")
        table1.DataTable.DataCols("fquantity").SetFormat("0.00")
        table1.DataTable.DataCols("ireceivedqty").SetFormat("0.00")
        table1.DataTable.BuildHeader

    End Sub

   
    Public Sub 市场销售_Button51_Click(ByVal e As Foxtable.ControlEventArgs)
        ' Resets the shared 编辑器校验 flag, then Reject drops unsaved edits to the current work-log
        ' row before the form closes.
        Vars("编辑器校验") = 0
        Tables("个人模块_工作日志_table2").Current.Reject()
        e.Form.Close()
    End Sub


    Public Sub 员工合同_AfterLoad(ByVal e As Foxtable.FormEventArgs)
        Dim structname As String() = {"startDate", "endDate", "trialEndDate"}
        Dim structname1 As String() = {"当前合同_开始日期", "当前合同_结束日期", "当前合同_试用到期日期"}
        Dim i As Integer = 0
        For i = 0 To structname.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(structname(i)).Caption = structname1(i)
        Next
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader
        e.Form.Controls("年").text = Now().Year
        e.Form.Controls("月").value = Now().Month
        ''进度条
        Forms("进度条").Open 
        Dim Bar As WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")
        Bar.Maximum = 100 '设置最大值为100
        Bar.Minimum = 0
        Bar.Value = 30 '设置当前值
        ' The filter and order use the alias a, so the table's query must name its base table a.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " a.劳资雇佣状态  = '在职' " '只统计劳资雇佣状态为在职的员工
        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " a.入职日期 asc " 
        Tables(e.Form.Name & "_table1").DataTable.Load(True)
        ' Registers named colour styles that rows of this table can be drawn with.
        Tables(e.Form.Name & "_table1").DataTable.AddUserStyle("合同已到期", Color.Red, Color.Black)
        Tables(e.Form.Name & "_table1").DataTable.AddUserStyle("合同将到期", Color.Orange, Color.Black)
        Tables(e.Form.Name & "_table1").DataTable.AddUserStyle("离职", Color.Red, Color.Black)
        Tables(e.Form.Name & "_table1").DataTable.AddUserStyle("特殊公司", Color.Orange, Color.Black)


    ' The count converts to Boolean: any pending 非销售 card request, a count of 1 or more, turns the
    ' button red, while zero leaves its colour as it was.
    If (Functions.Execute("SQLExecuteReader","select count(*) as num from 个人工具_补换卡申请 a left join 基础档案_员工 b on a.员工编号 = b.员工编号 where b.职员身份 ='非销售' and a.状态='待处理'").DataRows(0)("num")) then  '有待处理的补换卡申请时银行卡管理按键变红
      e.Form.Controls("银行卡管理").BackColor = Color.Red
     End If

     ' Same test for staff records with status 待审核 whose employee is 在职.
     If (Functions.Execute("SQLExecuteReader","select count(*) as num from lyg_basic_reStaffInfoRecord a left join 基础档案_员工 b on a.staffId = b.员工编号 where b.雇佣状态 ='在职' and a.status='待审核'").DataRows(0)("num")) then  '有待人事审核的员工任职记录变更时按键变红
      e.Form.Controls("button27").BackColor = Color.Red
     End If

        Bar.Value = 90

        Forms("进度条").Close()
        ' Passes the name of the mail-template table to the named function once loading is done.
        Functions.Execute("进入前关闭表格","ZM_基础档案_邮件模版")
    End Sub


    Public Sub 选择商务收件人_AfterLoad(ByVal e As Foxtable.FormEventArgs)
        ' Reads the recipient fields from Current of 基础工具快递选择商务收件人_Table1, which needs a current
        ' row.
        e.Form.Controls("区域").text = Tables("基础工具快递选择商务收件人_Table1").Current("区域")
        e.Form.Controls("单位名称").text = Tables("基础工具快递选择商务收件人_Table1").Current("单位名称")
        e.Form.Controls("联系人").text = Tables("基础工具快递选择商务收件人_Table1").Current("联系人")
        e.Form.Controls("联系电话").text = Tables("基础工具快递选择商务收件人_Table1").Current("联系电话")
        e.Form.Controls("手机").text = Tables("基础工具快递选择商务收件人_Table1").Current("手机")
        e.Form.Controls("地址").text = Tables("基础工具快递选择商务收件人_Table1").Current("地址")
        e.Form.Controls("备注").text = Tables("基础工具快递选择商务收件人_Table1").Current("备注")
    End Sub


    Public Sub 选择商务收件人_Button4_Click(ByVal e As Foxtable.ControlEventArgs)
        ' ZMQX decides from the given permission key whether this user may insert; otherwise only
        ' a message appears.
        If Functions.Execute("ZMQX", "销售协调_市场_市场安排总览_行编辑") Then
            Tables(e.Form.Name & "_Table1").InsertNew()
            ' The new row's 经理, 省份 and 区域 are copied from the row right after it, when there is one.
            Dim i As Integer = Tables(e.Form.Name & "_Table1").Current.Index
            ' If the new row is the last row there is no next row, and the three fields stay
            ' empty.
            If i + 1 < Tables(e.Form.Name & "_Table1").Rows.Count Then
            Tables(e.Form.Name & "_Table1").Current("经理") = Tables(e.Form.Name & "_Table1").Rows(i + 1)("经理")
            Tables(e.Form.Name & "_Table1").Current("省份") = Tables(e.Form.Name & "_Table1").Rows(i + 1)("省份")
            Tables(e.Form.Name & "_Table1").Current("区域") = Tables(e.Form.Name & "_Table1").Rows(i + 1)("区域")
            End If
            ' Saves at once, so the new row, with any copied fields, is stored without a further
            ' save.
            Tables(e.Form.Name & "_Table1").Save()
        Else
            MessageBox.Show("您好,您没有权限")
        End If
    End Sub

    Public Sub 人员列表_ContextStripItem_Click(ByVal e As Foxtable.StripItemEventArgs)
        Select Case e.StripItem.Name 
case "显示未分配邮箱人员"
' Each view case sets both LoadFilter and LoadOrder before Load(True), so no filter from an
' earlier choice carries over; the empty filter under 显示全部人员 loads every row.
Tables(e.Form.Name & "_table1").DataTable.LoadFilter = " 公司邮箱  is null  and 雇佣状态= '在职'   "
Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 asc "
Tables(e.Form.Name & "_table1").DataTable.Load(True)
Case "显示在职销售人员"
Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "雇佣状态 = '在职' and 职员身份 ='销售'   "
Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 desc "
Tables(e.Form.Name & "_table1").DataTable.Load(True)
Case "显示在职非销售人员"
Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "雇佣状态 = '在职' and 职员身份 ='非销售'   "
Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 desc "
Tables(e.Form.Name & "_table1").DataTable.Load(True)
Case "显示全部人员"
Tables(e.Form.Name & "_table1").DataTable.LoadFilter = ""
Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 desc "
Tables(e.Form.Name & "_table1").DataTable.Load(True)
Case "导出"
                ''进行导出
        Dim objFileDialog As New SaveFileDialog
        ' Restricts the dialog to .xls, matching the Excel format set on the exporter.
        objFileDialog.Filter = "Excel|*.xls"

        If objFileDialog.ShowDialog = DialogResult.OK Then
            Dim objExporter As New Foxtable.Exporter
            objExporter.SourceTableName = e.Form.Name & "_Table1"
            objExporter.Format = "Excel"

            ''指定要导出的列
            objExporter.Fields = "员工姓名,员工编号,性别,雇佣状态,公司邮箱状态,公司邮箱,部门分组,职位"
            ''导出条件
            objExporter.Filter = ""


            ''指定导出文件的路径
            objExporter.FilePath = objFileDialog.FileName
            ' Writes only the listed fields; the empty Filter adds no row condition.
            objExporter.Export()
        End If
Case "退出" '可以作为一种获取关闭按钮的代码。大致流程是当点击的名称为退出的按钮时执行如下代码
                e.Form.Close()
        End Select


        
    End Sub

    Public Sub 选择商务收件人_TextBox2_TextChanged(ByVal e As Foxtable.ControlEventArgs)
         ' Each text change clicks 查询 through code, so the search reruns on every keystroke.
         e.Form.Controls("查询").PerformClick
    End Sub

End Module
