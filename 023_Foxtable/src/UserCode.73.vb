' Event handlers for Foxtable forms. Each handler finds its grid by joining the form name with a
' suffix such as "_Table1" or "_Table2", so one handler can serve any form whose tables follow
' that naming. Handlers that open another form first put their parameters in the shared Vars
' dictionary. Data loads follow one order: set LoadFilter (and LoadOrder), then call Load. Caption
' changes are followed by BuildHeader. Option Compare Text makes the string "=" and "<>" tests
' here ignore case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode
#Region ""

    Public Sub AtKFIWWNCzHbrdmsH(ByVal e As Foxtable.ControlEventArgs)
        ' Yes sets datatype 1, which saves plain values and opens the file. No sets datatype 0,
        ' which also writes formulas through Excel. Cancel ends the export before any file dialog
        ' appears.
        Dim xzr As DialogResult = MessageBox.Show("选择下载类型,是否下载无公式版(有公式版本耗时较久)?选择""是""下载无公式版,选择""否""下载有公式版,选择""取消""不下载", "选择下载", MessageBoxButtons.YesNoCancel)
        Dim datatype As Integer

        If xzr = DialogResult.Yes Then
            datatype = 1
        ElseIf xzr = DialogResult.No Then
            datatype = 0

        Else
            Return
        End If

        Dim sfd As New SaveFileDialog()
        sfd.Filter = "Excel文件|*.xls"
        If sfd.ShowDialog() <> DialogResult.OK Then Return

        '保存一个表到Excel中
        Dim fs As New SaveExcelFlags()
        ' The export keeps row numbers and cell styles and writes only visible rows to the sheet
        ' named in the SaveExcel call.
        fs.RowNumber = True
        fs.CellStyle = True
        fs.VisibleOnly = True
        Tables(e.Form.Name & "_Table1").SaveExcel(sfd.FileName, "流向数据", fs)

        If datatype = 0 Then
            Dim ep As Microsoft.Office.Interop.Excel.Application
            ' Starts an Excel instance through interop and reopens the file just saved, so
            ' formulas can be written into its first worksheet.
            ep = New Microsoft.Office.Interop.Excel.ApplicationClass
            Dim wb As Microsoft.Office.Interop.Excel.Workbook = ep.Workbooks.Open(sfd.FileName)
            Dim ws As Microsoft.Office.Interop.Excel.Worksheet = wb.Worksheets(1)
            ws.Select()
            '打开一个进度条窗口
            Forms("进度条").Open()
            Dim bar As WinForm.ProgressBar '定义进度条
            bar = Forms("进度条").Controls("ProgressBar1")  '进度条
            bar.Maximum = Tables(e.Form.Name & "_Table1").Rows.Count  '进度条最大值
            bar.Minimum = 0   '进度条最小值
            bar.Value = 0
            Dim valueB As String
            Dim formula As String
            Dim valueA As String
            ' Grid row i is written to sheet row i+3, so i=0 goes to P3. The bar advances once per
            ' grid row.
            For i As Integer = 0 To Tables(e.Form.Name & "_Table1").Rows.Count - 1
                bar.Value += 1
                ws.Range("P" & (i + 3)).Activate()
                formula = ""
                ' Builds a five-term R1C1 formula. Term j multiplies the relative cell RC[-5+j]
                ' (columns K to O, counted from P) by a difference. That difference is the value
                ' j+4 columns right of P (T to X) minus the value j+9 columns right (Y to AC),
                ' both read now and written in as literals. For example, with T=5 and Y blank, the
                ' first term is "=RC[-5]*(5-0)".
                For j As Integer = 0 To 4

                    If j = 0 Then
                        formula &= "="
                    Else
                        formula &= "+"
                    End If
                    ' A blank cell becomes 0 so the formula text never contains an empty operand.
                    If CStr(ep.ActiveCell.Offset(0, 4 + j).Value) = "" Then
                        valueA = "0"
                    Else
                        valueA = CStr(ep.ActiveCell.Offset(0, 4 + j).Value)
                    End If
                    If CStr(ep.ActiveCell.Offset(0, 9 + j).Value) = "" Then
                        valueB = "0"
                    Else
                        valueB = CStr(ep.ActiveCell.Offset(0, 9 + j).Value)
                    End If
                    formula &= "RC[" & (-5 + j) & "]*(" & valueA & "-" & valueB & ")"

                Next
                ' FormulaR1C1 resolves the RC[...] offsets from P in the same row, so only K to O
                ' stay live references.
                ep.ActiveCell.FormulaR1C1 = formula   '公式
                ' DoEvents lets the progress form repaint during the long cell-by-cell loop.
                System.Windows.Forms.Application.DoEvents()
            Next
            Forms("进度条").Close()
            ' Saves the workbook and shows Excel, which is left open for the user.
            wb.Save()
            ep.Visible = True
        ElseIf datatype = 1 Then

            ' The plain-value file is opened with the program associated with .xls.
            Dim pss As New Foxtable.Process()

            pss.File = sfd.FileName

            pss.Start()
        End If
    End Sub

    Public Sub AHvjrYxpYBR0UiU3k(ByVal e As Foxtable.ControlEventArgs)
        Dim tr As WinForm.TreeView = e.Form.Controls("TreeView1")
        Dim nd As WinForm.TreeNode = tr.SelectedNode
        If nd Is Nothing Then Return
        ' A first sibling (Index 0) is skipped, as is an empty selection. Otherwise the node is
        ' moved right and button11 is clicked, then focus returns to the tree.
        If nd.Index = 0 Then Return
        nd.MoveRight()
        e.Form.Controls("button11").performClick()

        tr.Select()

    End Sub

    Public Sub AhChDcDMdbEUBdx9D(ByVal e As Foxtable.ControlEventArgs)
        Dim sourceTb = Tables(e.Form.Name & "_Table2")

        If sourceTb.Current Is Nothing Then Return

        Dim id As Integer = sourceTb.Current("id")
        ' Rereads the storage record by id, joined with its item data. The query turns isBatch=1
        ' into '是' and anything else into '否'.
        Dim sqlstring = "Select a.*,Case when b.isBatch = 1 Then '是' else '否' end as beBatch,b.alias,b.cInvUnit2Num,b.cInvUnit2,b.physicalType,b.temperatureType,b.specialType from lyg_inventory_storage a left join lyg_inventory_item b on a.cInvId = b.cInvId where a.id =" & id
        Dim dt As Foxtable.DataTable = Functions.Execute("SQLExecuteReader", sqlstring)

        ' An empty result leaves the current row unchanged.
        If dt.DataRows.Count = 0 Then Return

        Dim sourceRow = dt.DataRows(0)

        ' Copies each returned column into the current row by matching column names.
        For Each col As DataCol In dt.DataCols
            sourceTb.Current(col.Name) = sourceRow(col.Name)
        Next

    End Sub

    Public Sub AhSqHegFnGYtH8SSU(ByVal e As Foxtable.ControlEventArgs)
        ' Passes the mode text in the shared Vars entry before showing the add form.
        Vars("窗口传递参数文本") = "新增"
        Forms("代表管理_预上岗人员_新增").Show
    End Sub

    Public Sub AFurmtTh2FvUeOO12(ByVal e As Foxtable.FormEventArgs)
        ' nameArr and listArr are paired by index, so both must keep the same length and order.
        ' BuildHeader then applies the new captions.
        Dim nameArr() As String = {"sAssetName", "sAssetNum", "sCardNum", "sDeptNames", "sDeptNum", "sStyle", "sSite", "sKeeper", "dStartDate", "sCompanyName", "createTime"}
        Dim listArr() As String = {"固定资产名称", "固定资产编号", "卡片编号", "所属部门", "所属部门编号", "规格", "存放位置", "保管人", "开始日期", "所属公司", "创建日期"}
        Dim i As Integer = 0
        For i = 0 To nameArr.Length - 1
            Tables(e.Form.Name & "_Table1").Cols(nameArr(i)).Caption = listArr(i)
        Next
        Tables(e.Form.Name & "_Table1").DataTable.BuildHeader()
    End Sub

    Public Sub A50bOmnN5cvlH9Jue(ByVal e As Foxtable.ControlEventArgs)
        '传递窗口名称，
        Vars("通用模块_传递窗口名称") = "销售模块_调岗申请_新增"
        '传递参数，字段，字段名称
        Vars("通用模块_传递数据来源字段") = "员工编号|员工姓名|公司电话"
        '传递参数，接收字段，接收字段名称
        Vars("通用模块_传递控件接收字段") = "交接人工号|交接人|交接人电话"
        '打开窗口
        Forms("通用模块_人员信息_查询").Open

    End Sub

    Public Sub Apx5HmCIX3FOwMdvB(ByVal e As Foxtable.ControlEventArgs)
        ' Filters on employment status and the enabled flag, orders by 员工编号 descending, and
        ' reloads from the backend.
        Tables(e.Form.Name & "_table1").DataTable.LoadFilter = "雇佣状态 = '在职'  and 是否启用 = 'false'   "

        Tables(e.Form.Name & "_table1").DataTable.LoadOrder = " 员工编号 desc "

        Tables(e.Form.Name & "_table1").DataTable.Load(True)

        e.Form.Controls("提示").text = "*当前检索列表为所有员工"
    End Sub

    Public Sub ARQJAOHUN2xKLtwip(ByVal e As Foxtable.ControlEventArgs)
        ' A true result from the permission function leaves the control editable. Otherwise it is
        ' made read-only.
        If Functions.Execute("ZMQX", "劳资_日常工作_考勤管理_协调主管") Then
            Exit Sub
        End If
        e.Sender.ReadOnly = BooleanEnum.True
    End Sub

    Public Sub Al7Mv2kHfCzHnXBwQ(ByVal e As Foxtable.ControlEventArgs)
        ' Setting Cancel rejects values outside 1 to 52 and keeps the control from accepting them.
        If e.Sender.value < 1 Or e.Sender.value > 52 Then
            MsgBox("周数要在1到52之间")
            e.Cancel = True
        End If
    End Sub

    Public Sub As8teqZdYlMqROnLo(ByVal e As Foxtable.ControlEventArgs)
        Dim matchType As String = e.Form.Controls("matchType").text
        If matchType = "" Then
            MsgBox("先选择匹配类型")
            Return
        End If

        ' Passes "matchType|formName" so the opened form gets both parts in one Vars entry.
        Vars("窗口传递参数文本") = matchType & "|" & e.Form.Name
        Forms("销售模块_特殊费用编辑_选择匹配关系").Show
    End Sub

    Public Sub A2D55Bdnojdjqknes(ByVal e As Foxtable.ControlEventArgs)
        Dim tb = Tables(e.Form.Name & "_Table1")

        ' Shows the eId of the first row whose cLocationId is 0, then stops. Nothing appears if no
        ' row matches.
        For Each row In tb.Rows
            If row("cLocationId") = 0 Then
                MsgBox(row("eId"))
                Return
            End If
        Next

    End Sub

    Public Sub A4DvJAQHd1sZVZV8Z(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Controls("textBox2").Value = e.Sender.Name
    End Sub

    Public Sub ATXqdzx2SN4JJYn2P(ByVal e As Foxtable.ControlEventArgs)
        Dim rows As List(Of Row) = Tables(e.Form.Name & "_Table1").GetCheckedRows
        If rows.Count = 0 Then
            MessageBox.Show("请选择需要添加的用户！")
            Return
        End If
        ' Only a Yes answer continues. Rows are changed only after the count has been confirmed.
        Dim result As DialogResult = MessageBox.Show("是否添加选中的" & rows.Count & "人进入白名单？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
        Else
            Return
        End If

        Forms("进度条").Open

        Dim bar As WinForm.ProgressBar = Forms("进度条").Controls("ProgressBar1")

        ' 设置进度条最大值为 rows.Count

        bar.Maximum = rows.Count

        ' 设置进度条最小值为 0

        bar.Minimum = 0

        ' 设置初始值为 0

        bar.Value = 0

        ' Each row is set to 线下结算 and saved on its own, so rows already processed stay saved if a
        ' later one fails.
        For Each row1 As Row In rows

            row1("settleType") = "线下结算"

            row1.Save()

            bar.Value += 1

        Next

        ' The progress form stays open until this message is dismissed. Both grids then reload
        ' from the backend to show the change.
        MessageBox.Show("操作成功！")
        Forms("进度条").Close

        Tables(e.Form.Name & "_Table1").DataTable.Load(True)
        Tables(e.Form.Name & "_Table2").DataTable.Load(True)
    End Sub

    Public Sub ANmXIo6os0iGWQKyg(ByVal e As Foxtable.ControlEventArgs)
        Forms("内勤模块_手机及卡号管理_未分配手机人员").Open
    End Sub

    Public Sub A9n3QpO9ZT6mT1kw7(ByVal e As Foxtable.ControlEventArgs)
        '传递窗口名称，
        Vars("通用模块_传递窗口名称") = e.Form.Name
        '传递参数，字段，字段名称
        Vars("通用模块_传递数据来源字段") = "员工姓名|员工编号"
        ' The display fields are a comma list. The header spec alternates a column name and its
        ' width, so 员工编号 gets 100.
        Vars("窗口传递人员字段") = "员工姓名,员工编号,公司邮箱,职员身份,省份,城市"
        Vars("窗口传递人员字段表头") = "员工编号|100|员工姓名|100|职员身份|80|省份|100|城市|100"
        '传递参数，接收字段，接收字段名称
        Vars("通用模块_传递控件接收字段") = "highestChiefName|highestChiefStaffId"
        '打开窗口
        Forms("通用模块_人员信息_查询_自定义").Show
    End Sub

    Public Sub AZAejAc20a792qpmB(ByVal e As Foxtable.FormEventArgs)
        Dim month As Integer
        Dim year As Integer
        year = Now.Year
        month = Now.Month

        ' 设置筛选条件
        With Tables(e.Form.Name & "_Table1")
            ' Loads only rows whose ddate falls in the current year and month. When Now.Month is
            ' 3, for example, the filter ends "month(ddate) = 3".
            Tables(e.Form.Name & "_Table1").DataTable.LoadFilter = "id is not null and year(ddate) =" & year & " and month(ddate) = " & month
            Tables(e.Form.Name & "_Table1").DataTable.Load(True)

            ' Cols and Caption are paired by index. Both cptname and cbustype get the caption
            ' 采购类型.
            Dim Cols() As String = {"cBatch", "cptname", "cinvname", "iquantity", "cWhCode", "cwhname", "ddate", "ccode", "cordercode", "crdname", "crdcode", "cvencode", "cvenabbname", "cMaker", "chandler", "cmemo", "cinvcode", "cinvstd", "cinvm_unit", "ioricost", "iorimoney", "iorisum", "cbustype"}
            Dim Caption() As String = {"批号", "采购类型", "存货名称", "数量", "仓库编码", "仓库", "入库日期", "入库单号", "采购订单单号", "入库类别", "入库类别编码", "供应商编码", "供应商", "制单人", "审核人", "备注", "存货编码", "规格型号", "主计量单位", "本币无税单价", "本币无税金额", "原币税价合计", "采购类型"}
            Dim i As Integer
            For i = 0 To Cols.Length - 1
                .Cols(Cols(i)).Caption = Caption(i)
            Next

            .DataTable.BuildHeader
            Tables(e.Form.Name & "_Table1").Sort = "ddate desc"
        End With
    End Sub

    Public Sub AUYumFbYjJCj2J8Pp(ByVal e As Foxtable.ControlEventArgs)
        ' Joins the y, quarter and drugType values into the button text.
        e.Form.Controls("Button1").Text = "生成" & e.Form.Controls("y").Value & "年" & e.Form.Controls("quarter").Value & e.Form.Controls("drugType").Value & "市场盘点数据"
    End Sub

    Public Sub Abq5gW0Ke91Eqk7e7(ByVal e As Foxtable.FormEventArgs)
        ' This form takes its data from the asset management form. If that form is closed, it
        ' reports an error and closes itself.
        If Forms("固定资产管理").Opened Then
        Else
            MsgBox("参数错误")
            e.Form.Close
            Return
        End If

        With Tables("固定资产管理_Table1")

            Dim row As Row = .Current

            e.Form.Text = row("sAssetName") & "设备编号变更"

            ' The old and new device number boxes both start with the current value.
            e.Form.Controls("sDeviceNumOld").text = row("sDeviceNum")
            e.Form.Controls("sDeviceNum").text = row("sDeviceNum")

        End With

    End Sub

    Public Sub A3qQVSQLmHowXzvkE(ByVal e As Foxtable.ControlEventArgs)
        ' 获取当前行中对应的字段值
        Dim filterStr As String = " 终端医院名称 ='" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current.Item("终端医院名称")).Replace("'", "''") & "' and 科室名称 ='" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current.Item("科室名称")).Replace("'", "''") & "' and  姓名 ='" & Convert.ToString(Tables("销售模块_客户信息_Table3").Current.Item("医生名称")).Replace("'", "''") & "' "
        ' 将要过滤的字符串赋值给DataTable的Filter属性
        DataTables("销售模块_客户信息_编辑客户_Table1").LoadFilter = filterStr

        DataTables("销售模块_客户信息_编辑客户_Table1").Load(True)
    End Sub

    Public Sub ATK5I2j75gCaswvkt(ByVal e As Foxtable.ControlEventArgs)
        ' Doubled quotes keep the text inside the LIKE literals. The text is matched anywhere in
        ' name, province or city, and an empty box sets "1=1" to show every row.
        If e.Sender.Text <> "" Then
            Dim txt As String = CStr(e.Sender.Text).Replace("'", "''")
            Tables(e.Form.Name & "_Table2").Filter = "name like '%" & txt & "%' or province like '%" & txt & "%' or city like '%" & txt & "%' "
        Else
            Tables(e.Form.Name & "_Table2").Filter = "1=1"
        End If
    End Sub

    Public Sub AlmfNQDieJkUVGUVB(ByVal e As Foxtable.ControlEventArgs)
        ' Marks each checked row as a main department and saves each row on its own.
        For Each row In Tables(e.Form.Name & "_Table1").GetCheckedRows
            row("是否主要科室") = 1
            row.Save()
        Next
    End Sub

#End Region
End Module
